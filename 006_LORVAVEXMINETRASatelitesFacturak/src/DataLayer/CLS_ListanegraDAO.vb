' Reads and reloads a blacklist book whose physical table name is looked up on each call with
' CLS_MAESTRA.GetHeaderTableName("Listanegra"). ExistsRFC and GetListanegra read only rows with
' num_doc > 0, and GetListanegra turns them into entities through GetEntityObjects. TruncateLista,
' BulkIns and UpdateBulk can be called in that order to reload the table: empty it, bulk-copy a
' DataTable in, then copy CVE_ENC into NUM_DOC and move the book's folio counter forward. Reads
' use the inherited ConnectionString, while the three write methods use
' CONFIG.SystemConnectionString.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Namespace DataLayer
Public Class CLS_ListanegraDAO
  Inherits CLS_BaseDataObject

  Public Const BookName As String = "Listanegra"

  Public Sub New()

  End Sub

  ''' <summary>
  ''' Returns the Tipo of the first live row for the RFC, or 0 when there is none. A null RFC
  ''' becomes "" and single quotes are doubled before the value is placed in the SQL, so O'NEIL is
  ''' sent as O''NEIL. The Tipo value is converted implicitly to the Integer result.
  ''' </summary>
  Public Function ExistsRFC(ByVal RFC As String) As Integer
    Try
      Dim HeaderTable As String = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(BookName)
      Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where num_doc > 0 AND RFC = '{1}'", HeaderTable, If(RFC, "").Replace("'", "''")), ConnectionString)
      If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
        Return dt.Rows(0)("Tipo")
      Else
        Return 0
      End If
    Catch ex As Exception
      Throw ex
    End Try
  End Function

  Public Function GetListanegra(TipoLista As Integer) As List(Of CLS_ListanegraInfo)
    Dim List As New List(Of CLS_ListanegraInfo)
    Dim dt As DataTable
    Dim HeaderTable As String
    Dim Comando As String
    Try
      HeaderTable = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(BookName)
      Comando = String.Format("select * from {0} where num_doc > 0", HeaderTable)
      ' A TipoLista of 0 or less returns every type; a value of 2 appends " and Tipo=2".
      If TipoLista > 0 Then
        Comando = Comando + String.Format(" and {0}={1}", "Tipo", TipoLista)
      End If

      dt = SqlHelper.ExecuteDatatable(Comando, ConnectionString)
      ' An empty or missing result gives back an empty list, not Nothing.
      If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
        List = GetEntityObjects(dt)
      End If
      Return List
    Catch ex As Exception
      Throw ex
    End Try
  End Function

  Private Function GetEntityObjects(dt As DataTable) As List(Of CLS_ListanegraInfo)
    Dim List As New List(Of CLS_ListanegraInfo)
    Dim entity As CLS_ListanegraInfo
    Try
      For Each drItem As DataRow In dt.Rows
        entity = New CLS_ListanegraInfo
        entity.Id = CInt(IIf(Not IsDBNull(drItem("NUM_DOC")), drItem("NUM_DOC"), 0))
        entity.Nombre = CStr(IIf(Not IsDBNull(drItem("Nombre")), drItem("Nombre"), ""))
        entity.RFC = CStr(IIf(Not IsDBNull(drItem("RFC")), drItem("RFC"), ""))
        ' Tipo is stored as text, and a null Tipo becomes "0".
        entity.Tipo = CStr(IIf(Not IsDBNull(drItem("Tipo")), drItem("Tipo"), 0))

        List.Add(entity)
      Next
      Return List
    Catch ex As Exception
      Throw ex
    End Try
  End Function

  Public Sub BulkIns(dt As DataTable)
    Dim HeaderTable As String
    HeaderTable = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(BookName)

    ' No ColumnMappings are set, so columns are matched by ordinal and dt's column order must
    ' match the destination table.
    Using bulkCopy As System.Data.SqlClient.SqlBulkCopy = New System.Data.SqlClient.SqlBulkCopy(CONFIG.SystemConnectionString)
      bulkCopy.DestinationTableName = HeaderTable
      bulkCopy.WriteToServer(dt)
      bulkCopy.Close()
    End Using
  End Sub

  Public Sub UpdateBulk()
    Dim HeaderTable As String
    HeaderTable = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(BookName)
    Dim bookId As String
    Dim Cmd As String

    bookId = CStr((New CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetBook(BookName).Id)

    Dim sqlConn As New System.Data.SqlClient.SqlConnection

    sqlConn.ConnectionString = CONFIG.SystemConnectionString
    sqlConn.Open()

    ' Two statements run in one batch. Every row's NUM_DOC takes its CVE_ENC, and then the book's
    ' FOL_ACT becomes the highest num_doc + 1. For example, a highest value of 120 sets FOL_ACT to
    ' 121. bookId is joined in unquoted, as a number.
    Cmd = "UPDATE " & HeaderTable & " SET NUM_DOC = CVE_ENC" &
       " UPDATE dbCONF_BLOQ SET FOL_ACT = (select MAX(num_doc)+1 from " & HeaderTable & ") WHERE CVE_BLOQ = " & bookId

    Dim commandUpdate As New System.Data.SqlClient.SqlCommand(Cmd, sqlConn)
    Try
      commandUpdate.ExecuteNonQuery()
    Finally
      sqlConn.Close()
    End Try

  End Sub

  Public Sub TruncateLista()
    Dim HeaderTable As String
    HeaderTable = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(BookName)
    Dim sqlConn As New System.Data.SqlClient.SqlConnection

    sqlConn.ConnectionString = CONFIG.SystemConnectionString
    sqlConn.Open()

    ' Removes every row of the resolved header table before a reload.
    Dim commandTruncate As New System.Data.SqlClient.SqlCommand("Truncate table " & HeaderTable, sqlConn)
    Try
      commandTruncate.ExecuteNonQuery()
    Finally
      sqlConn.Close()
    End Try

  End Sub


End Class
End Namespace
