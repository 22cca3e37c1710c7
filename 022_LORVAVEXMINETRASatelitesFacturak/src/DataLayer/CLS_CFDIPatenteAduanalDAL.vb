' Loads Clave values with InicioVigencia and FinVigencia from a DataTable into CFDIPatenteAduanal
' and reads the stored keys. VerifyData builds a single batch: a conditional insert for each row
' keyed on Clave, then filling of empty num_doc values and an update of the table's folio in
' dbconf_bloq. GetCatalogo returns the Clave of numbered rows.
Option Strict Off
Imports System.Text

Namespace DataLayer
Public Class CLS_CFDIPatenteAduanalDAL

    Private m_BookName As String = "CFDIPatenteAduanal"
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

    Function VerifyData(TablaPatenteAduanal As DataTable) As Boolean

        Dim SqlCommand As New Text.StringBuilder()

        If Not TablaPatenteAduanal Is Nothing Then
            If (TablaPatenteAduanal.Rows.Count > 0) Then
                For Each r As DataRow In TablaPatenteAduanal.Rows
                    SqlCommand.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", SqlText(r(0)), m_BookName))
                    SqlCommand.AppendLine(String.Format("insert into {0}(Usuario, Clave, InicioVigencia, FinVigencia)", m_BookName))
                    ' Columns 1 and 2 are sent as text from ToString, so DateTime values take the
                    ' current culture's format and the database must parse that text.
                    SqlCommand.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}')", SqlText(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales), SqlText(r(0)), SqlText(r(1).ToString), SqlText(r(2))))
                Next
                SqlCommand.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                SqlCommand.AppendLine("declare @NextFolio int")
                SqlCommand.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                ' If no row has a num_doc, Max returns null and fol_act is set to null.
                SqlCommand.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If

        End If
        ' True comes back whenever this call returns; a null or empty table still sends an empty
        ' batch.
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
