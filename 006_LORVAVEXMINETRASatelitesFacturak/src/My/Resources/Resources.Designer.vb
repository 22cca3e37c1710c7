Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Facturak.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ActualizarDoc() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ActualizarDoc", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ACTUALIZASERIEREFENCIANOTACREDITO() As String
            Get
                Return ResourceManager.GetString("ACTUALIZASERIEREFENCIANOTACREDITO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property AssemblyName() As String
            Get
                Return ResourceManager.GetString("AssemblyName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property AyudaDeMetodosDePago() As String
            Get
                Return ResourceManager.GetString("AyudaDeMetodosDePago", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Barcode_Progress() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Barcode_Progress", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Bitacora() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bitacora", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cadenaoriginal_2_0() As String
            Get
                Return ResourceManager.GetString("cadenaoriginal_2_0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cadenaoriginal_2_2() As String
            Get
                Return ResourceManager.GetString("cadenaoriginal_2_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cadenaoriginal_3_0() As String
            Get
                Return ResourceManager.GetString("cadenaoriginal_3_0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cadenaoriginal_3_2() As String
            Get
                Return ResourceManager.GetString("cadenaoriginal_3_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cadenaoriginal_3_3() As String
            Get
                Return ResourceManager.GetString("cadenaoriginal_3_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cadenaoriginal_4_0() As String
            Get
                Return ResourceManager.GetString("cadenaoriginal_4_0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caja_Diseño_FK() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caja_Diseño_FK", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caja_Diseño_VN() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caja_Diseño_VN", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CatalogoRetenciones() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CatalogoRetenciones", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CCE_CodigoPostal() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCE_CodigoPostal", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CCE_Colonia() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCE_Colonia", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CCE_Estado() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCE_Estado", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CCE_FraccionArancelaria() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCE_FraccionArancelaria", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CCE_Incoterm() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCE_Incoterm", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CCE_Localidad() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCE_Localidad", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CCE_MotivoTraslado() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCE_MotivoTraslado", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CCE_Municipio() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCE_Municipio", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CCE_UnidadAduana() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCE_UnidadAduana", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cceestados() As String
            Get
                Return ResourceManager.GetString("cceestados", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ccepaises() As String
            Get
                Return ResourceManager.GetString("ccepaises", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CertfSATBulkInsert() As String
            Get
                Return ResourceManager.GetString("CertfSATBulkInsert", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiAduana() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiAduana", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiClaveProdServ() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiClaveProdServ", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiClaveUnidad() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiClaveUnidad", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiCodigoPostal() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiCodigoPostal", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiCodigoPostal2() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiCodigoPostal2", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiFormaPago() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiFormaPago", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiImpuesto() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiImpuesto", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiMetodoPago() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiMetodoPago", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiMoneda() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiMoneda", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiNumPedimentoAduana() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiNumPedimentoAduana", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiPais() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiPais", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiPatenteAduanal() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiPatenteAduanal", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiRegimenFiscal() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiRegimenFiscal", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiTasaOCuota() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiTasaOCuota", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiTipoComprobante() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiTipoComprobante", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiTipoFactor() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiTipoFactor", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiTipoRelacion() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiTipoRelacion", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiUsoCfdi() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiUsoCfdi", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cfdv2() As String
            Get
                Return ResourceManager.GetString("cfdv2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cfdv22() As String
            Get
                Return ResourceManager.GetString("cfdv22", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cfdv3() As String
            Get
                Return ResourceManager.GetString("cfdv3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cfdv32() As String
            Get
                Return ResourceManager.GetString("cfdv32", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cfdv33() As String
            Get
                Return ResourceManager.GetString("cfdv33", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CFDValidateStruct() As String
            Get
                Return ResourceManager.GetString("CFDValidateStruct", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Chart() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Chart", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Cloud() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cloud", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property codigopostal() As String
            Get
                Return ResourceManager.GetString("codigopostal", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Company() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Company", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Company_icon2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Company_icon2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Configuration_Wizard() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Configuration_Wizard", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property content_tree_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("content_tree_icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CreateImportingReportTable() As String
            Get
                Return ResourceManager.GetString("CreateImportingReportTable", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CreateInvoiceControlTable() As String
            Get
                Return ResourceManager.GetString("CreateInvoiceControlTable", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.String.
        '''</summary>
        Friend ReadOnly Property CreateFilesProcessedTable() As String
            Get
                Return ResourceManager.GetString("CreateFilesProcessedTable", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Dash_EmpresaVsSATAnual() As String
            Get
                Return ResourceManager.GetString("Dash_EmpresaVsSATAnual", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property DefaultFacturaKiosko() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("DefaultFacturaKiosko", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property DIvidendosoUtilidades() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("DIvidendosoUtilidades", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property document_import() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("document_import", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Documents_Check() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Documents_Check", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Documents_Check_Out() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Documents_Check_Out", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Documents_Delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Documents_Delete", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Documents_New() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Documents_New", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Documents_Search() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Documents_Search", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Documents_Timestamp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Documents_Timestamp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Download_certificates() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Download_certificates", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Drive_Cloud_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Drive_Cloud_icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property email_templates() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("email_templates", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property EquivalenciasZalrevik() As String
            Get
                Return ResourceManager.GetString("EquivalenciasZalrevik", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Estados() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Estados", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Exportacion() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Exportacion", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ExportXML() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ExportXML", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property facturak_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("facturak_02", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property fGetNumericValueString() As String
            Get
                Return ResourceManager.GetString("fGetNumericValueString", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FirmasDeFacturasFirmadas() As String
            Get
                Return ResourceManager.GetString("FirmasDeFacturasFirmadas", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FirmasDeFacturasGenerales() As String
            Get
                Return ResourceManager.GetString("FirmasDeFacturasGenerales", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FirmasDeFacturasPorFirmar() As String
            Get
                Return ResourceManager.GetString("FirmasDeFacturasPorFirmar", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FirmasDeFacturasRecibidas() As String
            Get
                Return ResourceManager.GetString("FirmasDeFacturasRecibidas", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property folder_documents() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("folder_documents", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property folder_documents1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("folder_documents1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FoliosSATBulkInsert() As String
            Get
                Return ResourceManager.GetString("FoliosSATBulkInsert", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property FondoZalrevik() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FondoZalrevik", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property fraccionarancelaria() As String
            Get
                Return ResourceManager.GetString("fraccionarancelaria", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Group() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Group", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property incoterm() As String
            Get
                Return ResourceManager.GetString("incoterm", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Initialize() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Initialize", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Invoice009() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Invoice009", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Invoices() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Invoices", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property localidades() As String
            Get
                Return ResourceManager.GetString("localidades", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Manager_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Manager_01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Meses() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Meses", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property moneda() As String
            Get
                Return ResourceManager.GetString("moneda", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property MotivoCancelacion() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("MotivoCancelacion", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property municipios() As String
            Get
                Return ResourceManager.GetString("municipios", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property ObjetoImp() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ObjetoImp", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Order() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Order", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Paises() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Paises", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ParametrosZalrevik() As String
            Get
                Return ResourceManager.GetString("ParametrosZalrevik", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PDF() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PDF", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Periodicidad() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Periodicidad", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property PeriodicidadRetencion() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PeriodicidadRetencion", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property PlantillaFacturas() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PlantillaFacturas", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property PolizaFactura() As String
            Get
                Return ResourceManager.GetString("PolizaFactura", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property PolizaFacturas01() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PolizaFacturas01", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property PolizaFacturasProveedores() As String
            Get
                Return ResourceManager.GetString("PolizaFacturasProveedores", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property PolizaNotaDeCredito() As String
            Get
                Return ResourceManager.GetString("PolizaNotaDeCredito", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property PolizaNotasDeCredito01() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PolizaNotasDeCredito01", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property PolizaProveedores01() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PolizaProveedores01", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Print() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Print", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Print_Formats() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Print_Formats", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Process() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Process", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ReenviarCorreo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReenviarCorreo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RegimenFiscal() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RegimenFiscal", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ResumenAnualTodosDEMO() As String
            Get
                Return ResourceManager.GetString("ResumenAnualTodosDEMO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Retencion_Comprobante_a() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Retencion_Comprobante_a", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RPT() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RPT_FacturakPagos_11() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT_FacturakPagos_11", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RPT_FacturakPagos_12() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT_FacturakPagos_12", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RPT_FacturakPagos_14() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT_FacturakPagos_14", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RPT_FacturakPre_Pagos() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT_FacturakPre_Pagos", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_CFDsByClient() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_CFDsByClient", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_CFDsByClient_v1_1() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_CFDsByClient_v1_1", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_CFDsByClientMayor() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_CFDsByClientMayor", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_CFDsByClientMayor_v1_1() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_CFDsByClientMayor_v1_1", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_CFDsListado() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_CFDsListado", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_ConsecutivoFacturas05() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_ConsecutivoFacturas05", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_FormatoEstandarCFDI() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_FormatoEstandarCFDI", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_GetImportResult_v1_0() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_GetImportResult_v1_0", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_GetResultFile_v1_4() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_GetResultFile_v1_4", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_ProdByClient_01() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_ProdByClient_01", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_Retencion() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_Retencion", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property rpt_FormatoCFDIREcibidos() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("rpt_FormatoCFDIREcibidos", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property rpt_PagosFacturas() As String
            Get
                Return ResourceManager.GetString("rpt_PagosFacturas", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatBancos() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatBancos", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatEstados() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatEstados", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatOrigenRecurso() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatOrigenRecurso", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatPeriodicidadPago() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatPeriodicidadPago", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatRegimenFiscal() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatRegimenFiscal", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatRiesgoPuesto() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatRiesgoPuesto", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatTipoContrato() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatTipoContrato", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatTipoDeduccion() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatTipoDeduccion", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatTipoHoras() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatTipoHoras", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatTipoIncapacidad() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatTipoIncapacidad", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatTipoJornada() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatTipoJornada", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatTipoNomina() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatTipoNomina", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatTipoOtroPago() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatTipoOtroPago", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatTipoPercepcion() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatTipoPercepcion", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatTipoRegimen() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatTipoRegimen", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property scr_CancelaNET_CancelacionesPendientes() As String
            Get
                Return ResourceManager.GetString("scr_CancelaNET_CancelacionesPendientes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ScriptFinalUpdate() As String
            Get
                Return ResourceManager.GetString("ScriptFinalUpdate", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ScriptFinalUpdateMenu() As String
            Get
                Return ResourceManager.GetString("ScriptFinalUpdateMenu", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Shipping_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Shipping_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_CancelaNet_CancelacionesPendientes() As String
            Get
                Return ResourceManager.GetString("SP_CancelaNet_CancelacionesPendientes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_Fctrk_GetImportResult() As String
            Get
                Return ResourceManager.GetString("SP_Fctrk_GetImportResult", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_Fctrk_GetResultFile() As String
            Get
                Return ResourceManager.GetString("SP_Fctrk_GetResultFile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_Fctrk_Retencion() As String
            Get
                Return ResourceManager.GetString("SP_Fctrk_Retencion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_GETCFDI() As String
            Get
                Return ResourceManager.GetString("SP_GETCFDI", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_GETCFDIRECIBIDO() As String
            Get
                Return ResourceManager.GetString("SP_GETCFDIRECIBIDO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_PagosEmitidosANT() As String
            Get
                Return ResourceManager.GetString("SP_PagosEmitidosANT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_Prepagos() As String
            Get
                Return ResourceManager.GetString("SP_Prepagos", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_RPT_Fact_Pagos() As String
            Get
                Return ResourceManager.GetString("SP_RPT_Fact_Pagos", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_RPT_FACTURAS_PAGO_ALM_DROGAS() As String
            Get
                Return ResourceManager.GetString("SP_RPT_FACTURAS_PAGO_ALM_DROGAS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_RPT_Zalrevik_Comprobantes() As String
            Get
                Return ResourceManager.GetString("SP_RPT_Zalrevik_Comprobantes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_RPT_PAGOS_SUB() As String
            Get
                Return ResourceManager.GetString("SP_RPT_PAGOS_SUB", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_RPT_PAGOS_SUB2() As String
            Get
                Return ResourceManager.GetString("SP_RPT_PAGOS_SUB2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_RPT_PAGOSEMITIDOSEXCEL() As String
            Get
                Return ResourceManager.GetString("SP_RPT_PAGOSEMITIDOSEXCEL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_RPT_PAGOSRECIBIDOSEXCEL() As String
            Get
                Return ResourceManager.GetString("SP_RPT_PAGOSRECIBIDOSEXCEL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_VALIDANET_FACTURASXPAGOS_RECIBIDOS() As String
            Get
                Return ResourceManager.GetString("SP_VALIDANET_FACTURASXPAGOS_RECIBIDOS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_VALIDANET_PAGOS_RECIBIDOS() As String
            Get
                Return ResourceManager.GetString("SP_VALIDANET_PAGOS_RECIBIDOS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property stamp_up() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("stamp_up", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Suppliers() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Suppliers", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Symbol_Delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Symbol_Delete", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property tabla_valida() As String
            Get
                Return ResourceManager.GetString("tabla_valida", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property tabla_valida_() As String
            Get
                Return ResourceManager.GetString("tabla_valida_", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property tabla_valida_NH() As String
            Get
                Return ResourceManager.GetString("tabla_valida_NH", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Template_Zalrevik_Facturas() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Template_Zalrevik_Facturas", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property TipoContribuyente() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("TipoContribuyente", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property TipoImpuesto() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("TipoImpuesto", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property TipoPagoRetenido() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("TipoPagoRetenido", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property TipoRelacion() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("TipoRelacion", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property unidadmedida() As String
            Get
                Return ResourceManager.GetString("unidadmedida", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property UpdateCredentialsPACInvoiceOne() As String
            Get
                Return ResourceManager.GetString("UpdateCredentialsPACInvoiceOne", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property UsoCFDI() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("UsoCFDI", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property usp_RPT_GENERATABLAPRODUCTOXCLIENTES() As String
            Get
                Return ResourceManager.GetString("usp_RPT_GENERATABLAPRODUCTOXCLIENTES", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property validanet_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("validanet_02", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Verification() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Verification", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property vista() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("vista", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Window_Configuration() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Window_Configuration", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property XML_Data_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("XML_Data_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property ZonasHorarias() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ZonasHorarias", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
    End Module
End Namespace
