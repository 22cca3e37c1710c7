' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemDateEdit: settings of a date editor.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemDateEdit
        Inherits RepositoryItemPopupBase

        Public Property MinValue As Date = DateTimePicker.MinimumDateTime
        Public Property MaxValue As Date = DateTimePicker.MaximumDateTime
        Public ReadOnly Property CalendarTimeProperties As Object = New OptionBag()
        Public ReadOnly Property VistaTimeProperties As Object = New OptionBag()
    End Class
End Namespace
