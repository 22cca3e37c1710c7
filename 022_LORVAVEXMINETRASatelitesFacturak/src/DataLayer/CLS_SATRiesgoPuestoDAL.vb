' Keeps the SATRiesgoPuesto table in step with a DataTable of keys and descriptions, and lists the
' stored keys. VerifyData sends one batch that inserts missing keys, numbers the new rows and
' moves the dbconf_bloq folio counter. GetCatalogo returns only numbered keys, and SqlText quotes
' every value embedded in the SQL.
Imports LORVAVEX.PROCNASA
Imports System.Text

Namespace DataLayer
Public Class CLS_SATRiesgoPuestoDAL

    Private m_BookName As String = "SATRiesgoPuesto"
    Public Property ConnectionString As String

    Public Sub New()
        If [GLOBAL].CONFIG IsNot Nothing AndAlso
                Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
            ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If

    End Sub

    Function VerifyData(ByVal TablaRiesgoPuesto As DataTable) As Boolean

        Dim SQL = New StringBuilder

        If TablaRiesgoPuesto IsNot Nothing Then
            If TablaRiesgoPuesto.Rows.Count > 0 Then
                For Each row As DataRow In TablaRiesgoPuesto.Rows
                    ' Column 0 is Clave and column 1 is Descripcion. A key that is already stored
                    ' is skipped, so running again with the same table adds nothing.
                    SQL.AppendLine($"if not exists(select num_doc from {m_BookName} where Clave = '{SqlText(row(0))}') ")
                    SQL.AppendLine($"insert into {m_BookName}(Usuario, Clave, Descripcion)")
                    SQL.AppendLine($"values('{SqlText([GLOBAL].gUsuario.Iniciales)}', '{SqlText(row(0))}', '{SqlText(row(1))}')")
                Next

                ' Inserted rows carry no num_doc. Copying cve_enc numbers them, so GetCatalogo's
                ' num_doc > 0 filter can see them.
                SQL.AppendLine($"update {m_BookName} set num_doc = cve_enc where num_doc is null")
                SQL.AppendLine("declare @NextFolio int")
                SQL.AppendLine($"select @NextFolio = Max(num_doc) from {m_BookName} ")
                ' Example: with a largest num_doc of 12, fol_act becomes 13.
                SQL.AppendLine($"update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{m_BookName}'")

            End If

        End If

        DataAccess.SqlHelper.ExecuteNonQuery(SQL.ToString, ConnectionString)

        Return True

    End Function

    Function GetCatalogo() As DataTable
        Dim sql As String = $"select Clave from {m_BookName} where num_doc > 0"
        Return DataAccess.SqlHelper.ExecuteDatatable(sql, ConnectionString)
    End Function

    Private Function SqlText(ByVal value As Object) As String
        If value Is Nothing Then Return ""
        Return value.ToString().Replace("'", "''")
    End Function

End Class
End Namespace
