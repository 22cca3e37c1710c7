' Stand-in for DevExpress.XtraReports.UI.XRBinding: binds a control property to a data field, with an optional format.
Namespace DevExpress.XtraReports.UI
    Public Class XRBinding
        Public ReadOnly Property PropertyName As String
        Public ReadOnly Property DataSource As Object
        Public ReadOnly Property DataMember As String
        Public ReadOnly Property FormatString As String

        Public Sub New(propertyName As String, dataSource As Object, dataMember As String, Optional formatString As String = "")
            Me.PropertyName = propertyName : Me.DataSource = dataSource : Me.DataMember = dataMember : Me.FormatString = formatString
        End Sub

        ''' <summary>The field value in the given row (a DataRowView, DataRow or object; in a header or footer, the row of the
        ''' bound table).</summary>
        Friend Function Value(row As Object) As Object
            Dim band = TryCast(row, XtraReport.BandData)
            If band IsNot Nothing Then
                row = band.Row(DataMember)
                If row Is Nothing Then Return Nothing
            End If
            Dim field = DataMember
            If field.Contains(".") Then field = field.Substring(field.LastIndexOf("."c) + 1)
            Dim dr = TryCast(row, DataRow)
            If dr IsNot Nothing Then Return If(dr.Table.Columns.Contains(field), dr(field), Nothing)
            Dim pd = System.ComponentModel.TypeDescriptor.GetProperties(row).Find(field, True)
            Return pd?.GetValue(row)
        End Function

        Friend Function Format(row As Object) As String
            Dim v = Value(row)
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            If String.IsNullOrEmpty(FormatString) Then Return v.ToString()
            Return String.Format(FormatString, v)
        End Function
    End Class
End Namespace
