' Inserts payment-periodicity catalog rows from a DataTable into SATPeriodicidadPago and reads
' back their keys. VerifyData makes one SQL batch: an insert when a Clave is absent, num_doc for
' rows lacking it, and a folio update in dbconf_bloq. GetCatalogo's num_doc > 0 filter means only
' rows numbered by that batch are listed.
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Public Class CLS_SATPeriodicidadPagoDAL
        ''' <summary>
        ''' Shared by every statement as table name and folio key.
        ''' </summary>
        Private m_BookName As String = "SATPeriodicidadPago"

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
            ' If CONFIG is missing or its string empty, ConnectionString remains Nothing.
            If Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Escapes ' as ''. Nothing and DBNull cells become empty text.
        ''' </summary>
        Private Shared Function SqlText(ByVal Value As Object) As String
            If Value Is Nothing Then Return ""
            Return Value.ToString().Replace("'", "''")
        End Function

        Public Function VerifyData(ByVal TablaPeriodicidadPago As DataTable) As Boolean
            Dim sb_Sql As New StringBuilder

            ' Statements are generated only when the table exists and has rows.
            If Not TablaPeriodicidadPago Is Nothing AndAlso TablaPeriodicidadPago.Rows.Count > 0 Then
                For Each _Row As DataRow In TablaPeriodicidadPago.Rows
                    ' Column 0 is the Clave checked. Because the checks run in order, a duplicated
                    ' Clave in one input inserts only the first row.
                    sb_Sql.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", SqlText(_Row(0)), m_BookName))
                    sb_Sql.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion)", m_BookName))
                    ' Column 1 is Descripcion. Usuario reads gUsuario.Iniciales for every row, so
                    ' gUsuario must be assigned.
                    sb_Sql.AppendLine(String.Format("values('{0}', '{1}', '{2}')", SqlText([GLOBAL].gUsuario.Iniciales), SqlText(_Row(0)), SqlText(_Row(1))))
                Next

                ' New rows get num_doc from cve_enc here. Without this update, GetCatalogo would
                ' not list them.
                sb_Sql.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                sb_Sql.AppendLine("declare @NextFolio int")
                sb_Sql.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                ' With a maximum num_doc of 12, fol_act becomes 13.
                sb_Sql.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If

            ' An empty batch is executed too.
            SqlHelper.ExecuteNonQuery(sb_Sql.ToString(), Me.ConnectionString)
            ' Returns True once execution returns. Errors come back as exceptions.
            Return True
        End Function

        Function GetCatalogo() As DataTable
            Return SqlHelper.ExecuteDatatable(String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave"), Me.ConnectionString)
        End Function
    End Class
End Namespace
