' Reads and writes print rules stored in a book named by the eFact_PrintRules prefix. Each rule is
' one header row keyed by num_doc, plus detail rows of field name and value pairs that share the
' same num_doc. The readers ask CLS_MAESTRA for the physical header and detail table names, query
' both tables, and let GetHeaderInfo and GetDetailInfo map the rows onto CLS_RuleInfo and its
' Rules list. Insert and Update go the other way: they flatten a CLS_RuleInfo into one header
' field list and one field list per detail, then pass them to the book routines under the same
' prefix.
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Scripting
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]

Public Class CLS_PrintRuleDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Every method passes this prefix on, so changing it sends all reads and writes to another
    ''' book's tables.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eFact_PrintRules"
    ''' <summary>
    ''' Returns the same prefix string, typed as Object.
    ''' </summary>
    Public Shared ReadOnly Property BookName As Object
        Get
            Return m_BookNamePrefix
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the header table has no row for Id. A header with no detail rows still
    ''' gives a rule with an empty Rules list. Any failure, including unresolved table names, is
    ''' written to the console and rethrown as a new Exception whose message starts with
    ''' "CLS_PrintRuleDAO.GetPrintRule:".
    ''' </summary>
    Public Function GetPrintRule(Id As Integer) As CLS_RuleInfo
        Dim RetInfo As CLS_RuleInfo = Nothing
        Try
            Dim ds As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            Dim HeadTableName As String = ds.GetHeaderTableName(m_BookNamePrefix)
            Dim DetTableName As String = ds.GetDetailTableName(m_BookNamePrefix)
            ' Both names must resolve. Otherwise the Throw below is caught by this method's own
            ' Catch and gets the method-name prefix.
            If Not String.IsNullOrEmpty(HeadTableName) AndAlso Not String.IsNullOrEmpty(DetTableName) Then
                ' Id is an Integer, so the filter text is always a number. The detail query runs
                ' even if the header query returns nothing.
                Dim rsHead As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", HeadTableName, Id), ConnectionString)
                Dim rsDet As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", DetTableName, Id), ConnectionString)
                If rsHead IsNot Nothing AndAlso rsHead.Rows.Count > 0 Then
                    Dim infoData As New CLS_RuleInfo
                    ' Only the first header row is mapped, so num_doc is treated as identifying a
                    ' single header.
                    GetHeaderInfo(infoData, rsHead.Rows(0))
                    If rsDet IsNot Nothing AndAlso rsDet.Rows.Count > 0 Then
                        ''Llenar los datos del detalle.
                        For Each Row As DataRow In rsDet.Rows
                            ' Each detail row becomes its own CLS_RuleFieldsInfo, appended in the
                            ' order the query returned the rows.
                            Dim infoRules As New CLS_RuleInfo.CLS_RuleFieldsInfo
                            GetDetailInfo(infoRules, Row)
                            infoData.Rules.Add(infoRules)
                        Next
                    End If
                    RetInfo = infoData
                End If
            Else
                Throw New Exception($"No fue posible encontrar la tablas del book {m_BookNamePrefix}")
            End If
        Catch ex As Exception
            Dim errMsg As String = $"CLS_PrintRuleDAO.GetPrintRule: {ex.Message}"
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
        Return RetInfo
    End Function

    ''' <summary>
    ''' Header values are sent as a name, text and type: numeric properties are converted with CStr
    ''' and tagged Numerico. Each item in Rules becomes an inner list of exactly two fields,
    ''' FieldName and FieldValue, so a rule with three conditions produces three two-item lists in
    ''' Details. The result is whatever InsertinBook returns for the prefix.
    ''' </summary>
    Public Function Insert(RuleInfo As CLS_RuleInfo) As Integer
        Try
            Dim Headers As New List(Of CLS_FieldValues)
            With RuleInfo
                Headers.Add(New CLS_FieldValues("RuleName", .Nombre, FieldType.Caracter))
                Headers.Add(New CLS_FieldValues("PrinterName", .PrinterName, FieldType.Caracter))
                Headers.Add(New CLS_FieldValues("TemplateId", CStr(.TemplateId), FieldType.Numerico))
                Headers.Add(New CLS_FieldValues("Copies", CStr(.Copias), FieldType.Numerico))
                Headers.Add(New CLS_FieldValues("OrderRule", CStr(.Orden), FieldType.Numerico))
                Headers.Add(New CLS_FieldValues("Prioridad", CStr(.Prioridad), FieldType.Numerico))
            End With
            Dim Details As New List(Of List(Of CLS_FieldValues))
            For Each item As CLS_RuleInfo.CLS_RuleFieldsInfo In RuleInfo.Rules
                Dim Fields As New List(Of CLS_FieldValues)
                With item
                    Fields.Add(New CLS_FieldValues("FieldName", .RuleFieldName, FieldType.Caracter))
                    Fields.Add(New CLS_FieldValues("FieldValue", .RuleFieldValue, FieldType.Caracter))
                End With
                Details.Add(Fields)
            Next

            Return InsertinBook(m_BookNamePrefix, Headers, Details)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the same header and detail lists as Insert, field for field, and passes RuleInfo.Id
    ''' so UpdateinBook targets that document. The column names here must match Insert and the names
    ''' GetHeaderInfo and GetDetailInfo read back.
    ''' </summary>
    Public Function Update(RuleInfo As CLS_RuleInfo) As Integer
        Try
            Dim Headers As New List(Of CLS_FieldValues)
            With RuleInfo
                Headers.Add(New CLS_FieldValues("RuleName", .Nombre, FieldType.Caracter))
                Headers.Add(New CLS_FieldValues("PrinterName", .PrinterName, FieldType.Caracter))
                Headers.Add(New CLS_FieldValues("TemplateId", CStr(.TemplateId), FieldType.Numerico))
                Headers.Add(New CLS_FieldValues("Copies", CStr(.Copias), FieldType.Numerico))
                Headers.Add(New CLS_FieldValues("OrderRule", CStr(.Orden), FieldType.Numerico))
                Headers.Add(New CLS_FieldValues("Prioridad", CStr(.Prioridad), FieldType.Numerico))
            End With
            Dim Details As New List(Of List(Of CLS_FieldValues))
            For Each item As CLS_RuleInfo.CLS_RuleFieldsInfo In RuleInfo.Rules
                Dim Fields As New List(Of CLS_FieldValues)
                With item
                    Fields.Add(New CLS_FieldValues("FieldName", .RuleFieldName, FieldType.Caracter))
                    Fields.Add(New CLS_FieldValues("FieldValue", .RuleFieldValue, FieldType.Caracter))
                End With
                Details.Add(Fields)
            Next

            Return UpdateinBook(m_BookNamePrefix, Headers, Details, RuleInfo.Id)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function Delete(RuleInfo As CLS_RuleInfo) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Returns the raw header rows only, without details, for every num_doc above zero, sorted by
    ''' Prioridad in ascending order.
    ''' </summary>
    Public Function GetPrintRuleTable() As DataTable
        Try
            Dim HeadTableName As String = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(m_BookNamePrefix)
            Dim Cmd As String = $"select * from {HeadTableName} where (num_doc>0) order by Prioridad;"
            Return ExecuteDatatable(Cmd, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Loads each rule with num_doc above zero, in Prioridad order, and attaches its details.
    ''' Returns Nothing rather than an empty list when the table names do not resolve or no header
    ''' row exists.
    ''' </summary>
    Public Function GetPrintRuleList() As List(Of CLS_RuleInfo)
        Dim RetInfo As List(Of CLS_RuleInfo) = Nothing
        Try
            Dim ds As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            Dim HeadTableName As String = ds.GetHeaderTableName(m_BookNamePrefix)
            Dim DetTableName As String = ds.GetDetailTableName(m_BookNamePrefix)
            If Not String.IsNullOrEmpty(HeadTableName) AndAlso Not String.IsNullOrEmpty(DetTableName) Then
                Dim infoData As List(Of CLS_RuleInfo) = Nothing
                Dim rsHead As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (NUM_DOC>0) order by Prioridad;", HeadTableName), ConnectionString)
                ' All detail rows are loaded in a single query and then filtered in memory for
                ' each header, instead of running one query per rule.
                Dim rsDet As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (NUM_DOC>0);", DetTableName), ConnectionString)
                If rsHead IsNot Nothing AndAlso rsHead.Rows.Count > 0 Then
                    infoData = New List(Of CLS_RuleInfo)
                    For Each row As DataRow In rsHead.Rows
                        Dim RuleInfo As New CLS_RuleInfo
                        GetHeaderInfo(RuleInfo, row)
                        ' DataTable.Select keeps only this header's details. For example, a header
                        ' with num_doc 4 picks just the detail rows where num_doc = 4; a header
                        ' with no matches keeps an empty Rules list.
                        Dim Rules As DataRow() = rsDet.Select($"num_doc = {RuleInfo.Id}", "", DataViewRowState.CurrentRows)
                        If Rules IsNot Nothing AndAlso Rules.Length > 0 Then
                            For Each rule As DataRow In Rules
                                Dim RuleDetailInfo As New CLS_RuleInfo.CLS_RuleFieldsInfo
                                GetDetailInfo(RuleDetailInfo, rule)
                                RuleInfo.Rules.Add(RuleDetailInfo)
                            Next
                        End If
                        infoData.Add(RuleInfo)
                    Next
                End If
                RetInfo = infoData
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return RetInfo
    End Function

    ''' <summary>
    ''' Copies header columns onto the given CLS_RuleInfo in place. num_doc, Copies, OrderRule and
    ''' Prioridad are skipped when DBNull, which leaves the object's existing values unchanged.
    ''' RuleName, PrinterName and TemplateId are read unconditionally. A missing column or an
    ''' unconvertible value goes to the Catch, which logs the error and rethrows it with this
    ''' method's name prepended.
    ''' </summary>
    Private Sub GetHeaderInfo(RuleInfo As CLS_RuleInfo, Row As DataRow)
        Try
            If Row IsNot Nothing Then
                If RuleInfo Is Nothing Then RuleInfo = New CLS_RuleInfo
                With RuleInfo
                    If Not IsDBNull(Row.Item("num_doc")) Then
                        .Id = CInt(Row.Item("num_doc"))
                    End If
                    If Not IsDBNull(Row.Item("Copies")) Then
                        .Copias = CInt(Row.Item("Copies"))
                    End If
                    If Not IsDBNull(Row.Item("OrderRule")) Then
                        .Orden = CInt(Row.Item("OrderRule"))
                    End If
                    ' Only the rule name is trimmed; the printer name is kept exactly as stored.
                    .Nombre = Row.Item("RuleName").ToString.Trim()
                    .PrinterName = Row.Item("PrinterName").ToString()
                    ' TemplateId goes through ToString before CInt, so a DBNull becomes an empty
                    ' string and CInt raises an exception that reaches the Catch.
                    .TemplateId = CInt(Row.Item("TemplateId").ToString())
                    If Not IsDBNull(Row.Item("Prioridad")) Then
                        .Prioridad = CInt(Row.Item("Prioridad"))
                    End If

                End With
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            End If
        Catch ex As Exception
            Dim errMsg As String = $"CLS_PrintRuleDAO.GetHeaderInfo: {ex.Message}"
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Maps one detail row onto a CLS_RuleFieldsInfo in place, trimming both the name and the
    ''' value. A DBNull in either column becomes an empty string through ToString instead of
    ''' failing.
    ''' </summary>
    Private Sub GetDetailInfo(RuleDetail As CLS_RuleInfo.CLS_RuleFieldsInfo, Row As DataRow)
        Try
            If Row IsNot Nothing Then
                If RuleDetail Is Nothing Then RuleDetail = New CLS_RuleInfo.CLS_RuleFieldsInfo
                With RuleDetail
                    .RuleFieldName = Row.Item("FieldName").ToString.Trim()
                    .RuleFieldValue = Row.Item("FieldValue").ToString.Trim()
                End With
            Else
                ' A Nothing row takes the same path as any other failure: the Catch logs this
                ' message with the method prefix and rethrows it.
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            Dim errMsg As String = $"CLS_PrintRuleDAO.GetDetailInfo: {ex.Message}"
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
    End Sub

End Class
