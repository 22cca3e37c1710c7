' Replaces the contents of the SATTipoPercepcion table with rows of key, description and grouping
' from a DataTable, and lists the stored keys. VerifyData runs truncate, inserts, num_doc stamping
' and the dbconf_bloq folio update as one transactional script. GetCatalogo returns the keys whose
' num_doc is positive.
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
    Public Class CLS_SATTipoPercepcionDAL
        Dim m_BookName As String = "SATTipoPercepcion"
        Public Property ConnectionString As String
        Public Sub New()
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        Private Shared Function SqlText(Value As Object) As String
            Return Convert.ToString(Value).Replace("'", "''")
        End Function

        Public Function VerifyData(TablaTipoPercepcion As DataTable) As Boolean
            Dim SQL As New StringBuilder
            If TablaTipoPercepcion IsNot Nothing AndAlso TablaTipoPercepcion.Rows.Count > 0 Then
                ' Runs in the same transaction as the inserts, so a failure restores the previous
                ' rows.
                SQL.AppendLine("set xact_abort on")
                SQL.AppendLine("begin transaction")
                ' Clears the table before the inserts, so afterwards it holds one row per distinct
                ' input key, and each row keeps the first occurrence of its key.
                SQL.AppendLine($"truncate table {m_BookName}")


                With TablaTipoPercepcion
                    For Each DRFila As DataRow In TablaTipoPercepcion.Rows
                        SQL.AppendLine($"if not exists(select num_doc from {m_BookName} where Clave = '{SqlText(DRFila(0))}') ")
                        SQL.AppendLine($"insert into {m_BookName}(Usuario, Clave, Descripcion, AgrupadorSAT)")
                        SQL.AppendLine($"values('{SqlText(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales)}', '{SqlText(DRFila(0))}', '{SqlText(DRFila(1))}', '{SqlText(DRFila(2))}')")
                    Next
                End With

                SQL.AppendLine($"update {m_BookName} set num_doc = cve_enc where num_doc is null")
                SQL.AppendLine("declare @NextFolio int")
                SQL.AppendLine($"select @NextFolio = Max(num_doc) from {m_BookName} ")
                SQL.AppendLine($"update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{m_BookName}'")
                ' The folio update sits inside the transaction, so it is undone together with the
                ' rows if the load fails.
                SQL.AppendLine("commit transaction")
            End If
            ' A null or empty input still reaches this call with an empty script, and the result
            ' is True unless an exception is thrown.
            SqlHelper.ExecuteNonQuery(SQL.ToString, ConnectionString)
            Return True
        End Function
        Public Function GetCatalogo() As DataTable
            Return SqlHelper.ExecuteDatatable($"select {"Clave"} from {m_BookName} where num_doc > 0", ConnectionString)
        End Function
    End Class
End Namespace
