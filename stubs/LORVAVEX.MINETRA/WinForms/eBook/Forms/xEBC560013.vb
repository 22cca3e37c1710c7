' Stands in for the maker's framework form LORVAVEX.MINETRA.WinForms.eBook.Forms.xEBC560013: shows a subset, the rows of its source
' book (or the result of its source report's SQL statement), in a grid.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.WinForms.eBook.Forms
    Public Class xEBC560013
        Inherits Form

        Public Property AllowEditLayout As Boolean
        Public Property ConnectionString As String = ""
        Private ReadOnly SubsetId As Integer
        Private ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}

        Public Sub New(subsetId As Integer)
            Me.SubsetId = subsetId
            Size = New Size(900, 560)
            Controls.Add(Grid)
            AddHandler Load, AddressOf LoadSubset
        End Sub

        Private Sub LoadSubset(sender As Object, e As EventArgs)
            Dim info = New CLS_SubSet With {.ConnectionString = ConnectionString}.GetSubSetConfiguration(SubsetId)
            If info Is Nothing Then Throw New Exception(String.Format("No existe el subconjunto {0}.", SubsetId))
            Text = If(info.Title <> "", info.Title, info.Code)
            Grid.AllowUserToOrderColumns = AllowEditLayout
            Select Case info.SourceType
                Case CLS_SubsetInfo.eSubSetSourceType.Report, CLS_SubsetInfo.eSubSetSourceType.Reporte, CLS_SubsetInfo.eSubSetSourceType.Reportes,
                     CLS_SubsetInfo.eSubSetSourceType.Repor, CLS_SubsetInfo.eSubSetSourceType.Query, CLS_SubsetInfo.eSubSetSourceType.eConsulta
                    Dim sql = Scalar("select SQLStatement from dbReport where Id = @p0", ConnectionString, info.SourceId)
                    If sql Is Nothing OrElse IsDBNull(sql) Then Throw New Exception(String.Format("No existe el reporte {0}.", info.SourceId))
                    Grid.DataSource = Table(CStr(sql), ConnectionString)
                Case Else
                    Grid.DataSource = New CLS_BookDataset(info.SourceId, "NUM_DOC > 0", Nothing, ConnectionString).HeaderTable
            End Select
        End Sub
    End Class
End Namespace
