' Keeps the CFDIImpuesto tax catalog in step with a five-column DataTable and lists its keys.
' VerifyData inserts each absent Clave with its Descripcion, Retencion, Traslado and LocalFederal
' values, then numbers the new rows and updates this book's folio in dbconf_bloq in the same
' batch. GetCatalogo returns the Clave of rows with num_doc above 0.
Imports System.Text
Imports LORVAVEX.PROCNASA

Namespace DataLayer
Public Class CLS_CFDIImpuestoDAL

    Private m_BookName As String = "CFDIImpuesto"
    Public Property ConnectionString As String

    Public Sub New()
        If Not PROCNASA.GLOBAL.CONFIG Is Nothing AndAlso
            Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Converts any value to text with quotes doubled, so nulls become empty text.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Columns are read by position: Clave, Descripcion, Retencion, Traslado, LocalFederal. Each is
    ''' sent as a quoted string. Existing keys are not updated, and the result is always True.
    ''' </summary>
    Public Function VerifyData(ByVal TablaImpuesto As DataTable) As Boolean

        Dim sqlBuilder As New StringBuilder()

        If Not TablaImpuesto Is Nothing AndAlso TablaImpuesto.Rows.Count > 0 Then
            For Each row As DataRow In TablaImpuesto.Rows
                sqlBuilder.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", SqlText(row(0)), m_BookName))
                sqlBuilder.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion, Retencion, Traslado, LocalFederal)", m_BookName))
                sqlBuilder.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}', '{4}', '{5}')", SqlText(PROCNASA.GLOBAL.gUsuario.Iniciales), SqlText(row(0)), SqlText(row(1)), SqlText(row(2)), SqlText(row(3)), SqlText(row(4))))
            Next
            ' The largest num_doc after this fill sets the folio, so 30 gives fol_act 31.
            sqlBuilder.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
            sqlBuilder.AppendLine("declare @NextFolio int")
            sqlBuilder.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
            sqlBuilder.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
        End If

        DataAccess.SqlHelper.ExecuteNonQuery(sqlBuilder.ToString, ConnectionString)
        Return True
    End Function

    Public Function GetCatalogo() As DataTable

        ' Lists only Clave.
        Dim sql As String = String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave")
        Return DataAccess.SqlHelper.ExecuteDatatable(sql, ConnectionString)

    End Function

End Class
End Namespace
