Imports LORVAVEX.PROCNASA.DataAccess

Namespace BusinessLayer
    ''' <summary>
    ''' The stored procedures of the operation's Carta Porte (CLS_CHK_BAL.VerifyStoreProcedure): each is created from its
    ''' resource script the first time and altered with the same script later, as the module's other procedures are.
    ''' </summary>
    Partial Public Class CLS_OperacionCartaPorte_BAL
        Public Sub CreateProcedure_GetOperacionCartaPorte()
            CreateOrAlterProcedure("usp_GetOperacionCartaPorte", My.Resources.usp_GetOperacionCartaPorte)
        End Sub

        Public Sub CreateProcedure_SetOperacionCartaPorteId()
            CreateOrAlterProcedure("usp_SetOperacionCartaPorteId", My.Resources.usp_SetOperacionCartaPorteId)
        End Sub

        Public Sub CreateProcedure_CartaPorteMercanciasAConceptos()
            CreateOrAlterProcedure("usp_CartaPorteMercanciasAConceptos", My.Resources.usp_CartaPorteMercanciasAConceptos)
        End Sub

        Private Shared Sub CreateOrAlterProcedure(Name As String, Script As String)
            Try
                SqlHelper.ExecuteNonQuery(Script.Replace("<CREATEALTER>", If(SqlHelper.StoreProcedureExists(Name), "ALTER", "CREATE")), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("CreateProcedure_{0}: {1}", Name, ex.Message))
            End Try
        End Sub
    End Class
End Namespace
