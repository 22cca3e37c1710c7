' Syncs a key/description DataTable into the SATRiesgoPuesto table and lists its keys. VerifyData
' sends a single script that inserts keys not yet stored, stamps num_doc on the new rows and
' advances the table's folio in dbconf_bloq. GetCatalogo returns only the keys whose num_doc is
' positive.
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
    Public Class CLS_SATRiesgoPuestoDAL
        Public Property ConnectionString As String
        Dim m_BookName As String = "SATRiesgoPuesto"
        Public Sub New()
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Doubles single quotes so a value such as O'Neil becomes O''Neil inside a quoted T-SQL
        ''' literal. Nothing and DBNull become an empty string.
        ''' </summary>
        Private Shared Function SqlText(Value As Object) As String
            Return Convert.ToString(Value).Replace("'", "''")
        End Function

        Public Function VerifyData(TablaRiesgoPuesto As DataTable) As Boolean
            Dim SQL As New StringBuilder
            If TablaRiesgoPuesto IsNot Nothing AndAlso TablaRiesgoPuesto.Rows.Count > 0 Then
                With TablaRiesgoPuesto
                    For Each DRFila As DataRow In TablaRiesgoPuesto.Rows
                        ' Column 0 is the key and column 1 the description. All rows share one
                        ' batch, so a key repeated in the input is inserted only once.
                        SQL.AppendLine($"if not exists(select num_doc from {m_BookName} where Clave = '{SqlText(DRFila(0))}') ")
                        SQL.AppendLine($"insert into {m_BookName}(Usuario, Clave, Descripcion)")
                        SQL.AppendLine($"values('{SqlText(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales)}', '{SqlText(DRFila(0))}', '{SqlText(DRFila(1))}')")

                    Next
                End With

                SQL.AppendLine($"update {m_BookName} set num_doc = cve_enc where num_doc is null")
                SQL.AppendLine("declare @NextFolio int")
                SQL.AppendLine($"select @NextFolio = Max(num_doc) from {m_BookName} ")
                ' Sets the next folio one past the largest num_doc; for example, 12 gives 13.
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
