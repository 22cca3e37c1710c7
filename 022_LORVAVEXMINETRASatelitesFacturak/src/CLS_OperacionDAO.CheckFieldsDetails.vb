' Brings a template's detail section ("D") up to a fixed list of detail fields, for both the
' physical detail table and the template's field metadata. For each field the method does two
' separate checks: whether the column exists in the schema returned by GetDetailsTableSchema, and
' whether a metadata record with that name, template and section already exists. Missing metadata
' records are inserted at once, one by one, through CLS_DOC_CVE02, CLS_DOC_GRL01 or CLS_Doc_Num03.
' Missing columns are only collected into a comma-separated list. Once all fields have been
' visited, that list goes to the database in a single ALTER TABLE ... ADD statement.
Imports MinetraCore
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns 0 on every path that reaches its end; failures reach the caller as exceptions
    ''' instead. BookName selects both the schema to inspect and, at the end, the table to alter.
    ''' TemplateId is used as the key for every metadata lookup and insert. When TemplateId is 0 or
    ''' negative, the guard below skips all work, so nothing is inserted or altered.
    ''' </summary>
    Private Function CheckFieldsDetails(BookName As String, TemplateId As Integer) As Integer

        ' Only the column list of this table is read. It answers "does the physical column already
        ' exist" for each field in turn. The method never re-reads it, so columns added by the
        ' final ALTER are not reflected in it during this call.
        Dim GetDetailTableSchema As DataTable
        Dim sql As String
        ' These three variables are reassigned at the top of every field block. A block that skips
        ' one of them, such as ClaveProdServ skipping documentation, still sees whatever value the
        ' previous block left there.
        Dim fieldName, fieldScheme, documentation As String
        ' field1 and field2 each serve two purposes in turn: first as a query object for
        ' SimpleHelp_FindBy, then replaced by a fresh instance that becomes the record to insert.
        Dim field1 As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        Dim field2 As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        ' The results of the static SimpleHelp_FindBy lookups. Each block treats Nothing and a
        ' zero-length array the same: the field is missing for this template.
        Dim alfFields() As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        Dim numFields() As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03

        ' Set to True only when this call inserts the ClaveProducto metadata record.
        ' ClaveProdServ, ClaveUnidad, DescuentoDET, IvaImporteDET and IvaPorcientoDET read it for
        ' their Oculto value, so those fields start visible ("No") only on a template that
        ' received ClaveProducto in the same call.
        Dim productCodeWasCreated As Boolean = False
        Dim tFieldMan As New CLS_Template
        'Se agrega para obtener la ultima letra del formato.

        Dim lastLetter As String = tFieldMan.GetLastLetter(TemplateId)
        ' Every record inserted by this method is placed at coordinate 0,0. Position is left for
        ' later editing and is not computed here.
        Const coord_X As Integer = 0
        Const coord_Y As Integer = 0
        ' Accumulates the column definitions to add. It stays empty when every column already
        ' exists, and in that case no ALTER statement is issued.
        Dim addedList As String = ""

        ' The schema is read before any decision is made. If it comes back Nothing or with no
        ' columns, the guard below skips every field block.
        GetDetailTableSchema = MOD_Funciones.GetDetailsTableSchema(BookName)
        ' This sql variable is reused at the end for the ALTER statement, so its value here
        ' matters only for the version query.
        sql = "select CAST(SERVERPROPERTY('productversion') AS VARCHAR)"
        ' The preset string is the value handed to SQLIsLowerThan2005 whenever the version query
        ' throws. The result also feeds the text versus nvarchar(MAX) choice.
        Dim sqlVersionString As String = "9.0"
        Dim IsLowerThan2005 As Boolean
        ' The version query runs over CONFIG.SystemConnectionString, while the final ALTER runs
        ' over Me.ConnectionString. The two connections can point to different servers. The empty
        ' Catch keeps a failed query from stopping the method; the preset string is used instead.
        Try
            sqlVersionString = SqlHelper.ExecuteScalar(sql, CONFIG.SystemConnectionString)
        Catch ex As Exception

        End Try
        ' Decides the SQL type of Codigo, Pedimento, FhaPedimento, Aduana and DescripcionLarga:
        ' "text" when True, "nvarchar(MAX)" otherwise. No other column type depends on it.
        IsLowerThan2005 = MOD_Funciones.SQLIsLowerThan2005(sqlVersionString)


        ' All three conditions must hold, otherwise the method returns 0 with no lookups, inserts
        ' or ALTER. AndAlso short-circuits, so Columns is never read on a Nothing schema.
        If GetDetailTableSchema IsNot Nothing AndAlso GetDetailTableSchema.Columns.Count > 0 AndAlso TemplateId > 0 Then

            ' Every field block below follows the same pattern: set the name and column
            ' definition, queue the column if it is absent, look up the metadata by name, template
            ' and section "D", and insert a full record only when the lookup finds nothing. An
            ' existing record is left as it is, so changing a default here affects only templates
            ' that lack the field.
            fieldName = "ClaveProducto"
            fieldScheme = "[" & fieldName & "] varchar(50)"
            documentation = ""
            ' The column check and the metadata check are independent. A column can already exist
            ' while its metadata is missing, or the reverse, and each side is repaired separately.
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                ' The IIf prefixes a comma only when the list already has content. For example,
                ' with both ClaveProducto and Medida missing, the list becomes "[ClaveProducto]
                ' varchar(50), [Medida] varchar(100)", which can follow "add" directly.
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            ' This single CLS_DOC_CVE02 instance handles every CLS_TemplateFieldInfo lookup and
            ' insert in the method: ClaveProducto, Medida, TipoIVATrasladado, TipoIEPSTrasladado
            ' and ObjetoImpuesto. Its instance methods are used, unlike the static lookups of the
            ' other two record kinds.
            Dim field3 As New CLS_DOC_CVE02
            ' Only FieldName, TemplateId and SectionType are filled in, so the lookup matches on
            ' those three values.
            Dim field4 As New CLS_TemplateFieldInfo
            field4.FieldName = fieldName
            field4.TemplateId = TemplateId
            field4.SectionType = "D"

            ' fieldHelp gets its type from this first call and is reused for the later
            ' CLS_TemplateFieldInfo lookups. Each result is checked with Count, not Length.
            Dim fieldHelp = field3.SimpleHelp_FindBy(field4)
            ' A Nothing result and an empty result both mean the field is missing for this
            ' template and section.
            If fieldHelp Is Nothing OrElse fieldHelp.Count = 0 Then
                ' A new object replaces the query object, so no value from the search criteria
                ' carries over into the inserted record.
                field4 = New CLS_TemplateFieldInfo

                With field4
                    ' This field's HelpId and BindingTable both come from CLS_ProductoDAO, which
                    ' ties ClaveProducto to the product data. Medida uses HelpId 0 instead.
                    .HelpId = CLS_ProductoDAO.GetProductosHelp()
                    .BindingField = "Clave"
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .TemplateId = TemplateId
                    .Description = "Clave de Producto"
                    .Documentation = documentation
                    .TabIndex = 0
                    .FieldName = fieldName
                    .IsMandatory = False
                    .Hide = False
                    .TemplateId = TemplateId
                    .Definitive = True
                    ' BindingField and the BindingTable arguments both name "Clave". IsKeyField is
                    ' True for this record, while Medida, the next CLS_TemplateFieldInfo record,
                    ' has it False.
                    .BindingTable = CLS_ProductoDAO.GetBindingProductos("Clave", "Clave")
                    .IsKeyField = True
                    .SectionType = "D"
                    .Width = 112
                End With

                ' The insert happens right away. It is not deferred until the ALTER, so the
                ' metadata record exists even if the column creation later fails.
                field3.Insert(field4)
                ' This is the only assignment before the flag is read by ClaveProdServ and the
                ' fields after it. A template that already had ClaveProducto leaves those fields
                ' hidden.
                productCodeWasCreated = True

            End If

            ' Medida reuses field3 and the fieldHelp variable from the ClaveProducto block. Only
            ' field4 is rebuilt as the search key.
            fieldName = "Medida"
            fieldScheme = "[" & fieldName & "] varchar(100)"
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field4 = New CLS_TemplateFieldInfo
            field4.FieldName = fieldName
            field4.TemplateId = TemplateId
            field4.SectionType = "D"

            fieldHelp = field3.SimpleHelp_FindBy(field4)
            If fieldHelp Is Nothing OrElse fieldHelp.Count = 0 Then
                field4 = New CLS_TemplateFieldInfo

                With field4
                    .HelpId = 0
                    .BindingField = "Medida"
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .TemplateId = TemplateId
                    .Description = fieldName
                    .Documentation = documentation
                    .TabIndex = 8
                    .IsKeyField = False
                    .FieldName = fieldName
                    ' IsMandatory is True here, while ClaveProducto has it False. Length 100
                    ' matches the varchar(100) column queued above.
                    .IsMandatory = True
                    .Length = 100
                    .Hide = False
                    .TemplateId = TemplateId
                    .Definitive = True
                    ' BindingField and both BindingTable arguments use "Medida", the same text as
                    ' the field name.
                    .BindingTable = CLS_ProductoDAO.GetBindingProductos("Medida", "Medida")
                    .SectionType = "D"
                    .Width = 112
                End With

                field3.Insert(field4)

            End If


            ' The column type depends on IsLowerThan2005, worked out once before the guard. The
            ' GRL01 metadata record inserted below is the same for both types.
            fieldName = "Codigo"
            If IsLowerThan2005 Then
                fieldScheme = String.Format("[{0}] text", fieldName)
            Else
                fieldScheme = String.Format("[{0}] nvarchar(MAX)", fieldName)
            End If

            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            ' CLS_DOC_GRL01 stores the string-typed fields in this method. Nombre, Cve_Doc and
            ' Tipo_Sec are the only properties set, and together they form the lookup key.
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            ' A static lookup that takes the partly filled object as its example. The result array
            ' is checked with Length.
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            ' Only a missing or empty result leads to an insert. A record with this name for this
            ' template is never overwritten here.
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "Codigo"
                    .Documentacion = documentation
                    .Idx_Tab = 10
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Dato = "0"
                    ' Codigo is inserted with Oculto "Si" and Cmp_Binding empty. Descripcion,
                    ' next, is inserted with Oculto "No" and a binding.
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Rel_Def = "1"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Width = 112
                    ' Insert is called inside the With block, after every property has been
                    ' assigned. Moving a property assignment below this line would leave it out of
                    ' the stored record.
                    .Insert()
                End With
            End If

            ' Longitud 1000 matches the varchar(1000) column definition. Width 400 is wider than
            ' the 112 used by most fields.
            fieldName = "Descripcion"
            fieldScheme = "[" & fieldName & "] varchar(1000)"
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .C_Dato = 0
                    .Cmp_Binding = "Descripcion"
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "Descripción"
                    .Documentacion = documentation
                    .Idx_Tab = 12
                    .Llave = "No"
                    .Longitud = 1000
                    .Nombre = fieldName
                    .O_Dato = "1"
                    .Oculto = "No"
                    .Plantilla = TemplateId
                    .Rel_Def = "1"
                    ' Tab_Bng takes the result of GetBindingProductos here, where most GRL01
                    ' records use 0. Cmp_Binding names the same "Descripcion".
                    .Tab_Bng = CLS_ProductoDAO.GetBindingProductos("Descripcion", "Descripcion")
                    .Tipo_Sec = "D"
                    .Width = 400
                    .Insert()
                End With
            End If


            ' Cantidad is the first CLS_Doc_Num03 field. Every float column in this method gets
            ' its metadata through that class.
            fieldName = "Cantidad"
            fieldScheme = "[" & fieldName & "] float"
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            ' Like the GRL01 lookup, this is static and matches on Nombre, Cve_Doc and Tipo_Sec.
            ' An existing record for this template keeps its current Letra and formula.
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = fieldName
                    .Documentacion = documentation
                    .Idx_Tab = 4
                    ' Letra "B" is one of the operands in Importe's formula "B*C". Changing this
                    ' letter without updating that formula would break the reference.
                    .Letra = "B"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "1"
                    .Oculto = "No"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    ' The Valida string is stored exactly as written. Cantidad is the only field
                    ' here with a non-empty Valida.
                    .Valida = ">0^"
                    .Width = 112
                    .Insert()
                End With
            End If

            ' ValorUnitario is bound like Descripcion, with Cmp_Binding set and a Tab_Bng from
            ' GetBindingProductos. That makes it the only numeric field here linked to the product
            ' data.
            fieldName = "ValorUnitario"
            fieldScheme = "[" & fieldName & "] float"
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = "ValorUnitario"
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "Valor Unitario"
                    .Documentacion = documentation
                    .Idx_Tab = 16
                    ' Letra "C" is the second operand of Importe's "B*C".
                    .Letra = "C"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "1"
                    .Oculto = "No"
                    .Plantilla = TemplateId
                    .Rel_Def = "1"
                    ' The binding arguments repeat the field name, as for Descripcion and Medida.
                    .Tab_Bng = CLS_ProductoDAO.GetBindingProductos("ValorUnitario", "ValorUnitario")
                    .Tipo_Sec = "D"
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            ' PorcDstoDet is the first block that sets a non-empty documentation string. The value
            ' is copied into Documentacion of the inserted record.
            fieldName = "PorcDstoDet"
            fieldScheme = "[" & fieldName & "] float"
            documentation = "Porcentaje de descuento a aplicar en el detalle."
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "Porc. Desto"
                    .DefValue = 0
                    .Documentacion = documentation
                    .Formula = ""
                    .Idx_Tab = 56
                    .Letra = "Q"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    ' PorcDstoDet is hidden and read-only, with OrdenCalculo 0 and an empty
                    ' Formula.
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "Si"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = False
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            ' CantDstoDet has OrdenCalculo 1, one step after PorcDstoDet, and is marked
            ' Totalizable.
            fieldName = "CantDstoDet"
            fieldScheme = "[" & fieldName & "] float"
            documentation = "Cantidad calculada de descuento."
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "Cant. Desto."
                    .DefValue = 0
                    .Documentacion = documentation
                    .Formula = ""
                    .Idx_Tab = 60
                    .Letra = "R"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 1
                    .Plantilla = TemplateId
                    .SoloLectura = "Si"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = True
                    .Valida = ""
                    .Width = 112
                    ' ActualizaChecka is assigned True here. ClaveProdServ and ClaveUnidad assign
                    ' it the string "1".
                    .ActualizaChecka = True
                    .Insert()
                End With
            End If

            ' IVA takes Idx_Tab 60, the same value as CantDstoDet, and Letra "P".
            fieldName = "IVA"
            fieldScheme = "[" & fieldName & "] float"
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = fieldName
                    .DefValue = 0
                    .Documentacion = documentation
                    .Formula = ""
                    .Idx_Tab = 60
                    .Letra = "P"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "Si"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = False
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            ' CantIVADet has OrdenCalculo 2, one step after CantDstoDet's 1. Its Formula is empty.
            fieldName = "CantIVADet"
            fieldScheme = "[" & fieldName & "] float"
            documentation = "Cantidad calculada de IVA en detalle."
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "Cant. IVA."
                    .DefValue = 0
                    .Documentacion = documentation
                    .Formula = ""
                    .Idx_Tab = 64
                    .Letra = "S"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 2
                    .Plantilla = TemplateId
                    .SoloLectura = "Si"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = True
                    .Valida = ""
                    .Width = 112
                    .ActualizaChecka = True
                    .Insert()
                End With
            End If

            ' Importe is one of two detail fields created visible with a formula, together with
            ' IvaImporteDET. Its Letra "D" is used by the formulas of IvaImporteDET, BaseGravada
            ' and GeneraISH.
            fieldName = "Importe"
            fieldScheme = "[" & fieldName & "] float"
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = fieldName
                    .Documentacion = documentation
                    ' The formula multiplies the fields lettered B (Cantidad) and C
                    ' (ValorUnitario). For example, Cantidad 3 and ValorUnitario 10 give an
                    ' Importe of 30.
                    .Formula = "B*C"
                    .Idx_Tab = 68
                    .Letra = "D"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "1"
                    .Oculto = "No"
                    ' OrdenCalculo 1 puts Importe before the fields with order 2 (IvaImporteDET,
                    ' BaseGravada, GeneraISH), all of which use "D".
                    .OrdenCalculo = 1
                    .Plantilla = TemplateId
                    .SoloLectura = "Si"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = True
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            ' ObservacionesDET starts the block of tab indexes from 450 upward. Every field from
            ' here on, up to CuentaPredial at 585, is created hidden.
            fieldName = "ObservacionesDET"
            fieldScheme = "[" & fieldName & "] varchar(1000)"
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "Observaciones"
                    .Documentacion = documentation
                    .Idx_Tab = 450
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Dato = "0"
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Width = 400
                    .Insert()
                End With
            End If

            ' The column is a float, but DefValue is assigned the string "0", while PorcDstoDet
            ' and others assign the number 0.
            fieldName = "ExcluirDelCFD"
            fieldScheme = "[" & fieldName & "] float"
            documentation = "Indica si el concepto debe incluirse en la generación del CFD."
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = fieldName
                    .DefValue = "0"
                    .Documentacion = documentation
                    .Formula = ""
                    .Idx_Tab = 460
                    ' Letra is empty for this field and for ExcluirDeImpresion, so no formula in
                    ' this method can refer to them.
                    .Letra = ""
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = False
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            ' ExcluirDeImpresion matches ExcluirDelCFD except for its name, its documentation and
            ' Idx_Tab 465.
            fieldName = "ExcluirDeImpresion"
            fieldScheme = "[" & fieldName & "] float"
            documentation = "Indica si el concepto debe considerarse en el formato impreso de la factura."
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = fieldName
                    .DefValue = "0"
                    .Documentacion = documentation
                    .Formula = ""
                    .Idx_Tab = 465
                    .Letra = ""
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = False
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            ' Pedimento depends on IsLowerThan2005 in the same way as Codigo.
            fieldName = "Pedimento"
            If IsLowerThan2005 Then
                fieldScheme = String.Format("[{0}] text", fieldName)
            Else
                ' This concatenation gives the same text as the String.Format used for Codigo, for
                ' example "[Pedimento] nvarchar(MAX)".
                fieldScheme = "[" & fieldName & "] nvarchar(MAX)"
            End If
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "Pedimento"
                    .Documentacion = documentation
                    .Idx_Tab = 470
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Dato = "0"
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Width = 400
                    .Insert()
                End With
            End If

            ' FhaPedimento is stored as text or nvarchar(MAX) and recorded as a CLS_DOC_GRL01
            ' string field, not as a date column.
            fieldName = "FhaPedimento"
            If IsLowerThan2005 Then
                fieldScheme = String.Format("[{0}] text", fieldName)
            Else
                fieldScheme = "[" & fieldName & "] nvarchar(MAX)"
            End If
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "FhaPedimento"
                    .Documentacion = documentation
                    .Idx_Tab = 475
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Dato = "0"
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Width = 400
                    .Insert()
                End With
            End If

            ' Aduana shares the column-type rule and the hidden GRL01 settings of Pedimento. Its
            ' Idx_Tab is 480.
            fieldName = "Aduana"
            If IsLowerThan2005 Then
                fieldScheme = String.Format("[{0}] text", fieldName)
            Else
                fieldScheme = "[" & fieldName & "] nvarchar(MAX)"
            End If
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "Aduana"
                    .Documentacion = documentation
                    .Idx_Tab = 480
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Dato = "0"
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Width = 400
                    .Insert()
                End With
            End If

            ' DescripcionLarga also uses text or nvarchar(MAX), depending on IsLowerThan2005.
            fieldName = "DescripcionLarga"
            ' DescripcionLarga is created hidden with width 4000.
            If IsLowerThan2005 Then
                fieldScheme = String.Format("[{0}] text", fieldName)
            Else
                fieldScheme = "[" & fieldName & "] nvarchar(MAX)"
            End If
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    ' Dato_Gen is stored exactly as written.
                    .Dato_Gen = "Descripció Larga"
                    .Documentacion = documentation
                    .Idx_Tab = 485
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Dato = "0"
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Width = 4000
                    .Insert()
                End With
            End If


            ' ObservacionesDET2 through ObservacionesDET5 are nvarchar(500) columns, but their
            ' metadata sets no Longitud. ObservacionesDET6 through ObservacionesDET10 and
            ' CuentaPredial set Longitud 500.
            fieldName = "ObservacionesDET2"
            fieldScheme = "[" & fieldName & "] nvarchar(500)"
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "Observaciones 2"
                    .Documentacion = documentation
                    .Idx_Tab = 490
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Dato = "0"
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Width = 112
                    .Insert()
                End With
            End If

            ' The same template as ObservacionesDET2, with Idx_Tab 495.
            fieldName = "ObservacionesDET3"
            fieldScheme = "[" & fieldName & "] nvarchar(500)"
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "Observaciones 3"
                    .Documentacion = documentation
                    .Idx_Tab = 495
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Dato = "0"
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Width = 112
                    .Insert()
                End With
            End If

            ' The same template as ObservacionesDET2, with Idx_Tab 500.
            fieldName = "ObservacionesDET4"
            fieldScheme = "[" & fieldName & "] nvarchar(500)"
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "Observaciones 4"
                    .Documentacion = documentation
                    .Idx_Tab = 500
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Dato = "0"
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Width = 112
                    .Insert()
                End With
            End If

            ' The same template as ObservacionesDET2, with Idx_Tab 505.
            fieldName = "ObservacionesDET5"
            fieldScheme = "[" & fieldName & "] nvarchar(500)"
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "Observaciones 5"
                    .Documentacion = documentation
                    .Idx_Tab = 505
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Dato = "0"
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Width = 112
                    .Insert()
                End With
            End If

            ' ExtraNumericoDET1 through ExtraNumericoDET5 are hidden, editable float fields with
            ' no formula. Their Idx_Tab runs 510 to 530 in steps of 5, and their Letra runs AH to
            ' AL.
            fieldName = "ExtraNumericoDET1"
            fieldScheme = "[" & fieldName & "] float"
            documentation = "Campo adicional para almacenar valores numéricos."
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "ExtraNumerico1"
                    .DefValue = "0"
                    .Documentacion = documentation
                    .Formula = ""
                    .Idx_Tab = 510
                    .Letra = "AH"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = False
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If


            ' The second extra numeric field: Idx_Tab 515, Letra "AI".
            fieldName = "ExtraNumericoDET2"
            fieldScheme = "[" & fieldName & "] float"
            documentation = "Campo adicional para almacenar valores numéricos."
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "ExtraNumerico2"
                    .DefValue = "0"
                    .Documentacion = documentation
                    .Formula = ""
                    .Idx_Tab = 515
                    .Letra = "AI"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = False
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If


            ' The third extra numeric field: Idx_Tab 520, Letra "AJ".
            fieldName = "ExtraNumericoDET3"
            fieldScheme = "[" & fieldName & "] float"
            documentation = "Campo adicional para almacenar valores numéricos."
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "ExtraNumerico3"
                    .DefValue = "0"
                    .Documentacion = documentation
                    .Formula = ""
                    .Idx_Tab = 520
                    .Letra = "AJ"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = False
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            ' The fourth extra numeric field: Idx_Tab 525, Letra "AK".
            fieldName = "ExtraNumericoDET4"
            fieldScheme = "[" & fieldName & "] float"
            documentation = "Campo adicional para almacenar valores numéricos."
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "ExtraNumerico4"
                    .DefValue = "0"
                    .Documentacion = documentation
                    .Formula = ""
                    .Idx_Tab = 525
                    .Letra = "AK"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = False
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            ' The fifth extra numeric field: Idx_Tab 530, Letra "AL". The next numeric group
            ' continues from Letra "BN".
            fieldName = "ExtraNumericoDET5"
            fieldScheme = "[" & fieldName & "] float"
            documentation = "Campo adicional para almacenar valores numéricos."
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "ExtraNumerico5"
                    .DefValue = "0"
                    .Documentacion = documentation
                    .Formula = ""
                    .Idx_Tab = 530
                    .Letra = "AL"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = False
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If


            ' ObservacionesDET6 starts the group that sets Longitud 500 to match its nvarchar(500)
            ' column. Its Idx_Tab continues at 535.
            fieldName = "ObservacionesDET6"
            fieldScheme = "[" & fieldName & "] nvarchar(500)"
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "Observaciones 6"
                    .Documentacion = documentation
                    .Idx_Tab = 535
                    .Longitud = 500
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Dato = "0"
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Width = 112
                    .Insert()
                End With
            End If
            ' Idx_Tab 540. No blank line separates this block from the previous one, but it is
            ' independent.
            fieldName = "ObservacionesDET7"
            fieldScheme = "[" & fieldName & "] nvarchar(500)"
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "Observaciones 7"
                    .Documentacion = documentation
                    .Idx_Tab = 540
                    .Longitud = 500
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Dato = "0"
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Width = 112
                    .Insert()
                End With
            End If

            ' Idx_Tab 545.
            fieldName = "ObservacionesDET8"
            fieldScheme = "[" & fieldName & "] nvarchar(500)"
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "Observaciones 8"
                    .Documentacion = documentation
                    .Idx_Tab = 545
                    .Longitud = 500
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Dato = "0"
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Width = 112
                    .Insert()
                End With
            End If

            ' Idx_Tab 550.
            fieldName = "ObservacionesDET9"
            fieldScheme = "[" & fieldName & "] nvarchar(500)"
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "Observaciones 9"
                    .Documentacion = documentation
                    .Idx_Tab = 550
                    .Longitud = 500
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Dato = "0"
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Width = 112
                    .Insert()
                End With
            End If

            ' Idx_Tab 555, the last of the observation fields.
            fieldName = "ObservacionesDET10"
            fieldScheme = "[" & fieldName & "] nvarchar(500)"
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "Observaciones 10"
                    .Documentacion = documentation
                    .Idx_Tab = 555
                    .Longitud = 500
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Dato = "0"
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Width = 112
                    .Insert()
                End With
            End If

            ' ExtraNumericoDET6 through ExtraNumericoDET10 repeat the first extra numeric group,
            ' with Idx_Tab 560 to 580 and Letra BN to BR.
            fieldName = "ExtraNumericoDET6"
            fieldScheme = "[" & fieldName & "] float"
            documentation = "Campo adicional para almacenar valores numéricos."
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "ExtraNumerico6"
                    .DefValue = "0"
                    .Documentacion = documentation
                    .Formula = ""
                    .Idx_Tab = 560
                    .Letra = "BN"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = False
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            ' Idx_Tab 565, Letra "BO".
            fieldName = "ExtraNumericoDET7"
            fieldScheme = "[" & fieldName & "] float"
            documentation = "Campo adicional para almacenar valores numéricos."
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "ExtraNumerico7"
                    .DefValue = "0"
                    .Documentacion = documentation
                    .Formula = ""
                    .Idx_Tab = 565
                    .Letra = "BO"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = False
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            ' Idx_Tab 570, Letra "BP".
            fieldName = "ExtraNumericoDET8"
            fieldScheme = "[" & fieldName & "] float"
            documentation = "Campo adicional para almacenar valores numéricos."
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "ExtraNumerico8"
                    .DefValue = "0"
                    .Documentacion = documentation
                    .Formula = ""
                    .Idx_Tab = 570
                    .Letra = "BP"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = False
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            ' Idx_Tab 575, Letra "BQ".
            fieldName = "ExtraNumericoDET9"
            fieldScheme = "[" & fieldName & "] float"
            documentation = "Campo adicional para almacenar valores numéricos."
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "ExtraNumerico9"
                    .DefValue = "0"
                    .Documentacion = documentation
                    .Formula = ""
                    .Idx_Tab = 575
                    .Letra = "BQ"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = False
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            ' Idx_Tab 580, Letra "BR".
            fieldName = "ExtraNumericoDET10"
            fieldScheme = "[" & fieldName & "] float"
            documentation = "Campo adicional para almacenar valores numéricos."
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "ExtraNumerico10"
                    .DefValue = "0"
                    .Documentacion = documentation
                    .Formula = ""
                    .Idx_Tab = 580
                    .Letra = "BR"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = False
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            ' CuentaPredial is a hidden nvarchar(500) string field with Longitud 500 and Idx_Tab
            ' 585.
            fieldName = "CuentaPredial"
            fieldScheme = "[" & fieldName & "] nvarchar(500)"
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "Cuenta Predial"
                    .Documentacion = documentation
                    .Idx_Tab = 585
                    .Longitud = 500
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Dato = "0"
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Width = 112
                    .Insert()
                End With
            End If

            ' This block does not assign documentation. The record's Documentacion is set from a
            ' literal, so the leftover value in the documentation variable is not used here.
            fieldName = "ClaveProdServ"
            fieldScheme = "[" & fieldName & "] varchar(50)"
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "ClaveProdServ"
                    .DefValue = ""
                    .Documentacion = "Se almacena la clave de producto del catálogo del SAT."
                    .Idx_Tab = 1
                    .Llave = "No"
                    .Longitud = 50
                    .Nombre = fieldName
                    ' Both CFDVersion tests run, because Or does not short-circuit. O_Dato is "1"
                    ' for CFD versions 4 and 5 and "0" for any other value.
                    .O_Dato = IIf(gGeneralConfig.CFDVersion = 4 Or gGeneralConfig.CFDVersion = 5, "1", "0")
                    ' Visible ("No") only when ClaveProducto was inserted earlier in this same
                    ' call. Otherwise it is hidden, even if ClaveProducto already existed.
                    .Oculto = IIf(productCodeWasCreated, "No", "Si")
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Width = 112
                    .Cmp_Binding = ""
                    ' Cmp_Binding is assigned twice in this With block, both times to an empty
                    ' string.
                    .ActualizaChecka = "1"
                    .Insert()
                End With
            End If

            ' ClaveUnidad follows ClaveProdServ, but its record sets neither C_Dato nor Longitud,
            ' and it assigns SoloLectura "No".
            fieldName = "ClaveUnidad"
            fieldScheme = "[" & fieldName & "] varchar(50)"
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then

                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            field1.Nombre = fieldName
            field1.Cve_Doc = TemplateId
            field1.Tipo_Sec = "D"
            alfFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(field1)
            If alfFields Is Nothing OrElse alfFields.Length = 0 Then
                field1 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With field1
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "ClaveUnidad"
                    .DefValue = ""
                    .Documentacion = "Se almacena la clave de unidad del catálogo del SAT."
                    .Idx_Tab = 5
                    .Llave = "No"
                    .Nombre = fieldName
                    ' The same CFDVersion rule as ClaveProdServ: "1" for versions 4 and 5.
                    .O_Dato = IIf(gGeneralConfig.CFDVersion = 4 Or gGeneralConfig.CFDVersion = 5, "1", "0")
                    .Oculto = IIf(productCodeWasCreated, "No", "Si")
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Width = 112
                    .ActualizaChecka = "1"
                    .Insert()
                End With
            End If

            ' DescuentoDET's Letra "CM" is the subtracted term in IvaImporteDET's formula. Unlike
            ' the other numeric fields here, its DefValue is an empty string.
            fieldName = "DescuentoDET"
            fieldScheme = "[" & fieldName & "] float"
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "Descuento"
                    .DefValue = ""
                    .Documentacion = "Se almacena el descuento aplicable al concepto."
                    .Formula = ""
                    .Idx_Tab = 28
                    .Letra = "CM"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    ' Like the other fields tied to productCodeWasCreated, it becomes visible only
                    ' on a template that received ClaveProducto in this call.
                    .Oculto = IIf(productCodeWasCreated, "No", "Si")
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Valida = ""
                    .Width = 112
                    .Totalizable = True
                    .ActualizaChecka = True
                    .Insert()
                End With
            End If

            ' IvaImporteDET combines Importe, DescuentoDET and IvaPorcientoDET by their letters.
            fieldName = "IvaImporteDET"
            fieldScheme = "[" & fieldName & "] float"
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "IvaImporte"
                    .DefValue = "0"
                    .Documentacion = "Se almacena el importe de impuesto IVA."
                    ' Reading D as Importe, CM as DescuentoDET and CD as IvaPorcientoDET: Importe
                    ' 30, Descuento 5 and 16 percent give (30-5)*16/100 = 4.
                    .Formula = "(D-CM)*CD/100"
                    .Idx_Tab = 36
                    .Letra = "CE"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = IIf(productCodeWasCreated, "No", "Si")
                    .OrdenCalculo = 2
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Valida = ""
                    .Width = 112
                    .ActualizaChecka = True
                    ' IvaImporteDET is editable even though it has a formula, and its OrdenCalculo
                    ' is 2, above the 1 given to Importe.
                    .Totalizable = True
                    .Insert()
                End With
            End If

            ' Letra "CD" is the percentage factor in IvaImporteDET's formula. Its Idx_Tab 32
            ' places it before IvaImporteDET at 36.
            fieldName = "IvaPorcientoDET"
            fieldScheme = "[" & fieldName & "] float"
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "IvaPorciento"
                    .DefValue = "0"
                    .Documentacion = "Se almacena el porcentaje de impuesto IVA."
                    .Formula = ""
                    .Idx_Tab = 32
                    .Letra = "CD"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = IIf(productCodeWasCreated, "No", "Si")
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Valida = ""
                    .Width = 112
                    .ActualizaChecka = True
                    .Insert()
                End With
            End If

            ' The IEPS, IVA-withholding, IEPS-withholding and ISR-withholding pairs that follow
            ' are all hidden, editable fields with no formula. The code sets no link between their
            ' amounts and percentages.
            fieldName = "IepsImporteDET"
            fieldScheme = "[" & fieldName & "] float"
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "IEPSImporte"
                    .DefValue = "0"
                    .Documentacion = "En este campo se almacena el importe del impuesto IEPS."
                    .Formula = ""
                    .Idx_Tab = 41
                    .Letra = "AG"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Valida = ""
                    .Width = 112
                    .ActualizaChecka = True
                    .Insert()
                End With
            End If

            ' IEPS percentage: Letra "AF", Idx_Tab 37. The paired amount uses Letra "AG".
            fieldName = "IepsPorcentajeDET"
            fieldScheme = "[" & fieldName & "] float"
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "IEPSPorcentaje"
                    .DefValue = "0"
                    .Documentacion = "Se almacena el porcentaje de impuesto IEPS."
                    .Formula = ""
                    .Idx_Tab = 37
                    .Letra = "AF"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Valida = ""
                    .Width = 112
                    .ActualizaChecka = True
                    .Insert()
                End With
            End If

            ' IVA withholding amount: Letra "CJ", Idx_Tab 49.
            fieldName = "IVARetImporteDET"
            fieldScheme = "[" & fieldName & "] float"
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "IVARetImporte"
                    .DefValue = "0"
                    .Documentacion = "Se almacena el importe retenido de impuesto IVA."
                    .Formula = ""
                    .Idx_Tab = 49
                    .Letra = "CJ"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Valida = ""
                    .Width = 112
                    .ActualizaChecka = True
                    .Insert()
                End With
            End If

            ' IVA withholding percentage: Letra "CK", Idx_Tab 45. Its Dato_Num text differs from
            ' the pattern of its field name, and it is stored exactly as written.
            fieldName = "IVARetPorcentajeDET"
            fieldScheme = "[" & fieldName & "] float"
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "IVARetIPorcentaje"
                    .DefValue = "0"
                    .Documentacion = "Se almacena el porcentaje retenido de impuesto IVA."
                    .Formula = ""
                    .Idx_Tab = 45
                    .Letra = "CK"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Valida = ""
                    .Width = 112
                    .ActualizaChecka = True
                    .Insert()
                End With
            End If

            ' IEPS withholding amount: Letra "CF", Idx_Tab 57.
            fieldName = "IepsRetImporteDET"
            fieldScheme = "[" & fieldName & "] float"
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "IEPSRetImporte"
                    .DefValue = "0"
                    .Documentacion = "Se almacena el importe retenido de impuesto IEPS."
                    .Formula = ""
                    .Idx_Tab = 57
                    .Letra = "CF"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Valida = ""
                    .Width = 112
                    .ActualizaChecka = True
                    .Insert()
                End With
            End If

            ' IEPS withholding percentage: Letra "CG", Idx_Tab 53.
            fieldName = "IepsRetPorcentajeDET"
            fieldScheme = "[" & fieldName & "] float"
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "IEPSRetPorcentaje"
                    .DefValue = "0"
                    .Documentacion = "Se almacena el porcentaje retenido de impuesto IEPS."
                    .Formula = ""
                    .Idx_Tab = 53
                    .Letra = "CG"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Valida = ""
                    .Width = 112
                    .ActualizaChecka = True
                    .Insert()
                End With
            End If

            ' ISR withholding amount: Letra "CI", Idx_Tab 65.
            fieldName = "IsrRetImporteDET"
            fieldScheme = "[" & fieldName & "] float"
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "ISRRetImporte"
                    .DefValue = "0"
                    .Documentacion = "Se almacena el importe retenido de impuesto ISR."
                    .Formula = ""
                    .Idx_Tab = 65
                    .Letra = "CI"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Valida = ""
                    .Width = 112
                    .ActualizaChecka = True
                    .Insert()
                End With
            End If

            ' ISR withholding percentage: Letra "CH", Idx_Tab 61.
            fieldName = "IsrRetPorcentajeDET"
            fieldScheme = "[" & fieldName & "] float"
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = "ISRRetPorcentaje"
                    .DefValue = "0"
                    .Documentacion = "Se almacena el porcentaje retenido de impuesto ISR."
                    .Formula = ""
                    .Idx_Tab = 61
                    .Letra = "CH"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 0
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Valida = ""
                    .Width = 112
                    .ActualizaChecka = True
                    .Insert()
                End With
            End If

            ' BaseGravada copies Importe through the formula "D". With Importe 30 it holds 30, and
            ' its OrdenCalculo 2 comes after Importe's 1.
            fieldName = "BaseGravada"
            fieldScheme = "[" & fieldName & "] float"
            documentation = ""
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = fieldName
                    .Documentacion = documentation
                    .Formula = "D"
                    .Idx_Tab = 68
                    .Letra = "CL"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 2
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = True
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            ' Created through CLS_DOC_CVE02 like ClaveProducto, but without HelpId, BindingField
            ' or BindingTable, and hidden.
            fieldName = "TipoIVATrasladado"
            fieldScheme = "[" & fieldName & "] varchar(50)"
            documentation = "Indica el tipo factor del impuesto del IVA"
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field4 = New CLS_TemplateFieldInfo
            field4.FieldName = fieldName
            field4.TemplateId = TemplateId
            field4.SectionType = "D"

            fieldHelp = field3.SimpleHelp_FindBy(field4)
            If fieldHelp Is Nothing OrElse fieldHelp.Count = 0 Then
                field4 = New CLS_TemplateFieldInfo

                With field4
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .TemplateId = TemplateId
                    .Description = "Tipo Factor de IVA"
                    .Documentation = documentation
                    .TabIndex = 0
                    .FieldName = fieldName
                    .IsMandatory = False
                    .Hide = True
                    .Definitive = True
                    .IsKeyField = True
                    .SectionType = "D"
                    .Width = 112
                    .ActualizaChecka = False
                End With

                field3.Insert(field4)
                ' This assignment, like the ones after TipoIEPSTrasladado and ObjetoImpuesto,
                ' comes after every block that reads productCodeWasCreated.
                productCodeWasCreated = True

            End If

            ' Matches TipoIVATrasladado except for its name, description and documentation.
            fieldName = "TipoIEPSTrasladado"
            fieldScheme = "[" & fieldName & "] varchar(50)"
            documentation = "Indica el tipo factor del impuesto del IEPS"
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field4 = New CLS_TemplateFieldInfo
            field4.FieldName = fieldName
            field4.TemplateId = TemplateId
            field4.SectionType = "D"

            fieldHelp = field3.SimpleHelp_FindBy(field4)
            If fieldHelp Is Nothing OrElse fieldHelp.Count = 0 Then
                field4 = New CLS_TemplateFieldInfo

                With field4
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .TemplateId = TemplateId
                    .Description = "Tipo Factor de IEPS"
                    .Documentation = documentation
                    .TabIndex = 0
                    .FieldName = fieldName
                    .IsMandatory = False
                    .Hide = True
                    .Definitive = True
                    .IsKeyField = True
                    .SectionType = "D"
                    .Width = 112
                    .ActualizaChecka = False
                End With

                field3.Insert(field4)
                productCodeWasCreated = True

            End If
            ' GeneraISH is a hidden float with the formula "D", like BaseGravada, but Totalizable
            ' is False and its Letra is "GI".
            fieldName = "GeneraISH"
            fieldScheme = "[" & fieldName & "] float"
            documentation = "Indica si el concepto genera ISH"
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            field2.Nombre = fieldName
            field2.Cve_Doc = TemplateId
            field2.Tipo_Sec = "D"
            numFields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(field2)
            If numFields Is Nothing OrElse numFields.Length = 0 Then
                field2 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With field2
                    .C_Num = 0
                    .Cmp_Binding = ""
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .Cve_Doc = TemplateId
                    .Dato_Num = fieldName
                    .Documentacion = documentation
                    .Formula = "D"
                    .Idx_Tab = 68
                    .Letra = "GI"
                    .Llave = "No"
                    .Nombre = fieldName
                    .O_Num = "0"
                    .Oculto = "Si"
                    .OrdenCalculo = 2
                    .Plantilla = TemplateId
                    .SoloLectura = "No"
                    .Tab_Bng = 0
                    .Tipo_Sec = "D"
                    .Totalizable = False
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            ' ObjetoImpuesto is visible, at TabIndex 48, and bound to the product data through the
            ' "ObjetoImp" binding. Unlike the two tax-type fields before it, IsKeyField is not
            ' set.
            fieldName = "ObjetoImpuesto"
            fieldScheme = "[" & fieldName & "] varchar(50)"
            documentation = "Atributo requerido para expresar si la operación comercial es objeto o no de impuesto."
            If Not GetDetailTableSchema.Columns.Contains(fieldName) Then
                addedList &= IIf(addedList.Trim = "", fieldScheme, ", " & fieldScheme)
            End If
            field4 = New CLS_TemplateFieldInfo
            field4.FieldName = fieldName
            field4.TemplateId = TemplateId
            field4.SectionType = "D"

            fieldHelp = field3.SimpleHelp_FindBy(field4)
            If fieldHelp Is Nothing OrElse fieldHelp.Count = 0 Then
                field4 = New CLS_TemplateFieldInfo

                With field4
                    .Coord_X = coord_X
                    .Coord_Y = coord_Y
                    .TemplateId = TemplateId
                    .Description = "ObjetoImpuesto"
                    .Documentation = documentation
                    .BindingField = "ObjetoImp"
                    .BindingTable = CLS_ProductoDAO.GetBindingProductos("ObjetoImp", "Objeto de Impuesto")
                    .TabIndex = 48
                    .FieldName = fieldName
                    .IsMandatory = False
                    .Hide = False
                    .SectionType = "D"
                    .Width = 112
                    .ActualizaChecka = False
                End With

                field3.Insert(field4)
                productCodeWasCreated = True

            End If

            ' Every missing column is added in one statement, so a single failure leaves all of
            ' them unadded. Metadata records inserted earlier in this call remain either way.
            If addedList.Trim <> "" Then
                Dim dataMan As CLS_MAESTRA
                dataMan = New CLS_MAESTRA
                ' The table name is resolved over the same connection the ALTER will use.
                dataMan.ConnectionString = Me.ConnectionString
                ' For example, with Cantidad and IVA missing the statement reads "alter table
                ' <detail table> add [Cantidad] float, [IVA] float". The table name is inserted as
                ' returned, without brackets.
                sql = "alter table " & dataMan.GetDetailTableName(BookName) & " add " & addedList

                Try
                    ' This is the only schema change the method makes. It runs only when at least
                    ' one column was queued.
                    Me.ExecuteNonQuery(sql, Nothing, Nothing)
                Catch ex As Exception
                    ' The new exception carries the full SQL text and the original message,
                    ' separated by a line break. The original exception is not attached as
                    ' InnerException.
                    Throw New Exception(String.Format("Error: Al intentar ejecutar el siguiente script: {0}{1}{2}", sql.ToString(), vbCrLf, ex.Message))
                End Try

            End If

        End If

        ' Reached after a skipped guard and after a successful run alike. The return value does
        ' not show whether anything was added.
        Return 0
    End Function
End Class
