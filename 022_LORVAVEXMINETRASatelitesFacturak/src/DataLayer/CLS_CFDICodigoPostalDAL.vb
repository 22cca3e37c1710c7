' Synchronizes the CFDICodigoPostal table with postal codes supplied in a DataTable and returns
' the codes stored there. The connection string comes from the global configuration when present.
' VerifyData appends an insert for each missing code, then fills empty num_doc values and writes
' the next folio to dbconf_bloq in the same batch, and GetCatalogo selects the numbered codes.
Option Strict Off
Imports System.Text

Namespace DataLayer
Public Class CLS_CFDICodigoPostalDAL

    Private m_BookName As String = "CFDICodigoPostal"
    Public Property ConnectionString As String
    Sub New()

        ' If the configuration or its connection string is absent, ConnectionString stays Nothing
        ' until a caller sets it.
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

    Function VerifyData(TablaCodigoPostal As DataTable) As Boolean

        Dim SqlCommand As New Text.StringBuilder()

        If Not TablaCodigoPostal Is Nothing Then
            If (TablaCodigoPostal.Rows.Count > 0) Then
                For Each r As DataRow In TablaCodigoPostal.Rows
                    ' Existence is checked by postal code only, so a repeated code keeps its first
                    ' stored Estado, Municipio and Localidad.
                    SqlCommand.AppendLine(String.Format("if not exists(select num_doc from {1} where CodigoPostal = '{0}') ", SqlText(r(0)), m_BookName))
                    SqlCommand.AppendLine(String.Format("insert into {0}(Usuario, CodigoPostal, Estado, Municipio, Localidad)", m_BookName))
                    SqlCommand.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}', '{4}')", SqlText(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales), SqlText(r(0)), SqlText(r(1)), SqlText(r(2)), SqlText(r(3))))
                Next
                SqlCommand.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                SqlCommand.AppendLine("declare @NextFolio int")
                SqlCommand.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                SqlCommand.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If

        End If
        ' A null or empty table leaves the builder empty, and that empty text is still executed
        ' before True is returned.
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
