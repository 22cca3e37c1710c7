' Runs embedded SQL scripts from My.Resources. ExecuteFinalScriptUpdate runs ScriptFinalUpdate on
' CONFIG.SystemConnectionString and, depending on the configured CFD version, runs
' AyudaDeMetodosDePago after it. ExecuteFinalScriptUpdateMenu runs ScriptFinalUpdateMenu on
' CONFIG.EstuderConnectionString. Failures in either method are logged and rethrown with the
' method name as a prefix.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.NASAOCR.DataLayer
Namespace DataLayer
Public Class CLS_SpecificScriptsDAO
    Public Sub ExecuteFinalScriptUpdate()
        Try
            SqlHelper.ExecuteNonQuery(My.Resources.ScriptFinalUpdate, CONFIG.SystemConnectionString)

            ' The second script runs only when gGeneralConfig.CFDVersion is neither CFDI33 nor
            ' CFDI32, and it is skipped when the first script throws.
            If Not (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32) Then
                Dim sqlScript As String = My.Resources.AyudaDeMetodosDePago
                SqlHelper.ExecuteNonQuery(sqlScript, CONFIG.SystemConnectionString)
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("CLS_SpecificScriptsDAO.ExecuteFinalScriptUpdate: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

    Public Sub ExecuteFinalScriptUpdateMenu()
        Try
            SqlHelper.ExecuteNonQuery(My.Resources.ScriptFinalUpdateMenu, CONFIG.EstuderConnectionString)
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_SpecificScriptsDAO.ExecuteFinalScriptUpdateMenu: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

End Class
End Namespace
