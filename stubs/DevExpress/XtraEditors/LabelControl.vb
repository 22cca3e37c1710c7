' Stand-in for DevExpress.XtraEditors.LabelControl: a text label.
Namespace DevExpress.XtraEditors
    Public Class LabelControl
        Inherits Label

        Private _mode As LabelAutoSizeMode = LabelAutoSizeMode.Default
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property ImageOptions As Object = New OptionBag()
        Public ReadOnly Property LineStyle As Object = New OptionBag()
        Public Property LineLocation As LineLocation
        Public Property LineVisible As Boolean
        Public Property LineOrientation As Object
        Public Property ShowLineShadow As Boolean
        Public Property AllowHtmlString As Boolean
        Public Property ImageAlignToText As ImageAlignToText
        Public Property StyleController As Object
        Public Property IndentBetweenImageAndText As Integer

        Public Sub New()
            AutoSize = True
        End Sub

        Public Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return _mode
            End Get
            Set(value As LabelAutoSizeMode)
                _mode = value
                AutoSize = value <> LabelAutoSizeMode.None AndAlso value <> LabelAutoSizeMode.Vertical
            End Set
        End Property
    End Class
End Namespace
