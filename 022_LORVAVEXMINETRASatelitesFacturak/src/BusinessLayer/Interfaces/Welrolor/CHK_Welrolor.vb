' Registers the Welrolor interface as an assembly structure named Facturak and supplies its two
' default books. GetDefaultBookStruct builds each book through the private GetBookStructure from a
' name, a description and its field names. Adding a column to either table therefore means adding
' its field name to that call.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces.Welrolor

Namespace BusinessLayer.Interfaces.Welrolor
    ''' <summary>
    ''' Verifies the tables of the Welrolor interface (Interface Alpha, customer Norte): the company-by-document-type table
    ''' (issuer RFC and document type to a series) and the document-type table (key to document type), as books of the
    ''' Facturak module. ExecuteAssemblyBookStructure creates the missing books and adds the fields they lack.
    ''' </summary>
    Public Class CHK_Welrolor
        Inherits CLS_AssemblyStructure

        Public Const Tab_CIAXTIPO_BookName As String = "Welrolor_Tab_CIAXTIPO"
        Public Const TipoDoc_BookName As String = "Welrolor_TipoDoc"
        ''' <summary>
        ''' This name is passed as the assembly of every book built here, which ties both books to
        ''' the Facturak module.
        ''' </summary>
        Private Const _AssemblyName As String = "Facturak"

        Public Overrides Function GetAssemblyName() As String
            Return _AssemblyName
        End Function

        Public Overrides Function GetAssemblyDescription() As String
            Return "Interface Alpha Welrolor."
        End Function

        Public Overrides Function GetAssemblyIcon() As Image
            Return My.Resources.facturak_02
        End Function

        Public Overrides Function GetAssemblyUrl() As String
            Return ""
        End Function

        ''' <summary>
        ''' The order is fixed: the company-by-type table comes first and the document-type table
        ''' second.
        ''' </summary>
        Public Overrides Function GetDefaultBookStruct() As List(Of CLS_BookStructure)
            Return New List(Of CLS_BookStructure) From {
                GetBookStructure(Tab_CIAXTIPO_BookName, "Series por RFC emisor y tipo de documento (Welrolor)",
                    CLS_Tab_CIAXTIPO_WelrolorInfo.FieldNames.RFC_Emisor, CLS_Tab_CIAXTIPO_WelrolorInfo.FieldNames.TipoDocumento, CLS_Tab_CIAXTIPO_WelrolorInfo.FieldNames.Serie),
                GetBookStructure(TipoDoc_BookName, "Tipos de documento (Welrolor)",
                    CLS_TipoDoc_WelrolorInfo.FieldNames.Clave, CLS_TipoDoc_WelrolorInfo.FieldNames.TipoDocumento)}
        End Function

        ''' <summary>
        ''' Every field comes out alike, as a mandatory, editable TEXTO field of length 50 in the
        ''' header section with no letter; only its position differs.
        ''' </summary>
        Private Function GetBookStructure(ByVal BookName As String, ByVal Description As String, ByVal ParamArray FieldNames As String()) As CLS_BookStructure
            Dim fields As New CLS_Template_Field_Collection
            For i As Integer = 0 To FieldNames.Length - 1
                ' Y grows by 20 from 5 and the tab index by 5 from 10, so Serie (i = 2) lands at Y
                ' 45 with tab index 20.
                fields.Add(New CLS_Template_Fields With {.Coord_X = 5, .Coord_Y = 5 + 20 * i, .Description = FieldNames(i), .FieldName = FieldNames(i),
                    .FieldType = "TEXTO", .isMandatory = True, .Length = 50, .Letter = "", .Read_Only = False, .SectionType = "E", .TabIndex = 10 + 5 * i, .Width = 300})
            Next
            ' New books start at folio 1, are marked ACTIVO and record the current login as their
            ' last user.
            Dim book As New eBook.EntityObjects.CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = PROCNASA.GLOBAL.gUsuario.Login,
                .Name = BookName, .Description = Description, .Status = eBook.EntityObjects.CLS_BookInfo.eStatus.ACTIVO}
            ' The template is named like the book and holds the fields in the order they were
            ' passed.
            Return New CLS_BookStructure(_AssemblyName, book, Description, New CLS_Template With {.Description = BookName, .Fields = fields})
        End Function
    End Class
End Namespace
