' Fills the CFDITipoComprobante voucher-type book from an incoming DataTable and returns its
' stored keys. VerifyData adds each unseen Clave, sets num_doc from cve_enc and moves the
' dbconf_bloq folio one past the highest num_doc. GetCatalogo lists the Clave values whose num_doc
' is above zero.
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Text

Namespace DataLayer
Public Class CLS_CFDITipoComprobanteDAL

    Dim m_BookName As String = "CFDITipoComprobante"
    Property ConnectionString As String
    Sub New()
        ' ConnectionString stays Nothing when the configuration provides no system connection
        ' string.
        If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            Me.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

    Public Function VerifyData(ByVal TablaTipoComprobante As DataTable) As Boolean
        Dim sql As New StringBuilder

        'Insertar Tipo Comprobante
        If TablaTipoComprobante IsNot Nothing AndAlso TablaTipoComprobante.Rows.Count > 0 Then
            For Each rowTipoComprobante As DataRow In TablaTipoComprobante.Rows
                ' Column 0 is Clave and column 1 is Descripcion. The IF guards only the next
                ' statement, so the insert must stay right after it.
                sql.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", rowTipoComprobante(0).ToString.Replace("'", "''"), m_BookName))
                sql.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion)", m_BookName))
                sql.AppendLine(String.Format("values('{0}', '{1}', '{2}')", LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales, rowTipoComprobante(0).ToString.Replace("'", "''"), rowTipoComprobante(1).ToString.Replace("'", "''")))

            Next

            ' With a highest num_doc of 4, fol_act becomes 5.
            sql.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
            sql.AppendLine("declare @NextFolio int")
            sql.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
            sql.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))

            ' Here the batch is sent only when rows were given, so a null or empty table runs no
            ' SQL and still returns True.
            SqlHelper.ExecuteNonQuery(sql.ToString, Me.ConnectionString)
        End If
        Return True
    End Function


    Public Function GetCatalogo() As DataTable
        Dim sSQL As String = String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave")
        Return SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
    End Function

End Class
End Namespace
