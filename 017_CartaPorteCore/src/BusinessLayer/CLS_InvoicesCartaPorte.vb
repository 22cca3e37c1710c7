' Cancels one invoice selected in a check-mark grid, with user prompts and a progress control.
' Cancel checks that exactly one row is chosen and loads the comprobante by that row's UUID. It
' then either resends an already cancelled CFDI to the PAC, or performs a new cancellation and
' writes the resulting flags back into the grid row. IsRefact suppresses the confirmation and all
' progress-control handling, while SeCancelaPago suppresses only the confirmation.
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.EntityObjects
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports CartaPorteCore.BusinessLayer
Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports FacturasCore.BusinessLayer

Namespace BusinessLayer
Public Class CLS_InvoicesCartaPorte

    ''' <summary>
    ''' Returns True only when a new cancellation succeeded in this call. Every early exit through
    ''' Exit Try leaves Cancelo at its default of False. Errors are shown in a message box rather
    ''' than thrown.
    ''' </summary>
    Public Function Cancel(TempGridCheckMarksSelection As GridCheckMarksSelection, XtraProgressControl1 As XtraProgressControl, Optional SeCancelaPago As Boolean = False, Optional IsRefact As Boolean = False) As Boolean
        Dim Cancelo As Boolean

        Try

            Dim bll As New CLS_ComprobanteCartaPorte_BAL
            Dim lUUID As String
            Dim lComprobanteInfo As CLS_ComprobanteInfo
            Dim DialogResult As DialogResult = DialogResult.Yes
            Dim ret As Integer
            Dim realzoCancelacion As Boolean = False
            ' With zero or several selected rows nothing happens. With several, the selection is
            ' also cleared so the user picks again.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso")
                Exit Try
            End If

            If TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Factura a Cancelar,{0}solo se puede Cancelar de una por una.{0}No se realizará ninguna acción.", vbNewLine),
                                "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Exit Try
            End If

            ' The grid row must expose a UUID column, which is the key for the comprobante lookup.
            lUUID = DirectCast(TempGridCheckMarksSelection.GetSelectedRow(0),
                                   System.Data.DataRowView).Item("UUID").ToString()
            lComprobanteInfo = bll.GetComprobante(lUUID)

            ' DialogResult starts as Yes, so when the prompt is skipped (SeCancelaPago or
            ' IsRefact) the cancellation goes ahead without confirmation.
            If Not SeCancelaPago Then
                If Not IsRefact Then
                    DialogResult = MessageBox.Show(String.Format("¿Desea Cancelar la Factura, Serie: " & lComprobanteInfo.FolioSeries & " Folio: " & lComprobanteInfo.FolioNumber & " ?",
                                                                 CInt(TempGridCheckMarksSelection.SelectedCount)),
                                "Seleccione una opción",
                                MessageBoxButtons.YesNo,
                                MessageBoxIcon.Question)
                End If
            End If

            If DialogResult = Windows.Forms.DialogResult.Yes Then
                ' The progress bar has a single step, since exactly one row is selected. DoEvents
                ' lets the form repaint before the blocking calls.
                If Not IsRefact Then
                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()
                    XtraProgressControl1.Reset()
                    XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    Application.DoEvents()
                End If

                ' An already cancelled comprobante is not cancelled again. CFDI versions 3.0, 3.2
                ' and 3.3 not yet cancelled at the SAT are resent through the retrying cancel,
                ' while those already cancelled at the SAT only record that the document was
                ' cancelled. Any other version string is reported as a CFD that needs no PAC.
                If lComprobanteInfo.IsCancelled Then
                    If lComprobanteInfo.Version = "3.2" OrElse lComprobanteInfo.Version = "3.0" OrElse
                        lComprobanteInfo.Version = "3.3" Then


                        If lComprobanteInfo.isCancelledSAT Then
                            MessageBox.Show("El Comprobante CFDI, Serie: " & lComprobanteInfo.FolioSeries & " Folio: " & lComprobanteInfo.FolioNumber &
                                           " ya está Cancelado correctamente en el sistema y también en el SAT.",
                                           "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            CLS_ComprobanteBAL.SetCanceloDocumento(True)
                        Else
                            MessageBox.Show("El Comprobante CFDI, Serie: " & lComprobanteInfo.FolioSeries & " Folio: " & lComprobanteInfo.FolioNumber &
                                   " está Cancelado en el sistema; ahora se enviará al PAC para que su registro en el SAT.",
                                   "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            '    Realizo cancelación con reintento
                            ret = bll.CancelaCFDIRetry(lComprobanteInfo, False)
                            ' A positive return from the retry means success. This branch never
                            ' sets realzoCancelacion, so Cancel still returns False.
                            If ret > 0 Then
                                MessageBox.Show("Comprobante CFDI Cancelado correctamente en el SAT",
                                                "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                        End If


                    Else
                        MessageBox.Show("El Comprobante CFD, Serie: " & lComprobanteInfo.FolioSeries & " Folio: " & lComprobanteInfo.FolioNumber & " ya está Cancelado. El comprobante es un CFD, no será necesario enviarse al PAC.",
                                            "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    'Realizo cancelación
                    ret = bll.CancelaComprobante(lComprobanteInfo, False)
                    ' On a positive result the grid row's flags are refreshed from the comprobante
                    ' object as 1 or 0, so the grid shows the new state without reloading.
                    If ret > 0 Then

                        DirectCast(TempGridCheckMarksSelection.GetSelectedRow(0),
                           System.Data.DataRowView).Item("IsCancelled") = If(lComprobanteInfo.IsCancelled, 1, 0)
                        DirectCast(TempGridCheckMarksSelection.GetSelectedRow(0),
                           System.Data.DataRowView).Item("IsCancelledSAT") = If(lComprobanteInfo.isCancelledSAT, 1, 0)
                        realzoCancelacion = True
                    End If

                End If

                If Not IsRefact Then
                    ' The single step is completed before the bar is hidden.
                    XtraProgressControl1.PerformStep()
                    Application.DoEvents()
                    XtraProgressControl1.Visible = False
                End If

                ' The success message depends on the configured CFD version: CFDI 3.2, 3.3 and 4.0
                ' report cancellation in both the system and the SAT, and other versions report it
                ' only in the system.
                If realzoCancelacion Then

                    Dim bllParams As New CLS_GeneralConfig_BAL
                    Dim lGeneralConfig As CartaPorteCore.EntityObjects.CLS_GeneralConfig_Info
                    lGeneralConfig = bllParams.GetGeneralConfig()

                    If lGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 OrElse
                        lGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse lGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        If ret > 0 Then
                            MessageBox.Show("Comprobante CFDI Cancelado correctamente en el sistema y en el SAT",
                                            "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        End If
                    Else
                        MessageBox.Show("Comprobante Cancelado correctamente en el sistema.",
                                        "Presione el boton para continuar",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)

                    End If
                Else
                    Cancelo = False
                    Exit Try
                End If


            Else
                Cancelo = False
                Exit Try
            End If

            Cancelo = True

        Catch ex As Exception
            MessageBox.Show($"{ex.Message}")
        Finally
            ' The progress control is hidden even after an exception, except in IsRefact mode,
            ' which never showed it.
            If Not IsRefact Then
                XtraProgressControl1.Visible = False
            End If

        End Try
        Return Cancelo
    End Function

    ''' <summary>
    ''' Reads CanceloDocumento from a newly created business object, so the result depends on what
    ''' that object exposes rather than on this instance.
    ''' </summary>
    Public Function GetSeCancelo() As Boolean
        Dim BllComprobante As New CLS_ComprobanteCartaPorte_BAL
        Return BllComprobante.CanceloDocumento
    End Function

End Class
End Namespace
