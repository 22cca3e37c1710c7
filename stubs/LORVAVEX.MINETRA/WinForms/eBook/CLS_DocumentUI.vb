' Helper of the LORVAVEX.MINETRA.WinForms stand-in (the type of the framework's objDocumentUI): one editor per header field (CTRL_NUMERO for numeric ones) of a
' book's template, laid out in a container; it shows the current document's header row and writes what is typed (or picked through a
' field's help) into it. A field with a help (its own, or its binding's book) has a "..." button beside it.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace LORVAVEX.MINETRA.WinForms.eBook
    Public Class CLS_DocumentUI
        Private ReadOnly Fields As List(Of CLS_Template_Fields)
        Private ReadOnly Editors As New Dictionary(Of String, DevExpress.XtraEditors.TextEdit)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly Holders As New Dictionary(Of String, Control)(StringComparer.OrdinalIgnoreCase)
        Private Table As DataTable
        Private m_Row As DataRow
        Private Showing As Boolean

        Public Sub New(container As Control, fields As List(Of CLS_Template_Fields))
            Me.Fields = fields
            Dim layout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 3, .AutoScroll = True}
            For Each f In fields.Where(Function(x) Not x.Hide).OrderBy(Function(x) x.TabIndex)
                Dim field = f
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
                AddHandler editor.EditValueChanged, Sub() WriteField(field.FieldName, editor.Text)
                layout.Controls.Add(New Label With {.Text = If(f.Description <> "", f.Description, f.FieldName), .AutoSize = True})
                layout.Controls.Add(holder)
                If HelpOf(f) IsNot Nothing Then
                    Dim b As New Button With {.Text = "...", .Name = "Help_" & f.FieldName, .Width = 28, .Height = 22}
                    AddHandler b.Click, Sub() ShowHelp(field.FieldName)
                    layout.Controls.Add(b)
                Else
                    layout.Controls.Add(New Label With {.Width = 1})
                End If
            Next
            container.Controls.Add(layout)
        End Sub

        ''' <summary>The control of this header field (a CTRL_NUMERO for a numeric one), Nothing when the template has none.</summary>
        Public Function GetHeaderControl(fieldName As String) As Control
            Dim c As Control = Nothing
            Return If(Holders.TryGetValue(fieldName, c), c, Nothing)
        End Function

        ''' <summary>The document (header row) the editors show and write to.</summary>
        Public Property Row As DataRow
            Get
                Return m_Row
            End Get
            Set(value As DataRow)
                m_Row = value
                Showing = True
                Try
                    For Each p In Editors
                        Dim has = value IsNot Nothing AndAlso value.RowState <> DataRowState.Deleted AndAlso value.Table.Columns.Contains(p.Key)
                        p.Value.EditValue = If(has AndAlso Not IsDBNull(value(p.Key)), Convert.ToString(value(p.Key)), "")
                    Next
                Finally
                    Showing = False
                End Try
            End Set
        End Property

        ''' <summary>Shows the document (the table's first row).</summary>
        Public Sub SetDocumentNumber(table As DataTable)
            Me.Table = table
            Row = If(table IsNot Nothing AndAlso table.Rows.Count > 0, table.Rows(0), Nothing)
        End Sub

        ''' <summary>A new document: its empty fields take the template's default values, then the editors show it.</summary>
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
            SetDocumentNumber(table)
        End Sub

        ' What the user typed goes into the document's column, as the column's type takes it.
        Private Sub WriteField(fieldName As String, text As String)
            If Showing OrElse m_Row Is Nothing OrElse m_Row.RowState = DataRowState.Deleted OrElse Not m_Row.Table.Columns.Contains(fieldName) Then Return
            Dim v = ToColumn(m_Row.Table.Columns(fieldName), text)
            If Not Object.Equals(m_Row(fieldName), v) Then m_Row(fieldName) = v
        End Sub

        ''' <summary>A text as a value of the column: empty or not convertible is DBNull.</summary>
        Friend Shared Function ToColumn(column As DataColumn, text As String) As Object
            If String.IsNullOrWhiteSpace(text) Then Return If(column.DataType Is GetType(String), CObj(If(text, "")), DBNull.Value)
            If column.DataType Is GetType(String) Then Return text
            Try
                Return Convert.ChangeType(If(column.DataType Is GetType(Boolean), CObj(text.Trim() <> "0" AndAlso Not text.Trim().Equals("false", StringComparison.OrdinalIgnoreCase)), text), column.DataType)
            Catch ex As Exception
                Return DBNull.Value
            End Try
        End Function

        ''' <summary>The help of a field: its own, else the one of its binding (the bound book's table).</summary>
        Friend Shared Function HelpOf(f As CLS_Template_Fields) As CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
            Dim tabEst As New CoreFoundation.eBOOK.DataLayer.CLS_TAB_EST
            Return If(tabEst.GetHelp(f.HelpId), tabEst.GetHelp(f.BindingTable))
        End Function

        ''' <summary>Shows the field's help; the row picked fills the field (the help's first field, or the field's bound column)
        ''' and every field of the same section bound to the same book's table.</summary>
        Friend Shared Function PickFor(f As CLS_Template_Fields, section As IEnumerable(Of CLS_Template_Fields), target As DataRow) As Boolean
            Dim help = HelpOf(f)
            If help Is Nothing OrElse target Is Nothing Then Return False
            Dim picked = New CLS_PERFORMHELP(Nothing, help, False, "").SelectFromHelp(help, If(Columns(help.TableName, "").Contains("NUM_DOC"), "NUM_DOC > 0", ""))
            If picked Is Nothing Then Return False
            Dim tabEst As New CoreFoundation.eBOOK.DataLayer.CLS_TAB_EST
            For Each x In section
                Dim source As String = Nothing
                If x Is f AndAlso f.HelpId > 0 Then
                    source = help.Field1
                ElseIf x.BindingTable > 0 Then
                    Dim b = tabEst.GetHelp(x.BindingTable)
                    If b IsNot Nothing AndAlso String.Equals(b.TableName, help.TableName, StringComparison.OrdinalIgnoreCase) Then source = If(x.BindingField <> "", x.BindingField, b.Field1)
                End If
                If source Is Nothing OrElse Not picked.Row.Table.Columns.Contains(source) OrElse Not target.Table.Columns.Contains(x.FieldName) Then Continue For
                target(x.FieldName) = ToColumn(target.Table.Columns(x.FieldName), Convert.ToString(picked(source)))
            Next
            Return True
        End Function

        ' The help of this header field (its "..." button).
        Private Sub ShowHelp(fieldName As String)
            Dim f = Fields.FirstOrDefault(Function(x) x.FieldName.Equals(fieldName, StringComparison.OrdinalIgnoreCase))
            If f IsNot Nothing AndAlso PickFor(f, Fields.Where(Function(x) x.SectionType <> "D"c), Row) Then Row = Row
        End Sub
    End Class
End Namespace
