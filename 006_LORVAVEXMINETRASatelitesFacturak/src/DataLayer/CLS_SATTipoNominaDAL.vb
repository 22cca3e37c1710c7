' Loads new keys and descriptions from a DataTable into the SATTipoNomina table and lists the
' stored keys. VerifyData builds one script: guarded inserts, num_doc stamping, then the folio
' update in dbconf_bloq. GetCatalogo returns keys with num_doc above zero.
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
    Public Class CLS_SATTipoNominaDAL
        Dim m_BookName As String = "SATTipoNomina"
        Public Property ConnectionString As String
        ''' <summary>
        ''' ConnectionString is filled only when the global configuration exists and holds a
        ''' non-empty system connection string. Otherwise it stays Nothing until a caller sets it.
        ''' </summary>
        Public Sub New()
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        Private Shared Function SqlText(Value As Object) As String
            Return Convert.ToString(Value).Replace("'", "''")
        End Function

        Public Function VerifyData(TablaTipoNomina As DataTable) As Boolean
            Dim SQL As New StringBuilder
            If TablaTipoNomina IsNot Nothing AndAlso TablaTipoNomina.Rows.Count > 0 Then
                With TablaTipoNomina
                    For Each DRFila As DataRow In TablaTipoNomina.Rows
                        SQL.AppendLine($"if not exists(select num_doc from {m_BookName} where Clave = '{SqlText(DRFila(0))}') ")
                        SQL.AppendLine($"insert into {m_BookName}(Usuario, Clave, Descripcion)")
                        ' Usuario records the initials of the global current user on every
                        ' inserted row.
                        SQL.AppendLine($"values('{SqlText(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales)}', '{SqlText(DRFila(0))}', '{SqlText(DRFila(1))}')")
                    Next
                End With
                ' Must follow the inserts so the new rows have a num_doc before the maximum is
                ' taken for the folio.
                SQL.AppendLine($"update {m_BookName} set num_doc = cve_enc where num_doc is null")
                SQL.AppendLine("declare @NextFolio int")
                SQL.AppendLine($"select @NextFolio = Max(num_doc) from {m_BookName} ")
                SQL.AppendLine($"update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{m_BookName}'")
            End If
            SqlHelper.ExecuteNonQuery(SQL.ToString, ConnectionString)
            Return True
        End Function
        Public Function GetCatalogo() As DataTable
            Return SqlHelper.ExecuteDatatable($"select {"Clave"} from {m_BookName} where num_doc > 0", ConnectionString)
        End Function
    End Class
End Namespace
