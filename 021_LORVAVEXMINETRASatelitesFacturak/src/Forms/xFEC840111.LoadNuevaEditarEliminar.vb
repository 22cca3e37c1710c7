' Runs a ribbon form that lists the documents of the "eFact_FacturasFijas" book in a banded grid,
' and lets the user add, edit, delete and save them. The first Load restores the saved grid layout
' and checks that folio series exist. It then verifies the book, loads the data and selection
' helpers, and reads the view id, permissions and header table name. New and Edit open the
' xEBC110014 capture dialog for that book and reload the grid when it returns OK. Every ribbon
' action except All is wrapped in the bEnableEvents flag, so while one runs, other clicks are
' ignored.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDGeneration
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

Namespace Forms
Partial Public Class xFEC840111
   Inherits eBookGeneralRibbonForm

#Region "Propiedades"
   Public Property RFC As String
      Get
         Return m_RFC
      End Get
      Set(value As String)
         m_RFC = value
      End Set
   End Property

   ''' <summary>
   ''' When this is greater than zero at Load time, the Apply button caption becomes "Aplicar a
   ''' Pedido"; it must be set before the form loads for that to happen.
   ''' </summary>
   Public Property FolioPedido As Integer
      Get
         Return m_FolioPedido
      End Get
      Set(value As Integer)
         m_FolioPedido = value
      End Set
   End Property

#End Region

#Region "Atributos"

   Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager

#End Region

