' Holds one record describing a catalog's version: its name, description, version and revision
' text, publication date and validity window. The nested FieldName class pairs each property with
' an upper-case name string, so code can refer to a field by constant rather than a literal.
Namespace EntityObjects.Catalogos
    Public Class CLS_CartaPorteCatalogosVersiones_Info
        Public Property Id As Integer
        Public Property Catalogo As String
        Public Property Descripcion As String
        Public Property Version As String
        Public Property Revision As String
        ''' <summary>
        ''' The three DateTime properties are value types, so a record never filled in holds
        ''' DateTime.MinValue rather than Nothing.
        ''' </summary>
        Public Property FechaPublicacion As DateTime
        Public Property InicioVigencia As DateTime
        Public Property FinVigencia As DateTime

        Public Class FieldName
            ''' <summary>
            ''' The Id property pairs with the name NUM_DOC, not ID; the other constants follow
            ''' their property names.
            ''' </summary>
            Public Const Id = "NUM_DOC"
            Public Const Catalogo = "CATALOGO"
            Public Const Descripcion = "DESCRIPCION"
            Public Const Version = "VERSION"
            Public Const Revision = "REVISION"
            Public Const FechaPublicacion = "FECHA_PUBLICACION"
            Public Const InicioVigencia = "INICIO_VIGENCIA"
            Public Const FinVigencia = "FIN_VIGENCIA"
        End Class

    End Class
End Namespace
