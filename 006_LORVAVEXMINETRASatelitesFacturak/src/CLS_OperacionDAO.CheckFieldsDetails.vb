' Brings the detail section of a book up to a fixed set of line-item fields, adding whatever
' columns and template metadata are absent. For each field name, in a fixed order, the method
' queues a SQL column definition if the detail table schema lacks that column. It then looks the
' field up in one of three metadata stores and inserts a preset record only when none is found.
' Queued definitions are applied at the end in one ALTER TABLE. A flag raised by some
' template-field inserts controls the visibility of later fields, so block order matters.
Option Explicit On
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL


Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region "Miembros"

#Region "Funciones privadas"

    ''' <summary>
    ''' Works through the detail fields one block at a time. Each block makes two independent
    ''' checks: whether the schema has the column, and whether the field's metadata record exists.
    ''' Either part can act without the other, so a run may add a column whose metadata already
    ''' exists, or metadata for a column already present. BookName selects both the schema read at
    ''' the start and the physical table altered at the end. TemplateId scopes every metadata probe
    ''' and insert. Each part is skipped when its target is already present, so repeated calls only
    ''' add what is still absent and never overwrite a record that already exists.
    ''' </summary>
    Private Function CheckFieldsDetails(ByVal BookName As String, ByVal TemplateId As Integer) As Integer
        Dim script As String
        Dim theTable As DataTable

        Dim fieldName As String
        Dim fieldDefinition As String
        Dim fieldDocumentation As String

        Dim theTemplateField As CLS_TemplateFieldInfo
        Dim theTemplateFields As List(Of CLS_TemplateFieldInfo) = Nothing

        Dim vNumericFields As CLS_Doc_Num03() = Nothing
        Dim theNumericField As CLS_Doc_Num03

        Dim vAlfaNumericFields As CLS_DOC_GRL01() = Nothing
        Dim theAlfaNumericField As CLS_DOC_GRL01

        Dim cLetra As String

        Dim myTemplateDAO As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template

        ' Raised whenever a record goes into the template-field store: first by ClaveProducto,
        ' later by TipoIVATrasladado, TipoIEPSTrasladado and ObjetoImpuesto. Only blocks that run
        ' after a raise can see it. ClaveProdServ, ClaveUnidad, DescuentoDET, IvaImporteDET and
        ' IvaPorcientoDET read it, and all of them sit between ClaveProducto and the tax-factor
        ' fields. Moving blocks therefore changes which inserts decide their visibility.
        Dim newFieldName As Boolean = False

        Dim vTxtErrors As String
        Dim vSQLVersion As String
        Dim vIsLowerThan2005 As Boolean

        cLetra = myTemplateDAO.GetLastLetter(TemplateId)

        ' Holds column definitions rather than messages. Each block appends its bracketed
        ' definition, for example "[Cantidad] float", only when the schema lacks that column.
        ' Whatever has accumulated by the end becomes the tail of one ALTER TABLE ... ADD
        ' statement. If the string is still blank at that point, no DDL is issued at all.
        vTxtErrors = "" 'Se usa para almacenar las definiciones de los campos que generaron error al agregarlos al borrdor.

        ' Only the column names of this DataTable are used, through Columns.Contains. If it comes
        ' back Nothing or with no columns, the guard below skips every block, so nothing is queued
        ' or inserted for a book whose detail schema cannot be read. The schema is read once, at
        ' the start. A column added by the ALTER at the end of this call is therefore only seen by
        ' the next call.
        theTable = MOD_Funciones.GetDetailsTableSchema(BookName)

        'Verificar la versión del Servidor de BD en utilizo:
        vSQLVersion = "select CAST(SERVERPROPERTY('productversion') AS VARCHAR)"
        ' Fallback kept when the probe below throws, because the catch does not touch this
        ' variable. In that case the text-versus-nvarchar(MAX) choice for the five
        ' version-dependent columns rests only on how SQLIsLowerThan2005 classifies this fallback
        ' string, not on the server actually in use.
        Dim vSQLServerVersion As String = "9.0"

        ' The probe runs on the system connection string, not on this object's ConnectionString,
        ' so it reports the version of that server. Any exception is swallowed and the fallback
        ' stays in place, so a failed probe never stops the field checks or the final ALTER.
        Try
            vSQLServerVersion = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteScalar(vSQLVersion, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
        End Try

        ' Only Codigo, Pedimento, FhaPedimento, Aduana and DescripcionLarga switch their column type on this flag.
        vIsLowerThan2005 = MOD_Funciones.SQLIsLowerThan2005(vSQLServerVersion)

        ' Every per-field block, and the final ALTER, sits inside this guard. A TemplateId of zero
        ' or below, a Nothing schema, or a schema with no columns ends the call with no inserts
        ' and no DDL, even though the last-letter lookup and the version probe have already run.
        ' AndAlso short-circuits, so Columns is never read on a Nothing table.
        If Not theTable Is Nothing AndAlso theTable.Columns.Count > 0 AndAlso TemplateId > 0 Then
            'Incluya aquí cada uno de los campos que a deben existir
            '------------------------------------------------------------------------------------------------------
            fieldName = "ClaveProducto"
            '------------------------------------------------------------------------------------------------------

            fieldDefinition = String.Format("[{0}] varchar(50)", fieldName)
            ' Reset in each block that passes fieldDocumentation to its metadata, so one field's
            ' text never carries into the next field's record. The blocks from ClaveProdServ
            ' through IsrRetPorcentajeDET write literal documentation instead and skip the reset,
            ' which is why the variable keeps CuentaPredial's empty value until BaseGravada
            ' assigns it again.
            fieldDocumentation = ""

            ' Only presence is tested, never type or length, so an existing column of another type
            ' is left as it is. The IIf adds ", " before every definition except the first.
            ' Starting empty, a missing ClaveProducto gives "[ClaveProducto] varchar(50)", and a
            ' missing Medida then makes it "[ClaveProducto] varchar(50), [Medida] varchar(100)".
            ' Nothing is created here; the ALTER runs once, at the end of the method.
            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            ' Created once and reused by the later TipoIVATrasladado, TipoIEPSTrasladado and
            ' ObjetoImpuesto blocks, which use the same template-field store. Alphanumeric and
            ' numeric fields are handled differently: through shared lookup methods on
            ' CLS_DOC_GRL01 and CLS_Doc_Num03, and through Insert called on each new entity.
            Dim theTemplateFieldDAO As New CLS_DOC_CVE02
            theTemplateField = New CLS_TemplateFieldInfo
            theTemplateField.FieldName = fieldName
            theTemplateField.TemplateId = TemplateId
            theTemplateField.SectionType = "D"

            ' The probe sets only FieldName, TemplateId and SectionType "D". The record inserted
            ' below carries the same three values, which keeps the next run's probe aligned with
            ' what was stored. The probe and the insert therefore have to be changed together if
            ' either of these keys changes.
            theTemplateFields = theTemplateFieldDAO.SimpleHelp_FindBy(theTemplateField)

            ' A Nothing result and an empty list are both treated as absent. When a record already
            ' exists it is left untouched, whatever its current settings. Defaults changed in this
            ' block therefore reach only templates that never had this field.
            If theTemplateFields Is Nothing OrElse theTemplateFields.Count = 0 Then
                theTemplateField = New CLS_TemplateFieldInfo
                ' HelpId and BindingTable both come from CLS_ProductoDAO, linking ClaveProducto to
                ' the product catalog with "Clave" as the bound column. Medida, in the next block,
                ' uses HelpId 0 and is linked only through its BindingTable.
                theTemplateField.HelpId = CLS_ProductoDAO.GetProductosHelp()
                theTemplateField.BindingField = "Clave"
                theTemplateField.Coord_X = 0
                theTemplateField.Coord_Y = 0
                theTemplateField.TemplateId = TemplateId
                theTemplateField.Description = "Clave de Producto"
                theTemplateField.Documentation = fieldDocumentation
                theTemplateField.TabIndex = 0
                theTemplateField.FieldName = fieldName
                theTemplateField.IsMandatory = False
                theTemplateField.Hide = False
                theTemplateField.TemplateId = TemplateId
                theTemplateField.Definitive = True
                theTemplateField.BindingTable = CLS_ProductoDAO.GetBindingProductos("Clave", "Clave")
                ' ClaveProducto is marked as a key field, as are the two tax-factor fields later
                ' on; Medida and ObjetoImpuesto are not. TabIndex 0 is shared with those two
                ' tax-factor fields as well.
                theTemplateField.IsKeyField = True
                theTemplateField.SectionType = "D"
                ' Width 112 is the value used by most fields in this method. Descripcion,
                ' ObservacionesDET, Pedimento, FhaPedimento and Aduana use 400, and
                ' DescripcionLarga uses 4000.
                theTemplateField.Width = 112

                theTemplateFieldDAO.Insert(theTemplateField)
                ' On a template that had no ClaveProducto record, raising the flag here makes
                ' ClaveProdServ, ClaveUnidad, DescuentoDET, IvaImporteDET and IvaPorcientoDET go
                ' in with Oculto "No" when they are inserted later in this call. On a template
                ' that already had ClaveProducto, the flag is still False when those blocks run,
                ' so any of them inserted now go in hidden with "Si".
                newFieldName = True
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "Medida"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] varchar(100)", fieldName)
            fieldDocumentation = ""

            ' Medida queues varchar(100), and its metadata records Length 100. The two values are
            ' kept in step by hand, so a size change needs both. An existing Medida column of
            ' another size is not altered, because only presence is tested.
            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theTemplateField = New CLS_TemplateFieldInfo
            theTemplateField.FieldName = fieldName
            theTemplateField.TemplateId = TemplateId
            theTemplateField.SectionType = "D"

            theTemplateFields = theTemplateFieldDAO.SimpleHelp_FindBy(theTemplateField)

            If theTemplateFields Is Nothing OrElse theTemplateFields.Count = 0 Then
                theTemplateField = New CLS_TemplateFieldInfo
                ' HelpId 0 here, whereas ClaveProducto gets the catalog help id. Medida relies on
                ' its BindingTable alone for its link to the product's Medida column.
                theTemplateField.HelpId = 0
                theTemplateField.BindingField = "Medida"
                theTemplateField.Coord_X = 0
                theTemplateField.Coord_Y = 0
                theTemplateField.TemplateId = TemplateId
                theTemplateField.Description = fieldName
                theTemplateField.Documentation = fieldDocumentation
                theTemplateField.TabIndex = 8
                theTemplateField.IsKeyField = False
                theTemplateField.FieldName = fieldName
                ' Medida is the only field in this method inserted with IsMandatory True. Every
                ' other template-field record is inserted with False.
                theTemplateField.IsMandatory = True
                theTemplateField.Length = 100
                theTemplateField.Hide = False
                theTemplateField.TemplateId = TemplateId
                theTemplateField.Definitive = True
                theTemplateField.BindingTable = CLS_ProductoDAO.GetBindingProductos("Medida", "Medida")
                theTemplateField.SectionType = "D"
                theTemplateField.Width = 112

                theTemplateFieldDAO.Insert(theTemplateField)
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "Codigo"
            '------------------------------------------------------------------------------------------------------
            If vIsLowerThan2005 Then
                ' text is used on servers reported as older than 2005 because nvarchar(MAX) is not
                ' accepted there. The choice affects only the queued column definition; the
                ' metadata inserted for the field is the same either way.
                fieldDefinition = String.Format("[{0}] text", fieldName)
            Else
                fieldDefinition = String.Format("[{0}] nvarchar(MAX)", fieldName)
            End If

            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            ' Alphanumeric fields are probed on Nombre, Cve_Doc and Tipo_Sec, the counterparts of
            ' the FieldName, TemplateId and SectionType keys used for template fields. The insert
            ' below sets the same three values.
            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            ' SimpleHelp_FindBy is shared on CLS_DOC_GRL01 and returns an array, hence the Length
            ' test instead of Count. Nothing and an empty array both lead to an insert.
            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01

                theTemplateFieldGRL01.C_Dato = 0 'Consecutivo.
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "Codigo"
                theTemplateFieldGRL01.Documentacion = fieldDocumentation
                theTemplateFieldGRL01.Idx_Tab = 10
                theTemplateFieldGRL01.Llave = "No"
                theTemplateFieldGRL01.Nombre = fieldName
                theTemplateFieldGRL01.O_Dato = "0"
                ' Codigo goes in hidden, with O_Dato "0" and no binding (Cmp_Binding empty,
                ' Tab_Bng 0). Descripcion, in the next block, is visible, has O_Dato "1" and binds
                ' to the product catalog.
                theTemplateFieldGRL01.Oculto = "Si"
                ' Plantilla and Cve_Doc both receive TemplateId. Only Cve_Doc takes part in the
                ' probe above.
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.Rel_Def = "1"
                theTemplateFieldGRL01.Tab_Bng = 0
                theTemplateFieldGRL01.Tipo_Sec = "D"
                theTemplateFieldGRL01.Width = 112

                ' Alphanumeric and numeric records save themselves through Insert on the entity.
                ' Template fields instead go through the CLS_DOC_CVE02 instance.
                theTemplateFieldGRL01.Insert()

            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "Descripcion"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] varchar(1000)", fieldName)
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01

                theTemplateFieldGRL01.C_Dato = 0 'Consecutivo.
                theTemplateFieldGRL01.Cmp_Binding = "Descripcion"
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "Descripción"
                theTemplateFieldGRL01.Documentacion = fieldDocumentation
                theTemplateFieldGRL01.Idx_Tab = 12
                theTemplateFieldGRL01.Llave = "No"
                ' Longitud 1000 matches the varchar(1000) queued for Descripcion. Width 400 makes
                ' it wider than the 112 used by most fields.
                theTemplateFieldGRL01.Longitud = 1000
                theTemplateFieldGRL01.Nombre = fieldName
                theTemplateFieldGRL01.O_Dato = "1"
                theTemplateFieldGRL01.Oculto = "No"
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.Rel_Def = "1"
                ' Tab_Bng takes the product binding for "Descripcion", matching Cmp_Binding.
                ' Descripcion is one of the few fields here tied to the product catalog, along
                ' with ClaveProducto, Medida, ValorUnitario and ObjetoImpuesto. Rel_Def "1" is set
                ' here, as it is for Codigo.
                theTemplateFieldGRL01.Tab_Bng = CLS_ProductoDAO.GetBindingProductos("Descripcion", "Descripcion")
                theTemplateFieldGRL01.Tipo_Sec = "D"
                theTemplateFieldGRL01.Width = 400

                theTemplateFieldGRL01.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "Cantidad"
            '------------------------------------------------------------------------------------------------------

            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            ' Numeric fields use the same three probe keys through CLS_Doc_Num03. Its shared
            ' SimpleHelp_FindBy also returns an array, which is tested by Length.
            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = fieldName
                theCanField.Documentacion = fieldDocumentation
                theCanField.Idx_Tab = 4
                ' Letra "B" is the name Importe's formula "B*C" uses for this field. Giving
                ' Cantidad another letter would leave that formula referring to a letter that no
                ' field in this method carries.
                theCanField.Letra = "B"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "1"
                theCanField.Oculto = "No"
                theCanField.Plantilla = TemplateId
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                ' Cantidad is the only field given a non-empty Valida value in this method. Every
                ' other numeric field sets Valida to an empty string.
                theCanField.Valida = ">0^"
                theCanField.Width = 112

                theCanField.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "ValorUnitario"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = fieldName
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "Valor Unitario"
                theCanField.Documentacion = fieldDocumentation
                theCanField.Idx_Tab = 16
                ' Letra "C" is the second name in Importe's formula "B*C". Rel_Def "1" is set on
                ' this numeric field and on no other.
                theCanField.Letra = "C"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "1"
                theCanField.Oculto = "No"
                theCanField.Plantilla = TemplateId
                theCanField.Rel_Def = "1"
                ' ValorUnitario is the only numeric field linked to the product catalog.
                ' Cmp_Binding names it, and Tab_Bng takes GetBindingProductos for the same name,
                ' while Cantidad's binding stays empty.
                theCanField.Tab_Bng = CLS_ProductoDAO.GetBindingProductos(fieldName, fieldName)
                theCanField.Tipo_Sec = "D"
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "PorcDstoDet"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = "Porcentaje de descuento a aplicar en el detalle."

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "Porc. Desto"
                theCanField.DefValue = 0 'Se asigna cero siempre.
                theCanField.Documentacion = fieldDocumentation
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                ' PorcDstoDet, CantDstoDet and CantIVADet form a hidden, read-only group. They
                ' take letters Q, R and S and OrdenCalculo 0, 1 and 2, in that order. Only the
                ' last two are totalizable, and all three are inserted with an empty formula.
                theCanField.Idx_Tab = 56
                theCanField.Letra = "Q"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "Si"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = False
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "CantDstoDet"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = "Cantidad calculada de descuento."

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "Cant. Desto."
                theCanField.DefValue = 0 'Se asigna cero siempre.
                theCanField.Documentacion = fieldDocumentation
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                ' Idx_Tab 60 is given both to CantDstoDet and to IVA in the next block.
                theCanField.Idx_Tab = 60
                theCanField.Letra = "R"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 1
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "Si"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = True
                theCanField.Valida = ""
                theCanField.Width = 112
                theCanField.ActualizaChecka = 1 'SIEMPRE SERA TOTALIZABLE

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "IVA"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = fieldName
                theCanField.DefValue = 0 'Se asigna cero siempre.
                theCanField.Documentacion = fieldDocumentation
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                ' IVA gets letter P and is hidden and read-only, with OrdenCalculo 0, not
                ' totalizable, and Dato_Num equal to its field name. Unlike CantDstoDet and
                ' CantIVADet, it sets no ActualizaChecka.
                theCanField.Idx_Tab = 60
                theCanField.Letra = "P"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "Si"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = False
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "CantIVADet"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = "Cantidad calculada de IVA en detalle."

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "Cant. IVA."
                theCanField.DefValue = 0 'Se asigna cero siempre.
                theCanField.Documentacion = fieldDocumentation
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 64
                theCanField.Letra = "S"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                ' OrdenCalculo 2 is the highest value used in this method. IvaImporteDET,
                ' BaseGravada and GeneraISH use it too, while CantDstoDet and Importe use 1.
                theCanField.OrdenCalculo = 2
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "Si"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = True
                theCanField.Valida = ""
                theCanField.Width = 112
                theCanField.ActualizaChecka = 1 'SIEMPRE SERA TOTALIZABLE

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "Importe"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = fieldName
                theCanField.Documentacion = fieldDocumentation
                ' The formula names the letters assigned to Cantidad (B) and ValorUnitario (C).
                ' Read as ordinary arithmetic, Cantidad 3 and ValorUnitario 12.5 give an Importe
                ' of 37.5. Importe's own letter, D, is in turn named by the formulas of
                ' BaseGravada, GeneraISH and IvaImporteDET. Changing a letter therefore means
                ' updating every formula that names it.
                theCanField.Formula = "B*C" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 68
                theCanField.Letra = "D"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "1"
                theCanField.Oculto = "No"
                ' OrdenCalculo 1 puts Importe above its inputs, which set no OrdenCalculo, and
                ' below the fields that read D, which use 2. Importe is read-only yet visible
                ' (Oculto "No", O_Num "1") and totalizable.
                theCanField.OrdenCalculo = 1
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "Si"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = True
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "ObservacionesDET"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] varchar(1000)", fieldName)
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01

                theTemplateFieldGRL01.C_Dato = 0 'Consecutivo.
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "Observaciones"
                theTemplateFieldGRL01.Documentacion = fieldDocumentation
                ' From this field on, Idx_Tab follows block order: 450 here, 460 for
                ' ExcluirDelCFD, then steps of 5 up to 585 for CuentaPredial. The next value in
                ' that sequence is 590.
                theTemplateFieldGRL01.Idx_Tab = 450
                theTemplateFieldGRL01.Llave = "No"
                theTemplateFieldGRL01.Nombre = fieldName
                theTemplateFieldGRL01.O_Dato = "0"
                theTemplateFieldGRL01.Oculto = "Si"
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.Tab_Bng = 0
                theTemplateFieldGRL01.Tipo_Sec = "D"
                theTemplateFieldGRL01.Width = 400

                theTemplateFieldGRL01.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "ExcluirDelCFD"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = "Indica si el concepto debe incluirse en la generación del CFD."

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = fieldName
                theCanField.DefValue = "0" 'Nunca se incluye por defecto.
                theCanField.Documentacion = fieldDocumentation
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 460
                ' Stored as a float column, although its documentation describes a yes/no choice.
                ' Letra is left empty, so no formula in this method can name it. The field is
                ' hidden yet editable (SoloLectura "No").
                theCanField.Letra = ""
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = False
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "ExcluirDeImpresion"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = "Indica si el concepto debe considerarse en el formato impreso de la factura."

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = fieldName
                theCanField.DefValue = "0" 'Nunca se incluye por defecto.
                theCanField.Documentacion = fieldDocumentation
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                ' ExcluirDeImpresion mirrors ExcluirDelCFD in every setting except its name, its
                ' documentation and Idx_Tab 465.
                theCanField.Idx_Tab = 465
                theCanField.Letra = ""
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = False
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "Pedimento"
            '------------------------------------------------------------------------------------------------------
            If vIsLowerThan2005 Then
                fieldDefinition = String.Format("[{0}] text", fieldName)
            Else
                fieldDefinition = String.Format("[{0}] nvarchar(MAX)", fieldName)
            End If
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            ' Pedimento, FhaPedimento and Aduana are inserted with the same settings apart from
            ' name, Dato_Gen and Idx_Tab (470, 475, 480): hidden, O_Dato "0", no binding, width
            ' 400. FhaPedimento's column is text-like, not a date type, on both server versions.
            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01
                theTemplateFieldGRL01.C_Dato = 0
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "Pedimento"
                theTemplateFieldGRL01.Documentacion = fieldDocumentation
                theTemplateFieldGRL01.Idx_Tab = 470
                theTemplateFieldGRL01.Llave = "No"
                theTemplateFieldGRL01.Nombre = fieldName
                theTemplateFieldGRL01.O_Dato = "0"
                theTemplateFieldGRL01.Oculto = "Si"
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.Tab_Bng = 0
                theTemplateFieldGRL01.Tipo_Sec = "D"
                theTemplateFieldGRL01.Width = 400

                theTemplateFieldGRL01.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "FhaPedimento"
            '------------------------------------------------------------------------------------------------------
            If vIsLowerThan2005 Then
                ' Same version switch as for Codigo and Pedimento; only the queued column type
                ' depends on it.
                fieldDefinition = String.Format("[{0}] text", fieldName)
            Else
                fieldDefinition = String.Format("[{0}] nvarchar(MAX)", fieldName)
            End If
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01
                theTemplateFieldGRL01.C_Dato = 0
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "FhaPedimento"
                theTemplateFieldGRL01.Documentacion = fieldDocumentation
                theTemplateFieldGRL01.Idx_Tab = 475
                theTemplateFieldGRL01.Llave = "No"
                theTemplateFieldGRL01.Nombre = fieldName
                theTemplateFieldGRL01.O_Dato = "0"
                theTemplateFieldGRL01.Oculto = "Si"
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.Tab_Bng = 0
                theTemplateFieldGRL01.Tipo_Sec = "D"
                theTemplateFieldGRL01.Width = 400

                theTemplateFieldGRL01.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "Aduana"
            '------------------------------------------------------------------------------------------------------
            If vIsLowerThan2005 Then
                fieldDefinition = String.Format("[{0}] text", fieldName)
            Else
                fieldDefinition = String.Format("[{0}] nvarchar(MAX)", fieldName)
            End If
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01
                theTemplateFieldGRL01.C_Dato = 0
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "Aduana"
                theTemplateFieldGRL01.Documentacion = fieldDocumentation
                theTemplateFieldGRL01.Idx_Tab = 480
                theTemplateFieldGRL01.Llave = "No"
                theTemplateFieldGRL01.Nombre = fieldName
                theTemplateFieldGRL01.O_Dato = "0"
                theTemplateFieldGRL01.Oculto = "Si"
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.Tab_Bng = 0
                theTemplateFieldGRL01.Tipo_Sec = "D"
                theTemplateFieldGRL01.Width = 400

                theTemplateFieldGRL01.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "DescripcionLarga"
            '------------------------------------------------------------------------------------------------------
            If vIsLowerThan2005 Then
                fieldDefinition = String.Format("[{0}] text", fieldName)
            Else
                fieldDefinition = String.Format("[{0}] nvarchar(MAX)", fieldName)
            End If
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01
                theTemplateFieldGRL01.C_Dato = 0
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "Descripció Larga"
                theTemplateFieldGRL01.Documentacion = fieldDocumentation
                theTemplateFieldGRL01.Idx_Tab = 485
                theTemplateFieldGRL01.Llave = "No"
                theTemplateFieldGRL01.Nombre = fieldName
                theTemplateFieldGRL01.O_Dato = "0"
                theTemplateFieldGRL01.Oculto = "Si"
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.Tab_Bng = 0
                theTemplateFieldGRL01.Tipo_Sec = "D"
                ' Width 4000 is the largest used here, ten times the 400 of Descripcion.
                ' DescripcionLarga sets no Longitud.
                theTemplateFieldGRL01.Width = 4000
                theTemplateFieldGRL01.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "ObservacionesDET2"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] nvarchar(500)", fieldName)
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            ' ObservacionesDET2 through DET5 queue nvarchar(500) but set no Longitud on their
            ' metadata, while DET6 through DET10 and CuentaPredial set Longitud 500. All of them
            ' are hidden with width 112, narrower than ObservacionesDET's 400.
            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01
                theTemplateFieldGRL01.C_Dato = 0
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "Observaciones 2"
                theTemplateFieldGRL01.Documentacion = fieldDocumentation
                theTemplateFieldGRL01.Idx_Tab = 490
                theTemplateFieldGRL01.Llave = "No"
                theTemplateFieldGRL01.Nombre = fieldName
                theTemplateFieldGRL01.O_Dato = "0"
                theTemplateFieldGRL01.Oculto = "Si"
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.Tab_Bng = 0
                theTemplateFieldGRL01.Tipo_Sec = "D"
                theTemplateFieldGRL01.Width = 112
                theTemplateFieldGRL01.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "ObservacionesDET3"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] nvarchar(500)", fieldName)
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01
                theTemplateFieldGRL01.C_Dato = 0
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "Observaciones 3"
                theTemplateFieldGRL01.Documentacion = fieldDocumentation
                theTemplateFieldGRL01.Idx_Tab = 495
                theTemplateFieldGRL01.Llave = "No"
                theTemplateFieldGRL01.Nombre = fieldName
                theTemplateFieldGRL01.O_Dato = "0"
                theTemplateFieldGRL01.Oculto = "Si"
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.Tab_Bng = 0
                theTemplateFieldGRL01.Tipo_Sec = "D"
                theTemplateFieldGRL01.Width = 112
                theTemplateFieldGRL01.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "ObservacionesDET4"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] nvarchar(500)", fieldName)
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01
                theTemplateFieldGRL01.C_Dato = 0
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "Observaciones 4"
                theTemplateFieldGRL01.Documentacion = fieldDocumentation
                theTemplateFieldGRL01.Idx_Tab = 500
                theTemplateFieldGRL01.Llave = "No"
                theTemplateFieldGRL01.Nombre = fieldName
                theTemplateFieldGRL01.O_Dato = "0"
                theTemplateFieldGRL01.Oculto = "Si"
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.Tab_Bng = 0
                theTemplateFieldGRL01.Tipo_Sec = "D"
                theTemplateFieldGRL01.Width = 112
                theTemplateFieldGRL01.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "ObservacionesDET5"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] nvarchar(500)", fieldName)
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01
                theTemplateFieldGRL01.C_Dato = 0
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "Observaciones 5"
                theTemplateFieldGRL01.Documentacion = fieldDocumentation
                theTemplateFieldGRL01.Idx_Tab = 505
                theTemplateFieldGRL01.Llave = "No"
                theTemplateFieldGRL01.Nombre = fieldName
                theTemplateFieldGRL01.O_Dato = "0"
                theTemplateFieldGRL01.Oculto = "Si"
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.Tab_Bng = 0
                theTemplateFieldGRL01.Tipo_Sec = "D"
                theTemplateFieldGRL01.Width = 112
                theTemplateFieldGRL01.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "ExtraNumericoDET1"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = "Campo adicional para almacenar valores numéricos."

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                ' Dato_Num drops the "DET" of the field name ("ExtraNumerico1"). The probe and
                ' Nombre use the full name, so the display text plays no part in the existence
                ' check. The same pattern runs through DET10.
                theCanField.Dato_Num = "ExtraNumerico1"
                theCanField.DefValue = "0" 'Nunca se incluye por defecto.
                theCanField.Documentacion = fieldDocumentation
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 510
                ' ExtraNumericoDET1 to DET5 take letters AH to AL, and DET6 to DET10 take BN to
                ' BR. Every non-empty letter assigned in this method is distinct. A new numeric
                ' field therefore needs a letter not used here, above all not B, C, D, CM or CD,
                ' which formulas name.
                theCanField.Letra = "AH"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = False
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "ExtraNumericoDET2"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = "Campo adicional para almacenar valores numéricos."

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "ExtraNumerico2"
                theCanField.DefValue = "0" 'Nunca se incluye por defecto.
                theCanField.Documentacion = fieldDocumentation
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 515
                theCanField.Letra = "AI"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = False
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "ExtraNumericoDET3"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = "Campo adicional para almacenar valores numéricos."

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "ExtraNumerico3"
                theCanField.DefValue = "0" 'Nunca se incluye por defecto.
                theCanField.Documentacion = fieldDocumentation
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 520
                theCanField.Letra = "AJ"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = False
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "ExtraNumericoDET4"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = "Campo adicional para almacenar valores numéricos."

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "ExtraNumerico4"
                theCanField.DefValue = "0" 'Nunca se incluye por defecto.
                theCanField.Documentacion = fieldDocumentation
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 525
                theCanField.Letra = "AK"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = False
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "ExtraNumericoDET5"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = "Campo adicional para almacenar valores numéricos."

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "ExtraNumerico5"
                theCanField.DefValue = "0" 'Nunca se incluye por defecto.
                theCanField.Documentacion = fieldDocumentation
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 530
                theCanField.Letra = "AL"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = False
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "ObservacionesDET6"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] nvarchar(500)", fieldName)
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01
                theTemplateFieldGRL01.C_Dato = 0
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "Observaciones 6"
                theTemplateFieldGRL01.Documentacion = fieldDocumentation
                theTemplateFieldGRL01.Idx_Tab = 535
                ' From ObservacionesDET6 on, Longitud 500 is set to match the nvarchar(500)
                ' column, unlike DET2 to DET5.
                theTemplateFieldGRL01.Longitud = 500
                theTemplateFieldGRL01.Llave = "No"
                theTemplateFieldGRL01.Nombre = fieldName
                theTemplateFieldGRL01.O_Dato = "0"
                theTemplateFieldGRL01.Oculto = "Si"
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.Tab_Bng = 0
                theTemplateFieldGRL01.Tipo_Sec = "D"
                theTemplateFieldGRL01.Width = 112
                theTemplateFieldGRL01.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "ObservacionesDET7"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] nvarchar(500)", fieldName)
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01
                theTemplateFieldGRL01.C_Dato = 0
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "Observaciones 7"
                theTemplateFieldGRL01.Documentacion = fieldDocumentation
                theTemplateFieldGRL01.Idx_Tab = 540
                theTemplateFieldGRL01.Longitud = 500
                theTemplateFieldGRL01.Llave = "No"
                theTemplateFieldGRL01.Nombre = fieldName
                theTemplateFieldGRL01.O_Dato = "0"
                theTemplateFieldGRL01.Oculto = "Si"
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.Tab_Bng = 0
                theTemplateFieldGRL01.Tipo_Sec = "D"
                theTemplateFieldGRL01.Width = 112
                theTemplateFieldGRL01.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "ObservacionesDET8"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] nvarchar(500)", fieldName)
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01
                theTemplateFieldGRL01.C_Dato = 0
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "Observaciones 8"
                theTemplateFieldGRL01.Documentacion = fieldDocumentation
                theTemplateFieldGRL01.Idx_Tab = 545
                theTemplateFieldGRL01.Longitud = 500
                theTemplateFieldGRL01.Llave = "No"
                theTemplateFieldGRL01.Nombre = fieldName
                theTemplateFieldGRL01.O_Dato = "0"
                theTemplateFieldGRL01.Oculto = "Si"
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.Tab_Bng = 0
                theTemplateFieldGRL01.Tipo_Sec = "D"
                theTemplateFieldGRL01.Width = 112
                theTemplateFieldGRL01.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "ObservacionesDET9"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] nvarchar(500)", fieldName)
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01
                theTemplateFieldGRL01.C_Dato = 0
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "Observaciones 9"
                theTemplateFieldGRL01.Documentacion = fieldDocumentation
                theTemplateFieldGRL01.Idx_Tab = 550
                theTemplateFieldGRL01.Longitud = 500
                theTemplateFieldGRL01.Llave = "No"
                theTemplateFieldGRL01.Nombre = fieldName
                theTemplateFieldGRL01.O_Dato = "0"
                theTemplateFieldGRL01.Oculto = "Si"
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.Tab_Bng = 0
                theTemplateFieldGRL01.Tipo_Sec = "D"
                theTemplateFieldGRL01.Width = 112
                theTemplateFieldGRL01.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "ObservacionesDET10"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] nvarchar(500)", fieldName)
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01
                theTemplateFieldGRL01.C_Dato = 0
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "Observaciones 10"
                theTemplateFieldGRL01.Documentacion = fieldDocumentation
                theTemplateFieldGRL01.Idx_Tab = 555
                theTemplateFieldGRL01.Longitud = 500
                theTemplateFieldGRL01.Llave = "No"
                theTemplateFieldGRL01.Nombre = fieldName
                theTemplateFieldGRL01.O_Dato = "0"
                theTemplateFieldGRL01.Oculto = "Si"
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.Tab_Bng = 0
                theTemplateFieldGRL01.Tipo_Sec = "D"
                theTemplateFieldGRL01.Width = 112
                theTemplateFieldGRL01.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "ExtraNumericoDET6"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = "Campo adicional para almacenar valores numéricos."

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "ExtraNumerico6"
                theCanField.DefValue = "0" 'Nunca se incluye por defecto.
                theCanField.Documentacion = fieldDocumentation
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 560
                ' After the ObservacionesDET6 to DET10 group, the numeric series resumes at DET6
                ' with Idx_Tab 560 and letter BN.
                theCanField.Letra = "BN"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = False
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "ExtraNumericoDET7"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = "Campo adicional para almacenar valores numéricos."

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "ExtraNumerico7"
                theCanField.DefValue = "0" 'Nunca se incluye por defecto.
                theCanField.Documentacion = fieldDocumentation
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 565
                theCanField.Letra = "BO"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = False
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "ExtraNumericoDET8"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = "Campo adicional para almacenar valores numéricos."

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "ExtraNumerico8"
                theCanField.DefValue = "0" 'Nunca se incluye por defecto.
                theCanField.Documentacion = fieldDocumentation
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 570
                theCanField.Letra = "BP"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = False
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "ExtraNumericoDET9"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = "Campo adicional para almacenar valores numéricos."

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "ExtraNumerico9"
                theCanField.DefValue = "0" 'Nunca se incluye por defecto.
                theCanField.Documentacion = fieldDocumentation
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 575
                theCanField.Letra = "BQ"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = False
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "ExtraNumericoDET10"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = "Campo adicional para almacenar valores numéricos."

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "ExtraNumerico10"
                theCanField.DefValue = "0" 'Nunca se incluye por defecto.
                theCanField.Documentacion = fieldDocumentation
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 580
                theCanField.Letra = "BR"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = False
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "CuentaPredial"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] nvarchar(500)", fieldName)
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01
                theTemplateFieldGRL01.C_Dato = 0
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "Cuenta Predial"
                theTemplateFieldGRL01.Documentacion = fieldDocumentation
                ' CuentaPredial closes the run of late fields at Idx_Tab 585, with Longitud 500
                ' matching its nvarchar(500) column.
                theTemplateFieldGRL01.Idx_Tab = 585
                theTemplateFieldGRL01.Longitud = 500
                theTemplateFieldGRL01.Llave = "No"
                theTemplateFieldGRL01.Nombre = fieldName
                theTemplateFieldGRL01.O_Dato = "0"
                theTemplateFieldGRL01.Oculto = "Si"
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.Tab_Bng = 0
                theTemplateFieldGRL01.Tipo_Sec = "D"
                theTemplateFieldGRL01.Width = 112
                theTemplateFieldGRL01.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "ClaveProdServ"
            '------------------------------------------------------------------------------------------------------

            fieldDefinition = String.Format("[{0}] varchar(50)", fieldName)

            ' ClaveProdServ through IsrRetPorcentajeDET pass literal documentation and never
            ' assign fieldDocumentation, so it still holds CuentaPredial's empty value here. In
            ' these blocks only the definition string and the probe use the shared variables.
            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01

                theTemplateFieldGRL01.C_Dato = 0 'Consecutivo.
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "ClaveProdServ"
                theTemplateFieldGRL01.DefValue = ""
                theTemplateFieldGRL01.Documentacion = "Se almacena la clave de producto del catálogo del SAT."
                ' Idx_Tab 1 puts ClaveProdServ ahead of every other alphanumeric field set here.
                ' ClaveUnidad follows with 5.
                theTemplateFieldGRL01.Idx_Tab = 1
                theTemplateFieldGRL01.Llave = "No"
                theTemplateFieldGRL01.Longitud = 50
                theTemplateFieldGRL01.Nombre = fieldName
                ' gGeneralConfig is loaded from CLS_GeneralConfigBAL only while it is Nothing. The
                ' configuration is therefore read at most once while the shared value stays set,
                ' and a configuration loaded earlier by any caller is reused as it is.
                If gGeneralConfig Is Nothing Then gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                ' O_Dato is "1" when the configured CFD version is CFDI33 or CFDI40, and "0" for
                ' any other version. With a CFDI40 configuration, ClaveProdServ goes in with "1".
                ' The value is fixed at insert time, and this method never revisits an existing
                ' record after the version changes.
                theTemplateFieldGRL01.O_Dato = IIf(gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40, "1", "0")
                ' Visible only if ClaveProducto's record was inserted earlier in this same call;
                ' otherwise hidden.
                theTemplateFieldGRL01.Oculto = IIf(newFieldName, "No", "Si")
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.Tab_Bng = 0
                theTemplateFieldGRL01.Tipo_Sec = "D"
                theTemplateFieldGRL01.Width = 112
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.ActualizaChecka = "1"

                theTemplateFieldGRL01.Insert()

            End If

            fieldName = "ClaveUnidad"
            '------------------------------------------------------------------------------------------------------

            fieldDefinition = String.Format("[{0}] varchar(50)", fieldName)

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theAlfaNumericField = New CLS_DOC_GRL01
            theAlfaNumericField.Nombre = fieldName
            theAlfaNumericField.Cve_Doc = TemplateId
            theAlfaNumericField.Tipo_Sec = "D"

            vAlfaNumericFields = CLS_DOC_GRL01.SimpleHelp_FindBy(theAlfaNumericField)

            If vAlfaNumericFields Is Nothing OrElse vAlfaNumericFields.Length = 0 Then
                Dim theTemplateFieldGRL01 As New CLS_DOC_GRL01

                ' C_Dato and Longitud are not set for ClaveUnidad, so they keep whatever a new
                ' CLS_DOC_GRL01 starts with. ClaveProdServ, by contrast, sets C_Dato 0 and
                ' Longitud 50.
                theTemplateFieldGRL01.Cmp_Binding = ""
                theTemplateFieldGRL01.Coord_X = 0
                theTemplateFieldGRL01.Coord_Y = 0
                theTemplateFieldGRL01.Cve_Doc = TemplateId
                theTemplateFieldGRL01.Dato_Gen = "ClaveUnidad"
                theTemplateFieldGRL01.DefValue = ""
                theTemplateFieldGRL01.Documentacion = "Se almacena la clave de unidad del catálogo del SAT."
                theTemplateFieldGRL01.Idx_Tab = 5
                theTemplateFieldGRL01.Llave = "No"
                theTemplateFieldGRL01.Nombre = fieldName
                ' Checked again because ClaveProdServ loads the configuration only when it
                ' inserts. If ClaveProdServ already existed, gGeneralConfig can still be Nothing
                ' at this point.
                If gGeneralConfig Is Nothing Then gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                theTemplateFieldGRL01.O_Dato = IIf(gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40, "1", "0")
                theTemplateFieldGRL01.Oculto = IIf(newFieldName, "No", "Si")
                theTemplateFieldGRL01.Plantilla = TemplateId
                theTemplateFieldGRL01.SoloLectura = "No"
                theTemplateFieldGRL01.Tab_Bng = 0
                theTemplateFieldGRL01.Tipo_Sec = "D"
                theTemplateFieldGRL01.Width = 112
                theTemplateFieldGRL01.ActualizaChecka = "1"

                theTemplateFieldGRL01.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "DescuentoDET"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                ' DescuentoDET and the tax fields through IsrRetPorcentajeDET set no C_Num, unlike
                ' the numeric fields before them. C_Num therefore keeps whatever a new
                ' CLS_Doc_Num03 starts with.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "Descuento"
                ' DefValue is an empty string here, while IvaImporteDET and the IEPS and retention
                ' fields that follow use "0".
                theCanField.DefValue = ""
                theCanField.Documentacion = "Se almacena el descuento aplicable al concepto."
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 28
                ' Letra CM is the discount subtracted in IvaImporteDET's formula "(D-CM)*CD/100".
                theCanField.Letra = "CM"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = IIf(newFieldName, "No", "Si")
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Totalizable = True
                theCanField.ActualizaChecka = True
                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "IvaImporteDET"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "IvaImporte"
                theCanField.DefValue = "0"
                theCanField.Documentacion = "Se almacena el importe de impuesto IVA."
                ' The formula names Importe (D), DescuentoDET (CM) and IvaPorcientoDET (CD). Read
                ' as ordinary arithmetic, Importe 1000, Descuento 100 and a rate of 16 give (1000
                ' - 100) * 16 / 100 = 144. The division by 100 treats the stored rate as a
                ' percentage, not a fraction.
                theCanField.Formula = "(D-CM)*CD/100" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 36
                theCanField.Letra = "CE"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = IIf(newFieldName, "No", "Si")
                ' OrdenCalculo 2 is above Importe's 1, and Importe is the only formula field among
                ' its three inputs. DescuentoDET and IvaPorcientoDET use 0.
                theCanField.OrdenCalculo = 2
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Valida = ""
                theCanField.Width = 112
                theCanField.ActualizaChecka = True
                theCanField.Totalizable = True

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "IvaPorcientoDET"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "IvaPorciento"
                theCanField.Documentacion = "Se almacena el porcentaje de impuesto IVA."
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 32
                ' Letra CD is the rate in IvaImporteDET's formula. No DefValue is set here, unlike
                ' IvaImporteDET and the IEPS and retention fields, which use "0".
                theCanField.Letra = "CD"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = IIf(newFieldName, "No", "Si")
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Valida = ""
                theCanField.Width = 112
                theCanField.ActualizaChecka = True

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "IepsImporteDET"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "IEPSImporte"
                theCanField.DefValue = "0"
                theCanField.Documentacion = "En este campo se almacena el importe del impuesto IEPS."
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 41
                ' IepsImporteDET and IepsPorcentajeDET take letters AG and AF. Like all the
                ' retention fields after them, they are inserted with Oculto "Si" regardless of
                ' newFieldName, with no formula and OrdenCalculo 0.
                theCanField.Letra = "AG"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Valida = ""
                theCanField.Width = 112
                theCanField.ActualizaChecka = True

                theCanField.Insert()
            End If

            ' Percentage and amount fields for IEPS and the retentions interleave in Idx_Tab: 37
            ' and 41, 45 and 49, 53 and 57, 61 and 65. Each percentage comes four before its
            ' amount.
            fieldName = "IepsPorcentajeDET"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "IEPSPorcentaje"
                theCanField.DefValue = "0"
                theCanField.Documentacion = "Se almacena el porcentaje de impuesto IEPS."
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 37
                theCanField.Letra = "AF"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Valida = ""
                theCanField.Width = 112
                theCanField.ActualizaChecka = True

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "IVARetImporteDET"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "IVARetImporte"
                theCanField.DefValue = "0"
                theCanField.Documentacion = "Se almacena el importe retenido de impuesto IVA."
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                ' The retention amounts take letters CJ, CF and CI, and their percentages take CK,
                ' CG and CH. None of these letters appears in any formula set in this method.
                theCanField.Idx_Tab = 49
                theCanField.Letra = "CJ"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Valida = ""
                theCanField.Width = 112
                theCanField.ActualizaChecka = True

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "IVARetPorcentajeDET"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "IVARetIPorcentaje"
                theCanField.DefValue = "0"
                theCanField.Documentacion = "Se almacena el porcentaje retenido de impuesto IVA."
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 45
                theCanField.Letra = "CK"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Valida = ""
                theCanField.Width = 112
                theCanField.ActualizaChecka = True

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "IepsRetImporteDET"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "IEPSRetImporte"
                theCanField.DefValue = "0"
                theCanField.Documentacion = "Se almacena el importe retenido de impuesto IEPS."
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 57
                theCanField.Letra = "CF"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Valida = ""
                theCanField.Width = 112
                theCanField.ActualizaChecka = True

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "IepsRetPorcentajeDET"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "IEPSRetPorcentaje"
                theCanField.DefValue = "0"
                theCanField.Documentacion = "Se almacena el porcentaje retenido de impuesto IEPS."
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 53
                theCanField.Letra = "CG"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Valida = ""
                theCanField.Width = 112
                theCanField.ActualizaChecka = True

                theCanField.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "IsrRetImporteDET"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "ISRRetImporte"
                theCanField.DefValue = "0"
                theCanField.Documentacion = "Se almacena el importe retenido de impuesto ISR."
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                ' IsrRetImporteDET closes the tax group at Idx_Tab 65; BaseGravada, next, returns
                ' to Importe's 68.
                theCanField.Idx_Tab = 65
                theCanField.Letra = "CI"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Valida = ""
                theCanField.Width = 112
                theCanField.ActualizaChecka = True

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "IsrRetPorcentajeDET"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = "ISRRetPorcentaje"
                theCanField.DefValue = "0"
                theCanField.Documentacion = "Se almacena el porcentaje retenido de impuesto ISR."
                theCanField.Formula = "" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 61
                theCanField.Letra = "CH"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 0
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Valida = ""
                theCanField.Width = 112
                theCanField.ActualizaChecka = True

                theCanField.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "BaseGravada"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = ""

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = fieldName
                theCanField.Documentacion = fieldDocumentation
                ' Formula "D" copies Importe, so with Importe 37.5, BaseGravada is 37.5.
                ' OrdenCalculo 2 places it after Importe's 1. It is totalizable, unlike GeneraISH,
                ' which has the same formula.
                theCanField.Formula = "D" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 68
                theCanField.Letra = "CL"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 2
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = True
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Insert()
            End If
            '------------------------------------------------------------------------------------------------------
            fieldName = "TipoIVATrasladado"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] varchar(50)", fieldName)
            fieldDocumentation = "Indica el tipo factor del impuesto del IVA"

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            ' The tax-factor fields go back to the template-field store through the CLS_DOC_CVE02
            ' instance created for ClaveProducto, and are probed on the same three keys.
            theTemplateField = New CLS_TemplateFieldInfo
            theTemplateField.FieldName = fieldName
            theTemplateField.TemplateId = TemplateId
            theTemplateField.SectionType = "D"

            theTemplateFields = theTemplateFieldDAO.SimpleHelp_FindBy(theTemplateField)

            If theTemplateFields Is Nothing OrElse theTemplateFields.Count = 0 Then
                theTemplateField = New CLS_TemplateFieldInfo
                theTemplateField.Coord_X = 0
                theTemplateField.Coord_Y = 0
                theTemplateField.TemplateId = TemplateId
                theTemplateField.Description = "Tipo Factor de IVA"
                theTemplateField.Documentation = fieldDocumentation
                theTemplateField.TabIndex = 0
                theTemplateField.FieldName = fieldName
                theTemplateField.IsMandatory = False
                ' Both tax-factor fields are inserted hidden and as key fields, not mandatory,
                ' with no help id and no binding, and with ActualizaChecka False.
                theTemplateField.Hide = True
                theTemplateField.Definitive = True
                theTemplateField.IsKeyField = True
                theTemplateField.SectionType = "D"
                theTemplateField.Width = 112
                theTemplateField.ActualizaChecka = False

                theTemplateFieldDAO.Insert(theTemplateField)
                newFieldName = True
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "TipoIEPSTrasladado"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] varchar(50)", fieldName)
            fieldDocumentation = "Indica el tipo factor del impuesto del IEPS"

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theTemplateField = New CLS_TemplateFieldInfo
            theTemplateField.FieldName = fieldName
            theTemplateField.TemplateId = TemplateId
            theTemplateField.SectionType = "D"

            theTemplateFields = theTemplateFieldDAO.SimpleHelp_FindBy(theTemplateField)

            If theTemplateFields Is Nothing OrElse theTemplateFields.Count = 0 Then
                theTemplateField = New CLS_TemplateFieldInfo
                theTemplateField.Coord_X = 0
                theTemplateField.Coord_Y = 0
                theTemplateField.TemplateId = TemplateId
                theTemplateField.Description = "Tipo Factor de IEPS"
                theTemplateField.Documentation = fieldDocumentation
                theTemplateField.TabIndex = 0
                theTemplateField.FieldName = fieldName
                theTemplateField.IsMandatory = False
                theTemplateField.Hide = True
                theTemplateField.Definitive = True
                theTemplateField.IsKeyField = True
                theTemplateField.SectionType = "D"
                theTemplateField.Width = 112
                theTemplateField.ActualizaChecka = False

                theTemplateFieldDAO.Insert(theTemplateField)
                newFieldName = True
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "GeneraISH"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] float", fieldName)
            fieldDocumentation = "Indica si el concepto genera ISH"

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theNumericField = New CLS_Doc_Num03
            theNumericField.Nombre = fieldName
            theNumericField.Cve_Doc = TemplateId
            theNumericField.Tipo_Sec = "D"

            vNumericFields = CLS_Doc_Num03.SimpleHelp_FindBy(theNumericField)

            If vNumericFields Is Nothing OrElse vNumericFields.Length = 0 Then
                Dim theCanField As New CLS_Doc_Num03

                theCanField.C_Num = 0 'Consecutivo.
                theCanField.Cmp_Binding = ""
                theCanField.Coord_X = 0
                theCanField.Coord_Y = 0
                theCanField.Cve_Doc = TemplateId
                theCanField.Dato_Num = fieldName
                theCanField.Documentacion = fieldDocumentation
                ' Same formula "D" and OrdenCalculo 2 as BaseGravada, but not totalizable. Idx_Tab
                ' 68 is shared with Importe and BaseGravada, and its letter GI is not named in any
                ' formula here.
                theCanField.Formula = "D" 'Se asigna una formula dinámica.
                theCanField.Idx_Tab = 68
                theCanField.Letra = "GI"
                theCanField.Llave = "No"
                theCanField.Nombre = fieldName
                theCanField.O_Num = "0"
                theCanField.Oculto = "Si"
                theCanField.OrdenCalculo = 2
                theCanField.Plantilla = TemplateId
                theCanField.SoloLectura = "No"
                theCanField.Tab_Bng = 0
                theCanField.Tipo_Sec = "D"
                theCanField.Totalizable = False
                theCanField.Valida = ""
                theCanField.Width = 112

                theCanField.Insert()
            End If

            '------------------------------------------------------------------------------------------------------
            fieldName = "ObjetoImpuesto"
            '------------------------------------------------------------------------------------------------------
            fieldDefinition = String.Format("[{0}] varchar(50)", fieldName)
            fieldDocumentation = "Atributo requerido para expresar si la operación comercial es objeto o no de impuesto."

            If Not theTable.Columns.Contains(fieldName) Then
                vTxtErrors &= IIf(vTxtErrors.Trim = "", fieldDefinition, ", " & fieldDefinition)
            End If

            theTemplateField = New CLS_TemplateFieldInfo
            theTemplateField.FieldName = fieldName
            theTemplateField.TemplateId = TemplateId
            theTemplateField.SectionType = "D"

            theTemplateFields = theTemplateFieldDAO.SimpleHelp_FindBy(theTemplateField)

            If theTemplateFields Is Nothing OrElse theTemplateFields.Count = 0 Then
                theTemplateField = New CLS_TemplateFieldInfo
                theTemplateField.Coord_X = 0
                theTemplateField.Coord_Y = 0
                theTemplateField.TemplateId = TemplateId
                theTemplateField.Description = "ObjetoImpuesto" 'Este Campo está en la tabla del producto
                theTemplateField.Documentation = fieldDocumentation
                theTemplateField.BindingField = "ObjetoImp"
                ' ObjetoImpuesto binds to the product column "ObjetoImp", shown as "Objeto de
                ' Impuesto" in the binding. It is visible and not a key field, and unlike the
                ' other template fields it leaves Definitive unset.
                theTemplateField.BindingTable = CLS_ProductoDAO.GetBindingProductos("ObjetoImp", "Objeto de Impuesto")
                theTemplateField.TabIndex = 48
                theTemplateField.FieldName = fieldName
                theTemplateField.IsMandatory = False
                theTemplateField.Hide = False
                theTemplateField.SectionType = "D"
                theTemplateField.Width = 112
                theTemplateField.ActualizaChecka = False

                theTemplateFieldDAO.Insert(theTemplateField)
                newFieldName = True
            End If

            ' Reached after every block has run, so all queued definitions go out together. When
            ' nothing was missing, the string stays blank and no DDL is issued.
            If vTxtErrors.Trim <> "" Then

                ' The table name is resolved through CLS_MAESTRA using this object's
                ' ConnectionString, not the system connection used for the version probe.
                Dim theTableFoSQLScript As New CLS_MAESTRA
                With theTableFoSQLScript
                    .ConnectionString = Me.ConnectionString()
                End With
                ' Builds one statement from the accumulated list. If GetDetailTableName returned T
                ' and only Medida and Cantidad were absent, the script reads "alter table T add
                ' [Medida] varchar(100), [Cantidad] float". As a single statement, it succeeds or
                ' fails as a whole.
                script = "alter table " & theTableFoSQLScript.GetDetailTableName(BookName) & " add " & vTxtErrors

                Try
                    ExecuteNonQuery(script, Nothing, Nothing)

                Catch ex As Exception

                    ' The message joins the full script and the original message with a newline;
                    ' the original exception is not attached as InnerException. Nothing here
                    ' undoes the metadata records inserted earlier in the call. A later call finds
                    ' those records and queues only the columns still absent.
                    Throw New Exception(String.Format("Error: Al intentar ejecutar el siguiente script: {0}{1}{2}", script.ToString(), vbNewLine, ex.Message))
                End Try
            End If

        End If

    End Function

#End Region
#End Region

#Region "Funciones públicas"

#End Region

#Region "Ejecución de SQL's"

#Region "Acceso a datos"

#End Region

#Region "Manipulación de datos"


#End Region

#End Region

End Class
