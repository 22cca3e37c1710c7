' Lets the user create a new invoice series. On load, a lookup is filled with voucher types from
' the business layer, several columns are hidden and the first item is selected. On save, a series
' code that already exists is rejected. Otherwise a series record is built from the form fields,
' the chosen voucher type and the company Rfc, and passed to ActivateFolioSerie. Only when that
' save succeeds are CFDI 3.3 books updated and the form closed. Errors appear in message boxes and
' are not rethrown.
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Public Class xFEC240112


    Public Property SerieInfo As New CLS_SerieInfo


    Private Sub xFEC240112_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'carga de los tipos de comprobante
            Dim _Negocio As New CLS_TipoComprobanteBAL
            Dim _lstTipoComprobanteInfo As New List(Of CLS_TipoComprobanteInfo)
            _lstTipoComprobanteInfo = _Negocio.GetTiposComprobante()
            TipoComprobanteLookUpEdit.Properties.DataSource = _lstTipoComprobanteInfo
            TipoComprobanteLookUpEdit.Properties.DisplayMember = "Descripcion"
            TipoComprobanteLookUpEdit.Properties.ValueMember = "Id"
            TipoComprobanteLookUpEdit.Properties.PopulateColumns()
            ' These hides need PopulateColumns to have first created one column for each field
            ' name; if a name has no column, the error is shown by the Catch below.
            TipoComprobanteLookUpEdit.Properties.Columns("CFDDirection").Visible = False
            TipoComprobanteLookUpEdit.Properties.Columns("IsRetencion").Visible = False
            TipoComprobanteLookUpEdit.Properties.Columns("Report").Visible = False
            TipoComprobanteLookUpEdit.Properties.Columns("ReportName").Visible = False
            TipoComprobanteLookUpEdit.Properties.Columns("ReportType").Visible = False
            TipoComprobanteLookUpEdit.Properties.Columns("TipoOperacion").Visible = False
            ' Selecting the first item gives EditValue a value, which the save handler reads
            ' through CInt.
            TipoComprobanteLookUpEdit.ItemIndex = 0
        Catch ex As Exception
            MessageBox.Show($"xFEC240112_Load: {ex.Message}")
        End Try
    End Sub


    Private Sub GuardarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        Try
            Dim bal As New CLS_SerieBAL

            ' The lookup uses the same upper-case and trim steps as the stored Serie value, so "
            ' ab " is checked and saved as "AB".
            If Not IsNothing(bal.GetSeriesBySerie(UCase(SerieTextEdit.Text.Trim))) Then
                MessageBox.Show("La serie capturada ya existe.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            'Se obtiene del tipo del comprobante
            Dim _NegocioCTB As New CLS_TipoComprobanteBAL
            Dim _TipoComprobanteInfo As New CLS_TipoComprobanteInfo
            _TipoComprobanteInfo = _NegocioCTB.GetTipoComprobante(CInt(TipoComprobanteLookUpEdit.EditValue))

            Dim _SerieInfo As New CLS_SerieInfo
            With _SerieInfo
                .Active = True
                ' The month and year come from the clock when saving, so a save in March stores 3
                ' and the current year.
                .ApprovalNumber = Now.Month
                .ApprovalYear = Now.Year
                .FirstFolio = 1
                .IsRetencion = _TipoComprobanteInfo.IsRetencion
                ' The spin value is converted to Long with CLng, which rounds any fractional part.
                .NextFolio = CLng(FolioSigSpinEdit.Value)
                .OmitirFactura = OmitirFacturaCheckEdit.Checked
                .OperationType = _TipoComprobanteInfo.Id
                .Rfc = New CLS_CompaniaBAL().GetCompaniaInfo().Rfc
                .SerialKey = ""
                .Serie = UCase(SerieTextEdit.Text.Trim)
                ' The checkbox is stored as the text "S" or "N", not as a Boolean.
                .TimbraFactura = If(TimbraFacturaCheckEdit.Checked = True, "S", "N")
                .XmlFolios = ""
            End With

            ' The books update and closing the form happen only after a successful save; otherwise
            ' the form stays open for another attempt.
            If ActivateFolioSerie(_SerieInfo) Then
                Dim _GeneralConfigBAL = New CLS_GeneralConfigBAL
                Dim _GeneralConfigInfo As CLS_GeneralConfigInfo = _GeneralConfigBAL.LoadGeneralConfiguracion

                ' Only a CFDI33 configuration triggers ActualizarBooksCFDI33; for other versions
                ' the series is saved without that step.
                If _GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                    Dim somNegocio As New CLS_CFDIMaster()
                    somNegocio.ActualizarBooksCFDI33(Me)
                End If

                MessageBox.Show("La serie ha sido generada.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
            Else
                MessageBox.Show("No Se ha generado la serie.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show($"GuardarBarButtonItem_ItemClick: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when Save reports more than zero affected rows. If Save throws, the
    ''' message is shown and the function ends without a Return, so it yields False, the default for
    ''' Boolean.
    ''' </summary>
    Private Function ActivateFolioSerie(SerieInfo As CLS_SerieInfo) As Boolean
        Try
            Dim _Bal As New CLS_SerieBAL
            Dim _Regs As Integer = _Bal.Save(SerieInfo, False)

            If _Regs > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Function
End Class
