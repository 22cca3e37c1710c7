' Looks up operation records in the header table of a series' book, keyed by UUID, folio number or
' control number. Each method first asks CLS_MAESTRA.GetHeaderTableName for the table name of a
' book id. It then builds a SELECT with the search value embedded as a quoted literal, runs it
' through SqlHelper.ExecuteDatatable on the inherited ConnectionString, and reads only the first
' returned row. No state is kept between calls, so the methods can be called in any order.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess

Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns Nothing when no row matches, and throws when the book has no header table name. It
    ''' is the only method here that also fills FormaPago and MetodoPago.
    ''' </summary>
    Public Function GetOperacionPolizaCXCByUUID(ByVal SerieInfo As CLS_SerieInfo, ByVal UUID As String) As CLS_OperacionInfo
        Try
            Dim result As CLS_OperacionInfo = Nothing
            Dim dao As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim headertable As String = dao.GetHeaderTableName(SerieInfo.BookId)
            If Not String.IsNullOrEmpty(headertable) Then
                Dim SqlText As String
                Dim DataTable As System.Data.DataTable
                Dim Datarow As DataRow
                ' Single quotes are doubled so the value stays inside the SQL literal, so A'B is
                ' sent as 'A''B'. A Nothing UUID becomes an empty string, and rows with num_doc of
                ' zero or less are never returned.
                SqlText = String.Format("select * from {0} where (num_doc>0) and (UUID='{1}') ", headertable, If(UUID, String.Empty).Replace("'", "''"))
                DataTable = SqlHelper.ExecuteDatatable(SqlText, ConnectionString)
                If DataTable IsNot Nothing AndAlso DataTable.Rows.Count > 0 Then
                    ' If several rows share the UUID, only the first row the database returns is
                    ' used.
                    Datarow = DataTable.Rows(0)
                    result = New CLS_OperacionInfo
                    result.Id = CType(Datarow("num_doc"), Integer)
                    result.BookId = CType(Datarow("cve_bloq"), Integer)
                    ' IIf evaluates both branches, but ToString on a DBNull value yields an empty
                    ' string rather than failing, so a null column maps to "".
                    result.cxcFolioPoliza = IIf(IsDBNull(Datarow("cxcFolioPoliza")), "", Datarow("cxcFolioPoliza").ToString())
                    result.cxcFolioPolizaCanc = IIf(IsDBNull(Datarow("cxcFolioPolizaCanc")), "", Datarow("cxcFolioPolizaCanc").ToString())
                    ' Unlike the folio columns, a null payment form or method maps to "." rather
                    ' than to "".
                    result.FormaPago = IIf(Not IsDBNull(Datarow("FormaDePago")), Datarow("FormaDePago").ToString, ".")
                    result.MetodoPago = IIf(Not IsDBNull(Datarow("MetodoDePago")), Datarow("MetodoDePago").ToString, ".")
                End If
                Return result
            Else
                ' This is reached only when the header table name is Nothing or empty. The message
                ' names the book id that had no table.
                Throw New Exception(String.Format("No fue posible encontrar el book de encabezado de la serie {0}", SerieInfo.BookId))
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Searches the given series first and then falls back to the series "PAG". Only Id, BookId and
    ''' the two folio columns are filled, so FormaPago and MetodoPago keep their defaults.
    ''' </summary>
    Public Function GetOperacionPolizaCXCByFolioNumber(ByVal SerieInfo As CLS_SerieInfo, ByVal FolioNumber As String) As CLS_OperacionInfo
        Dim result As CLS_OperacionInfo = Nothing
        Try
            Dim dao As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim headertable As String = dao.GetHeaderTableName(SerieInfo.BookId)

            If Not String.IsNullOrEmpty(headertable) Then
                Dim SqlText As String
                Dim DataTable As System.Data.DataTable
                Dim Datarow As DataRow
                SqlText = String.Format("select * from {0} where (num_doc>0) and (FolioNumber='{1}') ", headertable, If(FolioNumber, String.Empty).Replace("'", "''"))
                DataTable = SqlHelper.ExecuteDatatable(SqlText, ConnectionString)
                If DataTable IsNot Nothing AndAlso DataTable.Rows.Count > 0 Then
                    Datarow = DataTable.Rows(0)
                    result = New CLS_OperacionInfo
                    result.Id = CType(Datarow("num_doc"), Integer)
                    result.BookId = CType(Datarow("cve_bloq"), Integer)
                    result.cxcFolioPoliza = IIf(IsDBNull(Datarow("cxcFolioPoliza")), "", Datarow("cxcFolioPoliza").ToString)
                    result.cxcFolioPolizaCanc = IIf(IsDBNull(Datarow("cxcFolioPolizaCanc")), "", Datarow("cxcFolioPolizaCanc").ToString)
                    'Aqui obtenemos la poliza de la serie pago.

                Else
                    ' With no match in the caller's series, SerieInfo is replaced by the "PAG"
                    ' series, and the same folio query runs against that book's header table.
                    Dim sbeBAl As New BusinessLayer.CLS_SerieBAL
                    SerieInfo = sbeBAl.GetSeriesBySerie("PAG")
                    headertable = dao.GetHeaderTableName(SerieInfo.BookId)
                    SqlText = String.Format("select * from {0} where (num_doc>0) and (FolioNumber='{1}') ", headertable, If(FolioNumber, String.Empty).Replace("'", "''"))

                    DataTable = SqlHelper.ExecuteDatatable(SqlText, ConnectionString)
                    ' If neither series has the folio, result is still Nothing when it is returned
                    ' below.
                    If DataTable IsNot Nothing AndAlso DataTable.Rows.Count > 0 Then
                        Datarow = DataTable.Rows(0)
                        result = New CLS_OperacionInfo
                        result.Id = CType(Datarow("num_doc"), Integer)
                        result.BookId = CType(Datarow("cve_bloq"), Integer)
                        result.cxcFolioPoliza = IIf(IsDBNull(Datarow("cxcFolioPoliza")), "", Datarow("cxcFolioPoliza").ToString)
                        result.cxcFolioPolizaCanc = IIf(IsDBNull(Datarow("cxcFolioPolizaCanc")), "", Datarow("cxcFolioPolizaCanc").ToString)
                    End If
                End If

                Return result
            Else
                Throw New Exception(String.Format("No fue posible encontrar el book de encabezado de la serie {0}", SerieInfo.BookId))
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    'Funcion para obtener la poliza.
    Public Function getOperacionByFolioNumber(ByVal SerieInfo As CLS_SerieInfo, ByVal FolioNumber As String) As String
        ' Returns only the cxcFolioPoliza text. It gives Nothing both when no row matches and when
        ' the column is null, whereas the methods above map a null column to "".
        Dim result As String = Nothing
        Dim operacion As CLS_OperacionInfo = Nothing
        Try
            Dim dao As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim headertable As String = dao.GetHeaderTableName(SerieInfo.BookId)

            If Not String.IsNullOrEmpty(headertable) Then
                Dim SqlText As String
                Dim DataTable As System.Data.DataTable
                Dim Datarow As DataRow
                SqlText = String.Format("select * from {0} where (num_doc>0) and (FolioNumber='{1}') ", headertable, If(FolioNumber, String.Empty).Replace("'", "''"))
                DataTable = SqlHelper.ExecuteDatatable(SqlText, ConnectionString)
                If DataTable IsNot Nothing AndAlso DataTable.Rows.Count > 0 Then
                    Datarow = DataTable.Rows(0)
                    If Not IsDBNull(Datarow("cxcFolioPoliza")) Then
                        result = Datarow("cxcFolioPoliza").ToString
                    End If
                End If
                Return result
            Else
                Throw New Exception(String.Format("No fue posible encontrar el book de encabezado de la serie {0}", SerieInfo.BookId))
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Tries each book in list order and returns the UUID from the first header table that has a
    ''' matching NoControl. Books with no header table name are skipped without error.
    ''' </summary>
    Public Function GetUUIDByNoControl(ByVal NoControl As String, ByVal BookSeries As List(Of Integer)) As Object
        Try
            Dim dao As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            If BookSeries IsNot Nothing Then
                For Each item As Integer In BookSeries
                    Dim headertable As String = dao.GetHeaderTableName(item)
                    If Not String.IsNullOrEmpty(headertable) Then
                        Dim SqlText As String
                        Dim DataTable As System.Data.DataTable
                        SqlText = String.Format("SELECT * FROM {0} WHERE [NUM_DOC] > 0 AND NoControl = '{1}'", headertable, If(NoControl, String.Empty).Replace("'", "''"))
                        DataTable = SqlHelper.ExecuteDatatable(SqlText, ConnectionString)
                        If DataTable IsNot Nothing AndAlso DataTable.Rows.Count > 0 Then
                            ' For BookSeries {3, 7} with a match only in book 7, book 3 is queried
                            ' first and yields no rows, then book 7's UUID is returned. A null
                            ' UUID is returned as an empty string.
                            Return IIf(IsDBNull(DataTable.Rows(0)("UUID")), String.Empty, DataTable.Rows(0)("UUID").ToString)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw ex
        End Try
        ' Reached when BookSeries is Nothing or empty, or when no book has a matching row. Callers
        ' therefore receive Nothing here, as distinct from the empty string returned for a matched
        ' row with a null UUID.
        Return Nothing
    End Function
End Class
