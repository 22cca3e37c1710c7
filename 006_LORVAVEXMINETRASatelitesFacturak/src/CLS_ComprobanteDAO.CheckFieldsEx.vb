' Makes sure a book's detail table and a template's detail-section field metadata both hold a
' fixed set of invoice line fields: product key, measure, code, description, quantities, prices,
' discount, taxes, remarks, customs data, extra numeric slots and property account. The detail
' table schema is read once and the server version once; the version decides whether long text
' columns use text or nvarchar(MAX). Each field block then does two separate things. If the column
' is missing from the schema it appends a column clause to one shared string. If a lookup by name,
' template and section "D" finds no metadata record, it inserts one of three record kinds. All
' collected clauses are applied together in a single ALTER TABLE at the end, so a repeated call
' only fills the gaps it finds.
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Data
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject
#Region "CheckFields"
    ''' <summary>
    ''' Brings the detail table of BookName and the detail-section metadata of TemplateId up to the
    ''' expected field set. Blocks run in a fixed order, and the order matters for the
    ''' ExtraNumericoDET6..10 letters, which are handed out one after another as those records are
    ''' inserted. Nothing happens unless the schema comes back with columns and TemplateId is
    ''' positive.
    ''' </summary>
    Public Function CheckFieldsEx(ByVal BookName As String, ByVal TemplateId As Integer) As Integer
        ' Never assigned below, so the function returns the Integer default of 0 whether it added
        ' columns, inserted metadata or did nothing.
        Dim iResult As Integer
        ' The letter after the template's last used letter is worked out once, before any insert
        ' in this call. The fixed letters assigned below (B, C, D, P, Q, R, S, AA, AB, AH to AN)
        ' do not move it. Only the ExtraNumericoDET6..10 inserts advance it.
        Dim oLastLetter As String = LORVAVEX.PROCNASA.BusinessLayer.CLS_AlphaNumericCodes.GetNextLetter(New CLS_Template().GetLastLetter(TemplateId))

        ' Reused for two scripts: first the server version query, later the ALTER TABLE statement
        ' built from sResultado.
        Dim sScript As String
        Dim oDT As DataTable
        ' sFieldName, sFieldAlterClause and sDefaultValue are overwritten at the start of every
        ' field block. A new block must set all three before its column check and lookup, or it
        ' will silently reuse the previous field's values.
        Dim sFieldName As String
        Dim sFieldAlterClause As String
        Dim sDefaultValue As String
        ' Starts as an empty string, not Nothing, so the Trim calls in the append steps and the
        ' final emptiness test never meet a null reference. It collects comma-separated column
        ' definitions such as "[Medida] varchar(50), [Codigo] nvarchar(MAX)".
        Dim sResultado As String = ""
        ' The schema is taken once. Every later Columns.Contains check compares against this
        ' snapshot, so a column added by another process during the call is not seen until the
        ' next call.
        oDT = GetDetailsTableSchema(BookName)
        ' Default used when the version query below throws. The value then goes to
        ' SQLIsLowerThan2005 unchanged.
        Dim SQLVersion As String = "9.0"
        ' SERVERPROPERTY('productversion') returns the SQL Server build string. The CAST makes it
        ' a plain varchar so ExecuteScalar's result can be assigned to a String.
        sScript = "select CAST(SERVERPROPERTY('productversion') AS VARCHAR)"
        ' The query runs on the global system connection string, not on this object's
        ' ConnectionString, which the final ALTER uses. Any exception is swallowed and SQLVersion
        ' keeps its default.
        Try
            SQLVersion = SqlHelper.ExecuteScalar(sScript, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
        End Try
        ' Read only by the Codigo, Pedimento, FhaPedimento and Aduana blocks. Each of them picks a
        ' text column when this is True and nvarchar(MAX) otherwise.
        Dim esMenorA2005 As Boolean = SQLIsLowerThan2005(SQLVersion)
        ' Guard for everything that follows. A null schema, a schema with no columns, or a
        ' TemplateId of zero or less skips every column check, every metadata insert and the
        ' ALTER, and the function returns at once.
        If Not oDT Is Nothing AndAlso oDT.Columns.Count > 0 AndAlso TemplateId > 0 Then
            ' ClaveProducto and Medida are the two fields described through CLS_DOC_CVE02 with
            ' CLS_TemplateFieldInfo. The rest of the file uses CLS_DOC_GRL01 for text fields and
            ' CLS_Doc_Num03 for numeric ones.
            sFieldName = "ClaveProducto"
            sFieldAlterClause = ("[" & sFieldName & "] varchar(50)")
            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                ' IIf adds a leading comma only when something is already collected. For example,
                ' if ClaveProducto is missing, sResultado becomes "[ClaveProducto] varchar(50)".
                ' If Medida is then missing too, it becomes "[ClaveProducto] varchar(50), [Medida]
                ' varchar(50)", which is the list syntax ALTER TABLE ... ADD expects.
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If

            ' A single CLS_DOC_CVE02 instance serves both the lookup and the insert for
            ' ClaveProducto and again for Medida. Its SimpleHelp_FindBy is an instance call,
            ' unlike the static FindBy of the other two record kinds.
            Dim oOCVE02 As New CLS_DOC_CVE02
            ' The filter sets only FieldName, TemplateId and SectionType. The lookup therefore
            ' matches on those three, and a record for the same name in another template or
            ' section does not count as existing.
            Dim oTFFilter = New CLS_TemplateFieldInfo()
            oTFFilter.FieldName = sFieldName
            oTFFilter.TemplateId = TemplateId
            oTFFilter.SectionType = "D"
            Dim oeTFList = oOCVE02.SimpleHelp_FindBy(oTFFilter)
            ' The lookup result may come back as Nothing or as an empty list. Both are treated as
            ' "not yet defined" and lead to an insert. A non-empty result is never changed, so
            ' later edits to the settings below do not reach templates that already have the
            ' field.
            If oeTFList Is Nothing OrElse oeTFList.Count = 0 Then
                ' A fresh object is built for the insert instead of filling in the filter. Only
                ' the properties set below are stored, and the filter's values do not leak in.
                oTFFilter = New CLS_TemplateFieldInfo()
                ' The product help returned by CLS_ProductoDAO.GetProductosHelp is attached to
                ' this field, and its Clave binding field ties the entry to the product's key.
                ' Medida uses HelpId 0 instead.
                oTFFilter.HelpId = CLS_ProductoDAO.GetProductosHelp()
                oTFFilter.BindingField = "Clave"
                oTFFilter.Coord_X = 0
                oTFFilter.Coord_Y = 0
                oTFFilter.TemplateId = TemplateId
                oTFFilter.Description = "Clave de Producto"
                oTFFilter.Documentation = sDefaultValue
                oTFFilter.TabIndex = 0
                oTFFilter.FieldName = sFieldName
                oTFFilter.IsMandatory = False
                oTFFilter.Hide = False
                oTFFilter.TemplateId = TemplateId
                oTFFilter.Definitive = True
                ' GetBindingProductos is called here with ("Clave", "Clave"). Descripcion,
                ' ValorUnitario and Medida use the same call with their own name pair, so the
                ' product lookup can fill those fields too.
                oTFFilter.BindingTable = CLS_ProductoDAO.GetBindingProductos("Clave", "Clave")
                ' ClaveProducto is the only field in this method inserted as a key field. Every
                ' other record is created with IsKeyField False or Llave "No".
                oTFFilter.IsKeyField = True
                oTFFilter.SectionType = "D"
                oTFFilter.Width = 112
                oOCVE02.Insert(oTFFilter)
            End If

            '************************************************************
            '************************************************************
            sFieldName = "Medida"
            sFieldAlterClause = ("[" & sFieldName & "] varchar(50)")
            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            ' The filter is rebuilt rather than edited, so the FieldName, TemplateId and
            ' SectionType used for the Medida lookup cannot carry over anything set on the
            ' ClaveProducto insert object.
            oTFFilter = New CLS_TemplateFieldInfo()
            oTFFilter.FieldName = sFieldName
            oTFFilter.TemplateId = TemplateId
            oTFFilter.SectionType = "D"
            oeTFList = oOCVE02.SimpleHelp_FindBy(oTFFilter)
            If oeTFList Is Nothing OrElse oeTFList.Count = 0 Then
                oTFFilter = New CLS_TemplateFieldInfo()
                oTFFilter.HelpId = 0
                oTFFilter.BindingField = "Medida"
                oTFFilter.Coord_X = 0
                oTFFilter.Coord_Y = 0
                oTFFilter.TemplateId = TemplateId
                oTFFilter.Description = sFieldName
                oTFFilter.Documentation = sDefaultValue
                oTFFilter.TabIndex = 8
                oTFFilter.IsKeyField = False
                oTFFilter.FieldName = sFieldName
                ' Medida is created as mandatory while ClaveProducto is not, even though
                ' ClaveProducto is the key field.
                oTFFilter.IsMandatory = True
                oTFFilter.Hide = False
                oTFFilter.TemplateId = TemplateId
                oTFFilter.Definitive = True
                oTFFilter.BindingTable = CLS_ProductoDAO.GetBindingProductos("Medida", "Medida")
                oTFFilter.SectionType = "D"
                oTFFilter.Width = 112
                oOCVE02.Insert(oTFFilter)
            End If

            ' Campos extendidos para precios

            sFieldName = "Codigo"
            ' Codigo is the first of four text fields whose column type depends on the server
            ' check. With esMenorA2005 True the clause reads "[Codigo] text", otherwise "[Codigo]
            ' nvarchar(MAX)".
            If esMenorA2005 Then
                sFieldAlterClause = String.Format("[{0}] text", sFieldName)
            Else
                sFieldAlterClause = String.Format("[{0}] nvarchar(MAX)", sFieldName)
            End If

            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            ' Lookups for CLS_DOC_GRL01 use Nombre, Cve_Doc and Tipo_Sec as the filter. The insert
            ' sets both Cve_Doc and Plantilla to TemplateId.
            Dim oDOC_GRL01 As New CLS_DOC_GRL01
            oDOC_GRL01.Nombre = sFieldName
            oDOC_GRL01.Cve_Doc = TemplateId
            oDOC_GRL01.Tipo_Sec = "D"
            ' Called on the type, and it returns an array. Emptiness is tested with Length here,
            ' while the CLS_DOC_CVE02 lookup above is tested with Count.
            Dim oDOC_GRLlist() As CLS_DOC_GRL01 = CLS_DOC_GRL01.SimpleHelp_FindBy(oDOC_GRL01)
            If oDOC_GRLlist Is Nothing OrElse oDOC_GRLlist.Length = 0 Then
                oDOC_GRL01 = New CLS_DOC_GRL01
                oDOC_GRL01.C_Dato = 0
                oDOC_GRL01.Cmp_Binding = ""
                oDOC_GRL01.Coord_X = 0
                oDOC_GRL01.Coord_Y = 0
                oDOC_GRL01.Cve_Doc = TemplateId
                oDOC_GRL01.Dato_Gen = "Codigo"
                oDOC_GRL01.Documentacion = sDefaultValue
                oDOC_GRL01.Idx_Tab = 10
                oDOC_GRL01.Llave = "No"
                oDOC_GRL01.Nombre = sFieldName
                oDOC_GRL01.O_Dato = "0"
                ' Codigo is created hidden (Oculto "Si", O_Dato "0") with no binding. Descripcion,
                ' created next, is visible and bound to the product description.
                oDOC_GRL01.Oculto = "Si"
                oDOC_GRL01.Plantilla = TemplateId
                oDOC_GRL01.Rel_Def = "1"
                oDOC_GRL01.Tab_Bng = 0
                oDOC_GRL01.Tipo_Sec = "D"
                oDOC_GRL01.Width = 112
                oDOC_GRL01.Insert()
            End If

            '*********************************
            sFieldName = "Descripcion"
            ' The column is varchar(1000), but the metadata record below gets Longitud 500. The
            ' two limits are kept separately and are not derived from each other.
            sFieldAlterClause = ("[" & sFieldName & "] varchar(1000)")
            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_GRL01 = New CLS_DOC_GRL01
            oDOC_GRL01.Nombre = sFieldName
            oDOC_GRL01.Cve_Doc = TemplateId
            oDOC_GRL01.Tipo_Sec = "D"
            oDOC_GRLlist = CLS_DOC_GRL01.SimpleHelp_FindBy(oDOC_GRL01)
            If oDOC_GRLlist Is Nothing OrElse oDOC_GRLlist.Length = 0 Then
                oDOC_GRL01 = New CLS_DOC_GRL01
                oDOC_GRL01.C_Dato = 0
                oDOC_GRL01.Cmp_Binding = "Descripcion"
                oDOC_GRL01.Coord_X = 0
                oDOC_GRL01.Coord_Y = 0
                oDOC_GRL01.Cve_Doc = TemplateId
                oDOC_GRL01.Dato_Gen = "Descripción"
                oDOC_GRL01.Documentacion = sDefaultValue
                oDOC_GRL01.Idx_Tab = 12
                oDOC_GRL01.Llave = "No"
                oDOC_GRL01.Longitud = 500
                oDOC_GRL01.Nombre = sFieldName
                oDOC_GRL01.O_Dato = "1"
                oDOC_GRL01.Oculto = "No"
                oDOC_GRL01.Plantilla = TemplateId
                oDOC_GRL01.Rel_Def = "1"
                ' Tab_Bng here is the result of GetBindingProductos for the product description.
                ' The fields with Tab_Bng 0 have no product binding.
                oDOC_GRL01.Tab_Bng = CLS_ProductoDAO.GetBindingProductos("Descripcion", "Descripcion")
                oDOC_GRL01.Tipo_Sec = "D"
                ' Width 400 is used for Descripcion and for the Observaciones, Pedimento,
                ' FhaPedimento, Aduana and DescripcionLarga records. Most other records use 112.
                oDOC_GRL01.Width = 400
                oDOC_GRL01.Insert()

            End If

            '***************************

            sFieldName = "Cantidad"
            ' Every numeric field in this method is stored as a float column. That includes the
            ' two Excluir flags, which hold 0 by default.
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            ' CLS_Doc_Num03 records carry a Letra. The Formula strings further down refer to other
            ' fields by these letters, so a letter must not be changed without updating every
            ' formula that uses it.
            Dim oDOC_Num As New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            Dim oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = sFieldName
                oDOC_Num.Documentacion = sDefaultValue
                oDOC_Num.Idx_Tab = 4
                ' Cantidad is letter B. It is an operand of the CantDstoDet, CantIVADet and
                ' Importe formulas below.
                oDOC_Num.Letra = "B"
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "1"
                oDOC_Num.Oculto = "No"
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                ' This validation string is set only on Cantidad. Every other numeric record gets
                ' an empty Valida.
                oDOC_Num.Valida = ">0^"
                oDOC_Num.Width = 112
                oDOC_Num.Insert()
            End If

            ' Campos extendidos para descuento

            '***************************
            sFieldName = "ValorUnitario"
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = "ValorUnitario"
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = "Valor Unitario"
                oDOC_Num.Documentacion = sDefaultValue
                oDOC_Num.Idx_Tab = 16
                ' ValorUnitario is letter C, the second factor in the B*C products of the formulas
                ' below. It is bound to the product's ValorUnitario through Tab_Bng.
                oDOC_Num.Letra = "C"
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "1"
                oDOC_Num.Oculto = "No"
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.Rel_Def = "1"
                oDOC_Num.Tab_Bng = CLS_ProductoDAO.GetBindingProductos("ValorUnitario", "ValorUnitario")
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()
            End If

            '***************************
            sFieldName = "PorcDstoDet"
            sFieldAlterClause = ("[" & sFieldName & "] float")
            ' From here on sDefaultValue holds descriptive text, not a value. It is written to
            ' Documentacion only, and no column default is taken from it.
            sDefaultValue = "Porcentaje de descuento a aplicar en el detalle."
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = "Porc. Desto"
                oDOC_Num.DefValue = 0
                oDOC_Num.Documentacion = sDefaultValue
                oDOC_Num.Formula = ""
                oDOC_Num.Idx_Tab = 56
                ' PorcDstoDet is letter Q. It has no formula and OrdenCalculo 0, and it is the
                ' input percentage for CantDstoDet.
                oDOC_Num.Letra = "Q"
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "0"
                oDOC_Num.Oculto = "Si"
                oDOC_Num.OrdenCalculo = 0
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "Si"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = False
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()
            End If

            '***************************
            sFieldName = "CantDstoDet"
            ' CantDstoDet, CantIVADet and Importe form a chain of computed fields. Each is
            ' read-only (SoloLectura "Si") and totalizable, and each refers to earlier letters.
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = "Cantidad calculada de descuento."
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = "Cant. Desto."
                oDOC_Num.DefValue = 0
                oDOC_Num.Documentacion = sDefaultValue
                ' Letter R computed as B*C*Q/100. Example: Cantidad 2, ValorUnitario 50 and
                ' PorcDstoDet 10 give 2*50*10/100 = 10.
                oDOC_Num.Formula = "B*C*Q/100"
                oDOC_Num.Idx_Tab = 60
                oDOC_Num.Letra = "R"
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "0"
                oDOC_Num.Oculto = "Si"
                ' OrdenCalculo rises along the dependency chain. R (1) uses Q, S (2) uses R, and D
                ' (3) uses R and S. Inputs with no formula sit at 0.
                oDOC_Num.OrdenCalculo = 1
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "Si"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = True
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()
            End If

            ' Campos extendidos para impuestos
            '***************************
            sFieldName = "IVA"
            ' IVA is the tax rate field, letter P, referred to by CantIVADet. Its Idx_Tab of 60 is
            ' the same value given to CantDstoDet.
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = sFieldName
                oDOC_Num.DefValue = 0
                oDOC_Num.Documentacion = sDefaultValue
                oDOC_Num.Formula = ""
                oDOC_Num.Idx_Tab = 60
                oDOC_Num.Letra = "P"
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "0"
                oDOC_Num.Oculto = "Si"
                oDOC_Num.OrdenCalculo = 0
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "Si"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = False
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()
            End If

            '***************************
            sFieldName = "CantIVADet"
            sFieldAlterClause = ("[" & sFieldName & "] float")
            ' CantIVADet is letter S, the tax on the amount left after the discount.
            sDefaultValue = "Cantidad calculada de IVA en detalle."
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = "Cant. IVA."
                oDOC_Num.DefValue = 0
                oDOC_Num.Documentacion = sDefaultValue
                ' ((B*C)-(R))*P/100 with the numbers above (B 2, C 50, R 10) and P 16 gives
                ' (100-10)*16/100 = 14.4.
                oDOC_Num.Formula = "((B*C)-(R))*P/100"
                oDOC_Num.Idx_Tab = 64
                oDOC_Num.Letra = "S"
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "0"
                oDOC_Num.Oculto = "Si"
                ' Set to 2 so S comes after R (1), whose value it reads, and before Importe (3),
                ' which reads S.
                oDOC_Num.OrdenCalculo = 2
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "Si"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = True
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()
            End If

            '***************************
            sFieldName = "IepsPorcentajeDET"
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = "Campo para almacenar el porcentaje de impuesto IEPS."
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = "Ieps Porcentaje"
                oDOC_Num.DefValue = "0"
                oDOC_Num.Documentacion = sDefaultValue
                oDOC_Num.Formula = ""
                oDOC_Num.Idx_Tab = 535
                ' The IEPS fields take the fixed letters AM and AN. They are editable (SoloLectura
                ' "No") and have no formula, so nothing in this method computes them.
                oDOC_Num.Letra = "AM"
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "0"
                oDOC_Num.Oculto = "Si"
                oDOC_Num.OrdenCalculo = 0
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "No"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = False
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()
            End If

            '***************************
            sFieldName = "IepsImporteDET"
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = "Campo para almacenar el importe de impuesto IEPS."
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = "Ieps Importe"
                oDOC_Num.DefValue = "0"
                oDOC_Num.Documentacion = sDefaultValue
                oDOC_Num.Formula = ""
                oDOC_Num.Idx_Tab = 540
                oDOC_Num.Letra = "AN"
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "0"
                oDOC_Num.Oculto = "Si"
                oDOC_Num.OrdenCalculo = 0
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "No"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = False
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()
            End If

            '***************************
            sFieldName = "Importe"
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = sFieldName
                oDOC_Num.Documentacion = sDefaultValue
                ' (B*C)-R+S with the example values gives (2*50) - 10 + 14.4 = 104.4. The line
                ' total is the gross amount, minus the discount, plus the tax.
                oDOC_Num.Formula = "(B*C)-R+S"
                oDOC_Num.Idx_Tab = 68
                oDOC_Num.Letra = "D"
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "1"
                oDOC_Num.Oculto = "No"
                oDOC_Num.OrdenCalculo = 3
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "Si"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = True
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()
            End If

            ' Campos extendidos para observaciones
            '***************************
            sFieldName = "ObservacionesDET"
            ' ObservacionesDET is the first hidden text field placed at the high Idx_Tab values.
            ' From 450 on these values rise in steps of five from block to block.
            sFieldAlterClause = ("[" & sFieldName & "] varchar(1000)")
            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_GRL01 = New CLS_DOC_GRL01
            oDOC_GRL01.Nombre = sFieldName
            oDOC_GRL01.Cve_Doc = TemplateId
            oDOC_GRL01.Tipo_Sec = "D"
            oDOC_GRLlist = CLS_DOC_GRL01.SimpleHelp_FindBy(oDOC_GRL01)
            If oDOC_GRLlist Is Nothing OrElse oDOC_GRLlist.Length = 0 Then
                oDOC_GRL01 = New CLS_DOC_GRL01
                oDOC_GRL01.C_Dato = 0
                oDOC_GRL01.Cmp_Binding = ""
                oDOC_GRL01.Coord_X = 0
                oDOC_GRL01.Coord_Y = 0
                oDOC_GRL01.Cve_Doc = TemplateId
                oDOC_GRL01.Dato_Gen = "Observaciones"
                oDOC_GRL01.Documentacion = sDefaultValue
                oDOC_GRL01.Idx_Tab = 450
                oDOC_GRL01.Llave = "No"
                oDOC_GRL01.Nombre = sFieldName
                oDOC_GRL01.O_Dato = "0"
                oDOC_GRL01.Oculto = "Si"
                oDOC_GRL01.Plantilla = TemplateId
                oDOC_GRL01.Tab_Bng = 0
                oDOC_GRL01.Tipo_Sec = "D"
                oDOC_GRL01.Width = 400
                oDOC_GRL01.Insert()
            End If

            ' Campos extendidos para atributos SAT
            '***************************
            sFieldName = "ExcluirDelCFD"
            ' Stored as a float with default "0" in the metadata record, so the column holds a
            ' numeric flag rather than text.
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = "Indica si el concepto debe incluirse en la generación del CFD."
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = sFieldName
                ' DefValue is given as the string "0" here, while PorcDstoDet and the tax fields
                ' above assign the number 0. Both forms are accepted by the property.
                oDOC_Num.DefValue = "0"
                oDOC_Num.Documentacion = sDefaultValue
                oDOC_Num.Formula = ""
                oDOC_Num.Idx_Tab = 460
                oDOC_Num.Letra = "AA"
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "0"
                oDOC_Num.Oculto = "Si"
                oDOC_Num.OrdenCalculo = 0
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "No"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = False
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()
            End If

            ' Campos extendidos para impresion
            '***************************
            sFieldName = "ExcluirDeImpresion"
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = "Indica si el concepto debe considerarse en el formato impreso de la factura."
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = sFieldName
                oDOC_Num.DefValue = "0"
                oDOC_Num.Documentacion = sDefaultValue
                oDOC_Num.Formula = ""
                oDOC_Num.Idx_Tab = 465
                oDOC_Num.Letra = "AB"
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "0"
                oDOC_Num.Oculto = "Si"
                oDOC_Num.OrdenCalculo = 0
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "No"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = False
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()
            End If

            '***************************
            sFieldName = "Pedimento"
            ' Same version-dependent choice as Codigo. Pedimento, FhaPedimento and Aduana all get
            ' text or nvarchar(MAX) according to esMenorA2005.
            If esMenorA2005 Then
                sFieldAlterClause = String.Format("[{0}] text", sFieldName)
            Else
                sFieldAlterClause = "[" & sFieldName & "] nvarchar(MAX)"
            End If

            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_GRL01 = New CLS_DOC_GRL01
            oDOC_GRL01.Nombre = sFieldName
            oDOC_GRL01.Cve_Doc = TemplateId
            oDOC_GRL01.Tipo_Sec = "D"
            oDOC_GRLlist = CLS_DOC_GRL01.SimpleHelp_FindBy(oDOC_GRL01)
            If oDOC_GRLlist Is Nothing OrElse oDOC_GRLlist.Length = 0 Then
                oDOC_GRL01 = New CLS_DOC_GRL01
                oDOC_GRL01.C_Dato = 0
                oDOC_GRL01.Cmp_Binding = ""
                oDOC_GRL01.Coord_X = 0
                oDOC_GRL01.Coord_Y = 0
                oDOC_GRL01.Cve_Doc = TemplateId
                oDOC_GRL01.Dato_Gen = "Pedimento"
                oDOC_GRL01.Documentacion = sDefaultValue
                oDOC_GRL01.Idx_Tab = 470
                oDOC_GRL01.Llave = "No"
                oDOC_GRL01.Nombre = sFieldName
                oDOC_GRL01.O_Dato = "0"
                oDOC_GRL01.Oculto = "Si"
                oDOC_GRL01.Plantilla = TemplateId
                oDOC_GRL01.Tab_Bng = 0
                oDOC_GRL01.Tipo_Sec = "D"
                oDOC_GRL01.Width = 400
                oDOC_GRL01.Insert()
            End If

            '***************************
            sFieldName = "FhaPedimento"

            If esMenorA2005 Then
                sFieldAlterClause = String.Format("[{0}] text", sFieldName)
            Else
                sFieldAlterClause = "[" & sFieldName & "] nvarchar(MAX)"
            End If

            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_GRL01 = New CLS_DOC_GRL01
            oDOC_GRL01.Nombre = sFieldName
            oDOC_GRL01.Cve_Doc = TemplateId
            oDOC_GRL01.Tipo_Sec = "D"
            oDOC_GRLlist = CLS_DOC_GRL01.SimpleHelp_FindBy(oDOC_GRL01)
            If oDOC_GRLlist Is Nothing OrElse oDOC_GRLlist.Length = 0 Then
                oDOC_GRL01 = New CLS_DOC_GRL01
                oDOC_GRL01.C_Dato = 0
                oDOC_GRL01.Cmp_Binding = ""
                oDOC_GRL01.Coord_X = 0
                oDOC_GRL01.Coord_Y = 0
                oDOC_GRL01.Cve_Doc = TemplateId
                oDOC_GRL01.Dato_Gen = "FhaPedimento"
                oDOC_GRL01.Documentacion = sDefaultValue
                oDOC_GRL01.Idx_Tab = 475
                oDOC_GRL01.Llave = "No"
                oDOC_GRL01.Nombre = sFieldName
                oDOC_GRL01.O_Dato = "0"
                oDOC_GRL01.Oculto = "Si"
                oDOC_GRL01.Plantilla = TemplateId
                oDOC_GRL01.Tab_Bng = 0
                oDOC_GRL01.Tipo_Sec = "D"
                oDOC_GRL01.Width = 400
                oDOC_GRL01.Insert()
            End If

            '***************************
            sFieldName = "Aduana"
            If esMenorA2005 Then
                sFieldAlterClause = String.Format("[{0}] text", sFieldName)
            Else
                sFieldAlterClause = "[" & sFieldName & "] nvarchar(MAX)"
            End If

            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_GRL01 = New CLS_DOC_GRL01
            oDOC_GRL01.Nombre = sFieldName
            oDOC_GRL01.Cve_Doc = TemplateId
            oDOC_GRL01.Tipo_Sec = "D"
            oDOC_GRLlist = CLS_DOC_GRL01.SimpleHelp_FindBy(oDOC_GRL01)
            If oDOC_GRLlist Is Nothing OrElse oDOC_GRLlist.Length = 0 Then
                oDOC_GRL01 = New CLS_DOC_GRL01
                oDOC_GRL01.C_Dato = 0
                oDOC_GRL01.Cmp_Binding = ""
                oDOC_GRL01.Coord_X = 0
                oDOC_GRL01.Coord_Y = 0
                oDOC_GRL01.Cve_Doc = TemplateId
                oDOC_GRL01.Dato_Gen = "Aduana"
                oDOC_GRL01.Documentacion = sDefaultValue
                oDOC_GRL01.Idx_Tab = 480
                oDOC_GRL01.Llave = "No"
                oDOC_GRL01.Nombre = sFieldName
                oDOC_GRL01.O_Dato = "0"
                oDOC_GRL01.Oculto = "Si"
                oDOC_GRL01.Plantilla = TemplateId
                oDOC_GRL01.Tab_Bng = 0
                oDOC_GRL01.Tipo_Sec = "D"
                oDOC_GRL01.Width = 400
                oDOC_GRL01.Insert()
            End If

            ' Campos para agregar descripciones largas
            '******************************************
            sFieldName = "DescripcionLarga"
            ' Unlike the four version-dependent fields, DescripcionLarga always gets
            ' nvarchar(4000), whatever the server version check found.
            sFieldAlterClause = "[" & sFieldName & "] nvarchar(4000)"

            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_GRL01 = New CLS_DOC_GRL01
            oDOC_GRL01.Nombre = sFieldName
            oDOC_GRL01.Cve_Doc = TemplateId
            oDOC_GRL01.Tipo_Sec = "D"
            oDOC_GRLlist = CLS_DOC_GRL01.SimpleHelp_FindBy(oDOC_GRL01)
            If oDOC_GRLlist Is Nothing OrElse oDOC_GRLlist.Length = 0 Then
                oDOC_GRL01 = New CLS_DOC_GRL01
                oDOC_GRL01.C_Dato = 0
                oDOC_GRL01.Cmp_Binding = ""
                oDOC_GRL01.Coord_X = 0
                oDOC_GRL01.Coord_Y = 0
                oDOC_GRL01.Cve_Doc = TemplateId
                oDOC_GRL01.Dato_Gen = "Descripció Larga"
                oDOC_GRL01.Documentacion = sDefaultValue
                oDOC_GRL01.Idx_Tab = 485
                oDOC_GRL01.Llave = "No"
                oDOC_GRL01.Nombre = sFieldName
                oDOC_GRL01.O_Dato = "0"
                oDOC_GRL01.Oculto = "Si"
                oDOC_GRL01.Plantilla = TemplateId
                oDOC_GRL01.Tab_Bng = 0
                oDOC_GRL01.Tipo_Sec = "D"
                oDOC_GRL01.Width = 400
                oDOC_GRL01.Insert()
            End If
            '*******************************************
            '*******************************************
            '*******************************************
            '*******************************************

            sFieldName = "ObservacionesDET2"
            ' ObservacionesDET2 through ObservacionesDET10 and CuentaPredial all get nvarchar(500)
            ' columns and hidden records of width 112.
            sFieldAlterClause = "[" & sFieldName & "] nvarchar(500)"

            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_GRL01 = New CLS_DOC_GRL01
            oDOC_GRL01.Nombre = sFieldName
            oDOC_GRL01.Cve_Doc = TemplateId
            oDOC_GRL01.Tipo_Sec = "D"
            oDOC_GRLlist = CLS_DOC_GRL01.SimpleHelp_FindBy(oDOC_GRL01)
            If oDOC_GRLlist Is Nothing OrElse oDOC_GRLlist.Length = 0 Then
                oDOC_GRL01 = New CLS_DOC_GRL01
                oDOC_GRL01.C_Dato = 0
                oDOC_GRL01.Cmp_Binding = ""
                oDOC_GRL01.Coord_X = 0
                oDOC_GRL01.Coord_Y = 0
                oDOC_GRL01.Cve_Doc = TemplateId
                oDOC_GRL01.Dato_Gen = "Observaciones 2"
                oDOC_GRL01.Documentacion = sDefaultValue
                oDOC_GRL01.Idx_Tab = 490
                oDOC_GRL01.Llave = "No"
                oDOC_GRL01.Nombre = sFieldName
                oDOC_GRL01.O_Dato = "0"
                oDOC_GRL01.Oculto = "Si"
                oDOC_GRL01.Plantilla = TemplateId
                oDOC_GRL01.Tab_Bng = 0
                oDOC_GRL01.Tipo_Sec = "D"
                oDOC_GRL01.Width = 112
                oDOC_GRL01.Insert()

            End If

            '***************************************************
            sFieldName = "ObservacionesDET3"
            sFieldAlterClause = "[" & sFieldName & "] nvarchar(500)"

            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_GRL01 = New CLS_DOC_GRL01
            oDOC_GRL01.Nombre = sFieldName
            oDOC_GRL01.Cve_Doc = TemplateId
            oDOC_GRL01.Tipo_Sec = "D"
            oDOC_GRLlist = CLS_DOC_GRL01.SimpleHelp_FindBy(oDOC_GRL01)
            If oDOC_GRLlist Is Nothing OrElse oDOC_GRLlist.Length = 0 Then
                oDOC_GRL01 = New CLS_DOC_GRL01
                oDOC_GRL01.C_Dato = 0
                oDOC_GRL01.Cmp_Binding = ""
                oDOC_GRL01.Coord_X = 0
                oDOC_GRL01.Coord_Y = 0
                oDOC_GRL01.Cve_Doc = TemplateId
                oDOC_GRL01.Dato_Gen = "Observaciones 3"
                oDOC_GRL01.Documentacion = sDefaultValue
                oDOC_GRL01.Idx_Tab = 495
                oDOC_GRL01.Llave = "No"
                oDOC_GRL01.Nombre = sFieldName
                oDOC_GRL01.O_Dato = "0"
                oDOC_GRL01.Oculto = "Si"
                oDOC_GRL01.Plantilla = TemplateId
                oDOC_GRL01.Tab_Bng = 0
                oDOC_GRL01.Tipo_Sec = "D"
                oDOC_GRL01.Width = 112
                oDOC_GRL01.Insert()

            End If

            '***************************************************
            sFieldName = "ObservacionesDET4"
            sFieldAlterClause = "[" & sFieldName & "] nvarchar(500)"

            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_GRL01 = New CLS_DOC_GRL01
            oDOC_GRL01.Nombre = sFieldName
            oDOC_GRL01.Cve_Doc = TemplateId
            oDOC_GRL01.Tipo_Sec = "D"
            oDOC_GRLlist = CLS_DOC_GRL01.SimpleHelp_FindBy(oDOC_GRL01)
            If oDOC_GRLlist Is Nothing OrElse oDOC_GRLlist.Length = 0 Then
                oDOC_GRL01 = New CLS_DOC_GRL01
                oDOC_GRL01.C_Dato = 0
                oDOC_GRL01.Cmp_Binding = ""
                oDOC_GRL01.Coord_X = 0
                oDOC_GRL01.Coord_Y = 0
                oDOC_GRL01.Cve_Doc = TemplateId
                oDOC_GRL01.Dato_Gen = "Observaciones 4"
                oDOC_GRL01.Documentacion = sDefaultValue
                oDOC_GRL01.Idx_Tab = 500
                oDOC_GRL01.Llave = "No"
                oDOC_GRL01.Nombre = sFieldName
                oDOC_GRL01.O_Dato = "0"
                oDOC_GRL01.Oculto = "Si"
                oDOC_GRL01.Plantilla = TemplateId
                oDOC_GRL01.Tab_Bng = 0
                oDOC_GRL01.Tipo_Sec = "D"
                oDOC_GRL01.Width = 112
                oDOC_GRL01.Insert()

            End If

            '***************************************************
            sFieldName = "ObservacionesDET5"
            sFieldAlterClause = "[" & sFieldName & "] nvarchar(500)"

            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_GRL01 = New CLS_DOC_GRL01
            oDOC_GRL01.Nombre = sFieldName
            oDOC_GRL01.Cve_Doc = TemplateId
            oDOC_GRL01.Tipo_Sec = "D"
            oDOC_GRLlist = CLS_DOC_GRL01.SimpleHelp_FindBy(oDOC_GRL01)
            If oDOC_GRLlist Is Nothing OrElse oDOC_GRLlist.Length = 0 Then
                oDOC_GRL01 = New CLS_DOC_GRL01
                oDOC_GRL01.C_Dato = 0
                oDOC_GRL01.Cmp_Binding = ""
                oDOC_GRL01.Coord_X = 0
                oDOC_GRL01.Coord_Y = 0
                oDOC_GRL01.Cve_Doc = TemplateId
                oDOC_GRL01.Dato_Gen = "Observaciones 5"
                oDOC_GRL01.Documentacion = sDefaultValue
                oDOC_GRL01.Idx_Tab = 505
                oDOC_GRL01.Llave = "No"
                oDOC_GRL01.Nombre = sFieldName
                oDOC_GRL01.O_Dato = "0"
                oDOC_GRL01.Oculto = "Si"
                oDOC_GRL01.Plantilla = TemplateId
                oDOC_GRL01.Tab_Bng = 0
                oDOC_GRL01.Tipo_Sec = "D"
                oDOC_GRL01.Width = 112
                oDOC_GRL01.Insert()

            End If

            '****************************************************
            '****************************************************
            sFieldName = "ExtraNumericoDET1"
            ' ExtraNumericoDET1 to DET5 take the fixed letters AH to AL. Only DET6 to DET10,
            ' further down, take letters computed from the template's last used letter.
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = "Campo adicional para almacenar valores numéricos."
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = "ExtraNumerico1"
                oDOC_Num.DefValue = "0"
                oDOC_Num.Documentacion = sDefaultValue
                oDOC_Num.Formula = ""
                oDOC_Num.Idx_Tab = 510
                oDOC_Num.Letra = "AH"
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "0"
                oDOC_Num.Oculto = "Si"
                oDOC_Num.OrdenCalculo = 0
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "No"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = False
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()

            End If

            '****************************************************
            '****************************************************
            sFieldName = "ExtraNumericoDET2"
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = "Campo adicional para almacenar valores numéricos."
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = "ExtraNumerico2"
                oDOC_Num.DefValue = "0"
                oDOC_Num.Documentacion = sDefaultValue
                oDOC_Num.Formula = ""
                oDOC_Num.Idx_Tab = 515
                oDOC_Num.Letra = "AI"
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "0"
                oDOC_Num.Oculto = "Si"
                oDOC_Num.OrdenCalculo = 0
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "No"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = False
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()

            End If

            '****************************************************
            '****************************************************
            sFieldName = "ExtraNumericoDET3"
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = "Campo adicional para almacenar valores numéricos."
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = "ExtraNumerico3"
                oDOC_Num.DefValue = "0"
                oDOC_Num.Documentacion = sDefaultValue
                oDOC_Num.Formula = ""
                oDOC_Num.Idx_Tab = 520
                oDOC_Num.Letra = "AJ"
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "0"
                oDOC_Num.Oculto = "Si"
                oDOC_Num.OrdenCalculo = 0
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "No"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = False
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()

            End If

            '****************************************************
            '****************************************************
            sFieldName = "ExtraNumericoDET4"
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = "Campo adicional para almacenar valores numéricos."
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = "ExtraNumerico4"
                oDOC_Num.DefValue = "0"
                oDOC_Num.Documentacion = sDefaultValue
                oDOC_Num.Formula = ""
                oDOC_Num.Idx_Tab = 525
                oDOC_Num.Letra = "AK"
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "0"
                oDOC_Num.Oculto = "Si"
                oDOC_Num.OrdenCalculo = 0
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "No"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = False
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()

            End If

            '****************************************************
            '****************************************************
            sFieldName = "ExtraNumericoDET5"
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = "Campo adicional para almacenar valores numéricos."
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = "ExtraNumerico5"
                oDOC_Num.DefValue = "0"
                oDOC_Num.Documentacion = sDefaultValue
                oDOC_Num.Formula = ""
                oDOC_Num.Idx_Tab = 530
                oDOC_Num.Letra = "AL"
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "0"
                oDOC_Num.Oculto = "Si"
                oDOC_Num.OrdenCalculo = 0
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "No"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = False
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()

            End If

            '***************************************************
            sFieldName = "ObservacionesDET6"
            sFieldAlterClause = "[" & sFieldName & "] nvarchar(500)"

            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_GRL01 = New CLS_DOC_GRL01
            oDOC_GRL01.Nombre = sFieldName
            oDOC_GRL01.Cve_Doc = TemplateId
            oDOC_GRL01.Tipo_Sec = "D"
            oDOC_GRLlist = CLS_DOC_GRL01.SimpleHelp_FindBy(oDOC_GRL01)
            If oDOC_GRLlist Is Nothing OrElse oDOC_GRLlist.Length = 0 Then
                oDOC_GRL01 = New CLS_DOC_GRL01
                oDOC_GRL01.C_Dato = 0
                oDOC_GRL01.Cmp_Binding = ""
                oDOC_GRL01.Coord_X = 0
                oDOC_GRL01.Coord_Y = 0
                oDOC_GRL01.Cve_Doc = TemplateId
                oDOC_GRL01.Dato_Gen = "Observaciones 6"
                oDOC_GRL01.Documentacion = sDefaultValue
                ' Longitud 500 matches the nvarchar(500) column of this field. ObservacionesDET2
                ' to DET5 are inserted without any Longitud.
                oDOC_GRL01.Idx_Tab = 535
                oDOC_GRL01.Longitud = 500
                oDOC_GRL01.Llave = "No"
                oDOC_GRL01.Nombre = sFieldName
                oDOC_GRL01.O_Dato = "0"
                oDOC_GRL01.Oculto = "Si"
                oDOC_GRL01.Plantilla = TemplateId
                oDOC_GRL01.Tab_Bng = 0
                oDOC_GRL01.Tipo_Sec = "D"
                oDOC_GRL01.Width = 112
                oDOC_GRL01.Insert()

            End If

            '***************************************************
            sFieldName = "ObservacionesDET7"
            sFieldAlterClause = "[" & sFieldName & "] nvarchar(500)"

            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_GRL01 = New CLS_DOC_GRL01
            oDOC_GRL01.Nombre = sFieldName
            oDOC_GRL01.Cve_Doc = TemplateId
            oDOC_GRL01.Tipo_Sec = "D"
            oDOC_GRLlist = CLS_DOC_GRL01.SimpleHelp_FindBy(oDOC_GRL01)
            If oDOC_GRLlist Is Nothing OrElse oDOC_GRLlist.Length = 0 Then
                oDOC_GRL01 = New CLS_DOC_GRL01
                oDOC_GRL01.C_Dato = 0
                oDOC_GRL01.Cmp_Binding = ""
                oDOC_GRL01.Coord_X = 0
                oDOC_GRL01.Coord_Y = 0
                oDOC_GRL01.Cve_Doc = TemplateId
                oDOC_GRL01.Dato_Gen = "Observaciones 7"
                oDOC_GRL01.Documentacion = sDefaultValue
                oDOC_GRL01.Idx_Tab = 540
                ' Longitud is assigned the string "500" here and in the following observation
                ' blocks, and the number 500 in others. The stored value is meant to be the same
                ' in both cases.
                oDOC_GRL01.Longitud = "500"
                oDOC_GRL01.Llave = "No"
                oDOC_GRL01.Nombre = sFieldName
                oDOC_GRL01.O_Dato = "0"
                oDOC_GRL01.Oculto = "Si"
                oDOC_GRL01.Plantilla = TemplateId
                oDOC_GRL01.Tab_Bng = 0
                oDOC_GRL01.Tipo_Sec = "D"
                oDOC_GRL01.Width = 112
                oDOC_GRL01.Insert()

            End If

            '***************************************************
            sFieldName = "ObservacionesDET8"
            sFieldAlterClause = "[" & sFieldName & "] nvarchar(500)"

            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_GRL01 = New CLS_DOC_GRL01
            oDOC_GRL01.Nombre = sFieldName
            oDOC_GRL01.Cve_Doc = TemplateId
            oDOC_GRL01.Tipo_Sec = "D"
            oDOC_GRLlist = CLS_DOC_GRL01.SimpleHelp_FindBy(oDOC_GRL01)
            If oDOC_GRLlist Is Nothing OrElse oDOC_GRLlist.Length = 0 Then
                oDOC_GRL01 = New CLS_DOC_GRL01
                oDOC_GRL01.C_Dato = 0
                oDOC_GRL01.Cmp_Binding = ""
                oDOC_GRL01.Coord_X = 0
                oDOC_GRL01.Coord_Y = 0
                oDOC_GRL01.Cve_Doc = TemplateId
                oDOC_GRL01.Dato_Gen = "Observaciones 8"
                oDOC_GRL01.Documentacion = sDefaultValue
                oDOC_GRL01.Idx_Tab = 545
                oDOC_GRL01.Longitud = "500"
                oDOC_GRL01.Llave = "No"
                oDOC_GRL01.Nombre = sFieldName
                oDOC_GRL01.O_Dato = "0"
                oDOC_GRL01.Oculto = "Si"
                oDOC_GRL01.Plantilla = TemplateId
                oDOC_GRL01.Tab_Bng = 0
                oDOC_GRL01.Tipo_Sec = "D"
                oDOC_GRL01.Width = 112
                oDOC_GRL01.Insert()

            End If

            '***************************************************
            sFieldName = "ObservacionesDET9"
            sFieldAlterClause = "[" & sFieldName & "] nvarchar(500)"

            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_GRL01 = New CLS_DOC_GRL01
            oDOC_GRL01.Nombre = sFieldName
            oDOC_GRL01.Cve_Doc = TemplateId
            oDOC_GRL01.Tipo_Sec = "D"
            oDOC_GRLlist = CLS_DOC_GRL01.SimpleHelp_FindBy(oDOC_GRL01)
            If oDOC_GRLlist Is Nothing OrElse oDOC_GRLlist.Length = 0 Then
                oDOC_GRL01 = New CLS_DOC_GRL01
                oDOC_GRL01.C_Dato = 0
                oDOC_GRL01.Cmp_Binding = ""
                oDOC_GRL01.Coord_X = 0
                oDOC_GRL01.Coord_Y = 0
                oDOC_GRL01.Cve_Doc = TemplateId
                oDOC_GRL01.Dato_Gen = "Observaciones 9"
                oDOC_GRL01.Documentacion = sDefaultValue
                oDOC_GRL01.Idx_Tab = 550
                oDOC_GRL01.Longitud = "500"
                oDOC_GRL01.Llave = "No"
                oDOC_GRL01.Nombre = sFieldName
                oDOC_GRL01.O_Dato = "0"
                oDOC_GRL01.Oculto = "Si"
                oDOC_GRL01.Plantilla = TemplateId
                oDOC_GRL01.Tab_Bng = 0
                oDOC_GRL01.Tipo_Sec = "D"
                oDOC_GRL01.Width = 112
                oDOC_GRL01.Insert()

            End If

            '***************************************************
            sFieldName = "ObservacionesDET10"
            sFieldAlterClause = "[" & sFieldName & "] nvarchar(500)"

            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_GRL01 = New CLS_DOC_GRL01
            oDOC_GRL01.Nombre = sFieldName
            oDOC_GRL01.Cve_Doc = TemplateId
            oDOC_GRL01.Tipo_Sec = "D"
            oDOC_GRLlist = CLS_DOC_GRL01.SimpleHelp_FindBy(oDOC_GRL01)
            If oDOC_GRLlist Is Nothing OrElse oDOC_GRLlist.Length = 0 Then
                oDOC_GRL01 = New CLS_DOC_GRL01
                oDOC_GRL01.C_Dato = 0
                oDOC_GRL01.Cmp_Binding = ""
                oDOC_GRL01.Coord_X = 0
                oDOC_GRL01.Coord_Y = 0
                oDOC_GRL01.Cve_Doc = TemplateId
                oDOC_GRL01.Dato_Gen = "Observaciones 10"
                oDOC_GRL01.Documentacion = sDefaultValue
                oDOC_GRL01.Idx_Tab = 555
                oDOC_GRL01.Longitud = "500"
                oDOC_GRL01.Llave = "No"
                oDOC_GRL01.Nombre = sFieldName
                oDOC_GRL01.O_Dato = "0"
                oDOC_GRL01.Oculto = "Si"
                oDOC_GRL01.Plantilla = TemplateId
                oDOC_GRL01.Tab_Bng = 0
                oDOC_GRL01.Tipo_Sec = "D"
                oDOC_GRL01.Width = 112
                oDOC_GRL01.Insert()

            End If
            '****************************************************
            '****************************************************
            sFieldName = "ExtraNumericoDET6"
            ' From here the letter for each ExtraNumerico record comes from oLastLetter. It is not
            ' fixed, so the letter a field receives depends on which of these blocks actually
            ' insert in this call.
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = "Campo adicional para almacenar valores numéricos."
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = "ExtraNumerico6"
                oDOC_Num.DefValue = "0"
                oDOC_Num.Documentacion = sDefaultValue
                oDOC_Num.Formula = ""
                oDOC_Num.Idx_Tab = 560
                ' Assigned only inside the insert branch. When DET6 already exists, its block uses
                ' no letter and the value in oLastLetter passes to DET7 unchanged.
                oDOC_Num.Letra = oLastLetter
                ' The next letter is computed right after it is used, so the following inserted
                ' record gets a different letter. Moving this line out of the If would use up
                ' letters for records that were never inserted.
                oLastLetter = LORVAVEX.PROCNASA.BusinessLayer.CLS_AlphaNumericCodes.GetNextLetter(oLastLetter)
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "0"
                oDOC_Num.Oculto = "Si"
                oDOC_Num.OrdenCalculo = 0
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "No"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = False
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()
            End If

            '****************************************************
            '****************************************************
            sFieldName = "ExtraNumericoDET7"
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = "Campo adicional para almacenar valores numéricos."
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = "ExtraNumerico7"
                oDOC_Num.DefValue = "0"
                oDOC_Num.Documentacion = sDefaultValue
                oDOC_Num.Formula = ""
                oDOC_Num.Idx_Tab = 565
                ' Example: if DET6 is already defined and DET7 is missing, DET7 gets the letter
                ' computed before the first insert of this call, the letter DET6 would otherwise
                ' have taken.
                oDOC_Num.Letra = oLastLetter
                oLastLetter = LORVAVEX.PROCNASA.BusinessLayer.CLS_AlphaNumericCodes.GetNextLetter(oLastLetter)
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "0"
                oDOC_Num.Oculto = "Si"
                oDOC_Num.OrdenCalculo = 0
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "No"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = False
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()
            End If

            '****************************************************
            '****************************************************
            sFieldName = "ExtraNumericoDET8"
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = "Campo adicional para almacenar valores numéricos."
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = "ExtraNumerico8"
                oDOC_Num.DefValue = "0"
                oDOC_Num.Documentacion = sDefaultValue
                oDOC_Num.Formula = ""
                oDOC_Num.Idx_Tab = 570
                oDOC_Num.Letra = oLastLetter
                oLastLetter = LORVAVEX.PROCNASA.BusinessLayer.CLS_AlphaNumericCodes.GetNextLetter(oLastLetter)
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "0"
                oDOC_Num.Oculto = "Si"
                oDOC_Num.OrdenCalculo = 0
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "No"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = False
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()
            End If

            '****************************************************
            '****************************************************
            sFieldName = "ExtraNumericoDET9"
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = "Campo adicional para almacenar valores numéricos."
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = "ExtraNumerico9"
                oDOC_Num.DefValue = "0"
                oDOC_Num.Documentacion = sDefaultValue
                oDOC_Num.Formula = ""
                oDOC_Num.Idx_Tab = 575
                oDOC_Num.Letra = oLastLetter
                oLastLetter = LORVAVEX.PROCNASA.BusinessLayer.CLS_AlphaNumericCodes.GetNextLetter(oLastLetter)
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "0"
                oDOC_Num.Oculto = "Si"
                oDOC_Num.OrdenCalculo = 0
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "No"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = False
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()
            End If

            '****************************************************
            '****************************************************
            sFieldName = "ExtraNumericoDET10"
            sFieldAlterClause = ("[" & sFieldName & "] float")
            sDefaultValue = "Campo adicional para almacenar valores numéricos."
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_Num = New CLS_Doc_Num03
            oDOC_Num.Nombre = sFieldName
            oDOC_Num.Cve_Doc = TemplateId
            oDOC_Num.Tipo_Sec = "D"
            oDocNumList = CLS_Doc_Num03.SimpleHelp_FindBy(oDOC_Num)
            If oDocNumList Is Nothing OrElse oDocNumList.Length = 0 Then
                oDOC_Num = New CLS_Doc_Num03
                oDOC_Num.C_Num = 0
                oDOC_Num.Cmp_Binding = ""
                oDOC_Num.Coord_X = 0
                oDOC_Num.Coord_Y = 0
                oDOC_Num.Cve_Doc = TemplateId
                oDOC_Num.Dato_Num = "ExtraNumerico10"
                oDOC_Num.DefValue = "0"
                oDOC_Num.Documentacion = sDefaultValue
                oDOC_Num.Formula = ""
                oDOC_Num.Idx_Tab = 580
                oDOC_Num.Letra = oLastLetter
                oLastLetter = LORVAVEX.PROCNASA.BusinessLayer.CLS_AlphaNumericCodes.GetNextLetter(oLastLetter)
                oDOC_Num.Llave = "No"
                oDOC_Num.Nombre = sFieldName
                oDOC_Num.O_Num = "0"
                oDOC_Num.Oculto = "Si"
                oDOC_Num.OrdenCalculo = 0
                oDOC_Num.Plantilla = TemplateId
                oDOC_Num.SoloLectura = "No"
                oDOC_Num.Tab_Bng = 0
                oDOC_Num.Tipo_Sec = "D"
                oDOC_Num.Totalizable = False
                oDOC_Num.Valida = ""
                oDOC_Num.Width = 112
                oDOC_Num.Insert()
            End If

            '***************************************************
            sFieldName = "CuentaPredial"
            ' CuentaPredial is the last field checked. After it the accumulated clauses in
            ' sResultado are applied in one statement.
            sFieldAlterClause = "[" & sFieldName & "] nvarchar(500)"

            sDefaultValue = ""
            If Not oDT.Columns.Contains(sFieldName) Then
                sResultado &= IIf(sResultado.Trim = "", sFieldAlterClause, ", " & sFieldAlterClause)
            End If
            oDOC_GRL01 = New CLS_DOC_GRL01
            oDOC_GRL01.Nombre = sFieldName
            oDOC_GRL01.Cve_Doc = TemplateId
            oDOC_GRL01.Tipo_Sec = "D"
            oDOC_GRLlist = CLS_DOC_GRL01.SimpleHelp_FindBy(oDOC_GRL01)
            If oDOC_GRLlist Is Nothing OrElse oDOC_GRLlist.Length = 0 Then
                oDOC_GRL01 = New CLS_DOC_GRL01
                oDOC_GRL01.C_Dato = 0
                oDOC_GRL01.Cmp_Binding = ""
                oDOC_GRL01.Coord_X = 0
                oDOC_GRL01.Coord_Y = 0
                oDOC_GRL01.Cve_Doc = TemplateId
                oDOC_GRL01.Dato_Gen = "Cuenta Predial"
                oDOC_GRL01.Documentacion = sDefaultValue
                oDOC_GRL01.Idx_Tab = 585
                oDOC_GRL01.Longitud = 500
                oDOC_GRL01.Llave = "No"
                oDOC_GRL01.Nombre = sFieldName
                oDOC_GRL01.O_Dato = "0"
                oDOC_GRL01.Oculto = "Si"
                oDOC_GRL01.Plantilla = TemplateId
                oDOC_GRL01.Tab_Bng = 0
                oDOC_GRL01.Tipo_Sec = "D"
                oDOC_GRL01.Width = 112
                oDOC_GRL01.Insert()

            End If


            'ACTUALIZACION DE LA TABLA DE DETALLES
            '*************************************
            If sResultado.Trim <> "" Then
                ' The detail table name comes from CLS_MAESTRA for BookName and is not built here.
                ' The CLS_MAESTRA instance is given this object's ConnectionString before the
                ' lookup.
                Dim oMaestra As New CLS_MAESTRA
                oMaestra.ConnectionString = ConnectionString
                ' One statement adds every missing column at once, for example "alter table
                ' <detail table> add [Medida] varchar(50), [Importe] float". The metadata inserts
                ' above have already run, so their records exist whether or not this statement
                ' succeeds.
                sScript = "alter table " & oMaestra.GetDetailTableName(BookName) & " add " & sResultado
                Try
                    ' Executed through the inherited ExecuteNonQuery on this object's connection,
                    ' with Nothing for the last two arguments.
                    Me.ExecuteNonQuery(sScript, Nothing, Nothing)
                Catch ex As Exception
                    ' The rethrown exception carries the full ALTER script, a line break and the
                    ' original message. The original exception is not attached as the inner
                    ' exception, so only its message is kept.
                    Throw New Exception(String.Format("Error: Al intentar ejecutar el siguiente script: {0}{1}{2}", sScript.ToString, vbNewLine, ex.Message))
                End Try

            End If
        End If
        ' Reached on every path, including the guard at the top failing and nothing needing to
        ' change. The caller gets the same value in each case and cannot tell what was done from
        ' it.
        Return iResult
    End Function

#End Region
End Class
