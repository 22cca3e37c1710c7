' Rebuilds the SATTipoDeduccion table from a DataTable of key, description and grouping, and lists
' its keys. VerifyData first widens Descripcion. It then truncates and refills the table inside a
' transaction, stamps num_doc and advances the folio in dbconf_bloq. GetCatalogo returns the keys
' whose num_doc is positive.
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
    Public Class CLS_SATTipoDeduccionDAL
        Dim m_BookName As String = "SATTipoDeduccion"
        Public Property ConnectionString As String
        Public Sub New()
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        Private Shared Function SqlText(Value As Object) As String
            Return Convert.ToString(Value).Replace("'", "''")
        End Function

        Public Function VerifyData(TablaTipoDeduccion As DataTable) As Boolean
            Dim SQL As New StringBuilder
            If TablaTipoDeduccion IsNot Nothing AndAlso TablaTipoDeduccion.Rows.Count > 0 Then
                ' Widens Descripcion in its own call; the truncate and inserts run together in one
                ' transaction, so a failed row leaves the previous data in place.
                SQL.AppendLine($"alter table {m_BookName} alter column Descripcion nvarchar(500)")
                SqlHelper.ExecuteNonQuery(SQL.ToString, ConnectionString)

                ' A fresh builder stops the alter statement from being sent a second time as part
                ' of the transactional script.
                SQL = New StringBuilder
                SQL.AppendLine("set xact_abort on")
                SQL.AppendLine("begin transaction")
                SQL.AppendLine($"truncate table {m_BookName}")
                With TablaTipoDeduccion
                    For Each DRFila As DataRow In TablaTipoDeduccion.Rows
                        ' After the truncate, this check only finds keys inserted earlier in this
                        ' same script, so a duplicate key in the input keeps its first row.
                        SQL.AppendLine($"if not exists(select num_doc from {m_BookName} where Clave = '{SqlText(DRFila(0))}') ")
                        SQL.AppendLine($"insert into {m_BookName}(Usuario, Clave, Descripcion, AgrupadorSAT)")
                        SQL.AppendLine($"values('{SqlText(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales)}', '{SqlText(DRFila(0))}', '{SqlText(DRFila(1))}', '{SqlText(DRFila(2))}')")
                    Next
                End With
                SQL.AppendLine($"update {m_BookName} set num_doc = cve_enc where num_doc is null")
                SQL.AppendLine("declare @NextFolio int")
                ' Names the table literally instead of through m_BookName, so changing one means
                ' changing the other.
                SQL.AppendLine("select @NextFolio = Max(num_doc) from SATTipoDeduccion ")
                SQL.AppendLine($"update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{m_BookName}'")
                SQL.AppendLine("commit transaction")
            End If
            ' For a null or empty input the builder is empty and this call still runs. The method
            ' returns True unless SqlHelper throws.
            SqlHelper.ExecuteNonQuery(SQL.ToString, ConnectionString)
            Return True
        End Function
        Public Function GetCatalogo() As DataTable
            Return SqlHelper.ExecuteDatatable($"select {"Clave"} from {m_BookName} where num_doc > 0", ConnectionString)
        End Function
    End Class
End Namespace
