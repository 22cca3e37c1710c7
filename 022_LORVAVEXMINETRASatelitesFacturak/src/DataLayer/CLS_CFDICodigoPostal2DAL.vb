' Copies catalog rows from a DataTable into the CFDICodigoPostal2 table and reads its postal codes
' back. VerifyData sends one T-SQL batch that inserts each code not yet present, fills empty
' num_doc values and advances this table's folio in dbconf_bloq, while GetCatalogo lists the
' numbered rows. m_BookName serves both as the table name and as the dbconf_bloq key.
Option Strict Off
Imports System.Text

Namespace DataLayer
Public Class CLS_CFDICodigoPostal2DAL

    Private m_BookName As String = "CFDICodigoPostal2"
    Public Property ConnectionString As String
    Sub New()

        If (Not (LORVAVEX.PROCNASA.GLOBAL.CONFIG Is Nothing)) Then
            If (Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)) Then
                Me.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End If

    End Sub

    ''' <summary>
    ''' Doubles single quotes so the value stays inside its literal, e.g. O'Neil becomes O''Neil;
    ''' Nothing gives an empty string.
    ''' </summary>
    Private Shared Function SqlText(value As Object) As String
        If value Is Nothing Then Return String.Empty
        Return value.ToString().Replace("'", "''")
    End Function

    Function VerifyData(TablaCodigoPostal2 As DataTable) As Boolean

        Dim SqlCommand As New Text.StringBuilder()

        If Not TablaCodigoPostal2 Is Nothing Then
            If (TablaCodigoPostal2.Rows.Count > 0) Then
                For Each r As DataRow In TablaCodigoPostal2.Rows
                    ' Column 0 is the postal code, and columns 1 to 3 fill Estado, Municipio and
                    ' Localidad in that order; the IF guards only the insert that follows it.
                    SqlCommand.AppendLine(String.Format("if not exists(select num_doc from {1} where CodigoPostal = '{0}') ", SqlText(r(0)), m_BookName))
                    SqlCommand.AppendLine(String.Format("insert into {0}(Usuario, CodigoPostal, Estado, Municipio, Localidad)", m_BookName))
                    SqlCommand.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}', '{4}')", SqlText(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales), SqlText(r(0)), SqlText(r(1)), SqlText(r(2)), SqlText(r(3))))
                Next
                ' Rows with a null num_doc take their cve_enc; the highest num_doc plus one
                ' becomes the folio, e.g. 57 gives 58.
                SqlCommand.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                SqlCommand.AppendLine("declare @NextFolio int")
                SqlCommand.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                SqlCommand.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If

        End If
        LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(SqlCommand.ToString, Me.ConnectionString)
        Return True
    End Function
    Public Function GetCatalogo() As DataTable
        Dim Sql As String
        Sql = String.Format("select {1} from {0} where num_doc > 0", m_BookName, "CodigoPostal")
        Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)

    End Function


End Class
End Namespace
