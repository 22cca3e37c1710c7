' Loads Clave, Descripcion and RazonSocial rows from a DataTable into the SATBancos table and
' reads back the stored keys. VerifyData collects all statements into one batch and executes it
' once, and GetCatalogo selects the keys of rows that have a positive num_doc.
Option Strict Off
Imports System.Text

Namespace DataLayer
Public Class CLS_SATBancosDAL

    Private m_BookName As String = "SATBancos"
    Public Property ConnectionString As String
    Sub New()

        If (Not (LORVAVEX.PROCNASA.GLOBAL.CONFIG Is Nothing)) Then
            If (Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)) Then
                Me.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End If

    End Sub

    Private Shared Function SqlText(value As Object) As String
        If value Is Nothing Then Return String.Empty
        Return value.ToString().Replace("'", "''")
    End Function

    Function VerifyData(TablaBancos As DataTable) As Boolean

        Dim SqlCommand As New Text.StringBuilder()

        If Not TablaBancos Is Nothing Then
            If (TablaBancos.Rows.Count > 0) Then
                For Each r As DataRow In TablaBancos.Rows
                    ' The table name is written literally here and in the lines below, so
                    ' m_BookName only affects GetCatalogo; renaming the table means changing both.
                    SqlCommand.AppendLine(String.Format("if not exists(select num_doc from SATBancos where Clave = '{0}') ", SqlText(r(0))))
                    SqlCommand.AppendLine("insert into SATBancos(Usuario, Clave, Descripcion, RazonSocial)")
                    SqlCommand.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}')", SqlText(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales), SqlText(r(0)), SqlText(r(1)), SqlText(r(2))))
                Next
                ' Rows whose num_doc is null take their cve_enc, and the SATBancos entry in
                ' dbconf_bloq gets the largest num_doc plus one, e.g. 12 gives 13.
                SqlCommand.AppendLine("update SATBancos set num_doc = cve_enc where num_doc is null")
                SqlCommand.AppendLine("declare @NextFolio int")
                SqlCommand.AppendLine("select @NextFolio = Max(num_doc) from SATBancos ")
                SqlCommand.AppendLine("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = 'SATBancos'")
            End If

        End If
        ' Runs even when nothing was appended; the method reports True whenever the call returns.
        LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(SqlCommand.ToString, Me.ConnectionString)
        Return True
    End Function
    Public Function GetCatalogo() As DataTable
        Dim Sql As String
        Sql = String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave")
        Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)

    End Function


End Class
End Namespace
