Imports System.Data
Imports System.Reflection
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms

' Small capture screens, run through their own buttons: what they write or hand back.
Public Class ScreenJobsTests
    Private Shared Function Control(Of T)(form As Form, name As String) As T
        Return CType(form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), T)
    End Function

    ' xFEC500212 (a ticket line): Guardar adds the line to the caller's table, amount = quantity x unit price.
    <Fact>
    Public Sub TicketLine_SaveAddsTheRowWithItsAmount()
        Dim lines As New DataTable()
        For Each c In {"Cantidad", "ValorUnitario", "Descripcion", "ExtraNumericoDET1", "ObservacionesDET", "Importe"}
            lines.Columns.Add(c)
        Next
        Using screen As New xFEC500212()
            screen.datatable = lines
            screen.Show()
            Control(Of SpinEdit)(screen, "SpinEditCantidad").EditValue = 3D
            Control(Of SpinEdit)(screen, "SpinEditValorUnitario").EditValue = 12.5D
            Control(Of TextEdit)(screen, "TextEditDescripcion").Text = "hospedaje"
            Control(Of CheckEdit)(screen, "CheckEditGeneraISH").EditValue = True
            Control(Of SimpleButton)(screen, "SimpleButtonGuardar").PerformClick()
        End Using
        Assert.Equal(1, lines.Rows.Count)
        Assert.Equal("HOSPEDAJE", lines.Rows(0)("Descripcion"))
        Assert.Equal(37.5, CDbl(lines.Rows(0)("Importe")))
    End Sub

    ' xFEC520010 (invoicing date): a date of yesterday is accepted, shifted by the minute the check uses.
    <Fact>
    Public Sub InvoiceDate_YesterdayIsAcceptedAndReturned()
        Using screen As New xFEC520010()
            screen.Show()
            Dim yesterday = Now.AddDays(-1)
            Control(Of DateEdit)(screen, "xdtpFecha").DateTime = yesterday
            Control(Of SimpleButton)(screen, "SimpleButton1").PerformClick()
            Assert.Equal(DialogResult.OK, screen.DialogResult)
            Assert.Equal(yesterday.AddMinutes(1), screen.SelectedDate)
        End Using
    End Sub

    ' xFEP130010 (XML editor): Accept hands back the edited XML with OK.
    <Fact>
    Public Sub XmlEditor_AcceptReturnsTheEditedXml()
        Using screen As New xFEP130010()
            screen.XMLData = "<a/>"
            screen.Show()
            Control(Of MemoEdit)(screen, "XMLMemoEdit").Text = "<cfdi:Comprobante/>"
            Control(Of BarButtonItem)(screen, "AcceptBarLargeButtonItem").PerformClick()
            Assert.Equal(DialogResult.OK, screen.DialogResult)
            Assert.Equal("<cfdi:Comprobante/>", screen.XMLData)
        End Using
    End Sub
End Class
