#Region " Imports "

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.PROCNASA.BusinessLayer

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
#End Region

''' <summary>
''' Keeps the product catalogue in step with invoice lines and sets up the eProduct book, its
''' default subset and the ledger accounts of its products.
''' </summary>
Public Class CLS_ProductoBAL
    Inherits eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL

    ''' <summary>
    ''' Each save method replaces this with a new instance, so nothing stored on it carries over
    ''' between those calls.
    ''' </summary>
    Private m_ProductoDAO As CLS_ProductoDAO
    Public ApplicationPath As String = ""
    ''' <summary>
    ''' GetOrCreateDefaultSubset looks up and saves the subset under this code. Changing it
    ''' leaves any subset saved under the old code in place and creates a new one.
    ''' </summary>
    Public Const DefaultSubsetCode As String = "Subset_Productos"
    ''' <summary>
    ''' Constructor vacio
    ''' </summary>
    Sub New()
        m_ProductoDAO = New CLS_ProductoDAO
    End Sub

    ''' <summary>
    ''' Agrega o Actualiza un <see cref="Kardex.eBOOK.DefaultBooks.CLS_ProductInfo">producto existente</see>
    ''' </summary>
    ''' <param name="Productos">Productos, Nomna de Retenciones y Totales</param>
    ''' <returns>El numnero de productos actualizados o insertados.</returns>
    ''' <remarks></remarks>
    Public Function SaveOrUpdate(Productos As List(Of CLS_OperacionDetalleInfo)) As Integer
        ' Products are matched by Identificacion only. An unknown key is inserted. A known key
        ' overwrites every mapped field of the stored product and passes its AccountNumber
        ' along unchanged. Only the result of the last Insert or Update is returned, and an
        ' empty list returns 0.
        Try
            Dim NRES As Integer
            m_ProductoDAO = New CLS_ProductoDAO

            For Each itemProducto In Productos
                ' Besides answering, ExisteProducto writes the stored Id, or 0, into
                ' itemProducto.Id.
                If Not ExisteProducto(itemProducto) Then
                    NRES = m_ProductoDAO.Insert(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = itemProducto.Identificacion, .MeasureUnit = itemProducto.Unidades, .Name = itemProducto.Descripcion, .Price = itemProducto.ValorUnitario, .ClaveProdServ = itemProducto.ClaveProdServ, .ClaveUnidad = itemProducto.ClaveUnidad, .Descuento = itemProducto.DescuentoImporte, .ObjetoImpuesto = itemProducto.ObjetoImp})
                Else
                    ' update
                    Dim ProductoInfoActual As eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo
                    ' Read again only so the Update below can pass the stored AccountNumber
                    ' along with the new values.
                    ProductoInfoActual = m_ProductoDAO.GetProductoByClaveIdentificacion(itemProducto.Identificacion)

                    NRES = m_ProductoDAO.Update(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.AccountNumber = ProductoInfoActual.AccountNumber,
                                                .Code = itemProducto.Identificacion, .MeasureUnit = itemProducto.Unidades, .Name = itemProducto.Descripcion,
                                                .Price = itemProducto.ValorUnitario, .ClaveProdServ = itemProducto.ClaveProdServ, .ClaveUnidad = itemProducto.ClaveUnidad,
                                                .Descuento = itemProducto.DescuentoImporte, .ObjetoImpuesto = itemProducto.ObjetoImp})
                End If
            Next
            Return NRES
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Agrega o Actualiza un <see cref="Kardex.eBOOK.DefaultBooks.CLS_ProductInfo">producto existente</see> Y Regresa el DataTable con los productos
    ''' </summary>
    ''' <param name="Productos">Productos, Nomna de Retenciones y Totales</param>
    ''' <returns>DataTable de Productos.</returns>
    ''' <remarks>Este procedimiento se usa únicamente para llenar el catalógo de productos a la hora de hacer la interfase XML.</remarks>
    Public Function SaveOrUpdatev2(Productos As List(Of CLS_OperacionDetalleInfo)) As List(Of CLS_OperacionDetalleInfo)
        ' This matches the same way as SaveOrUpdate but returns the input list with each
        ' item's Id filled in. Existing products get the stored Id from ExisteProducto and new
        ' ones get the Insert result. Update results are not returned.
        Try
            Dim NRES As Integer
            m_ProductoDAO = New CLS_ProductoDAO

            For Each itemProducto In Productos
                If Not ExisteProducto(itemProducto) Then
                    ' Id takes whatever Insert returns, so callers reading Id afterwards
                    ' depend on Insert returning the new key.
                    itemProducto.Id = m_ProductoDAO.Insert(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = itemProducto.Identificacion, .MeasureUnit = itemProducto.Unidades, .Name = itemProducto.Descripcion, .Price = itemProducto.ValorUnitario, .ClaveProdServ = itemProducto.ClaveProdServ, .ClaveUnidad = itemProducto.ClaveUnidad, .Descuento = itemProducto.DescuentoImporte})
                Else
                    ' update
                    Dim ProductoInfoActual As eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo
                    ProductoInfoActual = m_ProductoDAO.GetProductoByClaveIdentificacion(itemProducto.Identificacion)

                    NRES = m_ProductoDAO.Update(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.AccountNumber = ProductoInfoActual.AccountNumber,
                                                .Code = itemProducto.Identificacion, .MeasureUnit = itemProducto.Unidades, .Name = itemProducto.Descripcion,
                                                .Price = itemProducto.ValorUnitario, .ClaveProdServ = itemProducto.ClaveProdServ, .ClaveUnidad = itemProducto.ClaveUnidad,
                                                .Descuento = itemProducto.DescuentoImporte, .ObjetoImpuesto = itemProducto.ObjetoImp})
                End If
            Next
            Return Productos
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Inserta los productos en el catálogo de productos.
    ''' </summary>
    ''' <param name="Productos"></param>
    ''' <returns></returns>
    ''' <remarks>Este procedimiento se usa únicamente para llenar el catalógo de productos a la hora de hacer la interfase XML.</remarks>
    Public Function SaveToFillCatalog(Productos As List(Of CLS_OperacionDetalleInfo)) As Integer
        ' Insert only: existing products are left untouched, items without Identificacion are
        ' skipped and the generic VENTA line is never added. Returns the last Insert result,
        ' or 0 when nothing was inserted.
        Dim NRES As Integer
        For Each itemProducto In Productos
            If Not String.IsNullOrEmpty(itemProducto.Identificacion) Then
                'Evito que se dé de alta el producto genérico "VENTA",
                'este no se muestra en pantalla.
                If itemProducto.ClaveProdServ = "01010101" AndAlso itemProducto.ClaveUnidad = "ACT" AndAlso itemProducto.Descripcion = "VENTA" Then
                    Continue For
                End If

                If Not ExisteProducto(itemProducto) Then
                    ' Each missing product writes two Information entries to the Application
                    ' event log, one before the insert and one after.
                    CLS_EventLog.WriteToEventLog(String.Concat("No existe: ", itemProducto.Identificacion), "Interfase", EventLogEntryType.Information, "Application")
                    ' Codigo falls back to Identificacion when blank. This changes only the
                    ' item, because the inserted product takes its Code from Identificacion.
                    itemProducto.Codigo = IIf(itemProducto.Codigo.Trim = String.Empty, itemProducto.Identificacion, itemProducto.Codigo)
                    ' This insert goes through the inherited m_ProductDAL, not through
                    ' m_ProductoDAO.
                    NRES = m_ProductDAL.Insert(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = itemProducto.Identificacion, .MeasureUnit = itemProducto.Unidades, .Name = itemProducto.Descripcion, .Price = itemProducto.ValorUnitario, .ClaveProdServ = itemProducto.ClaveProdServ, .ClaveUnidad = itemProducto.ClaveUnidad, .Descuento = itemProducto.DescuentoImporte})
                    CLS_EventLog.WriteToEventLog(String.Concat("Salgo Insert: ", itemProducto.Identificacion, " NRES=", NRES), "Interfase", EventLogEntryType.Information, "Application")
                End If
            End If
        Next
        Return NRES
    End Function

    ''' <summary>
    ''' Looks the product up by Identificacion and leaves the stored Id on the input when found,
    ''' or 0 when not. Callers that pass the same object on depend on this side effect.
    ''' </summary>
    Private Function ExisteProducto(ProductoInfo As CLS_OperacionDetalleInfo) As Boolean
        Dim ProductoDAO As New CLS_ProductoDAO
        Dim prodInfo As eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo
        prodInfo = ProductoDAO.GetProductoByClaveIdentificacion(ProductoInfo.Identificacion)
        If Not prodInfo Is Nothing Then
            ProductoInfo.Id = prodInfo.Id
            Return True
        Else
            ProductoInfo.Id = 0
            Return False
        End If
    End Function

    Public Shared Sub VerifyDefaultProduct()
        Dim ProductoDAO As New CLS_ProductoDAO
        ProductoDAO.VerifyDefaultProduct()
    End Sub

    ''' <summary>
    ''' Realiza la eliminación de campos innecesarios del producto, estos se
    ''' eliminan tanto de la tabla como de las configuraciones del book y la plantilla
    ''' </summary>
    ''' <remarks>
    ''' _ClaveProdServ
    ''' _ClaveUnidad
    ''' </remarks>
    Public Sub DeleteUnnecessaryFieldsFromTable()
        Dim ProductoDAO As New CLS_ProductoDAO
        ProductoDAO.DeleteUnnecessaryFieldsFromTable()
    End Sub

    ''' <summary>
    ''' Elimina unicamente las configuraciones (template fields) del book y 
    ''' la plantilla
    ''' </summary>
    Public Sub DeleteUnnecessaryFieldsFromTemplate()
        Dim ProductoDAO As New CLS_ProductoDAO
        ProductoDAO.DeleteUnnecessaryFieldsFromTemplate()
    End Sub

    ''' <summary>
    ''' Valida si un producto es recurrente o no
    ''' </summary>
    ''' <param name="clave"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ValidarProductoRecurrente(clave As String) As Boolean
        Dim ProductoDAO As New CLS_ProductoDAO
        Return ProductoDAO.ValidarProductoRecurrente(clave)
    End Function

    Public Function GetProductsBookStructure(_AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure
        Return MyBase.GetBookStructure(_AssemblyName)
    End Function


    ''' <summary>
    ''' Crea o actualiza el subset por defecto para el libro de productos.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetOrCreateDefaultSubset() As Integer
        ' Saving also overwrites the title, buttons and source of an existing subset, so
        ' manual changes to these settings are reset on every call.
        Dim subsetBO As New eBook.BusinessLayer.InternalBooks.CLS_SubSet
        Dim subsetInfo As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = subsetBO.GetSubSetConfiguration(DefaultSubsetCode)

        Dim bookBO As New eBOOK.BusinessLayer.CLS_Book
        Dim productBookID As Integer = bookBO.GetId("eProduct")
        ' Without an eProduct book nothing is saved and the function returns 0, because
        ' Nothing converts to 0 for Integer.
        If productBookID > 0 Then
            If subsetInfo Is Nothing Then
                subsetInfo = New eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
            End If
            With subsetInfo
                .Code = DefaultSubsetCode
                .Title = "Productos registrados"
                .AllowEdit = True
                .AllowNew = True
                .AllowDelete = True
                .DisplayEmailButton = False
                .DisplayExcelButton = False
                .DisplayPreviewButton = False
                .SourceId = productBookID
                .SourceType = eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Query
            End With
            Return subsetBO.Save(subsetInfo)
        End If
        Return Nothing
    End Function

    Public Sub UpdateFieldsProduct()
        Try
            '1.Valida si ya se hicieron los cambios del campo ClaveProdServ a MetodoPago
            'si se hizieron se llama el la funcion CambiosFacturak el cual:
            '1.1 add en el book productos exatamente 2 columna en el libro  ClaveProdServ , ClaveUnidad
            '1.2 tabla del book se cambia el nombre columnas _ClaveProdServ  que hacen referenecia a la columna ClaveProdServ
            '1.3 en la consulta que hace referencia a esta columna se cambiar _ClaveProdServ a ClaveProdServ.
            '2 Se eliminaria si hay columans ClaveProdServ , ClaveUnidad
            'actualiza QUERY campos de la tabla eFact_productos
            m_ProductoDAO.UpdateFieldsProduct()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Links the CveCtaContable header field of the eProduct template to the first help entry
    ''' described "AYUDA-eCuentas(Nivel8)" and makes the field visible. If either the help entry
    ''' or the field is missing, nothing changes.
    ''' </summary>
    Public Sub cxcCampo_CveCtaContable()
        '1. Obtengo la plantilla de los productos (eProduct)
        '2. Obtengo el Id de la ayuda de cuentas
        '3. En el campo CveCtaContable asigno esa ayuda
        Dim bookBO As New eBOOK.BusinessLayer.CLS_Book
        Dim productBook = bookBO.GetBook("eProduct")
        Dim TEBO As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        Dim tabID As Integer = 0
        Dim hlpb As New CoreFoundation.eBook.BusinessLayer.CLS_HELP
        Dim hlptit As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
        hlptit.Description = "AYUDA-eCuentas(Nivel8)"
        Dim hlpd As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo)
        hlpd = hlpb.FindBy(hlptit)
        If Not hlpd Is Nothing AndAlso hlpd.Count > 0 Then
            tabID = hlpd(0).Id
        End If
        Try
            If tabID > 0 Then
                TEBO.FieldName = "CveCtaContable"
                TEBO.SectionType = "E"
                TEBO.TemplateId = productBook.TemplateId
                Dim FIELDCOLL = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(TEBO)
                If Not FIELDCOLL Is Nothing AndAlso FIELDCOLL.Count > 0 Then
                    TEBO = FIELDCOLL.Item(0)
                    TEBO.HelpId = tabID
                    TEBO.Hide = False
                    TEBO.Save()
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Obtiene los productos que no tienen asociada una cuenta
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function cxc_ObtenProductosSinCuenta() As DataTable
        Dim m_PartnerDAO As New CLS_ProductoDAO
        Return m_PartnerDAO.cxc_ObtenProductosSinCuenta()
    End Function
    Public Function cxc_ObtenProductosByClave(ByVal Clave As String) As DataTable
        Dim m_PartnerDAO As New CLS_ProductoDAO
        Return m_PartnerDAO.cxc_ObtenProductosByNum_Doc(Clave)
    End Function
    ''' <summary>
    ''' Genera las cuentas automáticas para los productos que no tienen cuenta asociada
    ''' </summary>
    ''' <param name="Productos"></param>
    ''' <returns>Id del documento de cuenta contable asociado a la cuenta</returns>
    ''' <remarks></remarks>
    Public Function CuentaContableProdAutomatico(Productos As List(Of CLS_OperacionDetalleInfo)) As Integer
        ' Creates a ledger account under the configured major account for each listed product
        ' that is stored but has no AccountNumber. Any failure is rethrown carrying only the
        ' message, prefixed "CuentaContableProdAutomatico: ", and accounts created before the
        ' failure stay in place.
        Try
            Dim CveCtaMayor As String = ""
            Dim IdProyectoCxc As Integer = 0
            Dim m_ProductoDAO As New CLS_ProductoDAO
            'Validando existencia del proyecto cxc asociado 
            If gGeneralConfig.IdSINFProject = 0 Then
                gGeneralConfig.IdSINFProject = LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode
            End If
            If gGeneralConfig.IdSINFProject > 0 Then
                IdProyectoCxc = gGeneralConfig.IdSINFProject
                Dim sqlProy As New CLS_Project
                Dim proyInfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = sqlProy.GetProjectFromSys(IdProyectoCxc)
                ' Falls back to the license service when the project is not found through
                ' GetProjectFromSys.
                If proyInfo Is Nothing Then
                    Dim proxy As New CLS_LicenseServiceProxy
                    proxy.LicenseServiceActive()
                    proyInfo = proxy.GetProject(IdProyectoCxc)
                End If
                If proyInfo Is Nothing Then
                    Throw New Exception(String.Format("No se encontró el proyecto CxC {0}.", IdProyectoCxc))
                End If

                ' This sets the global gSinfConnectionString, so data access that runs after
                ' this call uses this project's database.
                gSinfConnectionString = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(proyInfo.EbookServer, proyInfo.EbookUser, proyInfo.EbookPassword, proyInfo.EbookDatabase)
                'Obtengo cuenta mayor del Documento No. 1 del Book eConfigGral
                Dim doc_eConfigGral As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(New eBOOK.BusinessLayer.CLS_Book().GetBook("eConfigGral"))
                ' The major account is read from document 1 of eConfigGral. If that document
                ' has no header row, no product gets an account and no error is raised.
                doc_eConfigGral.SetNumDocto(1)
                If Not doc_eConfigGral.dtEnc Is Nothing AndAlso doc_eConfigGral.dtEnc.Rows.Count > 0 Then
                    Dim bookp As String = "" 'Book padre
                    Dim pKey As String = "" '1er campo a evaluar
                    Dim dKey As String = "" '2do  campo a evaluar
                    Dim replPC As String = "N" 'No reemplazar la cta projects 
                    Dim tabDC As String = "401.01" 'TAB Deudora Construida
                    Dim cc As String = doc_eConfigGral.dtEnc.Rows(0)("CveCtaMayorProdcts")
                    If Not String.IsNullOrEmpty(cc) Then
                        CveCtaMayor = cc
                    Else
                        Throw New Exception("CveCtaMayorProdcts, vacía en Configuracion General CxC.")
                    End If
                    'Book padre
                    bookp = "eProduct"
                    'Campo 1 a evaluar, "pKey"
                    pKey = "Descripcion"
                    'Campo 2 a evaluar, "dKey"
                    dKey = "DescripcionLarga"
                    'No reemplazar la cta projects
                    replPC = "N"

                    Dim mgr = New eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL()

                    Dim OctaMayorinfo = mgr.GetCuentaInfo(CveCtaMayor)
                    ' Checked once before the loop, so no product is processed against a major
                    ' account missing from the catalogue.
                    If OctaMayorinfo Is Nothing Then
                        Throw New Exception(String.Format("Clave de cuenta mayor {0} configurada no existe en catálogo de cuentas", CveCtaMayor.Trim))
                    End If

                    For Each itemProducto In Productos
                        ' The VENTA exclusion applies only to items that have an
                        ' Identificacion. Items without one still go to the lookup below.
                        If Not String.IsNullOrEmpty(itemProducto.Identificacion) Then
                            'Evito que se dé de alta el producto genérico "VENTA",
                            'este no se muestra en pantalla.
                            If itemProducto.ClaveProdServ = "01010101" AndAlso itemProducto.ClaveUnidad = "ACT" AndAlso itemProducto.Descripcion = "VENTA" Then
                                Continue For
                            End If
                        End If

                        Dim prodInfo As eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo
                        prodInfo = m_ProductoDAO.GetProductoByClaveIdentificacion(itemProducto.Identificacion)
                        ' Products not found in the catalogue, or that already have an
                        ' account, are skipped.
                        If Not prodInfo Is Nothing AndAlso String.IsNullOrEmpty(prodInfo.AccountNumber) Then
                            'Obtiene las propiedades de la Tabla Deudora Construida
                            mgr.HelperDataTable = mgr.GetCuentasContablesExt(Nothing)
                            ' For example, product Id 15 gives the filter "num_doc>0 and
                            ' num_doc = 15", which selects only that product's document.
                            Dim bookDset = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(bookp, String.Format("num_doc>0 and num_doc = {0}", prodInfo.Id))

                            Dim ctas = mgr.AltaCuenta_Automatica(bookDset, OctaMayorinfo, prodInfo.Id, pKey, dKey, replPC, tabDC)
                            ' The first product whose account cannot be created stops the
                            ' loop, and later products are not processed.
                            If ctas Is Nothing Then
                                Throw New Exception("La Cuenta no pudo ser dada de alta; favor de dar de alta manual en el Catálogo de Cuentas.")
                            End If
                        End If
                    Next
                End If
            Else 'Error, no hay conexión al proyecto
                ' Without a project this method fails only when GetSatelliteAlert returns text
                ' for CxC. Otherwise it returns without creating any account.
                If Not String.IsNullOrEmpty(GetSatelliteAlert(GestionEmpresarial, "CxC")) Then
                    Throw New Exception("No se pudo establecer la conexión con el proyecto CxC, no se podrá contabilizar.")
                End If
            End If
        Catch ex As Exception
            Throw New Exception("CuentaContableProdAutomatico: " & ex.Message)
        End Try
    End Function
End Class
