' Declares the gTipoComprobante catalogue and seeds it. BuildBook reads Campos.DataBaseFieldName,
' so the book gets two TEXTO fields, Nombre and Descripcion, each 250 long because both properties
' are strings. FillDefaulDataBase then adds the five CFDI kinds, keyed by Nombre.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business
    ''' <summary>Zalrevik book gTipoComprobante: the kinds of CFDI (ingreso, egreso, traslado, nómina, pago) as gMaestra stores them.</summary>
    Public Class CLS_gTipoComprobante
        Public Const BookName As String = "gTipoComprobante"
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Tipos de comprobante", TemplateVersion, GetType(CLS_gTipoComprobante.Campos))
        End Function

        ''' <summary>The book's columns.</summary>
        Public Class Campos
            Public Class DataBaseFieldName
                Public Const Nombre As String = "Nombre"
                Public Const Descripcion As String = "Descripcion"
            End Class
            Public Property Nombre As String
            Public Property Descripcion As String
        End Class

        ''' <summary>Adds the kinds the book lacks.</summary>
        Public Sub FillDefaulDataBase()
            Dim n = Campos.DataBaseFieldName.Nombre, d = Campos.DataBaseFieldName.Descripcion
            ' InsertMissing looks up each kind by its Nombre value (for example "ingreso") and
            ' skips it when a row already exists, so running this again adds back only deleted
            ' kinds. Every value is a string, so each is stored as text.
            InsertMissing(BookName, n, {n, "ingreso", d, "Ingreso"}, {n, "egreso", d, "Egreso"}, {n, "traslado", d, "Traslado"}, {n, "nomina", d, "Nómina"}, {n, "pago", d, "Pago"})
        End Sub
    End Class
End Namespace
