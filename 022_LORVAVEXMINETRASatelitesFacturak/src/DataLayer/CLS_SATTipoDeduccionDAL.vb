' Replaces the contents of SATTipoDeduccion with the rows of a DataTable and reads back the stored
' keys. VerifyData first widens Descripcion in its own call. It then sends one transaction that
' truncates the table, inserts each row, fills num_doc and updates the table's folio in
' dbconf_bloq. GetCatalogo lists the Clave of numbered rows.
Option Strict Off
Imports System.Text

Namespace DataLayer
Public Class CLS_SATTipoDeduccionDAL

    Private m_BookName As String = "SATTipoDeduccion"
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

    Function VerifyData(TablaTipoDeduccion As DataTable) As Boolean

        Dim SqlCommand As New Text.StringBuilder()

        If Not TablaTipoDeduccion Is Nothing Then
            If (TablaTipoDeduccion.Rows.Count > 0) Then
                ' Runs on every call that has rows, even when Descripcion already has this type.
                SqlCommand.AppendLine(String.Format("alter table {0} alter column Descripcion nvarchar(500)", m_BookName))
                ' The alter runs as its own batch; the truncate and inserts run together in one
                ' transaction, so a failed row leaves the previous data in place.
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(SqlCommand.ToString, Me.ConnectionString)
                ' A fresh builder keeps the alter from being sent a second time.
                SqlCommand = New Text.StringBuilder()
                ' With xact_abort on, a runtime error aborts the batch and rolls back the
                ' transaction, so the truncate is undone as well.
                SqlCommand.AppendLine("set xact_abort on")
                SqlCommand.AppendLine("begin transaction")
                SqlCommand.AppendLine(String.Format("truncate table {0}", m_BookName))

                For Each r As DataRow In TablaTipoDeduccion.Rows
                    ' After the truncate, the existence check only catches keys repeated inside
                    ' the input, e.g. two rows with Clave 001 insert just the first.
                    SqlCommand.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", SqlText(r(0)), m_BookName))
                    SqlCommand.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion, AgrupadorSAT)", m_BookName))
                    SqlCommand.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}')", SqlText(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales), SqlText(r(0)), SqlText(r(1)), SqlText(r(2))))
                Next
                SqlCommand.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                SqlCommand.AppendLine("declare @NextFolio int")
                ' The table name is literal here, unlike the surrounding lines that use
                ' m_BookName.
                SqlCommand.AppendLine("select @NextFolio = Max(num_doc) from SATTipoDeduccion ")
                SqlCommand.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
                SqlCommand.AppendLine("commit transaction")
            End If
        End If


        ' On a null or empty table SqlCommand is still the first, empty builder, so an empty batch
        ' is sent and nothing is altered or removed.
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
