' Makes sure one template's detail section has a fixed set of invoice line fields, working on the
' table schema and on the template metadata side by side. For each field it checks the detail
' table schema for a physical column. Separately, it looks up a metadata row for the template in
' one of three stores: CLS_DOC_CVE02 for the two product-bound fields, CLS_DOC_GRL01 for text
' fields and CLS_Doc_Num03 for numeric fields. A missing metadata row is inserted on the spot. A
' missing column is only collected into a list. Once every field has been visited, the collected
' columns are added in a single ALTER TABLE, so the metadata writes always come before the schema
' change.
Imports LORVAVEX.MINETRA.Core
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.DataAccess
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]

Partial Public Class CLS_ComprobanteDAO
  Inherits CLS_BaseDataObject

  ''' <summary>
  ''' BookName must identify a book whose detail schema can be read, and TemplateId must be
  ''' positive; otherwise nothing is inserted or altered. The function never assigns its return
  ''' value, so a run that completes yields the Integer default 0, and a failed ALTER TABLE surfaces
  ''' as an exception. Calling it again for the same book and template adds nothing for fields it
  ''' finds, because every metadata insert and every column clause is gated by its own lookup.
  ''' </summary>
  Public Function CheckFieldsEx(ByVal BookName As String, ByVal TemplateId As Integer) As Integer
    ' Holds only the detail table's column layout. Its Columns collection is the sole test used
    ' here for whether a physical column already exists.
    Dim ds As System.Data.DataTable
    Dim sql As String
    ' fieldname, fielddef and fielddoc are overwritten at the start of every field block, so each
    ' block must set all three before it uses them. fieldstr instead keeps growing across blocks
    ' until the final ALTER TABLE.
    Dim fieldname As String
    Dim fielddef As String
    Dim fielddoc As String
    Dim fieldstr As String
    Dim docgrl As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
    Dim docnum03 As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
    ' The lookups in the general and numeric stores return arrays. Both Nothing and an empty array
    ' count as "not registered" and lead to an insert.
    Dim docgrl_colls() As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
    Dim docnum_colls() As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03

    ' This template object is used only to read the template's last letter for the allocation
    ' below.
    Dim x As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Template
    ' The letter after the template's last used letter is worked out once, before any insert
    ' below. Only ExtraNumericoDET6 to ExtraNumericoDET10 take their letters from it. Every
    ' other numeric field gets a fixed letter.
    Dim letra As String = LORVAVEX.PROCNASA.BusinessLayer.CLS_AlphaNumericCodes.GetNextLetter(x.GetLastLetter(TemplateId))

    '--------------------------------------------------------
    ' Revisar si existen todos los campos necesarios
    '--------------------------------------------------------
    fieldstr = ""
    ' The schema is read once, before any column is added, so every Contains test below sees the
    ' table as it was when the method started.
    ds = MOD_Funciones.GetDetailsTableSchema(BookName)

    Dim versionSQL As String
    ' Reads the server's product version string. This probe uses CONFIG.SystemConnectionString,
    ' while the final ALTER TABLE runs on this object's ConnectionString.
    sql = "select CAST(SERVERPROPERTY('productversion') AS VARCHAR)"
    ' Fallback value: the empty Catch below swallows any error from the probe and leaves
    ' versionSQL at "9.0", so a failed probe never stops the method.
    versionSQL = "9.0"
    Try
      versionSQL = CStr(SqlHelper.ExecuteScalar(sql, CONFIG.SystemConnectionString))
    Catch ex As System.Exception
    End Try
    ' Decides the declared type of the long text columns Codigo, Pedimento, FhaPedimento and
    ' Aduana: text when true, nvarchar(MAX) otherwise, because nvarchar(MAX) does not exist on
    ' servers older than SQL Server 2005.
    Dim lowerThan2005 As Boolean = MOD_Funciones.SQLIsLowerThan2005(versionSQL)

    ' AndAlso short-circuits, so ds.Columns is never read when ds is Nothing. With a missing or
    ' column-less schema, or with TemplateId 0 or below, the method skips every metadata insert
    ' and the ALTER TABLE, and returns 0.
    If Not (ds Is Nothing) AndAlso (ds.Columns.Count > 0) AndAlso (TemplateId > 0) Then
      '--------------------------------------------
      ' Existe la tabla, ahora checar las columnas
      fieldname = "ClaveProducto" ' Clave del Producto / Codigo
      ' Each fielddef is a complete column clause ready to follow "add". The square brackets keep
      ' the name a valid SQL identifier.
      fielddef = "[" & fieldname & "] varchar(50)"
      ' An empty fielddoc leaves the metadata's documentation blank. Only some numeric fields
      ' below give it text.
      fielddoc = ""
      ' Revisar si la columna existe
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      ' ClaveProducto and Medida keep their metadata in CLS_DOC_CVE02 through
      ' CLS_TemplateFieldInfo objects, unlike every later field. This one cls instance serves both
      ' the lookups and the inserts for the two fields.
      Dim cls = New CLS_DOC_CVE02
      ' The probe sets only FieldName, TemplateId and SectionType "D", the keys that decide
      ' whether the field is already registered for this template's detail section.
      Dim h = New CLS_TemplateFieldInfo
      h.FieldName = fieldname
      h.TemplateId = TemplateId
      h.SectionType = "D"c
      Dim l = cls.SimpleHelp_FindBy(h)
      ' Any existing row blocks the insert, whatever its settings, so values an earlier run or a
      ' user changed are never overwritten here.
      If l Is Nothing OrElse l.Count = 0 Then
        h = New CLS_TemplateFieldInfo
        With h
          ' Help and binding both come from CLS_ProductoDAO, so the field is tied to the product
          ' lookup through its Clave value. Of the fields in this method, only this one is marked
          ' as a key field.
          .HelpId = CLS_ProductoDAO.GetProductosHelp
          .BindingField = "Clave"
          .Coord_X = 0
          .Coord_Y = 0
          .TemplateId = TemplateId
          .Description = "Clave de Producto"
          .Documentation = fielddoc
          .TabIndex = 0
          .FieldName = fieldname
          .IsMandatory = False
          .Hide = False
          .TemplateId = TemplateId
          .Definitive = True
          .BindingTable = CLS_ProductoDAO.GetBindingProductos("Clave", "Clave")
          .IsKeyField = True
          .SectionType = "D"c
          .Width = 112
        End With
        ' The metadata row is saved now, while the matching column, if missing, is only added by
        ' the ALTER TABLE at the end of the method.
        cls.Insert(h)
      End If

      ' The pattern repeats for every later field: build a column clause, append it to fieldstr if
      ' the schema lacks the column, then probe the field's store and insert metadata only on an
      ' empty result.
      fieldname = "Medida" ' Unidad de Medida
      fielddef = "[" & fieldname & "] varchar(50)"
      fielddoc = ""
      ' Revisar si la columna existe
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      ' A fresh probe object is needed here, because h still holds either the ClaveProducto probe
      ' or the full ClaveProducto insert object.
      h = New CLS_TemplateFieldInfo
      h.FieldName = fieldname
      h.TemplateId = TemplateId
      h.SectionType = "D"c
      l = cls.SimpleHelp_FindBy(h)
      If l Is Nothing OrElse l.Count = 0 Then
        h = New CLS_TemplateFieldInfo
        With h
          .HelpId = 0
          .BindingField = "Medida"
          .Coord_X = 0
          .Coord_Y = 0
          .TemplateId = TemplateId
          .Description = fieldname
          .Documentation = fielddoc
          .TabIndex = 8
          .IsKeyField = False
          .FieldName = fieldname
          ' Medida is the only field in this method marked mandatory. It is bound to the product's
          ' Medida value.
          .IsMandatory = True
          .Hide = False
          .TemplateId = TemplateId
          .Definitive = True
          .BindingTable = CLS_ProductoDAO.GetBindingProductos("Medida", "Medida")
          .SectionType = "D"c
          .Width = 112
        End With
        cls.Insert(h)
      End If

      ' Codigo moves to the general-data store, CLS_DOC_GRL01, which every text field below uses
      ' too.
      fieldname = "Codigo"
      ' The text/nvarchar(MAX) choice depends only on the version probe and affects only the new
      ' column's clause. It is never applied to a column that already exists.
      If lowerThan2005 Then
        fielddef = String.Format("[{0}] text", fieldname)
      Else
        fielddef = String.Format("[{0}] nvarchar(MAX)", fieldname)
      End If
      fielddoc = ""
      ' The clause is appended only when the schema lacks the column, with ", " between clauses.
      ' Example: if only Medida and Codigo are missing on a newer server, fieldstr becomes
      ' "[Medida] varchar(50), [Codigo] nvarchar(MAX)".
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docgrl = New CLS_DOC_GRL01
      docgrl.Nombre = fieldname
      docgrl.Cve_Doc = TemplateId
      docgrl.Tipo_Sec = "D"c
      ' General-data fields are looked up by Nombre, Cve_Doc and Tipo_Sec through the shared
      ' SimpleHelp_FindBy. Every later text block sets the same three keys.
      docgrl_colls = CLS_DOC_GRL01.SimpleHelp_FindBy(docgrl)
      If (docgrl_colls Is Nothing) OrElse (docgrl_colls.Length = 0) Then
        docgrl = New CLS_DOC_GRL01
        With docgrl
          ' Codigo is registered hidden (Oculto "Si") with no binding (Tab_Bng 0). Cve_Doc and
          ' Plantilla both carry TemplateId.
          .C_Dato = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Gen = "Codigo"
          .Documentacion = fielddoc
          .Idx_Tab = 10
          .Llave = "No"
          .Nombre = fieldname
          .O_Dato = "0"
          .Oculto = "Si"
          .Plantilla = TemplateId
          .Rel_Def = "1"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Width = 112
          ' Insert runs inside the With block, so it saves exactly the properties assigned above
          ' it. A property added after this call would not reach the saved row.
          .Insert()
        End With
      End If

      fieldname = "Descripcion"
      ' The column allows 1000 characters, while the metadata gives Longitud 500 and width 400.
      ' Descripcion is one of the few text fields left visible, and it is bound to the product's
      ' Descripcion value.
      fielddef = "[" & fieldname & "] varchar(1000)"
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docgrl = New CLS_DOC_GRL01
      docgrl.Nombre = fieldname
      docgrl.Cve_Doc = TemplateId
      docgrl.Tipo_Sec = "D"c
      docgrl_colls = CLS_DOC_GRL01.SimpleHelp_FindBy(docgrl)
      If (docgrl_colls Is Nothing) OrElse (docgrl_colls.Length = 0) Then
        docgrl = New CLS_DOC_GRL01
        With docgrl
          .C_Dato = 0
          .Cmp_Binding = "Descripcion"
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Gen = "Descripción"
          .Documentacion = fielddoc
          .Idx_Tab = 12
          .Llave = "No"
          .Longitud = 500
          .Nombre = fieldname
          .O_Dato = "1"
          .Oculto = "No"
          .Plantilla = TemplateId
          .Rel_Def = "1"
          .Tab_Bng = CLS_ProductoDAO.GetBindingProductos("Descripcion", "Descripcion")
          .Tipo_Sec = "D"c
          .Width = 400
          .Insert()
        End With
      End If

      ' Cantidad is the first numeric field. Numeric fields are probed and inserted through
      ' CLS_Doc_Num03 using the same three keys as the text fields.
      fieldname = "Cantidad"
      fielddef = "[" & fieldname & "] float"
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      ' Like the general-data lookup, this returns an array, and only Nothing or a zero length
      ' leads to the insert below.
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = fieldname
          .Documentacion = fielddoc
          .Idx_Tab = 4
          ' The fixed letters B, C, Q, R, P, S and D assigned in these blocks are the names the
          ' formula strings below refer to. Changing one letter means changing every formula that
          ' uses it.
          .Letra = "B"
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "1"
          .Oculto = "No"
          .Plantilla = TemplateId
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Valida = ">0^"
          .Width = 112
          .Insert()
        End With
      End If

      ' ValorUnitario stays visible and is bound to the product's ValorUnitario value, so it is
      ' registered under letter C.
      fieldname = "ValorUnitario"
      fielddef = "[" & fieldname & "] float"
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = "ValorUnitario"
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = "Valor Unitario"
          .Documentacion = fielddoc
          .Idx_Tab = 16
          .Letra = "C"
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "1"
          .Oculto = "No"
          .Plantilla = TemplateId
          .Rel_Def = "1"
          ' Unlike most numeric fields here, this one gets a product binding, in the same way as
          ' Descripcion and Medida.
          .Tab_Bng = CLS_ProductoDAO.GetBindingProductos("ValorUnitario", "ValorUnitario")
          .Tipo_Sec = "D"c
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      ' PorcDstoDet is a hidden, read-only input for the discount calculation. Its OrdenCalculo is
      ' 0, like every field that has no formula.
      fieldname = "PorcDstoDet"
      fielddef = "[" & fieldname & "] float"
      fielddoc = "Porcentaje de descuento a aplicar en el detalle."
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = "Porc. Desto"
          .DefValue = 0
          .Documentacion = fielddoc
          .Formula = ""
          .Idx_Tab = 56
          .Letra = "Q"
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "0"
          .Oculto = "Si"
          .OrdenCalculo = 0
          .Plantilla = TemplateId
          .SoloLectura = "Si"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = False
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      ' CantDstoDet is the first derived field. Its value comes entirely from its Formula, which
      ' depends on fields registered earlier in this method.
      fieldname = "CantDstoDet"
      fielddef = "[" & fieldname & "] float"
      fielddoc = "Cantidad calculada de descuento."
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = "Cant. Desto."
          .DefValue = 0
          .Documentacion = fielddoc
          ' Read with the letters set in this method, R = B*C*Q/100. For example, Cantidad 2,
          ' ValorUnitario 50 and PorcDstoDet 10 give 2*50*10/100 = 10.
          .Formula = "B*C*Q/100"
          .Idx_Tab = 60
          .Letra = "R"
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "0"
          .Oculto = "Si"
          ' OrdenCalculo 1 puts R after the plain inputs, which are all 0. S (2) and D (3) read R,
          ' so their order numbers must stay higher than this one.
          .OrdenCalculo = 1
          .Plantilla = TemplateId
          .SoloLectura = "Si"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = True
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      ' IVA holds the tax rate under letter P. It shares Idx_Tab 60 with CantDstoDet.
      fieldname = "IVA"
      fielddef = "[" & fieldname & "] float"
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = fieldname
          .DefValue = 0
          .Documentacion = fielddoc
          .Formula = ""
          .Idx_Tab = 60
          .Letra = "P"
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "0"
          .Oculto = "Si"
          .OrdenCalculo = 0
          .Plantilla = TemplateId
          .SoloLectura = "Si"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = False
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      ' CantIVADet applies the IVA rate to the amount left after the discount.
      fieldname = "CantIVADet"
      fielddef = "[" & fieldname & "] float"
      fielddoc = "Cantidad calculada de IVA en detalle."
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = "Cant. IVA."
          .DefValue = 0
          .Documentacion = fielddoc
          ' Continuing the example with IVA 16: S = ((2*50)-10)*16/100 = 14.4. The tax is taken on
          ' 90, not on 100, because R is subtracted first.
          .Formula = "((B*C)-(R))*P/100"
          .Idx_Tab = 64
          .Letra = "S"
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "0"
          .Oculto = "Si"
          ' OrdenCalculo 2 places S after R, which it reads, and before Importe, which reads S.
          .OrdenCalculo = 2
          .Plantilla = TemplateId
          .SoloLectura = "Si"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = True
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      ' The two IEPS fields take fixed two-letter codes AM and AN. None of the formulas in this
      ' method refers to them, so their values do not change Importe here.
      fieldname = "IepsPorcentajeDET"
      fielddef = "[" & fieldname & "] float"
      fielddoc = "Campo para almacenar el porcentaje de impuesto IEPS."
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          ' Unlike the derived fields, the IEPS fields are editable (SoloLectura "No") and default
          ' to "0".
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = "Ieps Porcentaje"
          .DefValue = "0"
          .Documentacion = fielddoc
          .Formula = ""
          .Idx_Tab = 535
          .Letra = "AM"
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "0"
          .Oculto = "Si"
          .OrdenCalculo = 0
          .Plantilla = TemplateId
          .SoloLectura = "No"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = False
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      ' IepsImporteDET mirrors the percentage block, with letter AN and Idx_Tab 540.
      fieldname = "IepsImporteDET"
      fielddef = "[" & fieldname & "] float"
      fielddoc = "Campo para almacenar el importe de impuesto IEPS."
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = "Ieps Importe"
          .DefValue = "0"
          .Documentacion = fielddoc
          .Formula = ""
          .Idx_Tab = 540
          .Letra = "AN"
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "0"
          .Oculto = "Si"
          .OrdenCalculo = 0
          .Plantilla = TemplateId
          .SoloLectura = "No"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = False
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      ' Importe is the visible line total. It is registered under letter D and marked totalizable,
      ' together with R and S.
      fieldname = "Importe"
      fielddef = "[" & fieldname & "] float"
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = fieldname
          .Documentacion = fielddoc
          ' Importe = (B*C)-R+S. In the example this is 100-10+14.4 = 104.4. OrdenCalculo 3 puts
          ' it after both R and S.
          .Formula = "(B*C)-R+S"
          .Idx_Tab = 68
          .Letra = "D"
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "1"
          .Oculto = "No"
          .OrdenCalculo = 3
          .Plantilla = TemplateId
          .SoloLectura = "Si"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = True
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      ' ObservacionesDET is a hidden free-text field. It is not version-dependent, because
      ' varchar(1000) is valid on every server this method targets.
      fieldname = "ObservacionesDET"
      fielddef = "[" & fieldname & "] varchar(1000)"
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docgrl = New CLS_DOC_GRL01
      docgrl.Nombre = fieldname
      docgrl.Cve_Doc = TemplateId
      docgrl.Tipo_Sec = "D"c
      docgrl_colls = CLS_DOC_GRL01.SimpleHelp_FindBy(docgrl)
      If (docgrl_colls Is Nothing) OrElse (docgrl_colls.Length = 0) Then
        docgrl = New CLS_DOC_GRL01
        With docgrl
          .C_Dato = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Gen = "Observaciones"
          .Documentacion = fielddoc
          .Idx_Tab = 450
          .Llave = "No"
          .Nombre = fieldname
          .O_Dato = "0"
          .Oculto = "Si"
          .Plantilla = TemplateId
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Width = 400
          .Insert()
        End With
      End If

      ' ExcluirDelCFD and ExcluirDeImpresion are stored as float columns with default "0", under
      ' the fixed letters AA and AB. Both are editable but hidden.
      fieldname = "ExcluirDelCFD"
      fielddef = "[" & fieldname & "] float"
      fielddoc = "Indica si el concepto debe incluirse en la generación del CFD."
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = fieldname
          .DefValue = "0"
          .Documentacion = fielddoc
          .Formula = ""
          .Idx_Tab = 460
          .Letra = "AA"
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "0"
          .Oculto = "Si"
          .OrdenCalculo = 0
          .Plantilla = TemplateId
          .SoloLectura = "No"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = False
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      ' Same layout as the previous flag, with letter AB and Idx_Tab 465.
      fieldname = "ExcluirDeImpresion"
      fielddef = "[" & fieldname & "] float"
      fielddoc = "Indica si el concepto debe considerarse en el formato impreso de la factura."
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = fieldname
          .DefValue = "0"
          .Documentacion = fielddoc
          .Formula = ""
          .Idx_Tab = 465
          .Letra = "AB"
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "0"
          .Oculto = "Si"
          .OrdenCalculo = 0
          .Plantilla = TemplateId
          .SoloLectura = "No"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = False
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      ' Pedimento, FhaPedimento and Aduana follow the Codigo rule: text on older servers,
      ' nvarchar(MAX) otherwise.
      fieldname = "Pedimento"
      If lowerThan2005 Then
        fielddef = String.Format("[{0}] text", fieldname)
      Else
        ' Plain concatenation yields the same clause as the String.Format form used in the other
        ' branch.
        fielddef = "[" & fieldname & "] nvarchar(MAX)"
      End If
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docgrl = New CLS_DOC_GRL01
      docgrl.Nombre = fieldname
      docgrl.Cve_Doc = TemplateId
      docgrl.Tipo_Sec = "D"c
      docgrl_colls = CLS_DOC_GRL01.SimpleHelp_FindBy(docgrl)
      If (docgrl_colls Is Nothing) OrElse (docgrl_colls.Length = 0) Then
        docgrl = New CLS_DOC_GRL01
        With docgrl
          .C_Dato = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Gen = "Pedimento"
          .Documentacion = fielddoc
          .Idx_Tab = 470
          .Llave = "No"
          .Nombre = fieldname
          .O_Dato = "0"
          .Oculto = "Si"
          .Plantilla = TemplateId
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Width = 400
          .Insert()
        End With
      End If

      ' FhaPedimento is declared as a long text column like Pedimento, not as a date type, so any
      ' value it holds is stored as text.
      fieldname = "FhaPedimento"
      If lowerThan2005 Then
        fielddef = String.Format("[{0}] text", fieldname)
      Else
        fielddef = "[" & fieldname & "] nvarchar(MAX)"
      End If
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docgrl = New CLS_DOC_GRL01
      docgrl.Nombre = fieldname
      docgrl.Cve_Doc = TemplateId
      docgrl.Tipo_Sec = "D"c
      docgrl_colls = CLS_DOC_GRL01.SimpleHelp_FindBy(docgrl)
      If (docgrl_colls Is Nothing) OrElse (docgrl_colls.Length = 0) Then
        docgrl = New CLS_DOC_GRL01
        With docgrl
          .C_Dato = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Gen = "FhaPedimento"
          .Documentacion = fielddoc
          .Idx_Tab = 475
          .Llave = "No"
          .Nombre = fieldname
          .O_Dato = "0"
          .Oculto = "Si"
          .Plantilla = TemplateId
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Width = 400
          .Insert()
        End With
      End If

      ' Aduana completes the group of three version-dependent text columns, with Idx_Tab 480.
      fieldname = "Aduana"
      If lowerThan2005 Then
        fielddef = String.Format("[{0}] text", fieldname)
      Else
        fielddef = "[" & fieldname & "] nvarchar(MAX)"
      End If
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docgrl = New CLS_DOC_GRL01
      docgrl.Nombre = fieldname
      docgrl.Cve_Doc = TemplateId
      docgrl.Tipo_Sec = "D"c
      docgrl_colls = CLS_DOC_GRL01.SimpleHelp_FindBy(docgrl)
      If (docgrl_colls Is Nothing) OrElse (docgrl_colls.Length = 0) Then
        docgrl = New CLS_DOC_GRL01
        With docgrl
          .C_Dato = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Gen = "Aduana"
          .Documentacion = fielddoc
          .Idx_Tab = 480
          .Llave = "No"
          .Nombre = fieldname
          .O_Dato = "0"
          .Oculto = "Si"
          .Plantilla = TemplateId
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Width = 400
          .Insert()
        End With
      End If

      ' DescripcionLarga uses a fixed nvarchar(4000) clause that does not depend on the version
      ' probe.
      fieldname = "DescripcionLarga"
      fielddef = "[" & fieldname & "] nvarchar(4000)"
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docgrl = New CLS_DOC_GRL01
      docgrl.Nombre = fieldname
      docgrl.Cve_Doc = TemplateId
      docgrl.Tipo_Sec = "D"c
      docgrl_colls = CLS_DOC_GRL01.SimpleHelp_FindBy(docgrl)
      If (docgrl_colls Is Nothing) OrElse (docgrl_colls.Length = 0) Then
        docgrl = New CLS_DOC_GRL01
        With docgrl
          .C_Dato = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Gen = "Descripció Larga"
          .Documentacion = fielddoc
          .Idx_Tab = 485
          .Llave = "No"
          .Nombre = fieldname
          .O_Dato = "0"
          .Oculto = "Si"
          .Plantilla = TemplateId
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Width = 400
          .Insert()
        End With
      End If

      ' ObservacionesDET2 through ObservacionesDET5 are identical hidden nvarchar(500) fields.
      ' Only the name, label and Idx_Tab change, with Idx_Tab stepping by 5 from 490 to 505.
      fieldname = "ObservacionesDET2"
      fielddef = "[" & fieldname & "] nvarchar(500)"
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docgrl = New CLS_DOC_GRL01
      docgrl.Nombre = fieldname
      docgrl.Cve_Doc = TemplateId
      docgrl.Tipo_Sec = "D"c
      docgrl_colls = CLS_DOC_GRL01.SimpleHelp_FindBy(docgrl)
      If (docgrl_colls Is Nothing) OrElse (docgrl_colls.Length = 0) Then
        docgrl = New CLS_DOC_GRL01
        With docgrl
          .C_Dato = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Gen = "Observaciones 2"
          .Documentacion = fielddoc
          .Idx_Tab = 490
          .Llave = "No"
          .Nombre = fieldname
          .O_Dato = "0"
          .Oculto = "Si"
          .Plantilla = TemplateId
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Width = 112
          .Insert()
        End With
      End If

      ' Same as ObservacionesDET2, with Idx_Tab 495.
      fieldname = "ObservacionesDET3"
      fielddef = "[" & fieldname & "] nvarchar(500)"
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docgrl = New CLS_DOC_GRL01
      docgrl.Nombre = fieldname
      docgrl.Cve_Doc = TemplateId
      docgrl.Tipo_Sec = "D"c
      docgrl_colls = CLS_DOC_GRL01.SimpleHelp_FindBy(docgrl)
      If (docgrl_colls Is Nothing) OrElse (docgrl_colls.Length = 0) Then
        docgrl = New CLS_DOC_GRL01
        With docgrl
          .C_Dato = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Gen = "Observaciones 3"
          .Documentacion = fielddoc
          .Idx_Tab = 495
          .Llave = "No"
          .Nombre = fieldname
          .O_Dato = "0"
          .Oculto = "Si"
          .Plantilla = TemplateId
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Width = 112
          .Insert()
        End With
      End If

      ' Same as ObservacionesDET2, with Idx_Tab 500.
      fieldname = "ObservacionesDET4"
      fielddef = "[" & fieldname & "] nvarchar(500)"
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docgrl = New CLS_DOC_GRL01
      docgrl.Nombre = fieldname
      docgrl.Cve_Doc = TemplateId
      docgrl.Tipo_Sec = "D"c
      docgrl_colls = CLS_DOC_GRL01.SimpleHelp_FindBy(docgrl)
      If (docgrl_colls Is Nothing) OrElse (docgrl_colls.Length = 0) Then
        docgrl = New CLS_DOC_GRL01
        With docgrl
          .C_Dato = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Gen = "Observaciones 4"
          .Documentacion = fielddoc
          .Idx_Tab = 500
          .Llave = "No"
          .Nombre = fieldname
          .O_Dato = "0"
          .Oculto = "Si"
          .Plantilla = TemplateId
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Width = 112
          .Insert()
        End With
      End If

      ' Same as ObservacionesDET2, with Idx_Tab 505.
      fieldname = "ObservacionesDET5"
      fielddef = "[" & fieldname & "] nvarchar(500)"
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docgrl = New CLS_DOC_GRL01
      docgrl.Nombre = fieldname
      docgrl.Cve_Doc = TemplateId
      docgrl.Tipo_Sec = "D"c
      docgrl_colls = CLS_DOC_GRL01.SimpleHelp_FindBy(docgrl)
      If (docgrl_colls Is Nothing) OrElse (docgrl_colls.Length = 0) Then
        docgrl = New CLS_DOC_GRL01
        With docgrl
          .C_Dato = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Gen = "Observaciones 5"
          .Documentacion = fielddoc
          .Idx_Tab = 505
          .Llave = "No"
          .Nombre = fieldname
          .O_Dato = "0"
          .Oculto = "Si"
          .Plantilla = TemplateId
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Width = 112
          .Insert()
        End With
      End If

      ' ExtraNumericoDET1 through ExtraNumericoDET5 take the fixed letters AH to AL, with Idx_Tab
      ' stepping by 5 from 510 to 530. They are hidden, editable and default to "0".
      fieldname = "ExtraNumericoDET1"
      fielddef = "[" & fieldname & "] float"
      fielddoc = "Campo adicional para almacenar valores numéricos."
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = "ExtraNumerico1"
          .DefValue = "0"
          .Documentacion = fielddoc
          .Formula = ""
          .Idx_Tab = 510
          .Letra = "AH"
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "0"
          .Oculto = "Si"
          .OrdenCalculo = 0
          .Plantilla = TemplateId
          .SoloLectura = "No"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = False
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      ' Same as ExtraNumericoDET1, with letter AI.
      fieldname = "ExtraNumericoDET2"
      fielddef = "[" & fieldname & "] float"
      fielddoc = "Campo adicional para almacenar valores numéricos."
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = "ExtraNumerico2"
          .DefValue = "0"
          .Documentacion = fielddoc
          .Formula = ""
          .Idx_Tab = 515
          .Letra = "AI"
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "0"
          .Oculto = "Si"
          .OrdenCalculo = 0
          .Plantilla = TemplateId
          .SoloLectura = "No"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = False
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      ' Same as ExtraNumericoDET1, with letter AJ.
      fieldname = "ExtraNumericoDET3"
      fielddef = "[" & fieldname & "] float"
      fielddoc = "Campo adicional para almacenar valores numéricos."
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = "ExtraNumerico3"
          .DefValue = "0"
          .Documentacion = fielddoc
          .Formula = ""
          .Idx_Tab = 520
          .Letra = "AJ"
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "0"
          .Oculto = "Si"
          .OrdenCalculo = 0
          .Plantilla = TemplateId
          .SoloLectura = "No"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = False
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      ' Same as ExtraNumericoDET1, with letter AK.
      fieldname = "ExtraNumericoDET4"
      fielddef = "[" & fieldname & "] float"
      fielddoc = "Campo adicional para almacenar valores numéricos."
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = "ExtraNumerico4"
          .DefValue = "0"
          .Documentacion = fielddoc
          .Formula = ""
          .Idx_Tab = 525
          .Letra = "AK"
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "0"
          .Oculto = "Si"
          .OrdenCalculo = 0
          .Plantilla = TemplateId
          .SoloLectura = "No"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = False
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      ' Same as ExtraNumericoDET1, with letter AL.
      fieldname = "ExtraNumericoDET5"
      fielddef = "[" & fieldname & "] float"
      fielddoc = "Campo adicional para almacenar valores numéricos."
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = "ExtraNumerico5"
          .DefValue = "0"
          .Documentacion = fielddoc
          .Formula = ""
          .Idx_Tab = 530
          .Letra = "AL"
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "0"
          .Oculto = "Si"
          .OrdenCalculo = 0
          .Plantilla = TemplateId
          .SoloLectura = "No"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = False
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      ' ObservacionesDET6 through ObservacionesDET10 also set Longitud 500, matching their
      ' nvarchar(500) columns, with Idx_Tab from 535 to 555.
      fieldname = "ObservacionesDET6"
      fielddef = "[" & fieldname & "] nvarchar(500)"
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docgrl = New CLS_DOC_GRL01
      docgrl.Nombre = fieldname
      docgrl.Cve_Doc = TemplateId
      docgrl.Tipo_Sec = "D"c
      docgrl_colls = CLS_DOC_GRL01.SimpleHelp_FindBy(docgrl)
      If (docgrl_colls Is Nothing) OrElse (docgrl_colls.Length = 0) Then
        docgrl = New CLS_DOC_GRL01
        With docgrl
          .C_Dato = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Gen = "Observaciones 6"
          .Documentacion = fielddoc
          .Idx_Tab = 535
          .Longitud = 500
          .Llave = "No"
          .Nombre = fieldname
          .O_Dato = "0"
          .Oculto = "Si"
          .Plantilla = TemplateId
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Width = 112
          .Insert()
        End With
      End If

      fieldname = "ObservacionesDET7"
      fielddef = "[" & fieldname & "] nvarchar(500)"
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docgrl = New CLS_DOC_GRL01
      docgrl.Nombre = fieldname
      docgrl.Cve_Doc = TemplateId
      docgrl.Tipo_Sec = "D"c
      docgrl_colls = CLS_DOC_GRL01.SimpleHelp_FindBy(docgrl)
      If (docgrl_colls Is Nothing) OrElse (docgrl_colls.Length = 0) Then
        docgrl = New CLS_DOC_GRL01
        With docgrl
          .C_Dato = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Gen = "Observaciones 7"
          .Documentacion = fielddoc
          .Idx_Tab = 540
          .Longitud = 500
          .Llave = "No"
          .Nombre = fieldname
          .O_Dato = "0"
          .Oculto = "Si"
          .Plantilla = TemplateId
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Width = 112
          .Insert()
        End With
      End If

      fieldname = "ObservacionesDET8"
      fielddef = "[" & fieldname & "] nvarchar(500)"
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docgrl = New CLS_DOC_GRL01
      docgrl.Nombre = fieldname
      docgrl.Cve_Doc = TemplateId
      docgrl.Tipo_Sec = "D"c
      docgrl_colls = CLS_DOC_GRL01.SimpleHelp_FindBy(docgrl)
      If (docgrl_colls Is Nothing) OrElse (docgrl_colls.Length = 0) Then
        docgrl = New CLS_DOC_GRL01
        With docgrl
          .C_Dato = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Gen = "Observaciones 8"
          .Documentacion = fielddoc
          .Idx_Tab = 545
          .Longitud = 500
          .Llave = "No"
          .Nombre = fieldname
          .O_Dato = "0"
          .Oculto = "Si"
          .Plantilla = TemplateId
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Width = 112
          .Insert()
        End With
      End If

      fieldname = "ObservacionesDET9"
      fielddef = "[" & fieldname & "] nvarchar(500)"
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docgrl = New CLS_DOC_GRL01
      docgrl.Nombre = fieldname
      docgrl.Cve_Doc = TemplateId
      docgrl.Tipo_Sec = "D"c
      docgrl_colls = CLS_DOC_GRL01.SimpleHelp_FindBy(docgrl)
      If (docgrl_colls Is Nothing) OrElse (docgrl_colls.Length = 0) Then
        docgrl = New CLS_DOC_GRL01
        With docgrl
          .C_Dato = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Gen = "Observaciones 9"
          .Documentacion = fielddoc
          .Idx_Tab = 550
          .Longitud = 500
          .Llave = "No"
          .Nombre = fieldname
          .O_Dato = "0"
          .Oculto = "Si"
          .Plantilla = TemplateId
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Width = 112
          .Insert()
        End With
      End If

      fieldname = "ObservacionesDET10"
      fielddef = "[" & fieldname & "] nvarchar(500)"
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docgrl = New CLS_DOC_GRL01
      docgrl.Nombre = fieldname
      docgrl.Cve_Doc = TemplateId
      docgrl.Tipo_Sec = "D"c
      docgrl_colls = CLS_DOC_GRL01.SimpleHelp_FindBy(docgrl)
      If (docgrl_colls Is Nothing) OrElse (docgrl_colls.Length = 0) Then
        docgrl = New CLS_DOC_GRL01
        With docgrl
          .C_Dato = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Gen = "Observaciones 10"
          .Documentacion = fielddoc
          .Idx_Tab = 555
          .Longitud = 500
          .Llave = "No"
          .Nombre = fieldname
          .O_Dato = "0"
          .Oculto = "Si"
          .Plantilla = TemplateId
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Width = 112
          .Insert()
        End With
      End If

      ' From here on, letters are no longer fixed. Each new ExtraNumerico field takes the next
      ' letter from the letra sequence.
      fieldname = "ExtraNumericoDET6"
      fielddef = "[" & fieldname & "] float"
      fielddoc = "Campo adicional para almacenar valores numéricos."
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = "ExtraNumerico6"
          .DefValue = "0"
          .Documentacion = fielddoc
          .Formula = ""
          .Idx_Tab = 560
          .Letra = letra
          ' The letter is read first and then advanced, both inside the insert branch, so only
          ' inserted fields use up letters. Example: if DET6 already exists and DET7 does not,
          ' DET7 receives the first letter computed before the inserts, and a new DET8 gets the
          ' one after it.
          letra = LORVAVEX.PROCNASA.BusinessLayer.CLS_AlphaNumericCodes.GetNextLetter(letra)
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "0"
          .Oculto = "Si"
          .OrdenCalculo = 0
          .Plantilla = TemplateId
          .SoloLectura = "No"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = False
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      fieldname = "ExtraNumericoDET7"
      fielddef = "[" & fieldname & "] float"
      fielddoc = "Campo adicional para almacenar valores numéricos."
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = "ExtraNumerico7"
          .DefValue = "0"
          .Documentacion = fielddoc
          .Formula = ""
          .Idx_Tab = 565
          ' Same take-then-advance step. Skipping an existing field leaves letra unchanged for the
          ' next block.
          .Letra = letra
          letra = LORVAVEX.PROCNASA.BusinessLayer.CLS_AlphaNumericCodes.GetNextLetter(letra)
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "0"
          .Oculto = "Si"
          .OrdenCalculo = 0
          .Plantilla = TemplateId
          .SoloLectura = "No"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = False
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      fieldname = "ExtraNumericoDET8"
      fielddef = "[" & fieldname & "] float"
      fielddoc = "Campo adicional para almacenar valores numéricos."
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = "ExtraNumerico8"
          .DefValue = "0"
          .Documentacion = fielddoc
          .Formula = ""
          .Idx_Tab = 570
          ' Same take-then-advance step as DET6.
          .Letra = letra
          letra = LORVAVEX.PROCNASA.BusinessLayer.CLS_AlphaNumericCodes.GetNextLetter(letra)
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "0"
          .Oculto = "Si"
          .OrdenCalculo = 0
          .Plantilla = TemplateId
          .SoloLectura = "No"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = False
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      fieldname = "ExtraNumericoDET9"
      fielddef = "[" & fieldname & "] float"
      fielddoc = "Campo adicional para almacenar valores numéricos."
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = "ExtraNumerico9"
          .DefValue = "0"
          .Documentacion = fielddoc
          .Formula = ""
          .Idx_Tab = 575
          ' Same take-then-advance step as DET6.
          .Letra = letra
          letra = LORVAVEX.PROCNASA.BusinessLayer.CLS_AlphaNumericCodes.GetNextLetter(letra)
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "0"
          .Oculto = "Si"
          .OrdenCalculo = 0
          .Plantilla = TemplateId
          .SoloLectura = "No"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = False
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      fieldname = "ExtraNumericoDET10"
      fielddef = "[" & fieldname & "] float"
      fielddoc = "Campo adicional para almacenar valores numéricos."
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docnum03 = New CLS_Doc_Num03
      docnum03.Nombre = fieldname
      docnum03.Cve_Doc = TemplateId
      docnum03.Tipo_Sec = "D"c
      docnum_colls = CLS_Doc_Num03.SimpleHelp_FindBy(docnum03)
      If (docnum_colls Is Nothing) OrElse (docnum_colls.Length = 0) Then
        docnum03 = New CLS_Doc_Num03
        With docnum03
          .C_Num = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Num = "ExtraNumerico10"
          .DefValue = "0"
          .Documentacion = fielddoc
          .Formula = ""
          .Idx_Tab = 580
          .Letra = letra
          ' The final advance is not used afterwards, because no later field reads letra.
          letra = LORVAVEX.PROCNASA.BusinessLayer.CLS_AlphaNumericCodes.GetNextLetter(letra)
          .Llave = "No"
          .Nombre = fieldname
          .O_Num = "0"
          .Oculto = "Si"
          .OrdenCalculo = 0
          .Plantilla = TemplateId
          .SoloLectura = "No"
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Totalizable = False
          .Valida = ""
          .Width = 112
          .Insert()
        End With
      End If

      ' CuentaPredial is the last field checked. It is a hidden nvarchar(500) text field with
      ' Idx_Tab 585.
      fieldname = "CuentaPredial"
      fielddef = "[" & fieldname & "] nvarchar(500)"
      fielddoc = ""
      If Not ds.Columns.Contains(fieldname) Then fieldstr = CStr(fieldstr & IIf(fieldstr.Trim = "", fielddef, ", " & fielddef))
      docgrl = New CLS_DOC_GRL01
      docgrl.Nombre = fieldname
      docgrl.Cve_Doc = TemplateId
      docgrl.Tipo_Sec = "D"c
      docgrl_colls = CLS_DOC_GRL01.SimpleHelp_FindBy(docgrl)
      If (docgrl_colls Is Nothing) OrElse (docgrl_colls.Length = 0) Then
        docgrl = New CLS_DOC_GRL01
        With docgrl
          .C_Dato = 0
          .Cmp_Binding = ""
          .Coord_X = 0
          .Coord_Y = 0
          .Cve_Doc = TemplateId
          .Dato_Gen = "Cuenta Predial"
          .Documentacion = fielddoc
          .Idx_Tab = 585
          .Longitud = 500
          .Llave = "No"
          .Nombre = fieldname
          .O_Dato = "0"
          .Oculto = "Si"
          .Plantilla = TemplateId
          .Tab_Bng = 0
          .Tipo_Sec = "D"c
          .Width = 112
          .Insert()
        End With
      End If


      '------------------------------------------
      ' Fin de los campos agregados
      If fieldstr.Trim <> "" Then
        ' Reached only when at least one column clause was collected. CLS_MAESTRA, given this
        ' object's ConnectionString, resolves BookName to the physical detail table name.
        Dim mb = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        ' All missing columns go into one statement, for example "alter table <detail table> add
        ' [Medida] varchar(50), [Codigo] nvarchar(MAX)". Every name and type comes from constants
        ' in this method.
        sql = "alter table " & mb.GetDetailTableName(BookName) & " add " & fieldstr
        Try
          ' By this point every metadata insert above has already been saved, and none of them is
          ' undone here if the statement fails.
          ExecuteNonQuery(sql, Nothing, Nothing)
        Catch ex As System.Exception
          ' The new exception's message holds the full script, a line break and the original
          ' message. The original exception object is not passed on with it.
          Throw New System.Exception(String.Format("Error: Al intentar ejecutar el siguiente script: {0}{1}{2}", sql.ToString(), vbCrLf, ex.Message))
        End Try
      End If
    End If

  End Function
End Class
