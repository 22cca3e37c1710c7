' Copies Clave and Descripcion entries from a DataTable into SATPeriodicidadPago and returns the
' stored keys. VerifyData builds a T-SQL script with one guarded insert for each input row plus
' three closing steps for num_doc and the folio, and runs it in a single ExecuteNonQuery call.
' GetCatalogo filters on num_doc > 0.
Option Strict Off
Imports System.Text

Namespace DataLayer
Public Class CLS_SATPeriodicidadPagoDAL

    Private m_BookName As String = "SATPeriodicidadPago"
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

    Function VerifyData(TablaPeriodicidadPago As DataTable) As Boolean

        Dim SqlCommand As New Text.StringBuilder()

        If Not TablaPeriodicidadPago Is Nothing Then
            If (TablaPeriodicidadPago.Rows.Count > 0) Then
                ' Example: two input rows with Clave 01 and 02, where 01 already exists, add only
                ' 02.
                For Each r As DataRow In TablaPeriodicidadPago.Rows
                    SqlCommand.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", SqlText(r(0)), m_BookName))
                    SqlCommand.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion)", m_BookName))
                    SqlCommand.AppendLine(String.Format("values('{0}', '{1}', '{2}')", SqlText(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales), SqlText(r(0)), SqlText(r(1))))
                Next
                ' Only rows still lacking num_doc are touched, so existing numbers do not change.
                SqlCommand.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                SqlCommand.AppendLine("declare @NextFolio int")
                SqlCommand.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                ' des_bloq matches the table name, so each catalog keeps its own folio row in
                ' dbconf_bloq; if that row is missing, no folio is stored.
                SqlCommand.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If

        End If
        LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(SqlCommand.ToString, Me.ConnectionString)
        Return True
    End Function
    Public Function GetCatalogo() As DataTable
        Dim Sql As String
        ' Returns only Clave, one row per numbered record.
        Sql = String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave")
        Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)

    End Function


End Class
End Namespace
