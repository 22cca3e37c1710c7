' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Sinf.CLS_GeneralConfigBAL: reads the
' accounting module's general configuration (first document of the book eConfigGral).
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Sinf
    Public Class CLS_GeneralConfigBAL
        Public Const BookName As String = "eConfigGral"
        Public Property ConnectionString As String = ""

        ' The settings the parts read from the book's document 1 besides the entity's (flags "S"/"N", account keys).
        Private Shared ReadOnly OtherFields() As String = {"FiltraFacturasAPolizas", "CveFiltroFacturasAPolizas", "CveCtaMayorProveedores",
            "GSMCtaBancosCom", "CveCtaIvaTrasladado", "CveCtaIvaTrasladado16", "AfectaIVAenPagosCxC", "AfectaIVAenChequesCxP",
            "FacturasAPolizasDolares", "CveCtaDolaresComplem", "CveCtaUtilidadPerdidaDolares"}

        ''' <summary>The configuration, Nothing while the book or its document is missing.</summary>
        Public Function GetEntityObject() As CLS_GeneralConfigInfo
            Dim tbl = New CLS_Book(ConnectionString).GetBook(BookName)?.HeaderTableName
            If String.IsNullOrEmpty(tbl) Then Return Nothing
            Dim t = Table(String.Format("select * from {0} where NUM_DOC > 0 order by NUM_DOC", tbl), ConnectionString)
            If t.Rows.Count = 0 Then Return Nothing
            Return DefaultBooks.EntityBook.ToEntity(Of CLS_GeneralConfigInfo)(t.Rows(0))
        End Function

        ''' <summary>Makes the book and its document 1, every setting empty, where a project database lacks it (project creation
        ''' puts it there).</summary>
        Friend Shared Sub MakeBook(connectionString As String)
            Dim book As New CLS_Book(connectionString)
            If book.GetBook(BookName) IsNot Nothing Then Return
            Dim names = DefaultBooks.EntityBook.FieldsOf(GetType(CLS_GeneralConfigInfo)).Concat(OtherFields).ToList()
            book.VerifyBookStruct(DefaultBooks.EntityBook.BookStructure(BookName, "Configuración general", "", GetType(CLS_GeneralConfigInfo), names))
            eBOOK.DataLayer.Functions.InsertinBook(BookName, names.Select(Function(n) New CLS_FieldValues(n, "")).ToList(), Nothing, connectionString)
        End Sub
    End Class
End Namespace
