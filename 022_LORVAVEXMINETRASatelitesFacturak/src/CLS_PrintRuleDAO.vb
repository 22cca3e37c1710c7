' Stores print rules in a book named by m_BookNamePrefix. The book has a header table with one row
' per rule keyed by num_doc, and a detail table of field name/value pairs that carry the same
' num_doc. Reads first resolve both physical table names through CLS_MAESTRA using this object's
' ConnectionString, then query them. GetHeaderInfo and GetDetailInfo copy each row into a
' CLS_RuleInfo and its Rules list. Writes go the other way: they flatten a CLS_RuleInfo into one
' list of header field values plus one list per detail, and pass these with the book name to
' Functions.InsertinBook or UpdateinBook.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.[GLOBAL]


Public Class CLS_PrintRuleDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' The same name is used both to resolve table names on reads and to address the book on
    ''' writes. BookName exposes this value.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eFact_PrintRules"

    Public Shared ReadOnly Property BookName
        Get
            Return m_BookNamePrefix
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when no header has this Id. Throws when either table name cannot be
    ''' resolved. Table names are resolved and read with Me.ConnectionString.
    ''' </summary>
    Public Function GetPrintRule(Id As Integer) As CLS_RuleInfo
        Dim rc As CLS_RuleInfo = Nothing
        Dim sqlquery As String
        Dim dt As DataTable
        Dim dDetails As DataTable

        Try
            Dim mae As New CLS_MAESTRA With {
                .ConnectionString = Me.ConnectionString
            }

            Dim headerTableName = mae.GetHeaderTableName(m_BookNamePrefix)
            Dim detailTableName = mae.GetDetailTableName(m_BookNamePrefix)

            ' Both names are required. If either is empty, the exception below is thrown, and the
            ' Catch then wraps it with the method prefix.
            If Not String.IsNullOrEmpty(headerTableName) AndAlso Not String.IsNullOrEmpty(detailTableName) Then
                ' Id is an Integer, so the interpolated text is only digits, for example "where
                ' num_doc = 12".
                sqlquery = $"Select * from {headerTableName} where num_doc = {Id}"
                dt = DataAccess.SqlHelper.ExecuteDatatable(sqlquery, Me.ConnectionString)
                sqlquery = $"Select * from {detailTableName} where num_doc = {Id}"
                dDetails = DataAccess.SqlHelper.ExecuteDatatable(sqlquery, Me.ConnectionString)

                If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                    rc = New CLS_RuleInfo
                    Me.GetHeaderInfo(rc, dt.Rows(0))

                    ' A header that has no detail rows still yields a CLS_RuleInfo; only the
                    ' detail loop is skipped.
                    If (dDetails IsNot Nothing) AndAlso (dDetails.Rows.Count > 0) Then
                        For Each drDetail As DataRow In dDetails.Rows
                            Dim rd As New CLS_RuleInfo.CLS_RuleFieldsInfo
                            Me.GetDetailInfo(rd, drDetail)
                            rc.Rules.Add(rd)
                        Next
                    End If

                End If
            Else
                Throw New Exception($"No fue posible encontrar la tablas del book {m_BookNamePrefix}")
            End If

        Catch ex As Exception
            ' The message is written to the console and rethrown with the method prefix. An error
            ' raised inside GetHeaderInfo arrives here already prefixed, so the final message
            ' carries both prefixes.
            Dim msg = $"CLS_PrintRuleDAO.GetPrintRule: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return rc
    End Function

    ''' <summary>
    ''' Maps the header properties to the columns RuleName, PrinterName, TemplateId, Copies,
    ''' OrderRule and Prioridad. Each entry in Rules becomes its own FieldName/FieldValue list, kept
    ''' in the order of Rules. Returns whatever InsertinBook returns.
    ''' </summary>
    Public Function Insert(RuleInfo As CLS_RuleInfo) As Integer

        Try
            Dim cfv As List(Of CLS_FieldValues) 'Valores del encabezado
            Dim cfvd As List(Of List(Of CLS_FieldValues)) 'Valores de los detalles
            Dim cfvdl As List(Of CLS_FieldValues) 'Valores del detalle

            cfv = New List(Of CLS_FieldValues)

            With RuleInfo
                cfv.Add(New CLS_FieldValues("RuleName", .Nombre, ModEnums.FieldType._Char))
                cfv.Add(New CLS_FieldValues("PrinterName", .PrinterName, ModEnums.FieldType._Char))
                cfv.Add(New CLS_FieldValues("TemplateId", .TemplateId, ModEnums.FieldType._Number))
                cfv.Add(New CLS_FieldValues("Copies", .Copias, ModEnums.FieldType._Number))
                cfv.Add(New CLS_FieldValues("OrderRule", .Orden, ModEnums.FieldType._Number))
                cfv.Add(New CLS_FieldValues("Prioridad", .Prioridad, ModEnums.FieldType._Number))
            End With

            cfvd = New List(Of List(Of CLS_FieldValues))

            For Each rf In RuleInfo.Rules
                cfvdl = New List(Of CLS_FieldValues)

                With rf
                    cfvdl.Add(New CLS_FieldValues("FieldName", .RuleFieldName, ModEnums.FieldType._Char))
                    cfvdl.Add(New CLS_FieldValues("FieldValue", .RuleFieldValue, ModEnums.FieldType._Char))
                End With

                cfvd.Add(cfvdl)
            Next

            Return Functions.InsertinBook(m_BookNamePrefix, cfv, cfvd)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the same header and detail lists as Insert and adds RuleInfo.Id to select the book
    ''' entry. Column lists in Insert, Update and GetHeaderInfo must be changed together.
    ''' </summary>
    Public Function Update(RuleInfo As CLS_RuleInfo) As Integer
        Try
            Dim cfv As List(Of CLS_FieldValues) 'Valores del encabezado
            Dim cfvd As List(Of List(Of CLS_FieldValues)) 'Valores de los detalles
            Dim cfvdl As List(Of CLS_FieldValues) 'Valores del detalle

            cfv = New List(Of CLS_FieldValues)

            With RuleInfo
                cfv.Add(New CLS_FieldValues("RuleName", .Nombre, ModEnums.FieldType._Char))
                cfv.Add(New CLS_FieldValues("PrinterName", .PrinterName, ModEnums.FieldType._Char))
                cfv.Add(New CLS_FieldValues("TemplateId", .TemplateId, ModEnums.FieldType._Number))
                cfv.Add(New CLS_FieldValues("Copies", .Copias, ModEnums.FieldType._Number))
                cfv.Add(New CLS_FieldValues("OrderRule", .Orden, ModEnums.FieldType._Number))
                cfv.Add(New CLS_FieldValues("Prioridad", .Prioridad, ModEnums.FieldType._Number))
            End With

            cfvd = New List(Of List(Of CLS_FieldValues))

            For Each rf In RuleInfo.Rules
                cfvdl = New List(Of CLS_FieldValues)

                With rf
                    cfvdl.Add(New CLS_FieldValues("FieldName", .RuleFieldName, ModEnums.FieldType._Char))
                    cfvdl.Add(New CLS_FieldValues("FieldValue", .RuleFieldValue, ModEnums.FieldType._Char))
                End With

                cfvd.Add(cfvdl)
            Next

            Return Functions.UpdateinBook(m_BookNamePrefix, cfv, cfvd, RuleInfo.Id)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function Delete(RuleInfo As CLS_RuleInfo) As Integer
    End Function

    ''' <summary>
    ''' Returns only header rows, with num_doc above 0, sorted by Prioridad, through the inherited
    ''' ExecuteDatatable. No detail rows are read here.
    ''' </summary>
    Public Function GetPrintRuleTable() As DataTable
        Dim strFrom As String
        Dim whereClause As String

        Try
            Dim mae As New CLS_MAESTRA With {
                .ConnectionString = Me.ConnectionString
            }

            Dim headerTableName = mae.GetHeaderTableName(m_BookNamePrefix)

            ' The sort is placed inside the where text so that it follows the filter: the final
            ' statement reads "select * from <header> where (num_doc>0) order by Prioridad;".
            whereClause = $"(num_doc>0) order by Prioridad;"

            strFrom = $"select * from {headerTableName} " &
                    $"where {whereClause}"

            Return ExecuteDatatable(strFrom, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads all headers and all details with two queries, then joins them in memory by filtering
    ''' the detail table for each header's num_doc. Returns Nothing when a table name is missing or
    ''' when there are no headers; otherwise the list follows the Prioridad order of the header
    ''' query.
    ''' </summary>
    Public Function GetPrintRuleList() As List(Of CLS_RuleInfo)
        Dim rc As List(Of CLS_RuleInfo) = Nothing
        Dim sqlquery As String
        Dim dt As DataTable
        Dim dDetails As DataTable

        Try
            Dim mae As New CLS_MAESTRA With {
                .ConnectionString = Me.ConnectionString
            }

            Dim headerTableName = mae.GetHeaderTableName(m_BookNamePrefix)
            Dim detailTableName = mae.GetDetailTableName(m_BookNamePrefix)

            If Not String.IsNullOrEmpty(headerTableName) AndAlso Not String.IsNullOrEmpty(detailTableName) Then
                rc = Nothing

                sqlquery = $"select * from {headerTableName} where (NUM_DOC>0) order by Prioridad;"
                dt = DataAccess.SqlHelper.ExecuteDatatable(sqlquery, Me.ConnectionString)
                sqlquery = $"select * from {detailTableName} where (NUM_DOC>0);"
                dDetails = DataAccess.SqlHelper.ExecuteDatatable(sqlquery, Me.ConnectionString)

                If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                    rc = New List(Of CLS_RuleInfo)
                    For Each header As DataRow In dt.Rows
                        Dim r = New CLS_RuleInfo

                        Me.GetHeaderInfo(r, header)

                        ' The filter uses r.Id, which GetHeaderInfo filled from num_doc. For
                        ' example, a header with num_doc 7 picks the detail rows matching "num_doc
                        ' = 7", and the empty sort string keeps them in table order.
                        Dim details As DataRow() = dDetails.Select($"num_doc = {r.Id}",
                        "",
                        DataViewRowState.CurrentRows)

                        If details IsNot Nothing AndAlso details.Length > 0 Then
                            For Each detail As DataRow In details
                                Dim rd As New CLS_RuleInfo.CLS_RuleFieldsInfo
                                Me.GetDetailInfo(rd, detail)

                                r.Rules.Add(rd)
                            Next
                        End If

                        rc.Add(r)
                    Next
                End If
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return rc
    End Function

    ''' <summary>
    ''' Fills the passed object in place and throws when Row is Nothing. Numeric columns holding
    ''' DBNull leave the current property values. RuleName is trimmed, but PrinterName and
    ''' TemplateId are taken untrimmed.
    ''' </summary>
    Private Sub GetHeaderInfo(RuleInfo As CLS_RuleInfo, Row As DataRow)
        Try
            If (Row IsNot Nothing) Then
                If (RuleInfo Is Nothing) Then
                    RuleInfo = New CLS_RuleInfo
                End If

                With RuleInfo

                    If Not IsDBNull(Row("num_doc")) Then
                        .Id = Row("num_doc")
                    End If

                    If Not IsDBNull(Row("Copies")) Then
                        .Copias = Row("Copies")
                    End If

                    If Not IsDBNull(Row("OrderRule")) Then
                        .Orden = Row("OrderRule")
                    End If

                    .Nombre = Row("RuleName").ToString.Trim
                    .PrinterName = Row("PrinterName").ToString
                    .TemplateId = Row("TemplateId").ToString

                    If Not IsDBNull(Row("Prioridad")) Then
                        .Prioridad = Row("Prioridad")
                    End If


                End With
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            End If
        Catch ex As Exception
            Dim msg = $"CLS_PrintRuleDAO.GetHeaderInfo: {ex.Message}"
            Console.WriteLine(msg)
            ' Any error, including a column missing from the row, is logged and rethrown with this
            ' method's prefix.
            Throw New Exception(msg)
        End Try

    End Sub

    ''' <summary>
    ''' Copies FieldName and FieldValue trimmed; DBNull values become empty strings through
    ''' ToString. Throws when Row is Nothing, and rewraps errors the same way as GetHeaderInfo.
    ''' </summary>
    Private Sub GetDetailInfo(RuleDetail As CLS_RuleInfo.CLS_RuleFieldsInfo, Row As DataRow)
        Try
            If (Row IsNot Nothing) Then
                If (RuleDetail Is Nothing) Then
                    RuleDetail = New CLS_RuleInfo.CLS_RuleFieldsInfo
                End If

                With RuleDetail
                    .RuleFieldName = Row("FieldName").ToString.Trim
                    .RuleFieldValue = Row("FieldValue").ToString.Trim

                End With
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            Dim msg = $"CLS_PrintRuleDAO.GetDetailInfo: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

End Class
