' Stand-in for DevExpress.XtraBars.BarEditItem: an editor (its Edit repository item) placed in a bar; holds EditValue.
Imports DevExpress.XtraEditors

Namespace DevExpress.XtraBars
    ''' <summary>
    ''' Each link gets a new editor, chosen by the type of the Edit repository item (a TextEdit
    ''' otherwise) and hosted in the strip at EditWidth. A change in any editor sets EditValue,
    ''' which pushes the value to every editor. EditValueChanged is raised only when the value
    ''' really differs.
    ''' </summary>
    Public Class BarEditItem
        Inherits BarItem

        Private _value As Object
        Private ReadOnly Editors As New List(Of BaseEdit)
        Public Property Edit As DevExpress.XtraEditors.Repository.RepositoryItem
        Public Property EditWidth As Integer = 100
        Public Property EditHeight As Integer
        Public Property CaptionAlignment As Object
        Public Property CausesValidation As Boolean

        Public Property Width As Integer
            Get
                Return EditWidth
            End Get
            Set(value As Integer)
                EditWidth = value
            End Set
        End Property
        Public Event EditValueChanged As EventHandler

        Public Property EditValue As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                If Object.Equals(value, _value) Then Return
                _value = value
                For Each e In Editors : e.EditValue = value : Next
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>An editor control of the kind the repository item describes.</summary>
        Private Function CreateEditor() As BaseEdit
            Select Case True
                Case TypeOf Edit Is DevExpress.XtraEditors.Repository.RepositoryItemDateEdit : Return New DateEdit()
                Case TypeOf Edit Is DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit : Return New CheckEdit()
                Case TypeOf Edit Is DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit : Return New SpinEdit()
                Case TypeOf Edit Is DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit : Return New LookUpEdit()
                Case TypeOf Edit Is DevExpress.XtraEditors.Repository.RepositoryItemComboBox : Return New ComboBoxEdit()
                Case TypeOf Edit Is DevExpress.XtraEditors.Repository.RepositoryItemProgressBar : Return New ProgressBarControl()
                Case Else : Return New TextEdit()
            End Select
        End Function

        Friend Overrides Function CreateStripItem(link As BarItemLink, large As Boolean) As ToolStripItem
            Dim ed = CreateEditor()
            If Edit IsNot Nothing Then ed.Properties.CopyFrom(Edit)
            ed.Width = EditWidth
            ed.EditValue = _value
            AddHandler ed.EditValueChanged, Sub() EditValue = ed.EditValue
            Editors.Add(ed)
            Dim host As New ToolStripControlHost(ed) With {.AutoSize = False, .Width = EditWidth}
            Return host
        End Function
    End Class
End Namespace
