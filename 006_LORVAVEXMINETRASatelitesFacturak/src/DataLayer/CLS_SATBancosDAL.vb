' Imports bank catalog rows from a DataTable into SATBancos and lists their keys. VerifyData
' builds one SQL batch from the rows: a conditional insert per Clave, then num_doc for new rows,
' then the folio counter in dbconf_bloq. GetCatalogo filters on num_doc > 0, so it depends on that
' numbering.
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Public Class CLS_SATBancosDAL
        ''' <summary>
        ''' Only GetCatalogo reads this field. VerifyData spells SATBancos literally, so renaming
        ''' the table means changing both places.
        ''' </summary>
        Private m_BookName As String = "SATBancos"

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
            ' Both conditions are needed. Otherwise ConnectionString keeps Nothing until set.
            If Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Doubles apostrophes for a quoted literal. Nothing and DBNull both become an empty
        ''' string.
        ''' </summary>
        Private Shared Function SqlText(ByVal Value As Object) As String
            If Value Is Nothing Then Return ""
            Return Value.ToString().Replace("'", "''")
        End Function

        Public Function VerifyData(ByVal TablaBancos As DataTable) As Boolean
            Dim sb_Sql As New StringBuilder

            If Not TablaBancos Is Nothing AndAlso TablaBancos.Rows.Count > 0 Then
                For Each _Row As DataRow In TablaBancos.Rows
                    ' Column 0 is the Clave. A Clave repeated in the input is inserted once,
                    ' because each test sees the inserts already run before it.
                    sb_Sql.AppendLine(String.Format("if not exists(select num_doc from SATBancos where Clave = '{0}') ", SqlText(_Row(0))))
                    sb_Sql.AppendLine("insert into SATBancos(Usuario, Clave, Descripcion, RazonSocial)")
                    ' Columns 1 and 2 fill Descripcion and RazonSocial. Usuario takes the current
                    ' user's initials, so gUsuario must be set.
                    sb_Sql.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}')", SqlText([GLOBAL].gUsuario.Iniciales), SqlText(_Row(0)), SqlText(_Row(1)), SqlText(_Row(2))))
                Next

                ' New rows start without num_doc. Copying cve_enc makes them pass GetCatalogo's
                ' filter.
                sb_Sql.AppendLine("update SATBancos set num_doc = cve_enc where num_doc is null")
                sb_Sql.AppendLine("declare @NextFolio int")
                sb_Sql.AppendLine("select @NextFolio = Max(num_doc) from SATBancos ")
                ' A highest num_doc of 44 sets fol_act to 45.
                sb_Sql.AppendLine("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = 'SATBancos'")
            End If

            ' An empty batch is still sent when the input had no rows.
            SqlHelper.ExecuteNonQuery(sb_Sql.ToString(), Me.ConnectionString)
            ' True only means the call returned. Failures surface as exceptions.
            Return True
        End Function

        Function GetCatalogo() As DataTable
            Return SqlHelper.ExecuteDatatable(String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave"), Me.ConnectionString)
        End Function
    End Class
End Namespace
