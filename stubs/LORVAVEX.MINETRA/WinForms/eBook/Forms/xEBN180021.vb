' Stands in for the maker's framework form LORVAVEX.MINETRA.WinForms.eBook.Forms.xEBN180021: shows and edits the note of
' one document (a book's table and NUM_DOC) kept in dbNotas; SaveNote writes it.
Imports LORVAVEX.MINETRA.CoreFoundation

Namespace LORVAVEX.MINETRA.WinForms.eBook.Forms
    Public Class xEBN180021
        Inherits Form

        Public Property TableName As String
        Public Property Num_Doc As Integer
        Public Property ConnectionString As String = ""
        Private ReadOnly NoteTextBox As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ScrollBars = ScrollBars.Vertical, .AcceptsReturn = True}

        Public Sub New(tableName As String, numDoc As Integer)
            Me.TableName = tableName
            Num_Doc = numDoc
            Text = "Nota del documento " & numDoc
            StartPosition = FormStartPosition.CenterParent
            Size = New Size(480, 320)
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
            Dim cancel As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel}
            Dim ok As New Button With {.Text = "Aceptar", .DialogResult = DialogResult.OK}
            buttons.Controls.AddRange({cancel, ok})
            Controls.AddRange({NoteTextBox, buttons})
            CancelButton = cancel
            EnsureCatalog(ConnectionString)
            Dim o = Scalar("select NOTA from dbNotas where tabname = @p0 and num_doc = @p1", ConnectionString, tableName, numDoc)
            NoteTextBox.Text = If(o Is Nothing OrElse IsDBNull(o), "", CStr(o))
        End Sub

        Public Sub SaveNote()
            EnsureCatalog(ConnectionString)
            Exec("delete from dbNotas where tabname = @p0 and num_doc = @p1; insert into dbNotas (tabname, num_doc, NOTA) values (@p0, @p1, @p2)",
                 ConnectionString, TableName, Num_Doc, NoteTextBox.Text)
        End Sub
    End Class
End Namespace
