' Adds keys, descriptions and grouping values from a DataTable to the SATTipoOtroPago table and
' lists the stored keys. VerifyData sends one script of guarded inserts, num_doc stamping and a
' dbconf_bloq folio update. GetCatalogo returns keys with positive num_doc. Unlike its sibling
' loaders, its existence test ignores rows whose num_doc is not positive.
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
    Public Class CLS_SATTipoOtroPagoDAL
        Dim m_BookName As String = "SATTipoOtroPago"
        Public Property ConnectionString As String
        Public Sub New()
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        Private Shared Function SqlText(Value As Object) As String
            Return Convert.ToString(Value).Replace("'", "''")
        End Function

        Public Function VerifyData(TablaTipoOtroPago As DataTable) As Boolean
            Dim SQL As New StringBuilder
            If TablaTipoOtroPago IsNot Nothing AndAlso TablaTipoOtroPago.Rows.Count > 0 Then
                With TablaTipoOtroPago
                    For Each DRFila As DataRow In TablaTipoOtroPago.Rows
                        ' Only a row with a positive num_doc counts as existing, so a key stored
                        ' with a null or non-positive num_doc is inserted again. Column 2 fills
                        ' AgrupadorSAT.
                        SQL.AppendLine($"if not exists(select num_doc from {m_BookName} where Clave = '{SqlText(DRFila(0))}' and num_doc > 0) ")
                        SQL.AppendLine($"insert into {m_BookName}(Usuario, Clave, Descripcion, AgrupadorSAT)")
                        SQL.AppendLine($"values('{SqlText(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales)}', '{SqlText(DRFila(0))}', '{SqlText(DRFila(1))}','{SqlText(DRFila(2))}')")
                    Next
                End With

                SQL.AppendLine($"update {m_BookName} set num_doc = cve_enc where num_doc is null")
                SQL.AppendLine("declare @NextFolio int")
                SQL.AppendLine($"select @NextFolio = Max(num_doc) from {m_BookName} ")
                SQL.AppendLine($"update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{m_BookName}'")
            End If
            ' Called with an empty script when the input is null or empty. It returns True unless
            ' SqlHelper throws.
            SqlHelper.ExecuteNonQuery(SQL.ToString, ConnectionString)
            Return True
        End Function
        Public Function GetCatalogo() As DataTable
            Return SqlHelper.ExecuteDatatable($"select {"Clave"} from {m_BookName} where num_doc > 0", ConnectionString)
        End Function
    End Class
End Namespace
