Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
''' <summary>
''' Grid window for the specific descriptions of one operation. The grid is read-only, so every add,
''' edit or delete goes through the buttons and the xFEC950010 dialog, and each change is written
''' with BookDataset.Update right away.
''' </summary>
Public Class xFEC940010

    ' Variables privadas
    Private BookDataset As CLS_BookDataset
    ''' <summary>
    ''' Stays 0 until set, and then Load lists the rows whose OperacionID is 0.
    ''' </summary>
    Private m_OperationID As Integer

    ' Propiedades publicas
    Public Property OperationID() As Integer
        Get
            OperationID = m_OperationID
        End Get
        Set(ByVal Value As Integer)
            ' Set this before the form loads, because Load uses it once to filter the book.
            ' Changing it later does not reload the grid. New rows would take the new value while
            ' the listed rows keep the old filter.
            m_OperationID = Value
        End Set
    End Property
    ''' <summary>
    ''' bStart limits loading to the first Load. The dataset is built with the filter "OperacionID =
    ''' n", so only rows of this operation are read and shown. Errors are shown in a message box and
    ''' leave the grid without data.
    ''' </summary>
    Private Sub xFEC940010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Si se esta arrancando el formulario
        If (bStart) Then

            ' Que ya no es un inicio
            bStart = False

            ' Habilitar los eventos
            If (bEnableEvents) Then

                ' Evitar perdida de tiempo
                bEnableEvents = False

                ' Inhabilitar los eventos
                Try

                    ' Mostrar mensaje en el area de estado del formulario
                    MyBase.SetProgramMessage("Cargando las descripciones especificas de esta mercancia...")

                    ' Creando el dataset de la Relación del Libro
                    BookDataset = New CLS_BookDataset(Satelites.Facturak.BusinessLayer.Complementos.CLS_DescripcionEspecificaBAL.BookName, String.Format("OperacionID = {0}", m_OperationID))

                    ' Ajustando el datasource del grid con la tabla del libro
                    ComplementoGridControl.DataSource = BookDataset.HeaderTable

                Catch ex As Exception
                    ' Mostrar los mensajes de error
                    MessageBox.Show(ex.Message)
                Finally
                    ' Quitar el mensaje en el area de estado del formulario
                    MyBase.SetProgramMessage("")
                    ' Restablecer el puntero del cursor del mouse
                    Me.Cursor = Cursors.Default
                    ' Ya puede aceptar eventos
                    bEnableEvents = True
                End Try

            End If

        End If

    End Sub

    ''' <summary>
    ''' The new row is added to the table only after the dialog returns OK. On cancel it is dropped
    ''' and nothing is written. OperacionId is set first so the row belongs to the operation this
    ''' form shows.
    ''' </summary>
    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick

        ' Habilitar los eventos
        If (bEnableEvents) Then

            ' Clearing bEnableEvents makes a second click ignored while this one runs. Finally
            ' sets it back even when the dialog or Update throws.
            bEnableEvents = False

            ' Inhabilitar los eventos
            Try

                ' Mostrar mensaje en el area de estado del formulario
                MyBase.SetProgramMessage("Abriendo la edición del registro nuevo...")

                ' Creando un nuevo registro
                Dim oNewRow As DataRow = BookDataset.HeaderTable.NewRow

                ' Asignando valores por default al registro
                oNewRow("OperacionId") = m_OperationID

                ' Editando el registro
                Using Form As New xFEC950010

                    ' Asignando el registro al formulario 
                    Form.EditingRow = oNewRow

                    ' Editando el registro
                    If (CType(Form, DevExpress.XtraEditors.XtraForm).ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then

                        ' Agregando el registro a la tabla
                        BookDataset.HeaderTable.Rows.Add(oNewRow)

                        ' Actualizando la informacion
                        BookDataset.Update()

                        ' Refrescando la informacion en el grid
                        ComplementoGridView.RefreshData()

                        ' Refrescar la pantalla
                        Application.DoEvents()

                    End If

                End Using

            Catch ex As Exception
                ' Mostrar los mensajes de error
                MessageBox.Show(ex.Message)
            Finally
                ' Quitar el mensaje en el area de estado del formulario
                MyBase.SetProgramMessage("")
                ' Restablecer el puntero del cursor del mouse
                Me.Cursor = Cursors.Default
                ' Ya puede aceptar eventos
                bEnableEvents = True
            End Try

        End If

    End Sub

    ''' <summary>
    ''' The dialog edits the focused row in place. Update is called only on OK. With no focused row
    ''' nothing happens.
    ''' </summary>
    Private Sub EditarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarBarButtonItem.ItemClick

        ' Habilitar los eventos
        If (bEnableEvents) Then

            ' Same guard as Agregar, so that a double click and the button cannot open two dialogs
            ' at once.
            bEnableEvents = False

            ' Inhabilitar los eventos
            Try

                ' Mostrar mensaje en el area de estado del formulario
                MyBase.SetProgramMessage("Editando el registro actual...")

                ' Verificando que exista algun registro activo
                If (ComplementoGridView.GetFocusedDataRow IsNot Nothing) Then

                    ' Obteniendo el DataRow actual
                    Dim oEditingDataRow As DataRow = ComplementoGridView.GetFocusedDataRow

                    ' Verificando que hay un DataRow que editar
                    If (oEditingDataRow IsNot Nothing) Then

                        ' Editando el registro
                        Using Form As New xFEC950010

                            ' Asignando el registro al formulario 
                            Form.EditingRow = oEditingDataRow

                            ' Editando el registro
                            If (CType(Form, DevExpress.XtraEditors.XtraForm).ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then

                                ' Actualizando la informacion
                                BookDataset.Update()

                                ' Refrescando la informacion en el grid
                                ComplementoGridView.RefreshData()

                                ' Refrescar la pantalla
                                Application.DoEvents()

                            End If

                        End Using

                    End If

                End If

            Catch ex As Exception
                ' Mostrar los mensajes de error
                MessageBox.Show(ex.Message)
            Finally
                ' Quitar el mensaje en el area de estado del formulario
                MyBase.SetProgramMessage("")
                ' Restablecer el puntero del cursor del mouse
                Me.Cursor = Cursors.Default
                ' Ya puede aceptar eventos
                bEnableEvents = True
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Delete only marks the row as deleted, and Update is what sends the deletion. Nothing is
    ''' touched unless the user answers Yes.
    ''' </summary>
    Private Sub BorrarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BorrarBarButtonItem.ItemClick

        ' Habilitar los eventos
        If (bEnableEvents) Then

            ' Same guard as Agregar. It is always restored in Finally.
            bEnableEvents = False

            ' Inhabilitar los eventos
            Try

                ' Mostrar mensaje en el area de estado del formulario
                MyBase.SetProgramMessage("Borrando el registro seleccionado...")

                ' Verificando que exista algun registro activo
                If (ComplementoGridView.GetFocusedDataRow IsNot Nothing) Then

                    ' Obteniendo el DataRow actual
                    Dim oEditingDataRow As DataRow = ComplementoGridView.GetFocusedDataRow

                    ' Verificando que hay un DataRow que borrar
                    If (oEditingDataRow IsNot Nothing) Then

                        ' Preguntando si es que desea borrar el registro
                        If (MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then

                            ' Borrando la partida
                            oEditingDataRow.Delete()

                            ' Actualizando la informacion
                            BookDataset.Update()

                            ' Refrescando la informacion en el grid
                            ComplementoGridView.RefreshData()

                            ' Refrescar la pantalla
                            Application.DoEvents()

                        End If

                    End If

                End If

            Catch ex As Exception
                ' Mostrar los mensajes de error
                MessageBox.Show(ex.Message)
            Finally
                ' Quitar el mensaje en el area de estado del formulario
                MyBase.SetProgramMessage("")
                ' Restablecer el puntero del cursor del mouse
                Me.Cursor = Cursors.Default
                ' Ya puede aceptar eventos
                bEnableEvents = True
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Going through PerformClick reuses the edit handler, so its guard and its focused-row checks
    ''' also apply here.
    ''' </summary>
    Private Sub ComplementoGridControl_DoubleClick(sender As Object, e As EventArgs) Handles ComplementoGridControl.DoubleClick

        ' Simulando que hace click en el boton de editar
        EditarBarButtonItem.PerformClick()

    End Sub

End Class
