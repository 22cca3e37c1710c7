' Keeps the CFDITipoComprobante catalog: VerifyData merges incoming Clave and Descripcion rows
' into the book table and realigns its folios, and GetCatalogo returns the stored keys. Both use
' the ConnectionString that the constructor copies from the global configuration when it has one.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
Public Class CLS_CFDITipoComprobanteDAL
    Private m_BookName As String = "CFDITipoComprobante"

    Public Property ConnectionString As String
    Public Sub New()
        If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
            Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Column 0 is Clave and column 1 Descripcion, with single quotes doubled. Unlike the other
    ''' catalog classes here, nothing is sent to the server when the table is null or empty; True is
    ''' returned either way.
    ''' </summary>
    Public Function VerifyData(TablaTipoComprobante As DataTable) As Boolean
        Dim Query As New Text.StringBuilder
        'verificando tabla tipo
        If TablaTipoComprobante IsNot Nothing AndAlso TablaTipoComprobante.Rows.Count > 0 Then
            ' Prepare Query
            For Each DRU As DataRow In TablaTipoComprobante.Rows
                Query.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", DRU(0).ToString.Replace("'", "''"), m_BookName))
                Query.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion)", m_BookName))
                Query.AppendLine(String.Format("values('{0}', '{1}', '{2}')", Convert.ToString(CObj([GLOBAL].gUsuario.Iniciales)).Replace("'", "''"), DRU(0).ToString.Replace("'", "''"), DRU(1).ToString.Replace("'", "''")))
            Next
            ' Cerrar con el query de actualización de los folios
            Query.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
            ' Rows without num_doc take cve_enc, and fol_act for the book becomes the highest
            ' num_doc plus one.
            Query.AppendLine("declare @NextFolio int")
            Query.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
            Query.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            SqlHelper.ExecuteNonQuery(Query.ToString(), ConnectionString)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns only Clave, and only for rows with num_doc above zero.
    ''' </summary>
    Public Function GetCatalogo() As DataTable
        Return SqlHelper.ExecuteDatatable(String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave"), Me.ConnectionString)
    End Function

End Class
End Namespace
