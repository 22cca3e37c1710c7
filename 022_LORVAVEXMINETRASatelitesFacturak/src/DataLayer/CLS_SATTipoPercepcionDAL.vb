' Replaces the contents of the SATTipoPercepcion table with an input DataTable and lists the
' stored keys. VerifyData sends one batch that wraps the truncate, the inserts, the numbering of
' new rows and the dbconf_bloq folio update in a single transaction. GetCatalogo reads keys with
' num_doc above zero, and SqlText quotes embedded values.
Imports LORVAVEX.PROCNASA
Imports System.Text

Namespace DataLayer
Public Class CLS_SATTipoPercepcionDAL

    Private m_BookName As String = "SATTipoPercepcion"
    Public Property ConnectionString As String

    Public Sub New()
        If [GLOBAL].CONFIG IsNot Nothing AndAlso
                Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
            ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If

    End Sub

    Function VerifyData(ByVal TablaTipoPercepcion As DataTable) As Boolean

        Dim SQL = New StringBuilder

        If TablaTipoPercepcion IsNot Nothing Then
            If TablaTipoPercepcion.Rows.Count > 0 Then
                ' Runs in the same transaction as the inserts, so every stored row is replaced by
                ' this table, and a failure restores the previous rows.
                SQL.AppendLine("set xact_abort on")
                SQL.AppendLine("begin transaction")
                SQL.AppendLine($"truncate table {m_BookName}")
                For Each row As DataRow In TablaTipoPercepcion.Rows
                    ' After the truncate, this check only skips keys that are repeated within the
                    ' input table itself.
                    SQL.AppendLine($"if not exists(select num_doc from {m_BookName} where Clave = '{SqlText(row(0))}') ")
                    SQL.AppendLine($"insert into {m_BookName}(Usuario, Clave, Descripcion, AgrupadorSAT)")
                    ' Columns 0, 1 and 2 feed Clave, Descripcion and AgrupadorSAT.
                    SQL.AppendLine($"values('{SqlText([GLOBAL].gUsuario.Iniciales)}', '{SqlText(row(0))}', '{SqlText(row(1))}', '{SqlText(row(2))}')")
                Next

                SQL.AppendLine($"update {m_BookName} set num_doc = cve_enc where num_doc is null")
                SQL.AppendLine("declare @NextFolio int")
                SQL.AppendLine($"select @NextFolio = Max(num_doc) from {m_BookName} ")
                ' Example: if the largest num_doc is 30, fol_act becomes 31.
                SQL.AppendLine($"update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{m_BookName}'")
                SQL.AppendLine("commit transaction")

            End If

        End If

        DataAccess.SqlHelper.ExecuteNonQuery(SQL.ToString, ConnectionString)

        ' True is returned once the batch completes. An error surfaces as an exception instead.
        Return True

    End Function

    Function GetCatalogo() As DataTable
        Dim sql As String = $"select Clave from {m_BookName} where num_doc > 0"
        Return DataAccess.SqlHelper.ExecuteDatatable(sql, ConnectionString)
    End Function

    ''' <summary>
    ''' Doubling quotes keeps each value inside its literal, so a'b becomes a''b.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        If value Is Nothing Then Return ""
        Return value.ToString().Replace("'", "''")
    End Function

End Class
End Namespace
