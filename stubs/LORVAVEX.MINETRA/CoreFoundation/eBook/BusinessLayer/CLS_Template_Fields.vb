' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields (one field of a book template).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Class CLS_Template_Fields
        Public Property Id As Integer
        Public Property TemplateId As Integer
        Public Property FieldName As String = ""
        Public Property Description As String = ""
        ''' <summary>TEXTO, NUMERO, FECHA, CLAVE, SINO or ARCHIVO.</summary>
        Public Property FieldType As String = "TEXTO"
        ''' <summary>"E" header (encabezado) or "D" detail.</summary>
        Public Property SectionType As Char = "E"c
        Public Property Length As Integer = 50
        Public Property Width As Integer = 150
        Public Property Letter As String = ""
        Public Property isMandatory As Boolean
        Public Property Read_Only As Boolean
        Public Property Hide As Boolean
        Public Property Coord_X As Integer
        Public Property Coord_Y As Integer
        Public Property TabIndex As Integer
        Public Property Documentation As String = ""
        Public Property DefaultValue As String = ""
        Public Property HelpId As Integer
        Public Property BaseField As String = ""
        Public Property ActualizaChecka As Boolean
        Public Property DisplayFormat As String = ""
        Public Property isPassword As Boolean
        Public Property Validation As String = ""
        ''' <summary>The named check the editor runs on the value (e.g. PersonaFisica_RFC).</summary>
        Public Property SpecialValidation As String = ""
        Public Property MultiLine As Boolean
        ''' <summary>The help (TAB_EST) of the book this field links to.</summary>
        Public Property LinkToBook As Integer
        Public Property SpecialFunction As String = ""
        ''' <summary>The fields handed to SpecialFunction, separated by ";".</summary>
        Public Property FunctionInParameters As String = ""
        Public Property BindingField As String = ""
        Public Property BindingTable As Integer
        Public Property Formula As String = ""
        Public Property isKeyField As Boolean
        Public Property Definitive As Boolean
        Public Property IsEmail As Boolean
        Public Property isTotalizable As Boolean
        ''' <summary>The value may not repeat in another document of the book.</summary>
        Public Property Unique As Boolean
        ''' <summary>The text field holds a time of day (hh:mm).</summary>
        Public Property HourType As Boolean

        ''' <summary>The SQL Server column type of this field.</summary>
        Public Function SqlType() As String
            Select Case UCase(Trim(FieldType))
                Case "NUMERO" : Return "float"
                Case "FECHA" : Return "datetime"
                Case "SINO" : Return "int"
                Case "ARCHIVO" : Return "varbinary(max)"
                Case Else : Return If(Length <= 0 OrElse Length > 4000, "nvarchar(max)", "nvarchar(" & Length & ")")
            End Select
        End Function

        ''' <summary>The fields of template TemplateId named FieldName (in section SectionType when given).</summary>
        Public Shared Function FindBy(criteria As CLS_Template_Fields) As CLS_Template_Field_Collection
            Dim tpl As New CLS_Template
            tpl.Load(criteria.TemplateId, "")
            Dim r As New CLS_Template_Field_Collection
            r.AddRange(tpl.Fields.Where(Function(f) (String.IsNullOrEmpty(criteria.FieldName) OrElse String.Equals(f.FieldName, criteria.FieldName, StringComparison.OrdinalIgnoreCase)) AndAlso
                                            (criteria.SectionType = Nothing OrElse f.SectionType = criteria.SectionType)))
            Return r
        End Function

        ''' <summary>True for a text field the parts' own SQL keeps in dbDOC_GRL01; it is saved back there.</summary>
        Friend Property InGrl01 As Boolean

        ''' <summary>Stores the field: rewrites its row (dbDOC_CVE02, or dbDOC_GRL01 for one kept there) or, when new, adds it to its template.</summary>
        Public Sub Save()
            If InGrl01 Then
                Exec("update dbDOC_GRL01 set DATO_GEN = @p0, LONGITUD = @p1, COORD_X = @p2, COORD_Y = @p3, ANCHO = @p4, C_DATO = @p5 where CVE_DOC = @p6 and NOMBRE = @p7", "",
                     Description, Length, Coord_X, Coord_Y, Width, HelpId, TemplateId, FieldName)
                Return
            End If
            If Id <= 0 Then
                Dim tpl As New CLS_Template With {.Id = TemplateId}
                tpl.InsertField(Me, "")
                Return
            End If
            Exec("update dbDOC_CVE02 set TIPO_SEC = @p0, NOM_COL = @p1, NOMBRE = @p2, TIPO = @p3, LONGITUD = @p4, LETRA = @p5, OBLIGATORIO = @p6, SOLO_LECTURA = @p7, " &
                 "COORD_X = @p8, COORD_Y = @p9, ANCHO = @p10, TAB_INDEX = @p11, TAB_ID = @p12, VISIBLE = @p13, CMP_BINDING = @p15, TAB_BNG = @p16, FORMULA = @p17, TOTALIZABLE = @p18 where ID_CVE02 = @p14", "",
                 CStr(SectionType), FieldName, Description, UCase(FieldType), Length, Letter, If(isMandatory, 1, 0), If(Read_Only, 1, 0),
                 Coord_X, Coord_Y, Width, TabIndex, HelpId, If(Hide, 0, 1), Id, BindingField, BindingTable, Formula, If(isTotalizable, 1, 0))
        End Sub
        ''' <summary>The help (TAB_EST) this field uses, Nothing when it has none.</summary>
        Public Function Help() As EntityObjects.CLS_TabEstInfo
            Return New eBOOK.DataLayer.CLS_TAB_EST().GetHelp(HelpId)
        End Function
        ''' <summary>A field for this column of a table, in the given section: its name, kind (from the column's type) and length.</summary>
        Public Shared Function GetFieldConfiguration(column As DataColumn, section As Mod_Enums.eSectionType, Optional tabIndex As Integer = 0) As CLS_Template_Fields
            Dim t = column.DataType
            Dim kind = If(t Is GetType(Date), "FECHA", If(t Is GetType(Boolean), "SINO",
                       If({GetType(Decimal), GetType(Double), GetType(Single), GetType(Integer), GetType(Long), GetType(Short), GetType(Byte)}.Contains(t), "NUMERO", "TEXTO")))
            Return New CLS_Template_Fields With {.FieldName = column.ColumnName, .Description = column.ColumnName, .FieldType = kind, .TabIndex = tabIndex,
                                                 .SectionType = If(section = Mod_Enums.eSectionType.Detail, "D"c, "E"c), .Length = If(column.MaxLength > 0, column.MaxLength, 50)}
        End Function
        ''' <summary>Where a field's value comes from, as BaseField holds it (Source: from the source data).</summary>
        Public Enum BaseFields
            None = 0
            Source = 1
        End Enum

        ''' <summary>The field of this template whose value filters the help.</summary>
        Public Property ParentField As String = ""
        ''' <summary>The help's column that ParentField's value is compared with.</summary>
        Public Property FilterField As String = ""
        ''' <summary>The help picks several rows.</summary>
        Public Property Multiple As Boolean
    End Class
End Namespace
