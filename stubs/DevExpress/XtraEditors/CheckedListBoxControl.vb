' Stand-in for DevExpress.XtraEditors.CheckedListBoxControl: a checked list box; items may be CheckedListBoxItems or
' come from DataSource (DisplayMember/ValueMember).
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors
    Public Class CheckedListBoxControl
        Inherits CheckedListBox
        Implements System.ComponentModel.ISupportInitialize

        ' The designers bracket their settings with BeginInit/EndInit; nothing waits for them here.
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property LookAndFeel As Object = New OptionBag()

        Public Sub New()
            CheckOnClick = True
        End Sub

        ''' <summary>The items, each a CheckedListBoxItem (CheckedItems hands them back so).</summary>
        Public Shadows ReadOnly Property Items As CheckedListBoxItemCollection
            Get
                Return CType(MyBase.Items, CheckedListBoxItemCollection)
            End Get
        End Property

        Protected Overrides Function CreateItemCollection() As ListBox.ObjectCollection
            Return New CheckedListBoxItemCollection(Me)
        End Function

        ''' <summary>An item's check state has changed (DevExpress's arguments: the item's index and its new state).</summary>
        Public Shadows Event ItemCheck As DevExpress.XtraEditors.Controls.ItemCheckEventHandler

        ''' <summary>
        ''' The DevExpress ItemCheck is raised from the WinForms one, before the list's own check
        ''' state changes; DevExpress raises ItemCheck after the change and ItemChecking before it.
        ''' </summary>
        Protected Overrides Sub OnItemCheck(ice As System.Windows.Forms.ItemCheckEventArgs)
            MyBase.OnItemCheck(ice)
            Dim it = TryCast(Items(ice.Index), CheckedListBoxItem)
            If it IsNot Nothing Then it.CheckState = ice.NewValue
            RaiseEvent ItemCheck(Me, New DevExpress.XtraEditors.Controls.ItemCheckEventArgs(ice.Index, ice.NewValue))
        End Sub

        Public Function GetDisplayItemValue(index As Integer) As Object
            Return GetItemText(Items(index))
        End Function

        Public Function GetItemValue(index As Integer) As Object
            Dim it = Items(index)
            If TypeOf it Is CheckedListBoxItem Then Return CType(it, CheckedListBoxItem).Value
            If Not String.IsNullOrEmpty(ValueMember) Then Return FilterItemOnProperty(it, ValueMember)
            Return it
        End Function

        Public Sub CheckAll()
            For i = 0 To Items.Count - 1
                SetItemChecked(i, True)
            Next
        End Sub

        Public Sub UnCheckAll()
            For i = 0 To Items.Count - 1
                SetItemChecked(i, False)
            Next
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            For i = 0 To Items.Count - 1
                Dim it = TryCast(Items(i), CheckedListBoxItem)
                If it IsNot Nothing Then SetItemCheckState(i, it.CheckState)
            Next
        End Sub
    End Class
End Namespace
