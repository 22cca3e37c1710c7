' Loads tax-regime catalog rows from a DataTable into SATRegimenFiscal and lists their keys.
' VerifyData builds a single SQL batch of conditional inserts, followed by num_doc numbering and
' an update of the folio counter in dbconf_bloq. GetCatalogo returns only keys whose num_doc is
' positive, so it sees rows only after the batch has numbered them. ConnectionString comes from
' configuration at construction.
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Public Class CLS_SATRegimenFiscalDAL
        ''' <summary>
        ''' Table name and des_bloq key for the folio row.
        ''' </summary>
        Private m_BookName As String = "SATRegimenFiscal"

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
            ' Otherwise ConnectionString stays Nothing until a caller sets it.
            If Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Doubles single quotes for SQL literals. Nothing or DBNull yields an empty string.
        ''' </summary>
        Private Shared Function SqlText(ByVal Value As Object) As String
            If Value Is Nothing Then Return ""
            Return Value.ToString().Replace("'", "''")
        End Function

        Public Function VerifyData(ByVal TablaRegimenFiscal As DataTable) As Boolean
            Dim sb_Sql As New StringBuilder

            ' No statements are built for a null or empty table.
            If Not TablaRegimenFiscal Is Nothing AndAlso TablaRegimenFiscal.Rows.Count > 0 Then
                For Each _Row As DataRow In TablaRegimenFiscal.Rows
                    ' Column 0 is the Clave. A Clave repeated in the input inserts once, since the
                    ' later test sees the earlier row.
                    sb_Sql.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", SqlText(_Row(0)), m_BookName))
                    sb_Sql.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion, Fisica, Moral)", m_BookName))
                    ' Columns 1 to 3 fill Descripcion, Fisica and Moral in that order, each as
                    ' quoted text. gUsuario must be set.
                    sb_Sql.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}', '{4}')", SqlText([GLOBAL].gUsuario.Iniciales), SqlText(_Row(0)), SqlText(_Row(1)), SqlText(_Row(2)), SqlText(_Row(3))))
                Next

                ' Fills num_doc for new rows from cve_enc, which GetCatalogo needs in order to
                ' list them.
                sb_Sql.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                sb_Sql.AppendLine("declare @NextFolio int")
                sb_Sql.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                ' The folio is set to the highest num_doc plus one, so 603 gives 604.
                sb_Sql.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If

            ' Runs even with an empty batch.
            SqlHelper.ExecuteNonQuery(sb_Sql.ToString(), Me.ConnectionString)
            ' True only reports that the call returned. Failures surface as exceptions.
            Return True
        End Function

        Function GetCatalogo() As DataTable
            Return SqlHelper.ExecuteDatatable(String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave"), Me.ConnectionString)
        End Function
    End Class
End Namespace
