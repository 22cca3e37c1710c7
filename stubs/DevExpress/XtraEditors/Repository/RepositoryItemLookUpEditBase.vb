' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemLookUpEditBase: data source, display and value fields
' of a look-up editor, and reading rows of that source.
Imports System.ComponentModel

Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemLookUpEditBase
        Inherits RepositoryItemPopupBase

        Private _source As Object
        Private _display As String = ""
        Private _value As String = ""
        Public Property ShowFooter As Boolean = True
        Public Property DropDownRows As Integer = 7
        Public Property SearchMode As Controls.SearchMode
        Public Property BestFitMode As Controls.BestFitMode
        Public Property AutoSearchColumnIndex As Integer
        Public Property AllowNullInput As DevExpress.Utils.DefaultBoolean
        Public Property ImmediatePopup As Boolean

        Public Property DataSource As Object
            Get
                Return _source
            End Get
            Set(value As Object)
                _source = value
                OnChanged()
            End Set
        End Property

        Public Property DisplayMember As String
            Get
                Return _display
            End Get
            Set(value As String)
                _display = If(value, "")
                OnChanged()
            End Set
        End Property

        Public Property ValueMember As String
            Get
                Return _value
            End Get
            Set(value As String)
                _value = If(value, "")
                OnChanged()
            End Set
        End Property

        ''' <summary>The rows of the data source as a list.</summary>
        Friend Function Rows() As IList
            Dim src = _source
            If TypeOf src Is DataSet AndAlso CType(src, DataSet).Tables.Count > 0 Then src = CType(src, DataSet).Tables(0)
            Dim ls = TryCast(src, IListSource)
            If ls IsNot Nothing Then Return ls.GetList()
            Dim l = TryCast(src, IList)
            If l IsNot Nothing Then Return l
            If TypeOf src Is IEnumerable Then Return CType(src, IEnumerable).Cast(Of Object).ToList()
            Return New List(Of Object)
        End Function

        Friend Shared Function Field(row As Object, name As String) As Object
            If row Is Nothing Then Return Nothing
            If String.IsNullOrEmpty(name) Then Return row
            Dim p = TypeDescriptor.GetProperties(row).Find(name, True)
            Return p?.GetValue(row)
        End Function

        Public Function GetDataSourceRowIndex(fieldName As String, value As Object) As Integer
            Dim l = Rows()
            For i = 0 To l.Count - 1
                If Object.Equals(Field(l(i), fieldName), value) OrElse (value IsNot Nothing AndAlso Object.Equals(Field(l(i), fieldName)?.ToString(), value.ToString())) Then Return i
            Next
            Return -1
        End Function

        Public Function GetDataSourceRowByKeyValue(keyValue As Object) As Object
            Dim i = GetDataSourceRowIndex(ValueMember, keyValue)
            Return If(i < 0, Nothing, Rows()(i))
        End Function

        Public Function GetDataSourceRowByDisplayValue(displayValue As Object) As Object
            Dim i = GetDataSourceRowIndex(DisplayMember, displayValue)
            Return If(i < 0, Nothing, Rows()(i))
        End Function

        Public Function GetKeyValueByDisplayValue(displayValue As Object) As Object
            Return Field(GetDataSourceRowByDisplayValue(displayValue), ValueMember)
        End Function
    End Class
End Namespace
