' Stand-in for DevExpress.XtraEditors.Controls.LookUpColumnInfo: a column shown in a look-up's drop-down.
Namespace DevExpress.XtraEditors.Controls
    Public Class LookUpColumnInfo
        Public Property FieldName As String = ""
        Public Property Caption As String = ""
        Public Property Width As Integer = 20
        Public Property Visible As Boolean = True
        Public Property FormatString As String = ""
        Public Property FormatType As DevExpress.Utils.FormatType
        Public Property Alignment As DevExpress.Utils.HorzAlignment
        Public Property SortOrder As DevExpress.Data.ColumnSortOrder

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The allowSort argument is ignored; this stub has no AllowSort property, unlike
        ''' DevExpress's LookUpColumnInfo.
        ''' </summary>
        Public Sub New(fieldName As String, Optional caption As String = Nothing, Optional width As Integer = 20, Optional formatType As DevExpress.Utils.FormatType = DevExpress.Utils.FormatType.None,
                       Optional formatString As String = "", Optional visible As Boolean = True, Optional alignment As DevExpress.Utils.HorzAlignment = DevExpress.Utils.HorzAlignment.Default,
                       Optional sortOrder As DevExpress.Data.ColumnSortOrder = DevExpress.Data.ColumnSortOrder.None, Optional allowSort As DevExpress.Utils.DefaultBoolean = DevExpress.Utils.DefaultBoolean.Default)
            Me.FieldName = fieldName : Me.Caption = If(caption, fieldName) : Me.Width = width : Me.FormatType = formatType
            Me.FormatString = formatString : Me.Visible = visible : Me.Alignment = alignment : Me.SortOrder = sortOrder
        End Sub

        Public Sub New(fieldName As String, width As Integer)
            Me.New(fieldName, fieldName, width)
        End Sub
    End Class
End Namespace
