' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client (the default
' listing of the clients, which Carta Porte's setup verifies).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Partial Public Class Client
        Public Const DefaultSubsetCode As String = "Subset_Clientes"

        ''' <summary>The default listing (subset) of the clients over eClient, made or refreshed; 0 when the book is not registered.</summary>
        Public Function GetOrCreateDefaultSubset() As Integer
            Dim subSet As New InternalBooks.CLS_SubSet
            Dim info As CLS_SubsetInfo = subSet.GetSubSetConfiguration(DefaultSubsetCode)
            Dim bookId = New CLS_Book(ConnectionString).GetId(BookName)
            If bookId <= 0 Then Return 0
            If info Is Nothing Then info = New CLS_SubsetInfo
            With info
                .Code = DefaultSubsetCode : .Title = "Clientes registrados"
                .AllowEdit = True : .AllowNew = True : .AllowDelete = True
                .DisplayEmailButton = False : .DisplayExcelButton = False : .DisplayPreviewButton = False
                .SourceId = bookId : .SourceType = CLS_SubsetInfo.eSubSetSourceType.eBook
            End With
            Return subSet.Save(info)
        End Function
    End Class
End Namespace
