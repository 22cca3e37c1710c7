' Stand-in for DevExpress.XtraEditors.PopupContainerEdit: a button editor whose drop-down shows Properties.PopupControl.
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class PopupContainerEdit
        Inherits PopupBaseEdit

        Private ReadOnly Host As New ToolStripDropDown With {.Padding = Padding.Empty}

        Protected Overrides Function CreateInner() As Control
            Return New TextBox()
        End Function

        Protected Overrides Function CreateProperties() As RepositoryItem
            Return New RepositoryItemPopupContainerEdit()
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemPopupContainerEdit
            Get
                Return CType(PropertiesCore, RepositoryItemPopupContainerEdit)
            End Get
        End Property

        Protected Overrides Sub OnButtonClick(e As Controls.ButtonPressedEventArgs)
            MyBase.OnButtonClick(e)
            If e.Button.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Combo OrElse e.Button.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown Then ShowPopup()
        End Sub

        ''' <summary>
        ''' Opens a ToolStripDropDown below the editor but raises none of the item's QueryPopUp,
        ''' Popup or CloseUp events, which DevExpress raises around its popup.
        ''' </summary>
        Public Overrides Sub ShowPopup()
            Dim pc = Properties.PopupControl
            If pc Is Nothing Then Return
            pc.OwnerEdit = Me
            Host.Items.Clear()
            Host.Items.Add(New ToolStripControlHost(pc) With {.AutoSize = False, .Size = pc.Size})
            Host.Show(Me, New Point(0, Height))
        End Sub

        Public Overrides Sub ClosePopup()
            Host.Close()
        End Sub
    End Class
End Namespace
