' Stands in for the maker's framework interface LORVAVEX.PROCNASA.Interfaces.iDocumentable: what a screen tells about itself for
' the program's documentation (its help page, authors and dates).
Namespace LORVAVEX.PROCNASA.Interfaces
    Public Interface iDocumentable
        Property UrlDocumentation As String
        Property ProgramadorAutor As String
        Property FechaCreacionFormulario As Date
        Property DescripcionFormulario As String
        Property FechaModificacionFormulario As Date
        Property ProgramadorUltimaModificacion As String
    End Interface
End Namespace
