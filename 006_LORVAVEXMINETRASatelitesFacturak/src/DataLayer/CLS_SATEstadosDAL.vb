' Syncs state catalog rows from a DataTable into SATEstados and lists their keys. VerifyData
' collects every row's insert-if-absent plus the numbering and folio updates into one batch. It
' runs that batch with one ExecuteNonQuery call. GetCatalogo lists only rows with num_doc above
' zero, which new rows reach through the numbering update.
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Public Class CLS_SATEstadosDAL
        ''' <summary>
        ''' Supplies the table name and the des_bloq key of the folio counter.
        ''' </summary>
        Private m_BookName As String = "SATEstados"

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
            ' ConnectionString is left as Nothing when no configured string is available.
            If Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Produces literal-ready text by doubling every '. Nothing and DBNull map to an empty
        ''' string.
        ''' </summary>
        Private Shared Function SqlText(ByVal Value As Object) As String
            If Value Is Nothing Then Return ""
            Return Value.ToString().Replace("'", "''")
        End Function

        Public Function VerifyData(ByVal TablaEstados As DataTable) As Boolean
            Dim sb_Sql As New StringBuilder

            ' Only a table with at least one row generates statements.
            If Not TablaEstados Is Nothing AndAlso TablaEstados.Rows.Count > 0 Then
                For Each _Row As DataRow In TablaEstados.Rows
                    ' Keyed on column 0 as Clave. Repeats within the same input insert only once,
                    ' because each check runs after the previous inserts.
                    sb_Sql.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", SqlText(_Row(0)), m_BookName))
                    sb_Sql.AppendLine(String.Format("insert into {0}(Usuario, Clave, Pais, Estado)", m_BookName))
                    ' Columns 1 and 2 become Pais and Estado. Usuario comes from
                    ' gUsuario.Iniciales, which must be assigned.
                    sb_Sql.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}')", SqlText([GLOBAL].gUsuario.Iniciales), SqlText(_Row(0)), SqlText(_Row(1)), SqlText(_Row(2))))
                Next

                ' Numbers new rows from cve_enc. Without it, GetCatalogo's num_doc > 0 test would
                ' leave them out.
                sb_Sql.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                sb_Sql.AppendLine("declare @NextFolio int")
                sb_Sql.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                ' The counter ends one above the maximum num_doc, so 32 gives 33.
                sb_Sql.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If

            ' Sent even when empty.
            SqlHelper.ExecuteNonQuery(sb_Sql.ToString(), Me.ConnectionString)
            ' Returns True after the call. Errors show up only as thrown exceptions.
            Return True
        End Function

        Function GetCatalogo() As DataTable
            Return SqlHelper.ExecuteDatatable(String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave"), Me.ConnectionString)
        End Function
    End Class
End Namespace
