' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01 (a text field of a book template).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
    Public Class CLS_DOC_GRL01
        Public Property Id As Integer
        Public Property Nombre As String = ""
        Public Property Cve_Doc As Integer
        Public Property Plantilla As Integer
        Public Property Dato_Gen As String = ""
        Public Property Documentacion As String = ""
        Public Property F_Obs As String = ""
        Public Property Idx_Tab As Short
        Public Property Longitud As Short
        Public Property Coord_X As Short
        Public Property Coord_Y As Short
        Public Property Width As Short
        Public Property Tipo_Sec As String = ""
        ''' <summary>"1" when the field is mandatory.</summary>
        Public Property O_Dato As String = "0"
        ''' <summary>The help (TAB_EST) of the field.</summary>
        Public Property C_Dato As Integer
        Public Property CmpBase As String = ""
        Public Property Cmp_Binding As String = ""
        Public Property Llave As String = ""
        Public Property Oculto As String = ""
        Public Property Rel_Def As String = ""
        Public Property Tab_Bng As Integer
        Public Property ActualizaChecka As Boolean
        Public Property DefValue As String = ""
        Public Property SoloLectura As String = ""

        ''' <summary>The text fields of template Cve_Doc named Nombre (in section Tipo_Sec when given).</summary>
        Public Shared Function SimpleHelp_FindBy(criteria As CLS_DOC_GRL01) As CLS_DOC_GRL01()
            Return Find(criteria.Cve_Doc, criteria.Nombre, criteria.Tipo_Sec, "TEXTO").Select(Function(f) New CLS_DOC_GRL01 With {
                .Id = f.Id, .Nombre = f.FieldName, .Cve_Doc = f.TemplateId, .Plantilla = f.TemplateId, .Dato_Gen = f.Description,
                .Idx_Tab = CShort(f.TabIndex), .Longitud = CShort(f.Length), .Coord_X = CShort(f.Coord_X), .Coord_Y = CShort(f.Coord_Y),
                .Width = CShort(f.Width), .Tipo_Sec = f.SectionType, .O_Dato = If(f.isMandatory, "1", "0"), .C_Dato = f.HelpId,
                .Oculto = If(f.Hide, "Si", "No"), .SoloLectura = If(f.Read_Only, "Si", "No")}).ToArray()
        End Function

        ''' <summary>Adds the field to template Cve_Doc (or Plantilla); returns its id.</summary>
        Public Function Insert() As Integer
            Id = TemplateFieldRows.Insert(If(Cve_Doc <> 0, Cve_Doc, Plantilla), New CLS_Template_Fields With {
                .FieldName = Nombre, .Description = If(String.IsNullOrEmpty(Dato_Gen), Nombre, Dato_Gen), .FieldType = "TEXTO", .Length = Longitud,
                .isMandatory = Flag(O_Dato), .Read_Only = Flag(SoloLectura), .Hide = Flag(Oculto), .Coord_X = Coord_X, .Coord_Y = Coord_Y,
                .Width = Width, .TabIndex = Idx_Tab, .HelpId = C_Dato, .SectionType = If(String.IsNullOrEmpty(Tipo_Sec), "E"c, Tipo_Sec(0)),
                .Documentation = Documentacion, .DefaultValue = DefValue, .BaseField = CmpBase, .ActualizaChecka = ActualizaChecka,
                .BindingField = Cmp_Binding, .BindingTable = Tab_Bng})
            Return Id
        End Function
    End Class
End Namespace
