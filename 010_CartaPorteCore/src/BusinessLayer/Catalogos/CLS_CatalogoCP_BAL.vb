' Describes and reads the Carta Porte SAT catalogue books; each subclass only binds a book name to
' an entity class whose string constants name the book's columns. The base constructor turns those
' constants into Fields once, and that single array drives both sides. GetBookStructure lays each
' entry out as a template field so the book can be created, and GetSimpleHelpTable asks a data
' layer object, made per call, for the first two entries. A ConnectionString set on the instance
' is handed to every data layer object made after it is set.
Imports System.Reflection
Imports CartaPorteCore.EntityObjects.Catalogos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

Namespace BusinessLayer.Catalogos
    ''' <summary>
    ''' What the Carta Porte SAT catalogue classes share: the book c_&lt;Catalogo&gt; whose header fields are
    ''' the catalogue entity's FieldName constants (NUM_DOC is the book's own key), filled by
    ''' CLS_Catalogos_BAL.DescargarCatalogos from the SAT sheet (columns matched by name), and a help
    ''' table of its first two fields.
    ''' </summary>
    Public MustInherit Class CLS_CatalogoCP_BAL
        ''' <summary>
        ''' Every template built by GetBookStructure carries this version, whichever catalogue it is
        ''' for.
        ''' </summary>
        Public Const TemplateVersion As String = "1.0.0.0"
        ''' <summary>
        ''' Name of the book, also used as its header table name and as the template's description.
        ''' </summary>
        Public ReadOnly Property BookName As String
        ''' <summary>
        ''' Column names in the order reflection returns the constants, without NUM_DOC. The help
        ''' table uses the first two entries, so this order decides which columns it shows.
        ''' </summary>
        Protected ReadOnly Fields As String()
        ''' <summary>Set by the caller; else the catalogue data layer's (the system connection).</summary>
        Public Property ConnectionString As String

        ''' <summary>
        ''' FieldNameClass must expose the columns as public Const strings. Shared ReadOnly fields
        ''' and properties are not picked up, because only literal fields pass the filter.
        ''' </summary>
        Protected Sub New(BookName As String, FieldNameClass As Type)
            Me.BookName = BookName
            ' Example: constants NUM_DOC, Clave and Descripcion give Fields = {Clave,
            ' Descripcion}. The NUM_DOC test ignores case, so a constant valued num_doc is dropped
            ' too.
            Fields = (From f In FieldNameClass.GetFields(BindingFlags.Public Or BindingFlags.Static) Where f.IsLiteral
                      Let v = CStr(f.GetRawConstantValue()) Where Not String.Equals(v, "NUM_DOC", StringComparison.OrdinalIgnoreCase) Select v).ToArray()
        End Sub

        ''' <summary>
        ''' Builds the book description for the given assembly: book info plus one template with one
        ''' header field per entry of Fields, in the same order.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                ' The book's description is "Catálogo SAT " plus its name, its header table takes
                ' that same name, and it is marked IsForModule.
                Dim bookInfo As New CLS_BookInfo With {.Name = BookName, .Description = "Catálogo SAT " & BookName, .HeaderTableName = BookName, .IsForModule = True}
                ' The template's description is just the book name, and its version is the shared
                ' TemplateVersion.
                Dim template As New CLS_Template With {.Version = TemplateVersion, .Description = BookName}
                ' Fields is assigned only in the constructor, so repeated calls build the same
                ' layout.
                For Each name As String In Fields
                    ' The match is case-sensitive. A name containing FECHA or VIGENCIA in capitals
                    ' becomes a FECHA field of length 0, while FechaInicio or Vigencia stay TEXTO
                    ' with length 1000.
                    Dim fecha As Boolean = name.Contains("FECHA") OrElse name.Contains("VIGENCIA")
                    ' The layout uses the count before the Add, which is the field's index. For
                    ' example, the third field (index 2) sits at X 5, Y 5 + 2 × 21 = 47, with tab
                    ' index 8 and width 112, in section E.
                    template.Fields.Add(New CLS_Template_Fields With {.FieldName = name, .Description = name, .SectionType = "E"c,
                        .FieldType = If(fecha, "FECHA", "TEXTO"), .Length = If(fecha, 0, 1000), .Coord_X = 5, .Coord_Y = 5 + template.Fields.Count * 21,
                        .TabIndex = template.Fields.Count * 4, .Width = 112})
                Next
                ' The structure's description is "Book " followed by the book name.
                Return New CLS_BookStructure(AssemblyName, bookInfo, String.Format("Book {0}", BookName), template)
            Catch ex As Exception
                ' Any failure is rethrown with the method name prepended, and the original
                ' exception is kept as the inner exception.
                Throw New Exception(String.Format("GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>The catalogue's first two fields (key and description) of every row, as the capture help.</summary>
        Public Function GetSimpleHelpTable() As DataTable
            ' Take(2) passes fewer names when Fields has fewer than two, and none when it is
            ' empty. The read goes through Dal, so an instance ConnectionString applies.
            Return Dal().GetSimpleHelpTable(BookName, Fields.Take(2).ToArray())
        End Function

        ''' <summary>
        ''' Creates a new data layer object on each call. ConnectionString replaces its default only
        ''' when not Nothing, so an empty string is still passed on.
        ''' </summary>
        Protected Function Dal() As CartaPorteCore.DataLayer.CLS_Catalogos_DAL
            Dim result As New CartaPorteCore.DataLayer.CLS_Catalogos_DAL
            If ConnectionString IsNot Nothing Then result.ConnectionString = ConnectionString
            Return result
        End Function
    End Class


    ''' <summary>
    ''' Each class from here on binds one c_ book name to its entity's FieldName constants and adds
    ''' no behaviour of its own.
    ''' </summary>
    Public Class CLS_ClaveProdSTCC_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_ClaveProdSTCC", GetType(CLS_ClaveProdSTCC_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_ClaveProdServCP_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_ClaveProdServCP", GetType(CLS_ClaveProdServCP_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_ClaveTipoCarga_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_ClaveTipoCarga", GetType(CLS_ClaveTipoCarga_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_ClaveUnidadPeso_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_ClaveUnidadPeso", GetType(CLS_ClaveUnidadPeso_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_CodigoTransporteAereo_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_CodigoTransporteAereo", GetType(CLS_CodigoTransporteAereo_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_Colonia_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_Colonia", GetType(CLS_Colonia_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_CondicionesEspeciales_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_CondicionesEspeciales", GetType(CLS_CondicionesEspeciales_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_ConfigAutoTransporte_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_ConfigAutoTransporte", GetType(CLS_ConfigAutoTransporte_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_ConfigMaritima_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_ConfigMaritima", GetType(CLS_ConfigMaritima_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_ContenedorMaritimo_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_ContenedorMaritimo", GetType(CLS_ContenedorMaritimo_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_Contenedor_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_Contenedor", GetType(CLS_Contenedor_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_CveTransporte_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_CveTransporte", GetType(CLS_CveTransporte_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_DerechosDePaso_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_DerechosDePaso", GetType(CLS_DerechosDePaso_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_DocumentoAduanero_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_DocumentoAduanero", GetType(CLS_DocumentoAduanero_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_Estaciones_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_Estaciones", GetType(CLS_Estaciones_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_FiguraTransporte_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_FiguraTransporte", GetType(CLS_FiguraTransporte_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_FormaFarmaceutica_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_FormaFarmaceutica", GetType(CLS_FormaFarmaceutica_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_Localidad_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_Localidad", GetType(CLS_Localidad_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_MaterialPeligroso_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_MaterialPeligroso", GetType(CLS_MaterialPeligroso_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_Municipio_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_Municipio", GetType(CLS_Municipio_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_NumAutorizacionNaviero_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_NumAutorizacionNaviero", GetType(CLS_NumAutorizacionNaviero_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_ParteTransporte_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_ParteTransporte", GetType(CLS_ParteTransporte_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_RegimenAduanero_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_RegimenAduanero", GetType(CLS_RegimenAduanero_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_RegistroISTMO_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_RegistroISTMO", GetType(CLS_RegistroISTMO_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_SectorCOFEPRIS_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_SectorCOFEPRIS", GetType(CLS_SectorCOFEPRIS_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_SubTipoRem_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_SubTipoRem", GetType(CLS_SubTipoRem_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_TipoCarro_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_TipoCarro", GetType(CLS_TipoCarro_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_TipoDeServicio_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_TipoDeServicio", GetType(CLS_TipoDeServicio_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_TipoDeTrafico_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_TipoDeTrafico", GetType(CLS_TipoDeTrafico_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_TipoEmbalaje_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_TipoEmbalaje", GetType(CLS_TipoEmbalaje_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_TipoEstacion_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_TipoEstacion", GetType(CLS_TipoEstacion_Info.FieldName))
        End Sub
    End Class

    Public Class CLS_TipoMateria_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_TipoMateria", GetType(CLS_TipoMateria_Info.FieldName))
        End Sub
    End Class

    ''' <summary>
    ''' Adding a catalogue means another class of this shape whose Info.FieldName constants match
    ''' that catalogue's columns, NUM_DOC aside.
    ''' </summary>
    Public Class CLS_TipoPermiso_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_TipoPermiso", GetType(CLS_TipoPermiso_Info.FieldName))
        End Sub
    End Class
End Namespace
