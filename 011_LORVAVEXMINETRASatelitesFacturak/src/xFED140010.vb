' A form for editing the fiscal legend rows that belong to one operation. The caller must set
' OperationID and SerieName before the form loads. On load, the series gives the book id, and the
' legends grid is filtered to rows matching that operation and book. On save, every current row is
' stamped with the same two ids before the grid control writes the changes back.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Public Class xFED140010

#Region " Properties "
    ''' <summary>
    ''' Used in the grid filter on load and written into every saved row.
    ''' </summary>
    Public Property OperationID() As Integer
    ''' <summary>
    ''' Looked up on load to find the book that owns the operation.
    ''' </summary>
    Public Property SerieName() As String

    ''' <summary>
    ''' Set on load and reused on save, so a save only stamps the right book id after a successful
    ''' load.
    ''' </summary>
    Private OperationBookId As Integer
#End Region

    Private Sub xFED140010_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            FormNameBarStaticItem.Caption = Name
            Dim oCLS_Book As CLS_Book = New CLS_Book
            Dim oSerieBAL As CLS_SerieBAL = New CLS_SerieBAL
            Dim oSerieInfo As CLS_SerieInfo = oSerieBAL.GetSeriesBySerie(SerieName)
            OperationBookId = oSerieInfo.BookId
            ' With operation 5 and book 3, the filter becomes "OperacionId = 5 AND OperacionBookId
            ' = 3".
            LeyendasTabularBookXtraUserControl.PredefinedFilter = "OperacionId = " & _OperationID & " AND OperacionBookId = " & OperationBookId
            Dim BookInfo As CLS_BookInfo = oCLS_Book.GetBook(CLS_LeyendasFiscalesBAL.BookName)
            ' A missing book or an id of zero shows a message and closes the form.
            If IsNothing(BookInfo) = False AndAlso BookInfo.Id > 0 Then
                LeyendasTabularBookXtraUserControl.BookId = BookInfo.Id
            Else
                MessageBox.Show(String.Format("Book de leyendas fiscales no encontrado.{0}Favor de correr el CHK", vbCrLf), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Close()
            End If
            Application.DoEvents()
        Catch ex As Exception
            MessageBox.Show(String.Format("xFED140010_Load: {0}", ex.Message), "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Try
            ' The row count is used as a Boolean, so zero rows skips the stamping and the update.
            If IsNothing(LeyendasTabularBookXtraUserControl.BookDataset) = False AndAlso IsNothing(LeyendasTabularBookXtraUserControl.BookDataset.HeaderTable) = False AndAlso LeyendasTabularBookXtraUserControl.BookDataset.HeaderTable.Rows.Count Then
                ' An empty filter with CurrentRows returns added, modified and unchanged rows but
                ' leaves out deleted ones.
                For Each dRow As DataRow In LeyendasTabularBookXtraUserControl.BookDataset.HeaderTable.Select("", Nothing, DataViewRowState.CurrentRows)
                    dRow("OperacionId") = OperationID
                    dRow("OperacionBookId") = OperationBookId
                    If IsNothing(dRow("DisposicionFiscal")) = False Then
                        ' For example, " art 5 " is stored as "ART 5".
                        dRow("DisposicionFiscal") = dRow("DisposicionFiscal").ToString.Trim.ToUpper
                    End If
                Next
                LeyendasTabularBookXtraUserControl.Update()
            End If
            MessageBox.Show("Informacion guardada satisfactoriamente", "Informacion", MessageBoxButtons.OK)
            Close()
        Catch ex As Exception
            MessageBox.Show(String.Format("SaveBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK)
        End Try
    End Sub

End Class
