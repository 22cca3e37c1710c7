Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.GLOBAL

Partial Public Class CLS_FalsosCancelados
    ''' <summary>
    ''' Fills dtComprobantes with the invoices of the month's book (CLS_ComprobanteDAO.BookName & yyyyMM): one row
    ''' (CVE_BLOQ, num_doc) per document of its header table. A month without an active book leaves it empty.
    ''' </summary>
    Private Sub GetComprobantesPorMes(year As Integer, month As Integer)
        dtComprobantes = New DataTable
        Dim book As String = String.Format("{0}{1}{2:00}", CLS_ComprobanteDAO.BookName, year, month)
        Using cn As New SqlConnection(CONFIG.SystemConnectionString)
            cn.Open()
            Dim cveBloq As Object
            Using cmd As New SqlCommand("select CVE_BLOQ from dbCONF_BLOQ where (des_bloq=@book)and(estatus='A')", cn)
                cmd.Parameters.AddWithValue("@book", book)
                cveBloq = cmd.ExecuteScalar()
            End Using
            If cveBloq Is Nothing OrElse IsDBNull(cveBloq) Then Return
            Using cmd As New SqlCommand(String.Format("select @cve as CVE_BLOQ, NUM_DOC as num_doc from DBENC{0} where NUM_DOC > 0 order by NUM_DOC", CInt(cveBloq)), cn)
                cmd.Parameters.AddWithValue("@cve", CInt(cveBloq))
                Using da As New SqlDataAdapter(cmd)
                    da.Fill(dtComprobantes)
                End Using
            End Using
        End Using
    End Sub
End Class
