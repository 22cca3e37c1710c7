' Saves customs-patent rows from a DataTable into CFDIPatenteAduanal and lists their keys.
' VerifyData puts an insert-if-missing for each row, a num_doc numbering update and a
' folio-counter update into one SQL batch, executed with a single call. GetCatalogo returns only
' keys with num_doc above zero, so rows become visible only after that batch has numbered them.
' ConnectionString comes from global configuration when the object is built.
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Public Class CLS_CFDIPatenteAduanalDAL
        ''' <summary>
        ''' Table name, also used as the des_bloq key in dbconf_bloq.
        ''' </summary>
        Private m_BookName As String = "CFDIPatenteAduanal"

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
            ' Without a configured string, ConnectionString stays Nothing until assigned.
            If Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Doubles single quotes, so A'B becomes A''B. Nothing and DBNull both produce an empty
        ''' string.
        ''' </summary>
        Private Shared Function SqlText(ByVal Value As Object) As String
            If Value Is Nothing Then Return ""
            Return Value.ToString().Replace("'", "''")
        End Function

        Public Function VerifyData(ByVal TablaPatenteAduanal As DataTable) As Boolean
            Dim sb_Sql As New StringBuilder

            ' Skips building SQL for a null or row-less table, which leaves an empty batch.
            If Not TablaPatenteAduanal Is Nothing AndAlso TablaPatenteAduanal.Rows.Count > 0 Then
                For Each _Row As DataRow In TablaPatenteAduanal.Rows
                    ' Each Clave is tested just before its own insert. A key repeated in the input
                    ' is therefore stored only once.
                    sb_Sql.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", SqlText(_Row(0)), m_BookName))
                    sb_Sql.AppendLine(String.Format("insert into {0}(Usuario, Clave, InicioVigencia, FinVigencia)", m_BookName))
                    ' Column 1 goes to InicioVigencia and column 2 to FinVigencia as their
                    ' ToString text. For a DateTime cell that text follows the current culture's
                    ' date format.
                    sb_Sql.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}')", SqlText([GLOBAL].gUsuario.Iniciales), SqlText(_Row(0)), SqlText(_Row(1).ToString()), SqlText(_Row(2))))
                Next

                ' Gives freshly inserted rows their num_doc from cve_enc, which GetCatalogo's
                ' num_doc > 0 filter requires.
                sb_Sql.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                sb_Sql.AppendLine("declare @NextFolio int")
                sb_Sql.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                ' The folio becomes the new maximum num_doc plus one, so 30 gives 31.
                sb_Sql.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If

            ' Executes the batch whether or not any statements were added.
            SqlHelper.ExecuteNonQuery(sb_Sql.ToString(), Me.ConnectionString)
            ' Returns True once the call completes. Errors arrive only as exceptions.
            Return True
        End Function

        Function GetCatalogo() As DataTable
            Return SqlHelper.ExecuteDatatable(String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave"), Me.ConnectionString)
        End Function
    End Class
End Namespace
