' A form for entering a new invoice series. On load it fills a lookup with voucher types from the
' business layer. On save it rejects a series that already exists, builds a series record from the
' form inputs and the chosen voucher type, and saves it. After a successful save it updates the
' book structures for the configured CFDI version, either 4.0 or 3.3, and then closes. The CFDI33
' alias points to the same master class as CFDI32.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports CFDI32 = LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIMaster
Imports CFDI33 = LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIMaster
Imports CFDI40 = LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIMaster40

''' <summary>
''' Clase formualrio para captura de la serie.
''' </summary>
Public Class xFEC240112

#Region " Propiedades "
    ''' <summary>
    ''' Starts as an empty series record, so reading SerieInfo before any assignment returns that
    ''' record rather than Nothing.
    ''' </summary>
    Private _SerieInfo As New CLS_SerieInfo
    Public Property SerieInfo As CLS_SerieInfo
        Get
            Return _SerieInfo
        End Get
        Set(value As CLS_SerieInfo)
            _SerieInfo = value
        End Set
    End Property
#End Region

    Private Sub xFEC240112_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim objCLS_TipoComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim lstTiposComprobante As New List(Of CLS_TipoComprobanteInfo)
            lstTiposComprobante = objCLS_TipoComprobanteBAL.GetTiposComprobante
            With TipoComprobanteLookUpEdit
                .Properties.DataSource = lstTiposComprobante
                .Properties.DisplayMember = "Descripcion"
                .Properties.ValueMember = "Id"
                ' PopulateColumns makes one column per property of the voucher type. The lines
                ' below hide the listed ones. Indexing a column name that does not exist throws,
                ' and the Catch reports it.
                .Properties.PopulateColumns()
                .Properties.Columns("CFDDirection").Visible = False
                .Properties.Columns("IsRetencion").Visible = False
                .Properties.Columns("Report").Visible = False
                .Properties.Columns("ReportName").Visible = False
                .Properties.Columns("ReportType").Visible = False
                .Properties.Columns("TipoOperacion").Visible = False
                ' Preselects the first voucher type, so EditValue already holds an Id if the user
                ' saves without choosing one.
                .ItemIndex = 0
            End With
        Catch ex As Exception
            MessageBox.Show($"xFEC240112_Load: {ex.Message}")
        End Try
    End Sub

    Private Sub GuardarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        Try
            ' The series is trimmed and uppercased here, the same way it is stored below, so " a1"
            ' and "A1" count as the same series. Any non-Nothing result is treated as a duplicate.
            If Not IsNothing((New CLS_SerieBAL).GetSeriesBySerie(UCase(SerieTextEdit.Text.Trim))) Then
                MessageBox.Show("La serie capturada ya existe.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim objCLS_TipoComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim objCLS_TipoComprobanteInfo As New CLS_TipoComprobanteInfo
            ' EditValue holds the Id, because ValueMember is "Id".
            objCLS_TipoComprobanteInfo = objCLS_TipoComprobanteBAL.GetTipoComprobante(TipoComprobanteLookUpEdit.EditValue)
            ' ApprovalNumber stores the current month number, so a save in the third month stores
            ' 3. FirstFolio is always 1, and numbering continues from the spin edit value.
            ' TimbraFactura stores the checkbox as "S" or "N".
            Dim objCLS_SerieInfo As New CLS_SerieInfo With {
                    .Active = True,
                    .ApprovalNumber = Now.Month,
                    .ApprovalYear = Now.Year,
                    .FirstFolio = 1,
                    .IsRetencion = objCLS_TipoComprobanteInfo.IsRetencion,
                    .NextFolio = Convert.ToInt64(FolioSigSpinEdit.Value),
                    .OmitirFactura = OmitirFacturaCheckEdit.Checked,
                    .OperationType = objCLS_TipoComprobanteInfo.Id,
                    .Rfc = New CLS_CompaniaBAL().GetCompaniaInfo().Rfc,
                    .SerialKey = "",
                    .Serie = UCase(SerieTextEdit.Text.Trim),
                    .TimbraFactura = If(TimbraFacturaCheckEdit.Checked, "S", "N"),
                .XmlFolios = ""
            }
            If ActivateFolioSerie(objCLS_SerieInfo) Then
                Dim objCLS_GeneralConfigInfo As CLS_GeneralConfigInfo = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

                ' Only CFDI40 and CFDI33 trigger a book update. Any other configured version goes
                ' straight to the success message.
                If objCLS_GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    Dim CFDI40Obj40 As New CFDI40()
                    CFDI40Obj40.UpdateBookStructures(Me)
                ElseIf objCLS_GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                    Dim CFDI33Obj33 As New CFDI33
                    CFDI33Obj33.ActualizarBooksCFDI33(Me)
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
    ''' Returns True only when Save reports a count above zero. If Save throws, the message is shown
    ''' and the function ends without a Return, giving the default False. The caller then also shows
    ''' its "not generated" message.
    ''' </summary>
    Private Function ActivateFolioSerie(SerieInfo As CLS_SerieInfo) As Boolean
        Dim objCLS_SerieBAL As New CLS_SerieBAL
        Try
            If objCLS_SerieBAL.Save(SerieInfo, False) > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Function


End Class
