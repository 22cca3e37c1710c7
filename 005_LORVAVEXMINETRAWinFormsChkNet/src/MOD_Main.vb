''' <summary>
''' Start of CHK_NET: the project (Lorvavex.sys) and DbMinetra (MinetraCorp.sys) settings are read; the licence key chooses the licence (CC120010); while no DbMinetra server is
''' configured the first-time wizard (xCNC300010) runs; then the project administrator (xCNC180010).
''' </summary>
Module MOD_Main

    <STAThread>
    Sub Main()
        Application.EnableVisualStyles()
        PROCNASA.GLOBAL.CONFIG = New PROCNASA.BusinessLayer.CLS_Config99("Lorvavex")
        If IO.File.Exists(PROCNASA.GLOBAL.CONFIG.FullFileName) Then PROCNASA.GLOBAL.CONFIG.Read()
        PROCNASA.GLOBAL.CONFIG_CORP = New PROCNASA.BusinessLayer.CLS_ConfigCorp("MinetraCorp")
        PROCNASA.GLOBAL.CONFIG_CORP.Read()
        Dim LicenseServiceProxy As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        Dim LicenseInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo
        Using Choice As New CC120010
            If Choice.ShowDialog() <> DialogResult.OK Then Return
            LicenseInfo = LicenseServiceProxy.GetLicense(Choice.LicenseTextEdit.Text.Trim())
        End Using
        If String.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraServer) Then
            Using Wizard As New Forms.xCNC300010 With {.LicenseInfo = LicenseInfo, .LicenseServiceProxy = LicenseServiceProxy}
                If Wizard.ShowDialog() <> DialogResult.OK OrElse Not Wizard.OpenAdminProjects Then Return
            End Using
        End If
        Application.Run(New Forms.xCNC180010 With {.LicenseInfo = LicenseInfo, .LicenseServiceProxy = LicenseServiceProxy, .AdminMode = True})
    End Sub

End Module
