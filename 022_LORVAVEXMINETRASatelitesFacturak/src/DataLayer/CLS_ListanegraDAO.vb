' Looks up, lists, bulk-loads and renumbers the black-list rows held in the header table of the
' "Listanegra" book. Every method first resolves the physical table name through
' CLS_MAESTRA.GetHeaderTableName(BookName), so all of them act on the same table. The readers only
' see rows with num_doc > 0. Rows loaded by BulkIns with a NUM_DOC of 0 or null stay hidden from
' them until UpdateBulk copies CVE_ENC into NUM_DOC.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace DataLayer
    Public Class CLS_ListanegraDAO
        Inherits CLS_BaseDataObject
        Public Const BookName As String = "Listanegra"
#Region "Public Methods"
        ''' <summary>
        ''' Returns the Tipo of the first matching row, or 0 when the RFC is not listed. A Nothing
        ''' RFC is searched as an empty string. Single quotes are doubled, so O'X is sent as 'O''X'.
        ''' </summary>
        Public Function ExistsRFC(ByVal RFC As String) As Integer
            Try
                Dim sSQL As String
                Dim dt As DataTable

                '* Encabezado de la lista negra
                Dim HeaderTableName As String

                Dim BusinessObject As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                HeaderTableName = BusinessObject.GetHeaderTableName(BookName)
                sSQL = String.Format("select * from {0} where num_doc > 0 AND RFC = '{1}'", HeaderTableName, If(RFC, "").Replace("'", "''"))
                dt = SqlHelper.ExecuteDatatable(sSQL, ConnectionString)

                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Return CInt(dt.Rows(0)("Tipo"))
                End If
                Return 0
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' A TipoLista of 0 or less adds no Tipo filter and returns every listed row. With 2 the
        ''' query ends in " and Tipo=2". An empty result gives an empty list, not Nothing.
        ''' </summary>
        Public Function GetListanegra(ByVal TipoLista As Integer) As List(Of EntityObjects.CLS_ListanegraInfo)
            Dim sSQL As String
            Dim dt As DataTable
            Dim retVal As List(Of EntityObjects.CLS_ListanegraInfo) = New List(Of EntityObjects.CLS_ListanegraInfo)
            '* Encabezado de la lista negra
            Dim HeaderTableName As String

            Try
                Dim BusinessObject As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                HeaderTableName = BusinessObject.GetHeaderTableName(BookName)
                sSQL = String.Format("select * from {0} where num_doc > 0", HeaderTableName)
                If TipoLista > 0 Then
                    sSQL = sSQL & String.Format(" and {0}={1}", "Tipo", TipoLista)
                End If
                dt = SqlHelper.ExecuteDatatable(sSQL, ConnectionString)

                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    retVal = GetEntityObjects(dt)
                End If
                Return retVal
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region
#Region "Private Methods"
        ''' <summary>
        ''' Maps NUM_DOC to Id and also copies Nombre, RFC and Tipo. Each null column falls back to
        ''' 0 or "", so an item is always produced for each row.
        ''' </summary>
        Private Function GetEntityObjects(dt As DataTable) As List(Of EntityObjects.CLS_ListanegraInfo)
            Dim retVal As List(Of EntityObjects.CLS_ListanegraInfo) = New List(Of EntityObjects.CLS_ListanegraInfo)
            Try
                For Each Row As DataRow In dt.Rows
                    Dim Item As New EntityObjects.CLS_ListanegraInfo
                    With Item
                        .Id = IIf(Not IsDBNull(Row("NUM_DOC")), Row("NUM_DOC"), 0)
                        .Nombre = IIf(Not IsDBNull(Row("Nombre")), Row("Nombre"), "")
                        .RFC = IIf(Not IsDBNull(Row("RFC")), Row("RFC"), "")
                        .Tipo = IIf(Not IsDBNull(Row("Tipo")), Row("Tipo"), 0)
                    End With
                    retVal.Add(Item)
                Next
                Return retVal
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region
        ''' <summary>
        ''' Bulk Insert al libro de Listanegra
        ''' </summary>
        ''' <param name="dt">Datatable a insertar.</param>
        Public Sub BulkIns(ByVal dt As DataTable)
            '* Encabezado de la lista negra
            Dim HeaderTableName As String
            Dim BusinessObject As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            HeaderTableName = BusinessObject.GetHeaderTableName(BookName)
            ' The table name and the rows both go through ConnectionString. With no column
            ' mappings set, columns map by position.
            Using bulk As New SqlBulkCopy(ConnectionString)
                bulk.DestinationTableName = HeaderTableName

                ' Rows are written by position into the resolved header table, so dt's column
                ' order must match the table's.
                bulk.WriteToServer(dt)
                bulk.Close()
            End Using
        End Sub
        ''' <summary>
        ''' Renumbers the list and moves the book's next folio past it. The book's block Id is used
        ''' as CVE_BLOQ in dbCONF_BLOQ.
        ''' </summary>
        Public Sub UpdateBulk()
            '* Encabezado de la lista negra
            Dim HeaderTableName As String
            Dim BusinessObject As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            HeaderTableName = BusinessObject.GetHeaderTableName(BookName)
            Dim CVE_BLOQ As String
            CVE_BLOQ = CStr(New CLS_Book().GetBook(BookName).Id)
            Dim conn As New SqlConnection
            conn.ConnectionString = ConnectionString
            conn.Open()
            ' Both statements run in one batch, and the copy of CVE_ENC into NUM_DOC comes first,
            ' so MAX(num_doc) reads the new numbers. If CVE_ENC tops out at 120, FOL_ACT becomes
            ' 121.
            Dim strSql As String = "UPDATE " & HeaderTableName & " SET NUM_DOC = CVE_ENC " _
                              & "UPDATE dbCONF_BLOQ SET FOL_ACT = (select MAX(num_doc)+1 from " & HeaderTableName & ") WHERE CVE_BLOQ = " & CVE_BLOQ
            Dim command As New SqlCommand(strSql, conn)
            Try
                ' The connection opened above is closed in Finally even when the batch fails.
                command.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub
        ''' <summary>
        ''' Empties the whole header table. With no rows left, ExistsRFC returns 0 and GetListanegra
        ''' returns an empty list.
        ''' </summary>
        Public Sub TruncateLista()
            '* Encabezado de la lista negra
            Dim HeaderTableName As String
            Dim BusinessObject As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            HeaderTableName = BusinessObject.GetHeaderTableName(BookName)
            Dim conn As New SqlConnection
            conn.ConnectionString = ConnectionString
            conn.Open()
            Dim command As New SqlCommand("Truncate table " + HeaderTableName, conn)
            Try
                command.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub
    End Class
End Namespace
