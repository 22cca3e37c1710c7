' Helper of the LORVAVEX.MINETRA.WinForms stand-in (the type of the framework's objDocumentUI): one editor per header field (CTRL_NUMERO for numeric ones) of a
' book's template, laid out in a container and bound to the first row of the document's header table.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace LORVAVEX.MINETRA.WinForms.eBook
    Public Class CLS_DocumentUI
        Private ReadOnly Fields As List(Of CLS_Template_Fields)
        Private ReadOnly Editors As New Dictionary(Of String, DevExpress.XtraEditors.TextEdit)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly Holders As New Dictionary(Of String, Control)(StringComparer.OrdinalIgnoreCase)
        Private Table As DataTable

        Public Sub New(container As Control, fields As List(Of CLS_Template_Fields))
            Me.Fields = fields
            Dim layout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoScroll = True}
            For Each f In fields.Where(Function(x) Not x.Hide).OrderBy(Function(x) x.TabIndex)
                Dim editor As New DevExpress.XtraEditors.TextEdit With {.Dock = DockStyle.Fill, .Name = f.FieldName, .ReadOnly = f.Read_Only}
                Dim holder As Control = editor
                If UCase(Trim(f.FieldType)) = "NUMERO" Then
                    Dim n As New CTRL_NUMERO With {.Dock = DockStyle.Fill, .Name = f.FieldName}
                    n.txtField.ReadOnly = f.Read_Only
                    editor = n.txtField
                    holder = n
                End If
                Editors(f.FieldName) = editor
                Holders(f.FieldName) = holder
                layout.Controls.Add(New Label With {.Text = If(f.Description <> "", f.Description, f.FieldName), .AutoSize = True})
                layout.Controls.Add(holder)
            Next
            container.Controls.Add(layout)
        End Sub

        ''' <summary>The control of this header field (a CTRL_NUMERO for a numeric one), Nothing when the template has none.</summary>
        Public Function GetHeaderControl(fieldName As String) As Control
            Dim c As Control = Nothing
            Return If(Holders.TryGetValue(fieldName, c), c, Nothing)
        End Function

        ''' <summary>Binds the editors to the document (the table's first row).</summary>
        Public Sub SetDocumentNumber(table As DataTable)
            Me.Table = table
            For Each p In Editors
                p.Value.DataBindings.Clear()
                If table.Columns.Contains(p.Key) Then p.Value.DataBindings.Add("Text", table, p.Key, True, DataSourceUpdateMode.OnPropertyChanged, "")
            Next
        End Sub

        ''' <summary>A new document: its empty fields take the template's default values, then the editors are bound to it.</summary>
        Public Sub InitializeEnvironmentVariables()
            If Table IsNot Nothing AndAlso Table.Rows.Count > 0 Then
                Dim r = Table.Rows(0)
                For Each f In Fields.Where(Function(x) x.DefaultValue <> "" AndAlso Table.Columns.Contains(x.FieldName))
                    If IsDBNull(r(f.FieldName)) Then r(f.FieldName) = f.DefaultValue
                Next
                SetDocumentNumber(Table)
            End If
        End Sub

        Friend Sub Attach(table As DataTable)
            Me.Table = table
        End Sub
    End Class
End Namespace
