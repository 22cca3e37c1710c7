' Runs SQL scripts embedded as resources. ExecuteFinalScriptUpdate applies ScriptFinalUpdate to
' the system database. It then adds the payment-method help script only when the configured CFD
' version is neither CFDI33 nor CFDI40. ExecuteFinalScriptUpdateMenu applies the menu script on
' EstuderConnectionString. Both log failures to the console and rethrow a new Exception carrying
' only the message.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.PROCNASA

Namespace DataLayer

Public Class CLS_SpecificScriptsDAO
    Public Sub ExecuteFinalScriptUpdate()
        Try
            Dim scriptSql As String = My.Resources.ScriptFinalUpdate
            DataAccess.SqlHelper.ExecuteNonQuery(scriptSql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

            ' Loads the general configuration into the shared gGeneralConfig only when it is still
            ' Nothing, so a configuration that is already loaded is reused.
            If gGeneralConfig Is Nothing Then gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            If gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33 AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                'Agrega los métodos de pago de SAT
                scriptSql = My.Resources.AyudaDeMetodosDePago
                DataAccess.SqlHelper.ExecuteNonQuery(scriptSql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            End If

        Catch ex As Exception
            Dim Msj As String = String.Format("CLS_SpecificScriptsDAO.ExecuteFinalScriptUpdate: {0}", ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
    End Sub

    Public Sub ExecuteFinalScriptUpdateMenu()
        Try
            'Actualizar el Menú
            Dim scriptSql As String = My.Resources.ScriptFinalUpdateMenu
            DataAccess.SqlHelper.ExecuteNonQuery(scriptSql, PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)

        Catch ex As Exception
            Dim Msj As String = String.Format("CLS_SpecificScriptsDAO.ExecuteFinalScriptUpdateMenu: {0}", ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
    End Sub
End Class

End Namespace
