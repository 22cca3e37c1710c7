' Stand-in for DevExpress.XtraTab.XtraTabControl: a tab control of XtraTabPages; raises SelectedPageChanging/Changed.
Namespace DevExpress.XtraTab
    ''' <summary>
    ''' Pages whose PageVisible or PageEnabled is False still show and can be chosen here, while
    ''' DevExpress hides or disables their tabs.
    ''' </summary>
    Public Class XtraTabControl
        Inherits TabControl
        Implements System.ComponentModel.ISupportInitialize

        Private _prev As XtraTabPage
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
        Public Event SelectedPageChanged As EventHandler(Of TabPageChangedEventArgs)
        Public Event SelectedPageChanging As EventHandler(Of TabPageChangingEventArgs)

        Public Property SelectedTabPage As XtraTabPage
            Get
                Return TryCast(SelectedTab, XtraTabPage)
            End Get
            Set(value As XtraTabPage)
                SelectedTab = value
            End Set
        End Property

        Public Property SelectedTabPageIndex As Integer
            Get
                Return SelectedIndex
            End Get
            Set(value As Integer)
                SelectedIndex = value
            End Set
        End Property

        Protected Overrides Sub OnSelecting(e As TabControlCancelEventArgs)
            Dim a As New TabPageChangingEventArgs(SelectedTabPage, TryCast(e.TabPage, XtraTabPage))
            RaiseEvent SelectedPageChanging(Me, a)
            e.Cancel = a.Cancel
            MyBase.OnSelecting(e)
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent SelectedPageChanged(Me, New TabPageChangedEventArgs(_prev, SelectedTabPage))
            _prev = SelectedTabPage
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            _prev = SelectedTabPage
        End Sub
    End Class
End Namespace
