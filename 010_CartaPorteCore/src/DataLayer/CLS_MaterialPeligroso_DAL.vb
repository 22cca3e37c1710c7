' Looks up a goods key in the catalogue book c_ClaveProdServCP and turns its hazardous-material
' column into an eEstatusPeligroso value. The module function holds the query. The two waybill
' data-layer classes forward to it with their own connection string.
Imports System.Data.SqlClient
Imports CartaPorteCore.General.CLS_Enumeradores
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer
    ''' <summary>
    ''' Whether a good of the SAT catalogue c_ClaveProdServCP is hazardous: its MATERIAL_PELIGROSO column holds "0"
    ''' (no), "1" (yes) or "0,1" (the waybill must say); an unknown key is also left to the waybill.
    ''' </summary>
    Friend Module ModMaterialPeligroso
        Friend Function EstatusMaterialPeligroso(BienesTransp As String, ConnectionString As String) As eEstatusPeligroso
            ' The physical header table is resolved at run time, so its name is spliced into the
            ' SQL text; only the key itself goes in as a parameter.
            Dim table As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName("c_ClaveProdServCP")
            If String.IsNullOrWhiteSpace(table) Then Throw New Exception("No se ha cargado el nombre de la tabla encabezado del book <c_ClaveProdServCP>")
            Using cn As New SqlConnection(ConnectionString), cmd As New SqlCommand(String.Format("select top 1 {0} from {1} where NUM_DOC > 0 and {2} = @clave",
                    EntityObjects.Catalogos.CLS_ClaveProdServCP_Info.FieldName.MaterialPeligroso, table, EntityObjects.Catalogos.CLS_ClaveProdServCP_Info.FieldName.Clave), cn)
                ' A Nothing key is sent as an empty string, so the parameter value is never
                ' Nothing.
                cmd.Parameters.AddWithValue("@clave", If(BienesTransp, ""))
                cn.Open()
                ' Convert.ToString gives an empty string both when no row matches (Nothing) and
                ' when the column holds DBNull, and Trim drops padding, so a stored " 1" still
                ' gives SI.
                Select Case Convert.ToString(cmd.ExecuteScalar()).Trim()
                    Case "0" : Return eEstatusPeligroso.NO
                    Case "1" : Return eEstatusPeligroso.SI
                    ' This catches "0,1", an empty result and a key that is not found.
                    Case Else : Return eEstatusPeligroso.SIN_DEFINIR
                End Select
            End Using
        End Function
    End Module

    Partial Public Class CLS_ComprobanteCartaPorte_DAL
        Public Function GetEstatusMaterialPeligroso(BienesTransp As String) As eEstatusPeligroso
            Return EstatusMaterialPeligroso(BienesTransp, Me.ConnectionString)
        End Function
    End Class

    Partial Public Class CLS_OperacionCartaPorte_DAL
        Public Function GetEstatusMaterialPeligroso(BienesTransp As String) As eEstatusPeligroso
            Return EstatusMaterialPeligroso(BienesTransp, Me.ConnectionString)
        End Function
    End Class
End Namespace
