' Writes resource-origin catalog rows from a DataTable into SATOrigenRecurso and lists their keys.
' VerifyData emits a guarded insert for each row, then sets num_doc on new rows. The same batch
' then updates the dbconf_bloq folio counter, all in one execution. GetCatalogo reads only rows
' with a positive num_doc, so the numbering statement decides what it can return. The constructor
' takes the connection string from global configuration when one is present.
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Public Class CLS_SATOrigenRecursoDAL
        ''' <summary>
        ''' Table name, and the des_bloq value matched in dbconf_bloq.
        ''' </summary>
        Private m_BookName As String = "SATOrigenRecurso"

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
            ' When this fails, ConnectionString stays Nothing and must be assigned before use.
            If Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Doubles apostrophes for SQL literals. Nothing and DBNull give an empty string.
        ''' </summary>
        Private Shared Function SqlText(ByVal Value As Object) As String
            If Value Is Nothing Then Return ""
            Return Value.ToString().Replace("'", "''")
        End Function

        Public Function VerifyData(ByVal TablaOrigenRecurso As DataTable) As Boolean
            Dim sb_Sql As New StringBuilder

            ' A null or empty table generates no SQL at all.
            If Not TablaOrigenRecurso Is Nothing AndAlso TablaOrigenRecurso.Rows.Count > 0 Then

                For Each _Row As DataRow In TablaOrigenRecurso.Rows
                    ' Clave is column 0. Because each test runs after the inserts ahead of it, a
                    ' duplicated Clave in the input is stored once.
                    sb_Sql.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", SqlText(_Row(0)), m_BookName))
                    sb_Sql.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion)", m_BookName))
                    ' Column 1 becomes Descripcion. Initials come from gUsuario, which must not be
                    ' Nothing.
                    sb_Sql.AppendLine(String.Format("values('{0}', '{1}', '{2}')",
                                                    SqlText([GLOBAL].gUsuario.Iniciales),
                                                    SqlText(_Row(0)),
                                                    SqlText(_Row(1))))
                Next

                ' Assigns cve_enc as num_doc for the rows just inserted, making them visible to
                ' GetCatalogo.
                sb_Sql.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                sb_Sql.AppendLine("declare @NextFolio int")
                sb_Sql.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                ' Sets the folio one past the maximum num_doc, so a maximum of 5 leaves fol_act at
                ' 6.
                sb_Sql.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If

            ' The call happens even when the batch is empty.
            SqlHelper.ExecuteNonQuery(sb_Sql.ToString(), Me.ConnectionString)
            ' True is returned unconditionally after the call. Only an exception signals a
            ' problem.
            Return True
        End Function

        Function GetCatalogo() As DataTable
            Return SqlHelper.ExecuteDatatable(String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave"), Me.ConnectionString)
        End Function
    End Class
End Namespace
