' Stores customs-entry records from a DataTable in CFDINumPedimentoAduana and lists their keys.
' VerifyData builds a single SQL batch that inserts each Clave not already present. In the same
' batch it gives new rows a num_doc and sets dbconf_bloq.fol_act one above the highest num_doc.
' GetCatalogo returns only rows with num_doc above zero, so it relies on the numbering step.
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Public Class CLS_CFDINumPedimentoAduanaDAL
        ''' <summary>
        ''' Used as the table name and as the des_bloq value that selects the folio row.
        ''' </summary>
        Private m_BookName As String = "CFDINumPedimentoAduana"

        Private _ConnectionString As String
        Public Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(ByVal Value As String)
                _ConnectionString = Value
            End Set
        End Property

        Sub New()
            ' Leaves ConnectionString unset unless CONFIG exists and carries a non-empty system
            ' string.
            If Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Prepares text for a quoted SQL literal: each ' becomes '', and Nothing or DBNull becomes
        ''' empty.
        ''' </summary>
        Private Shared Function SqlText(ByVal Value As Object) As String
            If Value Is Nothing Then Return ""
            Return Value.ToString().Replace("'", "''")
        End Function

        Public Function VerifyData(ByVal TablaNumPedimentoAduana As DataTable) As Boolean
            Dim sb_Sql As New StringBuilder

            ' The whole batch is built only for a non-empty table. Otherwise sb_Sql stays empty.
            If Not TablaNumPedimentoAduana Is Nothing AndAlso TablaNumPedimentoAduana.Rows.Count > 0 Then
                For Each _Row As DataRow In TablaNumPedimentoAduana.Rows
                    ' Clave comes from column 0. If the same Clave appears twice in the input, the
                    ' later test finds the earlier insert and skips the row.
                    sb_Sql.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", SqlText(_Row(0)), m_BookName))
                    sb_Sql.AppendLine(String.Format("insert into {0}(Usuario, Clave, Patente, Ejercicio, Cantidad)", m_BookName))
                    ' Columns 1 to 3 map by position to Patente, Ejercicio and Cantidad, and all
                    ' are written as quoted text.
                    sb_Sql.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}', '{4}')", SqlText([GLOBAL].gUsuario.Iniciales), SqlText(_Row(0)), SqlText(_Row(1)), SqlText(_Row(2)), SqlText(_Row(3))))
                Next

                ' Fills num_doc for the just-inserted rows from cve_enc. Without this,
                ' GetCatalogo's num_doc > 0 filter would hide them.
                sb_Sql.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                sb_Sql.AppendLine("declare @NextFolio int")
                sb_Sql.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                ' For example, a maximum num_doc of 9 leaves fol_act at 10 for this catalog.
                sb_Sql.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If

            ' Runs even when the batch is empty.
            SqlHelper.ExecuteNonQuery(sb_Sql.ToString(), Me.ConnectionString)
            ' Any failure is seen only as an exception from SqlHelper, so True carries no other
            ' information.
            Return True
        End Function

        Function GetCatalogo() As DataTable
            Return SqlHelper.ExecuteDatatable(String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave"), Me.ConnectionString)
        End Function
    End Class
End Namespace
