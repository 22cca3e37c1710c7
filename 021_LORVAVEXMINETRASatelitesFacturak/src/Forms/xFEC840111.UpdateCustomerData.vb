' Refreshes the customer data in the header of each checked invoice from the client tables, when
' the user clicks a ribbon button. For each selected grid row, the handler finds a client by
' IDCliente or RFC and loads the matching document of the "eFact_FacturasFijas" book. If any
' header field differs from the client record, it rewrites the header and refreshes each detail
' line's ObjetoImpuesto from the product catalog before saving. Rows with no client match, or more
' than one, are collected and reported for manual handling. A final summary gives updated, manual
' and unchanged counts, then the grid is reloaded.
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors.BaseEditPrinting
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Reports
Imports LORVAVEX.MINETRA.WinForms.Common

Namespace Forms
    Partial Public Class xFEC840111
        Inherits WinForms.eBookGeneralRibbonForm

#Region "Ribbon Events"

        Private Sub UpdateCustomerDataBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles UpdateCustomerDataBarButtonItem.ItemClick
            ' Re-entrancy guard: the loop calls Application.DoEvents, so a second click could run
            ' this handler again mid-loop. The flag blocks that and is restored in Finally.
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Try
                    If CheckMarkGridSelection.SelectedCount > 0 Then
                        ' The book definition is looked up once and shared by every document built
                        ' in the loop.
                        Dim bookInfo As CLS_BookInfo = New CLS_Book().GetBook("eFact_FacturasFijas")
                        XtraProgressControl1.Visible = True
                        XtraProgressControl1.BringToFront()
                        XtraProgressControl1.Reset()
                        ' The bar's maximum is the full selection, but only rows that reach the
                        ' document branch call PerformStep. The bar can therefore stop short when
                        ' some rows go to the manual list.
                        XtraProgressControl1.MaxValue = CheckMarkGridSelection.SelectedCount
                        ' Lets the progress control paint before the long loop starts.
                        Application.DoEvents()
                        Dim updatedCounter As Integer = 0

                        Dim facturasRequierenActualizacion As List(Of String) = New List(Of String)
                        Dim facturasRequierenActualizacionContador As Integer = 0
                        For runRows As Integer = 0 To CheckMarkGridSelection.SelectedCount - 1
                            Dim client As List(Of CLS_ClientInfo) = Nothing
                            ' IDCliente takes precedence. A positive ID gives a one-element list,
                            ' while the RFC lookup returns whatever the business layer finds for
                            ' that RFC, possibly several clients.
                            If Not IsDBNull(CheckMarkGridSelection.GetSelectedRow(runRows).Item("IDCliente")) AndAlso Convert.ToInt64(CheckMarkGridSelection.GetSelectedRow(runRows).Item("IDCliente")) > 0 Then
                                client = New List(Of CLS_ClientInfo)
                                client.Add(New DefaultBooks.Client().GetClient(Convert.ToInt64(CheckMarkGridSelection.GetSelectedRow(runRows).Item("IDCliente"))))
                            ElseIf Not IsDBNull(CheckMarkGridSelection.GetSelectedRow(runRows).Item("RFC")) AndAlso Not String.IsNullOrWhiteSpace(CheckMarkGridSelection.GetSelectedRow(runRows).Item("RFC")) Then
                                client = New CLS_ClienteBAL().GetClient(CheckMarkGridSelection.GetSelectedRow(runRows).Item("RFC"))
                            End If

                            SetProgramMessage(String.Format("Actualizando datos del cliente en la factura {0} de {1}...", runRows + 1, CheckMarkGridSelection.SelectedCount))
                            ' Nothing means the row had neither a usable ID nor a non-blank RFC.
                            ' More than one entry means the RFC is ambiguous, so no client is
                            ' chosen.
                            If client Is Nothing OrElse client.Count > 1 Then ' no se actualiza por no estar configurado en las tablas de clientes (eClient (más 1 elemento con el mismo rfc))
                                facturasRequierenActualizacion.Add(CheckMarkGridSelection.GetSelectedRow(runRows).Item("NUM_DOC")) ' Num Documento que requiere actualización
                                facturasRequierenActualizacionContador += 1 ' un contador que se muestra hasta el final de actualizar la tabla
                            Else
                                Dim oBook_Document As CLS_Book_Document = New CLS_Book_Document(bookInfo)

                                ' Loads the stored document's header (dtEnc) and detail (dtDet)
                                ' tables by its number, so they can be compared with the client
                                ' record.
                                oBook_Document.SetNumDocto(CheckMarkGridSelection.GetSelectedRow(runRows).Item("num_doc"))

                                ' AndAlso binds tighter than OrElse, so each of the five fields is
                                ' tested as one group: the client value must be non-blank, not
                                ' ".", and different from the header. For example, RFC equal and
                                ' RazonSocial different makes the whole test true. Once any field
                                ' qualifies, all five values are copied below as they are.
                                If Not String.IsNullOrWhiteSpace(client(0).RFC) AndAlso client(0).RFC <> "." AndAlso client(0).RFC <> oBook_Document.dtEnc.Rows(0).Item("RFC").ToString() OrElse Not String.IsNullOrWhiteSpace(client(0).NombreComercial) AndAlso client(0).NombreComercial <> "." AndAlso client(0).NombreComercial <> oBook_Document.dtEnc.Rows(0).Item("NombreComercial").ToString() OrElse Not String.IsNullOrWhiteSpace(client(0).RazonSocial) AndAlso client(0).RazonSocial <> "." AndAlso client(0).RazonSocial <> oBook_Document.dtEnc.Rows(0).Item("RazonSocial").ToString() OrElse Not String.IsNullOrWhiteSpace(client(0).RegimenFiscalReceptor) AndAlso client(0).RegimenFiscalReceptor <> "." AndAlso client(0).RegimenFiscalReceptor <> oBook_Document.dtEnc.Rows(0).Item("RegimenFiscalReceptor").ToString() OrElse Not String.IsNullOrWhiteSpace(client(0).CodigoPostal) AndAlso client(0).CodigoPostal <> "." AndAlso client(0).CodigoPostal <> oBook_Document.dtEnc.Rows(0).Item("CodigoPostal").ToString() Then ' cabecera cliente
                                    oBook_Document.dtEnc.Rows(0).Item("RFC") = client(0).RFC
                                    oBook_Document.dtEnc.Rows(0).Item("NombreComercial") = client(0).NombreComercial
                                    oBook_Document.dtEnc.Rows(0).Item("RazonSocial") = client(0).RazonSocial
                                    oBook_Document.dtEnc.Rows(0).Item("RegimenFiscalReceptor") = client(0).RegimenFiscalReceptor
                                    oBook_Document.dtEnc.Rows(0).Item("CodigoPostal") = client(0).CodigoPostal
                                    ' Whenever the header is rewritten, ExportacionSAT is also
                                    ' reset to "01".
                                    oBook_Document.dtEnc.Rows(0).Item("ExportacionSAT") = "01"

                                    ' Detail lines are only revisited when the header changed. A
                                    ' document whose header already matches is left untouched,
                                    ' even if its product tax settings differ.
                                    For rowRunner2 As Integer = 0 To oBook_Document.dtDet.Rows.Count - 1
                                        Dim claveProductoClaveIdentificacion As String = oBook_Document.dtDet.Rows(rowRunner2).Item("ClaveProducto").ToString()
                                        Dim producto As CLS_ProductInfo = Nothing
                                        If Not String.IsNullOrWhiteSpace(claveProductoClaveIdentificacion) Then
                                            producto = New CLS_ProductoBAL().GetProductoByClaveIdentificacion(claveProductoClaveIdentificacion)
                                        End If

                                        ' The line keeps its current ObjetoImpuesto when the
                                        ' product is missing, has a blank value, or already
                                        ' matches.
                                        If producto IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(producto.ObjetoImpuesto) AndAlso producto.ObjetoImpuesto <> oBook_Document.dtDet.Rows(rowRunner2).Item("ObjetoImpuesto").ToString() Then ' cargar si existe producto configurado con el mismo clave de indentificación
                                            oBook_Document.dtDet.Rows(rowRunner2).Item("ObjetoImpuesto") = producto.ObjetoImpuesto
                                        End If
                                    Next
                                    ' Saves header and detail changes together. Only saved
                                    ' documents count as updated.
                                    oBook_Document.Update()
                                    updatedCounter += 1
                                End If
                                XtraProgressControl1.PerformStep()
                                Application.DoEvents()
                            End If
                        Next
                        If facturasRequierenActualizacionContador > 0 Then
                            MessageBox.Show(String.Format("{0} facturas fijas requieren ser actualizadas manualmente por no tener asignado un IDCliente o por existir más de un registro en eClient, se listan a continuación los Ids: {1}", facturasRequierenActualizacionContador, String.Join(",", facturasRequierenActualizacion)), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                        LoadData()
                        ' Whatever is neither saved nor sent to manual handling is counted as
                        ' unchanged. With 10 selected, 6 updated and 2 manual, this gives 10 - (6
                        ' + 2) = 2.
                        Dim sinCambios As Integer = CheckMarkGridSelection.SelectedCount - (updatedCounter + facturasRequierenActualizacionContador)
                        MessageBox.Show(String.Format("Proceso terminado correctamente. {0}{1} de {2} actualizados correctamente. {0}{3} de {2} requieren actualización manual. {0}{4} de {2} no requirió actualización.", Environment.NewLine, updatedCounter, CheckMarkGridSelection.SelectedCount, facturasRequierenActualizacionContador, sinCambios), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Catch ex As Exception
                    ' An exception ends the loop at the failing row. Rows after it are not
                    ' processed, and no summary is shown.
                    MessageBox.Show(String.Format("UpdateCustomerDataBarButtonItem_ItemClick: {0}", ex.Message))
                Finally
                    XtraProgressControl1.Visible = False
                    ' The selection is cleared even after an error, so the user must re-check rows
                    ' before running it again.
                    CheckMarkGridSelection.ClearSelection()
                    SetProgramMessage("")
                    Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If

        End Sub

#End Region


#Region "Propiedades"
' RFC is declared in xFEC840111.LoadNuevaEditarEliminar.vb; built once there.
#If False Then
        ''' <summary>
        ''' This block is never compiled because of the False condition.
        ''' </summary>
        Public Property RFC As String
#End If

#End Region

    End Class
End Namespace
