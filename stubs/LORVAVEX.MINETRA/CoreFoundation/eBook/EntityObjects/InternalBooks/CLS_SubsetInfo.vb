' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_SubsetInfo
        Public Enum eSubSetSourceType
            BJT
            Book
            BookSubset
            Books
            ECommand
            ETable
            IsView
            Query
            Reporte
            Repor
            Report
            Reportes
            VirtualBook
            eBook
            eConsulta
            eLibro
        End Enum
        Public Property Id As Integer
        Public Property Code As String = ""
        Public Property Processes As New List(Of CLS_SubsetProcessInfo)
        Public Property Title As String = ""
        Public Property AllowEdit As Boolean
        Public Property DisplayEmailButton As Boolean
        Public Property DisplayExcelButton As Boolean
        Public Property DisplayPreviewButton As Boolean
        Public Property SourceId As Integer
        Public Property SourceType As eSubSetSourceType
        Public Property RelationShipFieldEnc As String = ""
        Public Property AllowNew As Boolean
        Public Property AllowDelete As Boolean
        Public Property AllowEditOnGrid As Boolean
        Public Property SourceDetail As Boolean
        Public Property SourceIdDetail As Integer
        Public Property SourceTypeDetail As eSubSetSourceType
        Public Property RelationShipFieldDet As String = ""
        Public Property [ReadOnly] As Boolean
        Public Property MultiSelect As Boolean
        Public Property FilterId As Integer
        Public Property IdCicloDeFirmas As Integer
    End Class
End Namespace
