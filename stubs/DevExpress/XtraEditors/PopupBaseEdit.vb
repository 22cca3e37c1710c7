' Stand-in for DevExpress.XtraEditors.PopupBaseEdit: an editor whose value is picked from a drop-down list.
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class PopupBaseEdit
        Inherits ButtonEdit

        Public Event Popup As EventHandler
        Public Event CloseUp As EventHandler
        Public Event QueryPopUp As System.ComponentModel.CancelEventHandler

        Public Sub New()
            Dim cb = TryCast(Inner, ComboBox)
            If cb IsNot Nothing Then
                AddHandler cb.DropDown, Sub() RaiseEvent Popup(Me, EventArgs.Empty)
                AddHandler cb.DropDownClosed, Sub() RaiseEvent CloseUp(Me, EventArgs.Empty)
            End If
        End Sub

        Protected Overrides Function CreateInner() As Control
            Return New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDown}
        End Function

        Protected Overrides Function CreateProperties() As RepositoryItem
            Return New RepositoryItemPopupBase()
        End Function

        Protected ReadOnly Property Combo As ComboBox
            Get
                Return TryCast(Inner, ComboBox)
            End Get
        End Property

        ''' <summary>
        ''' Only ShowPopup raises QueryPopUp; a list the user drops down skips it, unlike
        ''' DevExpress, which queries before every popup.
        ''' </summary>
        Public Overridable Sub ShowPopup()
            Dim e As New System.ComponentModel.CancelEventArgs()
            RaiseEvent QueryPopUp(Me, e)
            If Not e.Cancel AndAlso Combo IsNot Nothing Then Combo.DroppedDown = True
        End Sub

        Public Overridable Sub ClosePopup()
            If Combo IsNot Nothing Then Combo.DroppedDown = False
        End Sub

    End Class
End Namespace
