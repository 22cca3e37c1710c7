' Declares the gMaestraObservaciones book through BuildBook, which lays out one field per string
' constant of the entity's column class, skips NUM_DOC, types each field from the matching
' property and stacks the fields 25 units apart in section E.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business
    ''' <summary>Zalrevik book gMaestraObservaciones: up to five remarks per imported CFDI (by UUID).</summary>
    Public Class CLS_gMaestraObservaciones_BAL
        Public Const BookName As String = "gMaestraObservaciones"
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Observaciones de los comprobantes importados", TemplateVersion, GetType(CLS_gMaestraObservaciones_Info))
        End Function
    End Class
End Namespace
