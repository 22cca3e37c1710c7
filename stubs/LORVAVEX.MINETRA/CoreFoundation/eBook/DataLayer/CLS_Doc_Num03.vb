' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03 (a numeric field of a book template).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
    Public Class CLS_Doc_Num03
        Public Property Id As Integer
        Public Property Nombre As String = ""
        Public Property Cve_Doc As Integer
        Public Property Plantilla As Integer
        Public Property Dato_Num As String = ""
        Public Property Documentacion As String = ""
        Public Property Idx_Tab As Short
        Public Property Coord_X As Short
        Public Property Coord_Y As Short
        Public Property Width As Short
        Public Property Tipo_Sec As String = ""
        ''' <summary>"1" when the field is mandatory.</summary>
        Public Property O_Num As String = "0"
        ''' <summary>The help (TAB_EST) of the field.</summary>
        Public Property C_Num As Integer
        Public Property Letra As String = ""
        Public Property Formula As String = ""
        Public Property OrdenCalculo As Integer
        Public Property Totalizable As Boolean
        Public Property Valida As String = ""
        Public Property CmpBase As String = ""
        Public Property Cmp_Binding As String = ""
        Public Property Llave As String = ""
        Public Property Oculto As String = ""
        Public Property Rel_Def As String = ""
        Public Property Tab_Bng As Integer
        Public Property ActualizaChecka As Boolean
        Public Property DefValue As String = ""
        Public Property SoloLectura As String = ""

        ''' <summary>The numeric fields of template Cve_Doc named Nombre (in section Tipo_Sec when given).</summary>
        Public Shared Function SimpleHelp_FindBy(criteria As CLS_Doc_Num03) As CLS_Doc_Num03()
            Return Find(criteria.Cve_Doc, criteria.Nombre, criteria.Tipo_Sec, "NUMERO").Select(Function(f) New CLS_Doc_Num03 With {
                .Id = f.Id, .Nombre = f.FieldName, .Cve_Doc = f.TemplateId, .Plantilla = f.TemplateId, .Dato_Num = f.Description,
                .Idx_Tab = CShort(f.TabIndex), .Coord_X = CShort(f.Coord_X), .Coord_Y = CShort(f.Coord_Y), .Width = CShort(f.Width),
                .Tipo_Sec = f.SectionType, .O_Num = If(f.isMandatory, "1", "0"), .C_Num = f.HelpId, .Letra = f.Letter,
                .Oculto = If(f.Hide, "Si", "No"), .SoloLectura = If(f.Read_Only, "Si", "No"), .Formula = f.Formula, .Totalizable = f.isTotalizable}).ToArray()
        End Function

        ''' <summary>Adds the field to template Cve_Doc (or Plantilla); returns its id.</summary>
        Public Function Insert() As Integer
            Id = TemplateFieldRows.Insert(If(Cve_Doc <> 0, Cve_Doc, Plantilla), New CLS_Template_Fields With {
                .FieldName = Nombre, .Description = If(String.IsNullOrEmpty(Dato_Num), Nombre, Dato_Num), .FieldType = "NUMERO", .Length = 0,
                .isMandatory = Flag(O_Num), .Read_Only = Flag(SoloLectura), .Hide = Flag(Oculto), .Coord_X = Coord_X, .Coord_Y = Coord_Y,
                .Width = Width, .TabIndex = Idx_Tab, .HelpId = C_Num, .SectionType = If(String.IsNullOrEmpty(Tipo_Sec), "E"c, Tipo_Sec(0)),
                .Letter = Letra, .Documentation = Documentacion, .DefaultValue = DefValue, .BaseField = CmpBase, .Validation = Valida,
                .ActualizaChecka = ActualizaChecka, .BindingField = Cmp_Binding, .BindingTable = Tab_Bng, .Formula = Formula, .isTotalizable = Totalizable})
            Return Id
        End Function
    End Class
End Namespace
