' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_CVE02 (the key/lookup fields of book templates).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
    Public Class CLS_DOC_CVE02
        ''' <summary>The key fields of template TemplateId named FieldName (in section SectionType when given).</summary>
        Public Function SimpleHelp_FindBy(criteria As CLS_TemplateFieldInfo) As List(Of CLS_TemplateFieldInfo)
            Dim sec = If(criteria.SectionType = Nothing, "", CStr(criteria.SectionType))
            Return Find(criteria.TemplateId, criteria.FieldName, sec, "CLAVE").Select(Function(f) New CLS_TemplateFieldInfo With {
                .Id = f.Id, .FieldName = f.FieldName, .TemplateId = f.TemplateId, .Description = f.Description, .SectionType = f.SectionType,
                .Length = f.Length, .Width = f.Width, .TabIndex = f.TabIndex, .Coord_X = f.Coord_X, .Coord_Y = f.Coord_Y, .HelpId = f.HelpId,
                .IsMandatory = f.isMandatory, .Hide = f.Hide}).ToList()
        End Function

        ''' <summary>Adds the key field to its template; returns its id.</summary>
        Public Function Insert(info As CLS_TemplateFieldInfo) As Integer
            info.Id = TemplateFieldRows.Insert(info.TemplateId, New CLS_Template_Fields With {
                .FieldName = info.FieldName, .Description = If(String.IsNullOrEmpty(info.Description), info.FieldName, info.Description),
                .FieldType = "CLAVE", .Length = info.Length, .isMandatory = info.IsMandatory, .Hide = info.Hide, .Coord_X = info.Coord_X,
                .Coord_Y = info.Coord_Y, .Width = info.Width, .TabIndex = info.TabIndex, .HelpId = info.HelpId,
                .SectionType = If(info.SectionType = Nothing, "E"c, info.SectionType), .Documentation = info.Documentation,
                .BaseField = info.BindingField, .ActualizaChecka = info.ActualizaChecka,
                .BindingField = info.BindingField, .BindingTable = info.BindingTable})
            Return info.Id
        End Function
    End Class
End Namespace
