' Stand-in for DevExpress.XtraBars.BarManager: owns the bars and items of a form; shows each bar as a tool strip in the
' dock control of its side and raises ItemClick for any of its items.
Namespace DevExpress.XtraBars
    Public Class BarManager
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize

        Private _initializing As Boolean
        Public ReadOnly Property Bars As New List(Of Bar)
        Public ReadOnly Property Items As New BarItems(Me)
        Public ReadOnly Property DockControls As New List(Of BarDockControl)
        Public ReadOnly Property Categories As New List(Of BarManagerCategory)
        Public ReadOnly Property RepositoryItems As New DevExpress.XtraEditors.Repository.RepositoryItemCollection()
        Public Property Form As Control
        Public Property MainMenu As Bar
        Public Property StatusBar As Bar
        Public Property Images As Object
        Public Property LargeImages As Object
        Public Property MaxItemId As Integer
        Public Property AllowQuickCustomization As Boolean = True
        Public Event ItemClick As EventHandler(Of ItemClickEventArgs)

        Public Sub New()
        End Sub

        Public Sub New(container As System.ComponentModel.IContainer)
            container.Add(Me)
        End Sub

        Friend Sub RaiseItemClick(e As ItemClickEventArgs)
            RaiseEvent ItemClick(Me, e)
        End Sub

        ''' <summary>Puts each bar's tool strip into the dock control of its side (or on the form).</summary>
        Friend Sub Rebuild()
            If _initializing OrElse Form Is Nothing Then Return
            For Each b In Bars
                If b.Manager Is Nothing Then b.Manager = Me
                If b.Strip IsNot Nothing Then b.Strip.Parent?.Controls.Remove(b.Strip) : b.Strip.Dispose()
                Dim s = b.CreateStrip()
                Dim dock = DockControls.FirstOrDefault(Function(d) d.Dock = s.Dock)
                Dim host As Control = If(CType(dock, Control), Form)
                host.Controls.Add(s)
                If host Is Form Then s.BringToFront()
            Next
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            _initializing = False
            Rebuild()
        End Sub

        Public Sub BeginUpdate()
            _initializing = True
        End Sub

        Public Sub EndUpdate()
            _initializing = False
            Rebuild()
        End Sub
    End Class
End Namespace
