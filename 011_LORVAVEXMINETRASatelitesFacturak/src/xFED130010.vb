' A dialog for editing one line item held in a caller-supplied DataRow (identification,
' description, quantity, unit, unit value, amount), alongside a tabular book control filtered to
' the part in IdParte. The caller sets IdParte and EditingRow before the form loads. Load points
' the book control at its book and copies the row's non-null columns into the text boxes. Save
' validates, writes the text boxes back into the same row, stamps IdParte onto the book's header
' rows when it is positive, and then closes with OK.
#Region " Imports "

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports System.ServiceModel
Imports System.Windows.Forms

#End Region

Public Class xFED130010

#Region " Component Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

#End Region

#Region " Properties "

    Public Property IdParte() As Integer
    Public Property EditingRow() As DataRow

#End Region

#Region " Form Events "

    Private Sub xFED130010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim t_Book As New CLS_Book

            ' The filter is built by concatenation, so IdParte 15 gives "IdParte = 15" and the
            ' default 0 gives "IdParte = 0"; the trailing empty string adds nothing.
            AduanaTabularBookXtraUserControl.PredefinedFilter = "IdParte = " & IdParte & ""
            ' The book id is looked up by name through CLS_Book.GetBook each time the form loads.
            AduanaTabularBookXtraUserControl.BookId = t_Book.GetBook(CLS_AduanaTercerosBAL.BookName).Id


            ' Pending window messages are processed before the text boxes are filled.
            Application.DoEvents()

            If EditingRow IsNot Nothing Then
                ' Each field is loaded from its own column when that column is not null.
                LoadEditingRow()

            End If

        Catch ex As Exception
            ' Load errors, including those rethrown by LoadEditingRow, only show a message; the
            ' form stays open with whatever fields were already filled.
            MessageBox.Show(String.Format("xFED130010_Load: {0}", ex.Message), "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub loadTables()
        Try

            Dim t_Book As New CLS_Book

            AduanaTabularBookXtraUserControl.BookId = t_Book.GetBook(CLS_ImpuestosTercerosBAL.BookName).Id

            AduanaTabularBookXtraUserControl.PredefinedFilter = "IdParte = " & _IdParte & ""


            Application.DoEvents()

        Catch ex As Exception
            MessageBox.Show(String.Format("loadTables: {0}", ex.Message), "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Each helper rethrows with its own name as a prefix, so a conversion failure shows as
    ''' "BarButtonItem1_ItemClick: LoadData: ...".
    ''' </summary>
    Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Try

            ' The row is written and the dialog closed only when the required fields pass. The
            ' numbers are converted before any column is written, so non-numeric text leaves the
            ' row unchanged and the dialog open.
            If IsValid() = True Then
                LoadData()
                ' DialogResult is set before closing so the caller sees OK only for a validated
                ' save; any other way of closing leaves it unset.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("BarButtonItem1_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Carga la informacion del editingrow
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadEditingRow()
        Try

            If IsDBNull(EditingRow("NoIdentificacion")) = False Then
                NoIdentificacionTextEdit.Text = EditingRow("NoIdentificacion").ToString
            End If

            If IsDBNull(EditingRow("Descripcion")) = False Then
                DescripcionTextEdit.Text = EditingRow("Descripcion").ToString
            End If

            If IsDBNull(EditingRow("Cantidad")) = False Then
                CantidadTextEdit.Text = EditingRow("Cantidad").ToString
            End If

            If IsDBNull(EditingRow("Unidad")) = False Then
                UnidadTextEdit.Text = EditingRow("Unidad").ToString
            End If

            If IsDBNull(EditingRow("ValorUnitario")) = False Then
                ValorUnitarioTextEdit.Text = EditingRow("ValorUnitario").ToString
            End If

            If IsDBNull(EditingRow("Importe")) = False Then
                ImporteTextEdit.Text = EditingRow("Importe").ToString
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("LoadEditingRow: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Funcion boleana que determina si las validaciones necesarias al guardar son correctas
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsValid() As Boolean
        ' Starting from False makes each Exit Function below return False; only reaching the
        ' Return gives True.
        IsValid = False
        Try

            ' IsNullOrEmpty lets whitespace-only text through, and because Descripcion is checked
            ' first, at most one message is shown per click.
            If String.IsNullOrEmpty(DescripcionTextEdit.Text) = True Then
                MessageBox.Show("El campo Descripcion es obligatorio", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If

            If String.IsNullOrEmpty(CantidadTextEdit.Text) = True Then
                MessageBox.Show("El campo Cantidad es obligatorio", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If

            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("IsValid: {0}", ex.Message))
        End Try
    End Function

    Private Sub LoadData()
        Try

            ' Both doubles default to 0 but are written only when their box has text, so a blank
            ' box keeps the column's previous value instead of writing 0.
            Dim valorUnitario As Double
            Dim importe As Double
            If String.IsNullOrEmpty(ValorUnitarioTextEdit.Text) = False Then
                valorUnitario = Convert.ToDouble(ValorUnitarioTextEdit.Text)
            End If
            If String.IsNullOrEmpty(ImporteTextEdit.Text) = False Then
                importe = Convert.ToDouble(ImporteTextEdit.Text)
            End If

            ' Text columns are always written, so an empty box stores an empty string rather than
            ' DBNull.
            EditingRow("NoIdentificacion") = NoIdentificacionTextEdit.Text
            EditingRow("Descripcion") = DescripcionTextEdit.Text
            ' Cantidad is stored as the raw text, leaving any conversion to the column's type.
            EditingRow("Cantidad") = CantidadTextEdit.Text
            EditingRow("Unidad") = UnidadTextEdit.Text
            If String.IsNullOrEmpty(ValorUnitarioTextEdit.Text) = False Then
                EditingRow("ValorUnitario") = valorUnitario
            End If
            If String.IsNullOrEmpty(ImporteTextEdit.Text) = False Then
                EditingRow("Importe") = importe
            End If

            ' With IdParte 0 the book is neither stamped nor updated; only the item row changes.
            If IdParte > 0 Then

                If AduanaTabularBookXtraUserControl.BookDataset IsNot Nothing Then
                    If AduanaTabularBookXtraUserControl.BookDataset.HeaderTable IsNot Nothing Then
                        If AduanaTabularBookXtraUserControl.BookDataset.HeaderTable.Rows.Count <> 0 Then
                            ' Selecting CurrentRows skips deleted rows, so only live header rows
                            ' get the part id.
                            For Each dRow As DataRow In AduanaTabularBookXtraUserControl.BookDataset.HeaderTable.Select("", Nothing, DataViewRowState.CurrentRows)
                                dRow("IdParte") = IdParte
                            Next
                            ' Update runs once, after every header row has been stamped.
                            AduanaTabularBookXtraUserControl.Update()
                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            Throw New Exception(String.Format("LoadData: {0}", ex.Message))
        End Try
    End Sub

    Private Sub XtraTabControl1_SelectedPageChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles XtraTabControl1.SelectedPageChanged
        Try
            ' The warning appears only for the second page while IdParte is 0; the page change
            ' itself is not cancelled.
            If IdParte = 0 Then
                Select Case XtraTabControl1.SelectedTabPageIndex
                    Case 1  'aduanas
                        MessageBox.Show(String.Format("Favor de guardar primero la informacion General.{0}Para agregar la informacion de Aduana", vbNewLine), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End Select
            End If

        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
