' Stand-in for DevExpress.XtraGrid.Views.Base.BaseView: a way of showing a GridControl's data.
Namespace DevExpress.XtraGrid.Views.Base
    Public Class BaseView
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize

        Public Property Name As String
        Public Property Tag As Object
        Public Property ViewCaption As String
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public Property GridControl As GridControl

        ''' <summary>
        ''' Empty here, so nothing is written or printed, unlike DevExpress, where these methods
        ''' export or print the view's data.
        ''' </summary>
        Public Overridable Sub ExportToXls(path As String)
        End Sub

        Public Overridable Sub ExportToXlsx(path As String)
        End Sub

        Public Overridable Sub ExportToPdf(path As String)
        End Sub

        Public Overridable Sub ExportToCsv(path As String)
        End Sub

        Public Overridable Sub ExportToHtml(path As String)
        End Sub

        Public Overridable Sub ExportToText(path As String)
        End Sub

        Public Overridable Sub ShowPrintPreview()
        End Sub

        Public Overridable Sub Print()
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            GridControl?.Rebuild()
        End Sub

        Public Sub BeginUpdate()
        End Sub

        Public Sub EndUpdate()
            GridControl?.Rebuild()
        End Sub
    End Class
End Namespace
