' Shared helpers for the facturación screens. They save and restore a DevExpress grid layout, read
' embedded resources, and run the new-operation flow. Save and restore build the same file path
' from the temp directory and the lowercased form name, so a layout saved for a form is found
' again on restore. The new-operation flow runs in order: the selection dialog, then, under CFDI33
' only, a series-dependent prefactura step, and finally one of two document forms, all opened
' modally.
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports System.Reflection
Imports DevExpress.XtraGrid.Views.Grid
Imports System.IO
Imports System.Windows.Forms

Public Class ModGlobal

    ''' <summary>
    ''' Creates the temp directory first so SaveLayoutToXml does not fail on a missing folder.
    ''' Returns True only when the file was written; any error is shown and the function returns
    ''' False.
    ''' </summary>
    Public Shared Function SaveDevexpressLayout(ParentForm As Form, gv As GridView) As Boolean
        Dim Result As Boolean
        Try

            If Not Directory.Exists(gSystemConfig.TempDirectory) Then
                Directory.CreateDirectory(gSystemConfig.TempDirectory)
            End If

            ' Lowercasing makes the path match the one RestoreDevexpressLayout builds: form
            ' "FrmVentas" gives "<TempDirectory>\vfrmventas.xml".
            Dim proyName = ParentForm.Name.ToLower
            Dim strFileName As String = String.Format("{0}\v{1}.xml", gSystemConfig.TempDirectory, proyName)
            gv.SaveLayoutToXml(strFileName)
            Result = True

        Catch ex As Exception
            MessageBox.Show(String.Format("SaveDevexpressLayout: {0}", ex.Message))
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Returns False when no saved file exists, leaving the grid's current layout. After an
    ''' exception the message is shown and the function ends without Return, so it yields the
    ''' Boolean default False.
    ''' </summary>
    Public Shared Function RestoreDevexpressLayout(ParentForm As Form, gv As GridView) As Boolean
        Try

            Dim proyName = ParentForm.Name.ToLower
            Dim strFilename As String = String.Format("{0}\v{1}.xml", gSystemConfig.TempDirectory, proyName)

            If File.Exists(strFilename) Then
                gv.RestoreLayoutFromXml(strFilename)
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show("RestoreDevexpressLayout" + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Looks up the resource by its full manifest name in the executing assembly. Any failure is
    ''' written to the console and rethrown as a new Exception that carries only the message text.
    ''' </summary>
    Public Shared Function LoadEmbeddedFileResource(ResourceName As String) As Byte()
        Dim Result() As Byte = Nothing
        Try
            Dim asm As Assembly
            asm = Assembly.GetExecutingAssembly
            Dim stm As Stream
            stm = asm.GetManifestResourceStream(ResourceName)
            Result = CLS_FileAccess.GetStreamAsByteArray(stm)
        Catch ex As Exception
            Dim msgError As String = String.Format("CLS_BasicReports.LoadReport: {0}", ex.Message)
            Console.WriteLine(msgError)
            Throw New Exception(msgError)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' The optional arguments preset the selection dialog's filters. Returns the result of the
    ''' document form it opens. If the dialog is cancelled, no book is chosen, the prefactura step
    ''' is abandoned, or an error occurs, nothing is returned, so the caller gets DialogResult.None.
    ''' </summary>
    Public Shared Function PerformMenuNuevaOperacionClick(Optional ViewOperation As String = "", Optional ViewSeries As String = "") As DialogResult
        Try

            ' proceder stays True unless a prefactura step runs and yields no id; regresarFactura
            ' = 1 sends Nota series to xFEC501011 instead of xEBC110014.
            Dim proceder As Boolean = True
            Dim regresarFactura As Integer = 0
            Using ctrl As New FC210010
                ctrl.ViewOperation = ViewOperation
                ctrl.ViewSeries = ViewSeries
                ctrl.ShowDialog()
                If ctrl.DialogResult = DialogResult.OK AndAlso ctrl.OperationBook > 0 Then

                    ' The general configuration is loaded lazily, once, into the shared global.
                    If IsNothing(gGeneralConfig) Then gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion

                    ' Only under CFDI33 is the series' operation type looked up; other versions go
                    ' straight to the document form.
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then

                        Dim serieTmp As CLS_SerieInfo
                        serieTmp = New BusinessLayer.CLS_SerieBAL().GetSerie(ctrl.cboSerie.SelectedValue)
                        Dim OperationInfo As Facturak.CLS_TipoComprobanteInfo = New CLS_TipoComprobanteBAL().GetTipoComprobante(serieTmp.OperationType)

                        ' Ingreso and Egreso always need a prefactura from xFEC590010; an
                        ' IdPrefactura of 0 or less stops the flow.
                        If OperationInfo.TipoOperacion = TipoOperacion.Ingreso Or OperationInfo.TipoOperacion = TipoOperacion.Egreso Then
                            Dim idprefactura As Double

                            Using f As New xFEC590010
                                f.OperationId = 0
                                f.SerieInfo = serieTmp
                                f.ShowDialog()
                                idprefactura = f.IdPrefactura
                                proceder = idprefactura > 0
                            End Using

                        ElseIf OperationInfo.TipoOperacion = TipoOperacion.Traslado Then
                            ' For Traslado the prefactura link is optional: answering No leaves
                            ' proceder True.
                            If (MessageBox.Show("Desea Relacionar el Traslado a una Factura ya generada?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                                Dim idprefactura As Double
                                Using f As New xFEC590110
                                    f.OperationId = 0
                                    f.SerieInfo = serieTmp
                                    f.ShowDialog()
                                    idprefactura = f.IdPrefactura
                                End Using
                                proceder = idprefactura > 0
                            End If

                        ElseIf OperationInfo.TipoOperacion = TipoOperacion.Nota Then

                            regresarFactura = 1

                        End If

                    End If


                    ' Both document forms get the chosen book and operation id and are limited to
                    ' that single document.
                    If proceder Then
                        If regresarFactura = 1 Then
                            Using f As New xFEC501011(ctrl.OperationBook, ctrl.OperationId)
                                f.OnlyOneDocument = True
                                f.DocumentNumber = ctrl.OperationId
                                Return f.ShowDialog()
                            End Using
                        Else
                            Using f As New MINETRA.WinForms.eBook.xEBC110014(ctrl.OperationBook, ctrl.OperationId)
                                f.OnlyOneDocument = True
                                f.DocumentNumber = ctrl.OperationId
                                Return f.ShowDialog()
                            End Using

                        End If
                    End If
                End If
            End Using
        Catch ex As Exception
            ' Errors are only logged to the console; the caller receives DialogResult.None.
            Console.WriteLine(String.Format("ModGlobal.PerformNewOperation: {0}", ex.Message))
        End Try
    End Function

End Class
