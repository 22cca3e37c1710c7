' Stand-in for DevExpress.XtraGrid.GridControl: shows its DataSource through its MainView, in a standard DataGridView.
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraGrid
    Public Class GridControl
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Public Const InvalidRowHandle As Integer = Integer.MinValue
        Public Const NewItemRowHandle As Integer = Integer.MinValue + 1
        Public Const AutoFilterRowHandle As Integer = Integer.MinValue + 2

        Friend ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .AutoGenerateColumns = False, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .RowHeadersVisible = False,
            .BackgroundColor = SystemColors.Window, .AllowUserToResizeRows = False}
        Friend ReadOnly Binding As New BindingSource()
        Private ReadOnly Footer As New Label With {.Dock = DockStyle.Bottom, .Height = 20, .Visible = False, .TextAlign = ContentAlignment.MiddleRight, .BorderStyle = BorderStyle.FixedSingle}
        Private _view As BaseView
        Private _initializing As Boolean
        Private _building As Boolean
        Public ReadOnly Property ViewCollection As New List(Of BaseView)
        Public ReadOnly Property RepositoryItems As New RepositoryItemCollection()
        Public ReadOnly Property LevelTree As New GridLevelNode()
        Public ReadOnly Property EmbeddedNavigator As Object = New OptionBag()
        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
        Public Property ShowOnlyPredefinedDetails As Boolean
        Public Property MenuManager As Object
        Public Event DataSourceChanged As EventHandler

        Public Sub New()
            Size = New Size(400, 200)
            Controls.Add(Grid)
            Controls.Add(Footer)
            AddHandler Binding.ListChanged, Sub()
                                                ShowFooter()
                                                TryCast(_view, ColumnView)?.OnDataChanged(False)
                                            End Sub
            Grid.DataSource = Binding
            AddHandler Grid.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler Grid.Click, Sub(s, e) OnClick(e)
            AddHandler Grid.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler Grid.MouseDown, Sub(s, e) OnMouseDown(e)
            AddHandler Grid.MouseUp, Sub(s, e) OnMouseUp(e)
            AddHandler Binding.ListChanged, Sub(s, e) If e.ListChangedType = System.ComponentModel.ListChangedType.PropertyDescriptorChanged OrElse e.ListChangedType = System.ComponentModel.ListChangedType.Reset Then RebuildIfNeeded()
        End Sub

        Public Property DataSource As Object
            Get
                Return Binding.DataSource
            End Get
            Set(value As Object)
                ' An open cell editor is closed on the row it was opened on, before the new rows come (else its value lands in the new row at its place).
                Grid.EndEdit()
                If TypeOf value Is DataSet AndAlso String.IsNullOrEmpty(Binding.DataMember) AndAlso CType(value, DataSet).Tables.Count > 0 Then
                    Binding.DataSource = value : Binding.DataMember = CType(value, DataSet).Tables(0).TableName
                Else
                    Binding.DataSource = value
                End If
                Rebuild()
                RaiseEvent DataSourceChanged(Me, EventArgs.Empty)
                TryCast(_view, ColumnView)?.OnDataChanged(True)
            End Set
        End Property

        Public Property DataMember As String
            Get
                Return Binding.DataMember
            End Get
            Set(value As String)
                Binding.DataMember = If(value, "")
                Rebuild()
            End Set
        End Property

        Public Property MainView As BaseView
            Get
                If _view Is Nothing Then Me.MainView = New Views.Grid.GridView()
                Return _view
            End Get
            Set(value As BaseView)
                _view = value
                If value IsNot Nothing Then
                    value.GridControl = Me
                    If Not ViewCollection.Contains(value) Then ViewCollection.Add(value)
                End If
                Rebuild()
            End Set
        End Property

        Public ReadOnly Property DefaultView As BaseView
            Get
                Return MainView
            End Get
        End Property

        Public ReadOnly Property Views As List(Of BaseView)
            Get
                Return ViewCollection
            End Get
        End Property

        Private Sub RebuildIfNeeded()
            Dim cv = TryCast(_view, ColumnView)
            If cv IsNot Nothing AndAlso cv.Columns.Count = 0 Then Rebuild()
        End Sub

        ''' <summary>Recreates the grid columns from the main view's visible columns.</summary>
        Friend Sub Rebuild()
            If _initializing OrElse _building Then Return
            _building = True
            Try
                Dim cv = TryCast(_view, ColumnView)
                If cv IsNot Nothing Then cv.BuildGridColumns(Grid) Else Grid.AutoGenerateColumns = True
                ShowFooter()
            Finally
                _building = False
            End Try
        End Sub

        ''' <summary>The column totals under the rows, when the view shows its footer.</summary>
        Private Sub ShowFooter()
            ' All totals share one right-aligned label under the grid, where DevExpress draws each
            ' total in a footer cell under its column.
            Dim gv = TryCast(_view, Views.Grid.GridView)
            Footer.Visible = gv IsNot Nothing AndAlso Object.Equals(ColumnView.Opt(gv.OptionsView, "ShowFooter"), True)
            If Footer.Visible Then Footer.Text = gv.GetFooterText()
        End Sub

        Public Sub RefreshDataSource()
            Binding.ResetBindings(False)
            Rebuild()
        End Sub

        Public Sub ForceInitialize()
            Rebuild()
        End Sub

        Public Sub BeginUpdate()
            ' One flag, not a counter, and BeginInit uses it too, so the first EndUpdate or
            ' EndInit resumes rebuilding even inside an outer pair, where DevExpress counts nested
            ' BeginUpdate calls.
            _initializing = True
        End Sub

        Public Sub EndUpdate()
            _initializing = False
            Rebuild()
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            _initializing = False
            Rebuild()
        End Sub

        Public Sub ExportToXls(path As String)
            MainView.ExportToXls(path)
        End Sub

        Public Sub ExportToXlsx(path As String)
            MainView.ExportToXlsx(path)
        End Sub

        Public Sub ExportToXls(path As String, options As DevExpress.XtraPrinting.XlsExportOptions)
            ' Only TextExportMode is taken from the options, and the rest are ignored here, where
            ' DevExpress applies them.
            Dim t = CType(MainView, ColumnView).Table()
            DevExpress.XtraPrinting.TableExport.Xls(t.Header, t.Rows, path, options.TextExportMode = DevExpress.XtraPrinting.TextExportMode.Text)
        End Sub

        Public Sub ExportToXlsx(path As String, options As DevExpress.XtraPrinting.XlsxExportOptions)
            Dim t = CType(MainView, ColumnView).Table()
            DevExpress.XtraPrinting.TableExport.Xlsx(t.Header, t.Rows, path, options.TextExportMode = DevExpress.XtraPrinting.TextExportMode.Text)
        End Sub

        Public Sub ExportToPdf(path As String)
            MainView.ExportToPdf(path)
        End Sub

        Public Sub ExportToCsv(path As String)
            MainView.ExportToCsv(path)
        End Sub

        Public Sub ExportToHtml(path As String)
            MainView.ExportToHtml(path)
        End Sub

        Public Sub ExportToText(path As String)
            MainView.ExportToText(path)
        End Sub

        Public Sub ShowPrintPreview()
            MainView.ShowPrintPreview()
        End Sub

        Public Sub Print()
            MainView.Print()
        End Sub
    End Class
End Namespace