#Region "User Implementation"

   ''' <summary>
   ''' One handler serves both date editors, so a change to either bound refilters the grid through
   ''' FilterGrid. A failure is shown as an information box instead of escaping the event, and the
   ''' cursor is reset in Finally either way.
   ''' </summary>
   Private Sub InitialDateBarEditItem_EditValueChanged(ByVal sender As System.Object,
                                                       ByVal e As System.EventArgs) _
                                                       Handles InitialDateBarEditItem.EditValueChanged, FinalDateBarEditItem.EditValueChanged
      Me.Cursor = Cursors.WaitCursor
      Try
         FilterGrid()

      Catch ex As Exception
         MessageBox.Show(ex.Message,
                         "INFORMACION",
                         MessageBoxButtons.OK,
                         MessageBoxIcon.Information)
      Finally
         Me.Cursor = Cursors.Default
      End Try

   End Sub
   ''' <summary>
   ''' Reloads the grid through LoadData; unlike the other ribbon handlers, it does not check or
   ''' clear bEnableEvents.
   ''' </summary>
   Private Sub AllBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) _
       Handles AllBarButtonItem.ItemClick
      Call LoadData()
   End Sub

   Private Sub xFEC840010_FormClosing(ByVal sender As Object,
                                    ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                 Handles Me.FormClosing
      ' Writes the user's current column layout to LayoutPath, which Load restores on the next
      ' opening.
      FacturasFijasBandedGridView.SaveLayoutToXml(LayoutPath)

   End Sub
   Private Sub xFEC840010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

      ' bStart limits the setup to the first time Load fires. Clearing bEnableEvents makes the
      ' ribbon handlers ignore clicks until the Finally block sets it back.
      If bStart Then
         bStart = False
         If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            ' Lets the wait cursor and the caption changes paint before the slow work below
            ' begins.
            Application.DoEvents()


            FormNameBarStaticItem.Caption = Me.Name
            UserNameBarStaticItem.Caption = ""

            Try
               Me.Show()
               Me.Size = New Size(790, 580)

               ' The first run saves the designer's default layout so the file exists; later runs
               ' apply whatever layout was saved on close.
               If IO.File.Exists(LayoutPath) Then
                  FacturasFijasBandedGridView.RestoreLayoutFromXml(LayoutPath)
               Else
                  FacturasFijasBandedGridView.SaveLayoutToXml(LayoutPath)
               End If


               ' The rest of the setup needs at least one folio series. A null or empty list skips
               ' all of it and shows a message, which leaves the grid unloaded and Viewid unset.
               Dim seriesList As List(Of CLS_SerieInfo) = New CLS_SerieBAL().GetSeries()
               If seriesList IsNot Nothing AndAlso seriesList.Count > 0 Then
                  Dim facturacionBAL As New CLS_FacturasFijasBAL()
                  SetProgramMessage("Verificando si existe el book de prefacturas fijas...")
                  ' The book is verified before LoadPeriodicidad and LoadData read from it.
                  facturacionBAL.VerifyFacturasFijas()

                  LoadPeriodicidad()

                  LoadData()
                  ' The check-mark selection is attached after LoadData, so it works on the view
                  ' once the rows are present.
                  CheckMarkGridSelection = New GridBandedCheckMarksSelection(Me.FacturasFijasBandedGridView)
                  Dim generalBAL As New CLS_GeneralConfigBAL() With {.ConnectionString = CONFIG.SystemConnectionString}
                  Dim info As CLS_GeneralConfigInfo = generalBAL.LoadGeneralConfiguracion()
                  ' Viewid comes from the general configuration; New and Edit pass it to the
                  ' capture dialog as TemplateId only when it is above zero.
                  Me.Viewid = info.IdVistaFacturasFijas

                  LoadUserPermissions()

                  Dim book_Impl As New CLS_Book()
                  Dim pedidoFijoInfo As CLS_BookInfo = book_Impl.GetBook("eFact_FacturasFijas")
                  Me.TableName = pedidoFijoInfo.HeaderTableName

                  If Me.FolioPedido > 0 Then
                     Me.AplicarBarButtonItem.Caption = "Aplicar a Pedido"
                  End If
                  TempGridCheckMarksSelection = New GridCheckMarksSelection(FacturasFijasBandedGridView)

               Else
                  MessageBox.Show("No podrá utilizar esta opción hasta que haya configurado series de folios en la configuracion básica.")
               End If
            Catch ex As Exception
               ' Any exception stops the remaining setup steps at that point, but Finally still
               ' clears the status message and re-enables events.
               MessageBox.Show($"xFEC840010_Load: {ex.Message}")
            Finally
               SetProgramMessage("")
               bEnableEvents = True
               Me.Cursor = Cursors.Default
            End Try
         End If
      End If
   End Sub

   Private Sub NuevaBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) _
      Handles NuevaBarButtonItem.ItemClick

      ' Guard shared by all action handlers. A click that arrives while another action is running
      ' is dropped, not queued.
      If bEnableEvents Then
         bEnableEvents = False
         Me.Cursor = Cursors.WaitCursor
         Try
            SetProgramMessage("Abriendo el formulario de captura de documentos...")
            ' The book id is looked up by name on every click, not cached from Load.
            Dim idbook As Integer = New CLS_Book().GetId("eFact_FacturasFijas")
            ' No DocumentNumber is given, so the dialog captures a new document. The Using block
            ' disposes the dialog after ShowDialog returns.
            Using FrmCapture = New eBook.xEBC110014() With {.BookId = idbook, .OnlyOneDocument = True}
               FrmCapture.WindowState = FormWindowState.Maximized
               If Me.Viewid > 0 Then
                  FrmCapture.TemplateId = Me.Viewid
               End If
               ' Only an OK result reloads the grid; a cancelled dialog leaves the current rows as
               ' they were.
               If FrmCapture.ShowDialog = DialogResult.OK Then
                  LoadData()
               End If
            End Using


         Catch ex As Exception
            MessageBox.Show($"NuevaBarButtonItem_ItemClick: {ex.Message}")
         Finally
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
         End Try
      End If

   End Sub

   Private Sub EditarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) _
       Handles EditarBarButtonItem.ItemClick
      If bEnableEvents Then
         bEnableEvents = False
         Me.Cursor = Cursors.WaitCursor
         Try
            ' With no focused row the click does nothing and shows no message.
            If Not Me.FacturasFijasBandedGridView.GetFocusedRow() Is Nothing Then
               ' The Id column value is the document number passed to the dialog. If CInt fails on
               ' an empty cell, the Catch below reports it.
               Dim numDocto As Int32 = CInt(Me.FacturasFijasBandedGridView.GetFocusedRowCellValue(IdGridColumn))
               Dim idbook As Integer = New CLS_Book().GetId("eFact_FacturasFijas")
               Using FrmCapture = New eBook.xEBC110014() With {.BookId = idbook, .OnlyOneDocument = True, .DocumentNumber = numDocto}
                  If Me.Viewid > 0 Then
                     FrmCapture.TemplateId = Me.Viewid
                  End If
                  FrmCapture.WindowState = FormWindowState.Maximized
                  If FrmCapture.ShowDialog = DialogResult.OK Then
                     LoadData()
                  End If
               End Using
            End If

         Catch ex As Exception
            MessageBox.Show($"EditarBarButtonItem_ItemClick: {ex.Message}")
         Finally
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
         End Try
      End If

   End Sub

   Private Sub EliminarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) _
       Handles EliminarBarButtonItem.ItemClick
      If bEnableEvents Then
         bEnableEvents = False
         Me.Cursor = Cursors.WaitCursor
         Try
            If Not Me.FacturasFijasBandedGridView.GetFocusedRow() Is Nothing Then
               Dim numDocto As Integer = CInt(Me.FacturasFijasBandedGridView.GetFocusedRowCellValue(IdGridColumn))
               ' Nothing is deleted unless the user answers Yes; No ends the handler with the grid
               ' unchanged.
               If MessageBox.Show($"Confirma que desea eliminar el documento {numDocto}?",
                                  "Pregunta",
                                  MessageBoxButtons.YesNo,
                                  MessageBoxIcon.Question) = DialogResult.Yes Then
                  SetProgramMessage("Buscando documento seleccionado...")
                  Dim _book As CLS_BookInfo = New CLS_Book().GetBook("eFact_FacturasFijas")
                  ' The document object is bound to the book definition, and SetNumDocto must be
                  ' called before Delete so it knows which record to remove.
                  Dim DocumentOBJ As New CLS_Book_Document(_book)
                  DocumentOBJ.SetNumDocto(numDocto)
                  SetProgramMessage("Borramos el documento...")
                  DocumentOBJ.Delete()
                  MessageBox.Show("Documento borrado correctamente.",
                                  "Información",
                                  MessageBoxButtons.OK,
                                  MessageBoxIcon.Information)
                  ' Reloads the grid after the confirmation message, so the deleted row
                  ' disappears.
                  LoadData()
               End If
            End If
         Catch ex As Exception
            MessageBox.Show($"EliminarBarButtonItem_ItemClick: {ex.Message}")
         Finally
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
         End Try
      End If
   End Sub
   Private Sub SaveBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) _
       Handles SaveBarButtonItem.ItemClick
      If bEnableEvents Then
         bEnableEvents = False
         Me.Cursor = Cursors.WaitCursor
         Try
            ' Moving focus to the ribbon takes it off the grid, so an in-progress cell edit ends
            ' before BookDataset.Update writes the pending changes.
            Me.RibbonControl.Focus()
            Me.BookDataset.Update()
            If MessageBox.Show("Cambios guardados correctamente. Desea cerrar la ventana?",
                               "Información",
                               MessageBoxButtons.YesNo,
                               MessageBoxIcon.Information) = DialogResult.Yes Then
               ' Closing raises FormClosing, which saves the grid layout.
               Me.Close()
            End If

         Catch ex As Exception
            MessageBox.Show($"SaveBarButtonItem_ItemClick: {ex.Message}")
         Finally
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
         End Try
      End If

   End Sub

#End Region

End Class
End Namespace
