Imports LORVAVEX.MINETRA.WinForms.Chk_Net

Public Class ValidateSatelliteSerialKeyTests
    ' An add-on's complete serial key is checked with the licence service; the licence stand-in refuses it,
    ' so the key is not valid and is not registered for the project.
    <Fact>
    Public Sub RefusedSerialKeyIsNotRegistered()
        Using Control As New Controls.ValidateSatelliteSerialKeyXtraUserControl With {
            .LicenseServiceProxy = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy, .ProgramCode = "FACTURAK"}
            Control.SerialKey = "ABCD-EFGH-JKLM-NPQR"
            Assert.False(Control.IsValid)
            Assert.False(Control.RegisterSerialKey(1))
        End Using
    End Sub
End Class
