' Shared helpers for the Facturak forms: reading an embedded resource into bytes, saving and
' restoring a DevExpress grid layout as a per-form XML file in the configured temp directory, and
' running the new-operation flow. That flow shows the operation-book dialog. Under CFDI or CFDI33
' it then opens a capture form chosen from the selected series' voucher type. Finally it opens an
' edit form on the recorded book. The save and restore methods build the same path, which is how a
' saved layout is found again.
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.WinForms


Public Class ModGlobal
    ''' <summary>
    ''' Reads the named manifest resource of the executing assembly into a byte array. The name must
    ''' match the embedded resource's manifest name exactly.
    ''' </summary>
    Public Shared Function LoadEmbeddedFileResource(ResourceName As String) As Byte()
        Dim tmpArray() As Byte = Nothing
        Try
            tmpArray = CLS_FileAccess.GetStreamAsByteArray(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(ResourceName))
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_BasicReports.LoadReport: {0}", ex.Message)
            Console.WriteLine(msg)
            ' Any failure is written to the console and rethrown as a plain Exception that carries
            ' only the original message text.
            Throw New Exception(msg)
        End Try
        Return tmpArray
    End Function


    ''' <summary>
    ''' Writes the grid layout to TempDirectory\v plus the lowercased form name plus .xml, creating
    ''' the directory first, so a form named FrmClientes saves vfrmclientes.xml. On an exception it
    ''' shows a message and falls through, so it returns the default False.
    ''' </summary>
    Public Shared Function SaveDevexpressLayout(ParentForm As Form, gv As GridView) As Boolean
        Try
            If Not System.IO.Directory.Exists(gSystemConfig.TempDirectory) Then System.IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
            Dim tmpPathFileName As String = $"{gSystemConfig.TempDirectory}\v{ParentForm.Name.ToLower}.xml"
            gv.SaveLayoutToXml(tmpPathFileName)
            Return True
        Catch ex As Exception
            MessageBox.Show($"SaveDevexpressLayout: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Returns False when no saved file exists, leaving the grid's current layout untouched.
    ''' Returns True once the layout is applied. An exception shows a message and also yields the
    ''' default False.
    ''' </summary>
    Public Shared Function RestoreDevexpressLayout(ParentForm As Form, gv As GridView) As Boolean
        Try
            Dim tmpPathFileName As String = $"{gSystemConfig.TempDirectory}\v{ParentForm.Name.ToLower}.xml"
            If System.IO.File.Exists(tmpPathFileName) Then
                gv.RestoreLayoutFromXml(tmpPathFileName)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show($"RestoreDevexpressLayout" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the edit form's dialog result. It returns the default DialogResult.None when the
    ''' book dialog is not confirmed, no book was recorded, a capture form produced no document, or
    ''' an exception occurred, which is only logged to the console.
    ''' </summary>
    Public Shared Function PerformMenuNuevaOperacionClick(Optional ViewOperation As String = "", Optional ViewSeries As String = "") As DialogResult
        Try
            ' NewRegister starts True, so payroll, an unconfirmed transfer and CFD versions other
            ' than CFDI and CFDI33 still reach the edit form, with DocumentNumber 0.
            Dim NewRegister As Boolean = True
            Dim OperationId As Double
            ' CFDDocs = 1 marks the payroll case, which selects xFEC501011 instead of xEBC110014.
            Dim CFDDocs As Integer = 0

            Using frm As New FC210010
                With frm

                    '/ Al cerrar la forma, la propiedad OperationBook indica el ID del blog de operaciones grabado
                    ' * Esta se utiliza para cargar dicho blog e iniciar con su captura

                    .ViewOperation = ViewOperation
                    .ViewSeries = ViewSeries
                    .ShowDialog()
                    If .DialogResult = DialogResult.OK Then
                        If .OperationBook > 0 Then
                            If IsNothing(gGeneralConfig) Then gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                            If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI Or gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                                ' The series chosen in the book dialog's combo decides the voucher
                                ' type, which picks the capture form.
                                Dim CurrentSerieInfo As CLS_SerieInfo = New BusinessLayer.CLS_SerieBAL().GetSerie(.cboSerie.SelectedValue)
                                Dim SysTipoComprobante As CLS_TipoComprobanteInfo = (New CLS_TipoComprobanteBAL).GetTipoComprobante(CurrentSerieInfo.OperationType)
                                If SysTipoComprobante.TipoOperacion = TipoOperacion.Factura Then
                                    Using frmFactura As New xFEC590010() ' Facturas electronicas 
                                        frmFactura.OperationId = 0
                                        frmFactura.SerieInfo = CurrentSerieInfo
                                        frmFactura.ShowDialog()
                                        OperationId = frmFactura.IdPrefactura
                                        ' If the capture form closes without a prefactura,
                                        ' IdPrefactura stays 0, NewRegister becomes False and no
                                        ' edit form opens.
                                        NewRegister = OperationId > 0
                                    End Using
                                ElseIf SysTipoComprobante.TipoOperacion = TipoOperacion.NotaCredito Then
                                    Using frmNotaCredito As New xFEC590110
                                        frmNotaCredito.OperationId = 0
                                        frmNotaCredito.SerieInfo = CurrentSerieInfo
                                        frmNotaCredito.ShowDialog()
                                        OperationId = frmNotaCredito.IdPrefactura
                                        NewRegister = OperationId > 0
                                    End Using
                                ElseIf SysTipoComprobante.TipoOperacion = TipoOperacion.Traslado Then 'Traslados
                                    ' Answering No skips the capture form and leaves NewRegister
                                    ' True. Yes opens the same form used for credit notes.
                                    If MessageBox.Show("Desea Relacionar el Traslado a una Factura ya generada?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                        Using frmTraslado As New xFEC590110
                                            frmTraslado.OperationId = 0
                                            frmTraslado.SerieInfo = CurrentSerieInfo
                                            frmTraslado.ShowDialog()
                                            OperationId = frmTraslado.IdPrefactura
                                        End Using
                                        NewRegister = OperationId > 0
                                    End If
                                ElseIf SysTipoComprobante.TipoOperacion = TipoOperacion.NOMINA Then 'Nomina
                                    CFDDocs = 1
                                End If
                            End If
                            ' For example, a Factura captured as prefactura 125 opens xEBC110014
                            ' with DocumentNumber 125.
                            If NewRegister Then
                                If CFDDocs = 1 Then
                                    Using frmEdit As New xFEC501011
                                        frmEdit.BookId = .OperationBook
                                        frmEdit.OnlyOneDocument = True
                                        frmEdit.DocumentNumber = OperationId
                                        ' Returning inside the Using blocks still disposes both
                                        ' the edit form and the book dialog.
                                        Return frmEdit.ShowDialog()
                                    End Using
                                Else
                                    Using frmEdit As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                                        frmEdit.BookId = .OperationBook
                                        frmEdit.OnlyOneDocument = True
                                        frmEdit.DocumentNumber = OperationId
                                        Return frmEdit.ShowDialog()
                                    End Using
                                End If

                            End If
                        End If
                    End If

                End With
            End Using

        Catch ex As Exception
            Console.WriteLine($"ModGlobal.PerformNewOperation: {ex.Message}")
        End Try
    End Function
End Class
