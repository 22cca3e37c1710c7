' Loads postal-code rows from a DataTable into CFDICodigoPostal and lists the stored codes.
' VerifyData sends a single batch: a guarded insert per row, then num_doc numbering for new rows,
' then an update of the folio counter in dbconf_bloq. GetCatalogo depends on that numbering,
' because it skips rows without a positive num_doc.
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Public Class CLS_CFDICodigoPostalDAL
        ''' <summary>
        ''' Names both the target table and the dbconf_bloq row whose fol_act is advanced.
        ''' </summary>
        Private m_BookName As String = "CFDICodigoPostal"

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
            ' When no configured string exists, ConnectionString must be set by hand before either
            ' query method runs.
            If Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Escapes apostrophes by doubling them. Both Nothing and DBNull cells end up as an empty
        ''' literal ''.
        ''' </summary>
        Private Shared Function SqlText(ByVal Value As Object) As String
            If Value Is Nothing Then Return ""
            Return Value.ToString().Replace("'", "''")
        End Function

        Public Function VerifyData(ByVal TablaCodigoPostal As DataTable) As Boolean
            Dim sb_Sql As New StringBuilder

            If Not TablaCodigoPostal Is Nothing AndAlso TablaCodigoPostal.Rows.Count > 0 Then
                For Each _Row As DataRow In TablaCodigoPostal.Rows
                    ' Column 0 is the key being checked. Duplicate keys in one input table insert
                    ' only the first copy, since each test runs after the inserts before it.
                    sb_Sql.AppendLine(String.Format("if not exists(select num_doc from {1} where CodigoPostal = '{0}') ", SqlText(_Row(0)), m_BookName))
                    sb_Sql.AppendLine(String.Format("insert into {0}(Usuario, CodigoPostal, Estado, Municipio, Localidad)", m_BookName))
                    ' Columns 1 to 3 fill Estado, Municipio and Localidad. Every value, the user
                    ' initials included, goes in as a quoted string.
                    sb_Sql.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}', '{4}')", SqlText([GLOBAL].gUsuario.Iniciales), SqlText(_Row(0)), SqlText(_Row(1)), SqlText(_Row(2)), SqlText(_Row(3))))
                Next

                ' Rows inserted above have a null num_doc. This gives them cve_enc, and
                ' GetCatalogo needs num_doc > 0 to list them.
                sb_Sql.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                sb_Sql.AppendLine("declare @NextFolio int")
                sb_Sql.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                ' The counter is set one past the current maximum, so a maximum of 120 stores 121.
                sb_Sql.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If

            ' With a null or empty input the batch is an empty string, yet it is still executed.
            SqlHelper.ExecuteNonQuery(sb_Sql.ToString(), Me.ConnectionString)
            ' The result is True whenever the call returns. Database errors reach the caller only
            ' as exceptions.
            Return True
        End Function

        Function GetCatalogo() As DataTable
            Return SqlHelper.ExecuteDatatable(String.Format("select {1} from {0} where num_doc > 0", m_BookName, "CodigoPostal"), Me.ConnectionString)
        End Function
    End Class
End Namespace
