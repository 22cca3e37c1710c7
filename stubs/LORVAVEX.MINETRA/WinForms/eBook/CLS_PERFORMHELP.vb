' Stands in for the maker's framework class LORVAVEX.MINETRA.WinForms.eBook.CLS_PERFORMHELP: the help (lookup) of a field. It
' lists the rows of the help's table (its Field1..Field6 under Header1..Header6, under a filter), lets the user pick one and
' puts its first field into the control that asked for the help.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.WinForms.eBook
    Public Class CLS_PERFORMHELP
        Private ReadOnly Sender As Object
        Private ReadOnly Help As CLS_TabEstInfo
        Private ReadOnly MultiSelect As Boolean
        Private ReadOnly Filter As String
        Public Property FilterId As Integer
        Public Property ConnectionString As String = ""

        Public Sub New(sender As Object, help As CLS_TabEstInfo, multiSelect As Boolean, filter As String, Optional filterId As Integer = 0)
            Me.Sender = sender
            Me.Help = help
            Me.MultiSelect = multiSelect
            Me.Filter = filter
            Me.FilterId = filterId
        End Sub

        ''' <summary>Shows the help and writes the chosen row's first field into the asking control.</summary>
        Public Sub PerformHelp()
            Dim row = SelectFromHelp(Help, Filter)
            If row Is Nothing Then Return
            Dim value = row(Help.Field1)
            Dim c = TryCast(Sender, Control)
            If TypeOf Sender Is DevExpress.XtraEditors.BaseEdit Then
                CType(Sender, DevExpress.XtraEditors.BaseEdit).EditValue = value
            ElseIf c IsNot Nothing Then
                c.Text = Convert.ToString(value)
            End If
        End Sub

        ''' <summary>Shows the rows of the help's table under the filter; the row chosen, Nothing when cancelled.</summary>
        Public Function SelectFromHelp(help As CLS_TabEstInfo, filter As String) As DataRowView
            Dim fields = {help.Field1, help.Field2, help.Field3, help.Field4, help.Field5, help.Field6}.Where(Function(f) Not String.IsNullOrEmpty(f)).ToList()
            Dim headers = {help.Header1, help.Header2, help.Header3, help.Header4, help.Header5, help.Header6}
            Dim sql = String.Format("select * from {0}{1}", help.TableName, If(String.IsNullOrWhiteSpace(filter), "", " where " & filter))
            Dim view = Table(sql, ConnectionString).DefaultView
            Using f As New Form With {.Text = If(help.Description, "Ayuda"), .StartPosition = FormStartPosition.CenterParent, .Size = New Size(600, 420)}
                Dim grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                                                   .MultiSelect = MultiSelect, .AutoGenerateColumns = False, .DataSource = view}
                For i = 0 To fields.Count - 1
                    grid.Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = fields(i), .HeaderText = If(String.IsNullOrEmpty(headers(i)), fields(i), headers(i)), .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill})
                Next
                Dim ok As New Button With {.Text = "Aceptar", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
                AddHandler grid.CellDoubleClick, Sub() f.DialogResult = DialogResult.OK
                f.Controls.AddRange({grid, ok})
                f.AcceptButton = ok
                If f.ShowDialog() <> DialogResult.OK OrElse grid.CurrentRow Is Nothing Then Return Nothing
                Return TryCast(grid.CurrentRow.DataBoundItem, DataRowView)
            End Using
        End Function
    End Class
End Namespace
