' Shows fixed-invoice documents in a banded grid and lets the user create, edit, delete and save
' them. The Load handler runs its setup once: it restores the grid layout, checks that folio
' series exist, verifies the fixed-invoice book, loads the data, builds the check-mark selection
' helpers, reads the template view id and permissions, and looks up the header table name. Each
' toolbar handler clears the shared bEnableEvents flag on entry and restores it in Finally, so a
' second click is ignored while one is running. The wait cursor and status message are also reset
' there. New and Edit open xEBC110014 modally and reload the grid only when it returns OK; Delete
' removes the document through CLS_Book_Document and then reloads. The grid layout is saved on
' closing to the same LayoutPath that Load reads.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessEntities
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessEntities
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports CFDLib
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports DevExpress.XtraBars
Imports DevExpress.Utils.Menu
Imports LORVAVEX.EVRERA

Namespace Forms
Partial Public Class xFEC840111
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager

#Region " Miembros "

#End Region

#Region " Propiedades "

    Public Property RFC As String
        Get
            Return m_RFC
        End Get
        Set(value As String)
            m_RFC = value
        End Set
    End Property

    ''' <summary>
    ''' When this is greater than zero at load time, the apply button's caption changes, so it must
    ''' be set before the form is shown.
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

#Region " Eventos "

    ''' <summary>
    ''' Serves both the initial and final date editors. Any exception from FilterGrid is shown as an
    ''' information message instead of propagating, and the cursor is restored either way. This
    ''' handler does not consult bEnableEvents.
    ''' </summary>
    Private Sub InitialDateBarEditItem_EditValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles InitialDateBarEditItem.EditValueChanged, FinalDateBarEditItem.EditValueChanged
        Me.Cursor = Cursors.WaitCursor
        Try
            FilterGrid()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the grid through LoadData with no guard flag, cursor change or error handling of its
    ''' own.
    ''' </summary>
    Private Sub AllBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AllBarButtonItem.ItemClick
        LoadData()
    End Sub


    ''' <summary>
    ''' Writes to the same LayoutPath the Load handler restores from, so the next opening shows this
    ''' layout.
    ''' </summary>
    Private Sub xFEC840010_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Objects     : Guarda la posición de las columnas, filtros y ordenacion
        'Parameters  : Ninguno
        'Returns     : Ninguno
        'Notes       : Ninguno

        FacturasFijasBandedGridView.SaveLayoutToXml(LayoutPath)
    End Sub

    Private Sub xFEC840010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Objects     : Carga el form
        'Parameters  : Ninguno
        'Returns     : Ninguno
        'Notes       : Ninguno

        If bStart Then
            ' Cleared before anything else so the setup body runs only once per form instance.
            bStart = False
            If bEnableEvents Then
                ' While false, every toolbar handler skips its work; the Finally block below turns
                ' it back on.
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                ' Lets the wait cursor and captions paint before the long setup starts.
                Application.DoEvents()

                FormNameBarStaticItem.Caption = Me.Name
                UserNameBarStaticItem.Caption = String.Empty

                Try
                    ' The form is shown and sized to 790 by 580 first, so it is visible while the
                    ' data loads.
                    Show()
                    Size = New Size(790, 580)

                    ' On the first run there is no file yet, so the designer layout is written
                    ' out; every later load then finds a file to restore.
                    If System.IO.File.Exists(LayoutPath) Then
                        FacturasFijasBandedGridView.RestoreLayoutFromXml(LayoutPath)
                    Else
                        FacturasFijasBandedGridView.SaveLayoutToXml(LayoutPath)
                    End If

                    '********************************************************************************
                    ' Verificamos si existe alguna configuracion de series con las que podamos trabajar
                    Dim SerieBAL As New CLS_SerieBAL
                    Dim ListSerieInfo As List(Of CLS_SerieInfo)

                    ListSerieInfo = SerieBAL.GetSeries
                    ' When GetSeries returns Nothing or an empty list, all setup below is skipped.
                    ' Only the message is shown, and Viewid, TableName and both selection helpers
                    ' stay unassigned.
                    If Not (ListSerieInfo Is Nothing) AndAlso (ListSerieInfo.Count > 0) Then

                        'Se verifica que exista el book de facturas fijas
                        Dim FacturasFijasBAL As New CLS_FacturasFijasBAL()
                        SetProgramMessage("Verificando si existe el book de prefacturas fijas...")
                        ' The book check comes before LoadPeriodicidad and LoadData in this
                        ' sequence.
                        FacturasFijasBAL.VerifyFacturasFijas()

                        LoadPeriodicidad()
                        LoadData()

                        'Se crean los objetos para controlar el renglón marcado
                        CheckMarkGridSelection = New GridBandedCheckMarksSelection(FacturasFijasBandedGridView)

                        'Obtenemos el identificador de la plantilla para la configuracion general en facturas fijas
                        Dim GeneralConfigBAL As New CLS_GeneralConfigBAL With {.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString}
                        Dim GeneralConfigInfo As CLS_GeneralConfigInfo = GeneralConfigBAL.LoadGeneralConfiguracion

                        ' A positive value here becomes the TemplateId of the capture dialog in
                        ' the New and Edit handlers; zero or less leaves the dialog's own
                        ' template.
                        Viewid = GeneralConfigInfo.IdVistaFacturasFijas

                        LoadUserPermissions()

                        'Obtenemos el nombre de la tabla cabeza del book de facturas fijas
                        Dim BookBAL As New CLS_Book
                        Dim bookinfo As CLS_BookInfo
                        bookinfo = BookBAL.GetBook("eFact_FacturasFijas")
                        ' The book is looked up by the literal name "eFact_FacturasFijas", the
                        ' same name the New, Edit and Delete handlers use.
                        TableName = bookinfo.HeaderTableName

                        'Al seleccionar proceder el botón de aplicar a pedido se actualizara
                        If FolioPedido > 0 Then
                            AplicarBarButtonItem.Caption = "Aplicar a Pedido"
                        End If


                        ' A second selection helper built on the same grid view as
                        ' CheckMarkGridSelection.
                        TempGridCheckMarksSelection = New GridCheckMarksSelection(FacturasFijasBandedGridView)
                    Else
                        MessageBox.Show("No podrá utilizar esta opción hasta que haya configurado series de folios en la configuracion básica.")
                    End If
                Catch ex As Exception
                    ' Any failing step is reported with the handler name as prefix; the Finally
                    ' block still runs.
                    MessageBox.Show(String.Format("xFEC840010_Load: {0}", ex.Message))
                Finally
                    SetProgramMessage("")
                    ' Restored even after an error or a missing series configuration, so the
                    ' toolbar stays usable.
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub NuevaBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles NuevaBarButtonItem.ItemClick
        'Objects     : Muestra el formulario para la captura de un nuevo documento
        'Parameters  : Ninguno
        'Returns     : Ninguno
        'Notes       : Ninguno

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Abriendo el formulario de captura de documentos...")


                'Obtenemos el identificador del book de facturas fijas
                Dim bookBal As New CLS_Book
                ' Resolved by name on every click rather than kept from Load.
                Dim FacturasFijasBookId As Integer = bookBal.GetId("eFact_FacturasFijas")


                'mostramos el formulario para que se capturen documentos nuevos
                Using xEBCPlantillaFacturasFijas As New xEBC110014 With {.BookId = FacturasFijasBookId, .OnlyOneDocument = True}
                    With xEBCPlantillaFacturasFijas
                        .WindowState = FormWindowState.Maximized

                        'Validamos si tiene alguna plantilla asociada
                        If Viewid > 0 Then
                            xEBCPlantillaFacturasFijas.TemplateId = Viewid
                        End If


                        ' Cancelling the dialog leaves the grid as it was; only OK triggers a
                        ' reload.
                        If .ShowDialog = DialogResult.OK Then
                            'ActualizarDatos al nuevo registro
                            LoadData()
                        End If
                    End With
                End Using
            Catch ex As Exception
                MessageBox.Show(String.Format("NuevaBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub EditarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick
        'Objects     : Muestra el formulario para la edición de un documento
        'Parameters  : Ninguno
        'Returns     : Ninguno
        'Notes       : Ninguno

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                ' With no focused row, the click does nothing and shows no message.
                If FacturasFijasBandedGridView.GetFocusedRow IsNot Nothing Then

                    ' The id comes from IdGridColumn of the focused row; if the cell is empty,
                    ' CInt throws and the Catch below reports it.
                    Dim DocumentNumber As Integer = CInt(FacturasFijasBandedGridView.GetFocusedRowCellValue(IdGridColumn))

                    'Obtenemos el identificador del book de facturas fijas
                    Dim bookBal As New CLS_Book
                    Dim FacturasFijasBookId As Integer = bookBal.GetId("eFact_FacturasFijas")


                    'mostramos el formulario para editar el documento seleccionado
                    Using xEBCPlantillaFacturasFijas As New xEBC110014 With {.BookId = FacturasFijasBookId, .OnlyOneDocument = True, .DocumentNumber = DocumentNumber}
                        With xEBCPlantillaFacturasFijas
                            'Validamos si tiene alguna plantilla asociada
                            If Viewid > 0 Then
                                xEBCPlantillaFacturasFijas.TemplateId = Viewid
                            End If

                            .WindowState = FormWindowState.Maximized
                            If .ShowDialog = DialogResult.OK Then
                                LoadData()
                            End If
                        End With
                    End Using
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("EditarBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub EliminarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EliminarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If FacturasFijasBandedGridView.GetFocusedRow IsNot Nothing Then
                    Dim DocNumber As Integer

                    DocNumber = CInt(FacturasFijasBandedGridView.GetFocusedRowCellValue(IdGridColumn))
                    ' Answering No skips the lookup and delete entirely and leaves the grid
                    ' untouched.
                    If MessageBox.Show(String.Format("Confirma que desea eliminar el documento {0}?", DocNumber), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                        SetProgramMessage("Buscando documento seleccionado...")
                        Dim BookBAL As New CLS_Book
                        Dim Bookinfo As CLS_BookInfo

                        Bookinfo = BookBAL.GetBook("eFact_FacturasFijas")

                        ' The document object is bound to the book definition and positioned on
                        ' the chosen number before Delete runs.
                        Dim BookDocument As New CLS_Book_Document(Bookinfo)
                        BookDocument.SetNumDocto(DocNumber)

                        SetProgramMessage("Borramos el documento...")
                        BookDocument.Delete()

                        MessageBox.Show("Documento borrado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        ' Reloaded only after a successful delete; if Delete throws, the Catch
                        ' reports it and the grid is not refreshed.
                        LoadData()
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("EliminarBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub


    Private Sub SaveBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                ' Moving focus off the grid ends any open cell editor, so its pending value is
                ' posted before the dataset update.
                RibbonControl.Focus()

                BookDataset.Update()

                ' Reached only if Update did not throw; answering Yes closes the form, which also
                ' saves the grid layout in FormClosing.
                If MessageBox.Show("Cambios guardados correctamente. Desea cerrar la ventana?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes Then
                    Close()
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("SaveBarButtonItem_ItemClick: {0}", ex.Message))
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
