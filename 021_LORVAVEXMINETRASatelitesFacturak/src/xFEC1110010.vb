' Edits four columns (Impuesto, TipoFactor, TasaOCuota, Importe) of a DataRow that the caller
' hands in through EditingRow before showing the form. On load, the row's values are copied into
' the editors. The save button checks that every editor has text, writes the texts back into that
' same row, and closes with DialogResult.OK. A validation failure is raised as an exception, which
' the save handler catches and shows in a message box. In that case the form stays open with focus
' on the empty editor.
Option Explicit On
Option Strict On

Partial Public Class xFEC1110010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Friend WithEvents LayoutControlItem131 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem132 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem133 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem134 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem135 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem136 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem137 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem138 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem139 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem140 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem141 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem142 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem143 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem144 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem145 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem146 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem147 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem148 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem149 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem150 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem151 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem152 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem153 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem154 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem155 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem156 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem157 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem158 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem159 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem160 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem161 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem162 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem163 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem164 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem165 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem166 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem167 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem168 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ImporteTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem176 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TasaOCuotaTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem169 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' Although the name ends in TextEdit, this is a ComboBoxEdit, as is TipoFactorTextEdit below.
    ''' Only its Text is read and written, so a value typed in freely is accepted as well as one
    ''' picked from the list.
    ''' </summary>
    Friend WithEvents ImpuestoTextEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents TipoFactorTextEdit As DevExpress.XtraEditors.ComboBoxEdit

#Region "Declarations"
    ''' <summary>
    ''' This holds a reference to the caller's row, not a copy, so a save changes the caller's data
    ''' directly.
    ''' </summary>
    Private _EditingRow As DataRow
    Public Property EditingRow() As DataRow
        Get
            Return _EditingRow
        End Get
        Set(ByVal value As DataRow)
            _EditingRow = value
        End Set
    End Property
#End Region

    Private Sub xFEC1110010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' With no row set, the editors are left as they are and only the caption below is
            ' filled in.
            If Not EditingRow Is Nothing Then
                ' A DBNull column turns into an empty string through ToString. Such a field loads
                ' blank and would stop a save until it is filled in.
                Me.ImpuestoTextEdit.Text = EditingRow.Item("Impuesto").ToString()
                Me.TipoFactorTextEdit.Text = EditingRow.Item("TipoFactor").ToString()
                Me.TasaOCuotaTextEdit.Text = EditingRow.Item("TasaOCuota").ToString()
                Me.ImporteTextEdit.Text = EditingRow.Item("Importe").ToString()

            End If
            Me.FormNameBarStaticItem.Caption = Me.Name

        Catch exp As Exception
            MessageBox.Show(exp.Message, "Infomación", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub SaveBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Try
            ' FormIsValid either returns True or throws; it never returns False. A failed check
            ' therefore skips the writes and lands in the Catch below, which shows its message.
            If FormIsValid() Then


                ' Each editor's text is assigned as a string. If a column has a different data
                ' type, the DataRow handles the conversion. An exception raised there is shown by
                ' the Catch, and the form does not close.
                EditingRow.Item("Impuesto") = ImpuestoTextEdit.Text
                EditingRow.Item("TipoFactor") = TipoFactorTextEdit.Text
                EditingRow.Item("TasaOCuota") = TasaOCuotaTextEdit.Text
                EditingRow.Item("Importe") = ImporteTextEdit.Text

                ' Setting DialogResult to OK lets a caller that used ShowDialog tell a saved row
                ' from a cancelled dialog.
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch exp As Exception
            MessageBox.Show(exp.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Fields are checked in a fixed order, so only the first empty one gets focus and its message.
    ''' IsNullOrEmpty does not trim, so text made only of spaces passes.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(ImpuestoTextEdit.Text) Then
                ImpuestoTextEdit.Focus()
                Throw New System.Exception("El campo Impuesto es obligatorio.")
            End If

            If String.IsNullOrEmpty(TipoFactorTextEdit.Text) Then
                TipoFactorTextEdit.Focus()
                Throw New System.Exception("El campo TipoFactor es obligatorio.")
            End If

            If String.IsNullOrEmpty(TasaOCuotaTextEdit.Text) Then
                TasaOCuotaTextEdit.Focus()
                Throw New System.Exception("El campo TasaOCuota es obligatorio.")
            End If

            If String.IsNullOrEmpty(ImporteTextEdit.Text) Then
                ImporteTextEdit.Focus()
                Throw New System.Exception("El campo ImporteText es obligatorio.")
            End If
            Return True
        Catch exp As Exception
            ' The exception is rethrown with its message only, dropping the original type and
            ' stack trace. The save handler only displays Message, so the user still sees the same
            ' text.
            Throw New System.Exception(exp.Message)
        End Try
    End Function
End Class
