' Extends the core product business class to keep the eProduct catalogue in step with operation
' detail lines. Each save routine first matches a line to a stored product by its Identificacion
' through ExisteProducto, which also writes the found Id, or 0, back onto the line. It then
' inserts or updates a CLS_ProductInfo built from the line's fields. CuentaContableProdAutomatico
' works on the same kind of list: it resolves the CxC project connection and the general
' configuration, then creates accounting accounts for stored products that have none. The
' remaining members forward to CLS_ProductoDAO or configure the default subset and the
' CveCtaContable template field.
Imports LORVAVEX.MINETRA.CoreFoundation

Public Class CLS_ProductoBAL
    Inherits CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL
    ''' <summary>
    ''' The constructor creates this DAO, and GetProductoByClaveIdentificacion and
    ''' UpdateFieldsProduct use it. SaveOrUpdate and SaveOrUpdatev2 replace it with a new instance
    ''' on each call.
    ''' </summary>
    Private m_ProductoDAO As CLS_ProductoDAO
    Public ApplicationPath As String = ""
    ''' <summary>
    ''' The code under which GetOrCreateDefaultSubset looks up the default product subset and saves
    ''' it.
    ''' </summary>
    Public Const DefaultSubsetCode = "Subset_Productos"
    Public Sub New()
        m_ProductoDAO = New CLS_ProductoDAO
    End Sub
    Public Function GetProductoByClaveIdentificacion(ByVal Clave As String) As eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo
        Return m_ProductoDAO.GetProductoByClaveIdentificacion(Clave)
    End Function

    ''' <summary>
    ''' Returns only the result of the last Insert or Update in the loop, or 0 for an empty list.
    ''' ObjetoImpuesto is copied on both the insert and the update path.
    ''' </summary>
    Public Overloads Function SaveOrUpdate(ByVal Productos As List(Of CLS_OperacionDetalleInfo)) As Integer
        Try
            m_ProductoDAO = New CLS_ProductoDAO
            Dim nRes As Integer
            For Each Producto As CLS_OperacionDetalleInfo In Productos
                ' ExisteProducto overwrites Producto.Id as a side effect, so each line's Id
                ' changes even though this method never reads it.
                If Not ExisteProducto(Producto) Then
                    nRes = m_ProductoDAO.Insert(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo() With {.Code = Producto.Identificacion, .MeasureUnit = Producto.Unidades,
                                                .Name = Producto.Descripcion, .Price = Producto.ValorUnitario, .ClaveProdServ = Producto.ClaveProdServ, .ClaveUnidad = Producto.ClaveUnidad, .Descuento = CStr(Producto.DescuentoImporte), .ObjetoImpuesto = Producto.ObjetoImp})
                Else
                    ' The stored product is read again only to keep its AccountNumber. The update
                    ' object is otherwise built fresh from the line, and any property not listed
                    ' stays at its default in that new object.
                    Dim oProdExist As eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo = m_ProductoDAO.GetProductoByClaveIdentificacion(Producto.Identificacion)
                    nRes = m_ProductoDAO.Update(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo() With {.AccountNumber = oProdExist.AccountNumber, .Code = Producto.Identificacion, .MeasureUnit = Producto.Unidades,
                                                .Name = Producto.Descripcion, .Price = Producto.ValorUnitario, .ClaveProdServ = Producto.ClaveProdServ, .ClaveUnidad = Producto.ClaveUnidad, .Descuento = CStr(Producto.DescuentoImporte), .ObjetoImpuesto = Producto.ObjetoImp})

                End If
            Next
            Return nRes
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same matching as SaveOrUpdate, but returns the input list with each Id filled in: the new Id
    ''' on insert, the stored Id on update. ObjetoImpuesto is set on update only.
    ''' </summary>
    Public Function SaveOrUpdatev2(ByVal Productos As List(Of CLS_OperacionDetalleInfo)) As List(Of CLS_OperacionDetalleInfo)
        Try
            m_ProductoDAO = New CLS_ProductoDAO
            For Each Producto As CLS_OperacionDetalleInfo In Productos
                If Not ExisteProducto(Producto) Then
                    Producto.Id = m_ProductoDAO.Insert(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo() With {.Code = Producto.Identificacion, .MeasureUnit = Producto.Unidades,
                                                    .Name = Producto.Descripcion, .Price = Producto.ValorUnitario, .ClaveProdServ = Producto.ClaveProdServ, .ClaveUnidad = Producto.ClaveUnidad, .Descuento = CStr(Producto.DescuentoImporte)})
                Else
                    Dim oPRod As eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo = m_ProductoDAO.GetProductoByClaveIdentificacion(Producto.Identificacion)

                    m_ProductoDAO.Update(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo() With {.AccountNumber = oPRod.AccountNumber, .Code = Producto.Identificacion, .MeasureUnit = Producto.Unidades,
                                                .Name = Producto.Descripcion, .Price = Producto.ValorUnitario, .ClaveProdServ = Producto.ClaveProdServ, .ClaveUnidad = Producto.ClaveUnidad, .Descuento = CStr(Producto.DescuentoImporte), .ObjetoImpuesto = Producto.ObjetoImp})
                End If
            Next
            ' The same list instance is returned after being mutated in place, so a caller still
            ' holding the argument also sees the filled-in Ids.
            Return Productos
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Insert-only variant: lines that already exist are left untouched. The result is the last
    ''' insert result, or 0 when nothing was inserted.
    ''' </summary>
    Public Function SaveToFillCatalog(ByVal Productos As List(Of CLS_OperacionDetalleInfo)) As Integer
        Dim nRes As Integer
        For Each Producto As CLS_OperacionDetalleInfo In Productos
            If Not String.IsNullOrEmpty(Producto.Identificacion) Then
                ' A line is skipped only when all three values match. For example, ClaveProdServ
                ' "01010101" with any ClaveUnidad other than "ACT" is still processed.
                If Producto.ClaveProdServ <> "01010101" OrElse Producto.ClaveUnidad <> "ACT" OrElse Producto.Descripcion <> "VENTA" Then
                    If Not ExisteProducto(Producto) Then
                        ' Each insert is bracketed by two Information entries in the Application
                        ' event log under source "Interfase"; the second entry carries the insert
                        ' result.
                        PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("No existe: " & Producto.Identificacion, "Interfase", EventLogEntryType.Information, "Application")

                        ' A blank Codigo is replaced by Identificacion, but the inserted product
                        ' takes its Code from Identificacion in either case.
                        Producto.Codigo = CStr(IIf(Producto.Codigo.Trim = String.Empty, Producto.Identificacion, Producto.Codigo))

                        ' The insert goes through m_ProductDAL rather than m_ProductoDAO, and
                        ' ObjetoImpuesto is not set.
                        nRes = m_ProductDAL.Insert(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo() With {.Code = Producto.Identificacion, .MeasureUnit = Producto.Unidades,
                                                .Name = Producto.Descripcion, .Price = Producto.ValorUnitario, .ClaveProdServ = Producto.ClaveProdServ, .ClaveUnidad = Producto.ClaveUnidad, .Descuento = CStr(Producto.DescuentoImporte)})

                        PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("Salgo Insert: " & Producto.Identificacion & " NRES=" & CStr(nRes), "Interfase", EventLogEntryType.Information, "Application")
                    End If
                End If
            End If
        Next
        Return nRes
    End Function

    ''' <summary>
    ''' Looks the line up by Identificacion using a fresh DAO. On a match it copies the stored Id
    ''' onto the line and returns True; otherwise it resets Id to 0 and returns False, so an Id
    ''' supplied by the caller never survives.
    ''' </summary>
    Private Function ExisteProducto(ByVal ProductoInfo As CLS_OperacionDetalleInfo) As Boolean
        Dim m_productoDao As New CLS_ProductoDAO
        Dim oPRod As eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo = m_productoDao.GetProductoByClaveIdentificacion(ProductoInfo.Identificacion)
        If oPRod IsNot Nothing Then
            ProductoInfo.Id = CInt(oPRod.Id)
            Return True
        Else
            ProductoInfo.Id = 0
            Return False
        End If
    End Function

    ''' <summary>
    ''' This method and the forwarders below each create their own CLS_ProductoDAO and delegate to
    ''' it, independent of m_ProductoDAO.
    ''' </summary>
    Public Shared Sub VerifyDefaultProduct()
        Dim prodDAO As New CLS_ProductoDAO
        prodDAO.VerifyDefaultProduct()
    End Sub

    Public Sub DeleteUnnecessaryFieldsFromTable()
        Dim prodDAO As New CLS_ProductoDAO
        prodDAO.DeleteUnnecessaryFieldsFromTable()
    End Sub
    Public Sub DeleteUnnecessaryFieldsFromTemplate()
        Dim prodDAO As New CLS_ProductoDAO
        prodDAO.DeleteUnnecessaryFieldsFromTemplate()
    End Sub

    Public Function ValidarProductoRecurrente(ByVal clave As String) As Boolean
        Dim prodDAO As New CLS_ProductoDAO
        Return prodDAO.ValidarProductoRecurrente(clave)
    End Function

    ''' <summary>
    ''' Obtiene la estructura del Book Productos
    ''' </summary>
    ''' <param name="_AssemblyName">Nombre del Assembly (Produto Master, Facturación, INVantadiA...)</param>
    ''' <returns>Estructura para un Template</returns>
    Public Overloads Function GetProductsBookStructure(_AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure
        ' Only exposes the inherited GetBookStructure under this name, so the structure returned
        ' is the base class's.
        Return MyBase.GetBookStructure(_AssemblyName)
    End Function
    ''' <summary>
    ''' Obtiene ó crea el subset por defecto de los productos (Subset_Productos)
    ''' </summary>
    Public Function GetOrCreateDefaultSubset() As Integer
        Dim subsetBAL = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        ' subsetInfo is Nothing when no subset with DefaultSubsetCode has been saved yet.
        Dim subsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = subsetBAL.GetSubSetConfiguration(DefaultSubsetCode)

        ' The subset uses the eProduct book as its source, so nothing is saved unless GetId
        ' returns a positive Id for that book.
        Dim BookId As Integer = (New eBOOK.BusinessLayer.CLS_Book()).GetId("eProduct")
        If BookId > 0 Then
            If subsetInfo Is Nothing Then
                subsetInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
            End If
            'Si el Subset puede ser creado o actualizado
            With subsetInfo
                ' Every setting is rewritten on each call, so an existing default subset gets its
                ' title, edit permissions and button flags reset to these values.
                .Code = DefaultSubsetCode
                .Title = "Productos registrados"
                .AllowEdit = True
                .AllowNew = True
                .AllowDelete = True
                .DisplayEmailButton = False
                .DisplayExcelButton = False
                .DisplayPreviewButton = False
                .SourceId = BookId
                .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Book
            End With
            ' Returns whatever Save returns for the new or updated subset.
            Return subsetBAL.Save(subsetInfo)
        Else
            Return 0 'No existe el subset y no se pudo crear, entonces mostrar directo la consulta
        End If
    End Function

    ''' <summary> 
    ''' Actualiza los campos que se hicieron obsoletos.
    ''' </summary>
    Public Sub UpdateFieldsProduct()
        Try
            ' Uses whichever DAO m_ProductoDAO currently holds: the one from the constructor, or
            ' the newer instance left by a save routine.
            m_ProductoDAO.UpdateFieldsProduct()
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Attaches the help entry described as "AYUDA-eCuentas(Nivel8)" to the CveCtaContable header
    ''' field of the eProduct template, and makes that field visible. Only the first matching help
    ''' entry and the first matching field are used; if either is missing, nothing is changed.
    ''' </summary>
    Public Sub cxcCampo_CveCtaContable()
        Dim bkPolizaDetInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()).GetBook("eProduct")
        Dim templateFields As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        Dim idHelp As Integer = 0
        Dim helpBL As New CoreFoundation.eBook.BusinessLayer.CLS_HELP
        Dim helpInfo As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
        helpInfo.Description = "AYUDA-eCuentas(Nivel8)"
        Dim tableHelp As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = helpBL.FindBy(helpInfo)
        If Not tableHelp Is Nothing AndAlso tableHelp.Count > 0 Then
            idHelp = tableHelp(0).Id
        End If
        Try
            If idHelp > 0 Then
                templateFields.FieldName = "CveCtaContable"
                templateFields.SectionType = "E"c
                templateFields.TemplateId = bkPolizaDetInfo.TemplateId
                Dim collTemplateFields As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(templateFields)
                If Not collTemplateFields Is Nothing AndAlso collTemplateFields.Count > 0 Then
                    templateFields = collTemplateFields(0)
                    templateFields.HelpId = idHelp
                    templateFields.Hide = False
                    templateFields.Save()
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Shared Function cxc_ObtenProductosSinCuenta() As DataTable
        Dim m_ProductoDAO As New CLS_ProductoDAO
        Return m_ProductoDAO.cxc_ObtenProductosSinCuenta()
    End Function

    ''' <summary>
    ''' Passes Clave to the DAO's cxc_ObtenProductosByNum_Doc and returns its table.
    ''' </summary>
    Public Function cxc_ObtenProductosByClave(Clave As String) As DataTable
        Dim m_ProductoDAO As New CLS_ProductoDAO
        Return m_ProductoDAO.cxc_ObtenProductosByNum_Doc(Clave)
    End Function
    ''' <summary>
    ''' Creates accounts for stored products that lack an AccountNumber. Any failure, from reading
    ''' the configuration to creating an account, is re-raised with the prefix
    ''' "CuentaContableProdAutomatico: " followed by the original message.
    ''' </summary>
    Public Function CuentaContableProdAutomatico(ByVal Productos As List(Of CLS_OperacionDetalleInfo)) As Integer
        Try
            Dim CveCtaMayor As String = "" : Dim idProyectoCxC As Integer = 0
            Dim m_ProductoDAO As New CLS_ProductoDAO
            ' When no CxC project Id is configured, falls back to the global project code. CInt
            ' raises if that code is not numeric, and the catch then wraps the error.
            If gGeneralConfig.IdSINFProject = 0 Then
                gGeneralConfig.IdSINFProject = CInt(PROCNASA.GLOBAL.CONFIG.ProjectCode)
            End If
            If gGeneralConfig.IdSINFProject > 0 Then
                idProyectoCxC = gGeneralConfig.IdSINFProject
                ' The project is read from the system first. If it is not found there, the license
                ' service is activated and asked for it, and the method raises if both lookups
                ' fail.
                Dim projectInfoSINF As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = (New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project).GetProjectFromSys(idProyectoCxC)
                If projectInfoSINF Is Nothing Then
                    Dim defaultService As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                    defaultService.LicenseServiceActive()
                    projectInfoSINF = defaultService.GetProject(idProyectoCxC)
                End If
                If projectInfoSINF Is Nothing Then Throw New Exception(String.Format("No se encontró el proyecto CxC {0}.", idProyectoCxC))
                ' Overwrites the shared gSinfConnectionString with a connection string built from
                ' the project's eBook server, user, password and database.
                gSinfConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(projectInfoSINF.EbookServer, projectInfoSINF.EbookUser, projectInfoSINF.EbookPassword, projectInfoSINF.EbookDatabase)

                ' Document number 1 of eConfigGral supplies the general configuration, and its
                ' header must have at least one row.
                Dim CGralDocumento As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("eConfigGral"))
                CGralDocumento.SetNumDocto(1)

                If CGralDocumento.dtEnc Is Nothing OrElse CGralDocumento.dtEnc.Rows.Count <= 0 Then Throw New Exception("No encontré el documento [1] en el book eConfigGral.")

                Dim DB As String = "", CCFieldName As String = "", Descripcion As String = "", DescripcionLarga As String = ""
                Dim AltaDetallada As String = "N", ClaveMayorDefault As String = "401.01"
                ' The first header row's CveCtaMayorProdcts must be non-empty and must exist in
                ' the account catalogue. It is then passed to AltaCuenta_Automatica as the major
                ' account.
                CveCtaMayor = CStr(CGralDocumento.dtEnc.Rows(0)("CveCtaMayorProdcts"))
                If String.IsNullOrEmpty(CveCtaMayor) Then Throw New Exception("CveCtaMayorProdcts, vacía en Configuracion General CxC.")
                CveCtaMayor = CveCtaMayor
                ' Fixed arguments for AltaCuenta_Automatica: the book eProduct, the fields
                ' Descripcion and DescripcionLarga, and AltaDetallada "N".
                DB = "eProduct" : CCFieldName = "Descripcion" : Descripcion = "Descripcion" : DescripcionLarga = "DescripcionLarga" : AltaDetallada = "N"

                Dim Catcta As New eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL

                Dim cuentaMayorInfo As eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo

                cuentaMayorInfo = Catcta.GetCuentaInfo(CveCtaMayor)
                If cuentaMayorInfo Is Nothing Then Throw New Exception($"Clave de cuenta mayor {CveCtaMayor.Trim()} configurada no existe en catálogo de cuentas")

                '' POR CADA cuenta
                For Each prodD As CLS_OperacionDetalleInfo In Productos
                    If Not String.IsNullOrEmpty(prodD.Identificacion) Then
                        ' Uses the same skip rule as SaveToFillCatalog: lines with no
                        ' Identificacion, or matching all three fixed values, are ignored.
                        If prodD.ClaveProdServ <> "01010101" OrElse prodD.ClaveUnidad <> "ACT" OrElse prodD.Descripcion <> "VENTA" Then
                            Dim prodInfo As eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo = m_ProductoDAO.GetProductoByClaveIdentificacion(prodD.Identificacion)

                            ' Only products that are already stored and have an empty
                            ' AccountNumber get an account. Lines whose product is not found are
                            ' passed over without error.
                            If prodInfo IsNot Nothing AndAlso String.IsNullOrEmpty(prodInfo.AccountNumber) Then
                                ' The helper table of all accounts is reloaded for each product
                                ' that needs an account.
                                Catcta.HelperDataTable = Catcta.GetCuentasContablesExt("CveCtaContable", "") 'Consultamos todas las cuentas contables
                                ' The dataset is filtered to the product's own document, the one
                                ' whose num_doc equals the product's Id.
                                Dim CCBook As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(DB, $"num_doc>0 and num_doc = {prodInfo.Id}")
                                ' A Nothing result raises an exception, which stops processing of
                                ' the remaining lines.
                                If Catcta.AltaCuenta_Automatica(CCBook, cuentaMayorInfo, CInt(prodInfo.Id), Descripcion, DescripcionLarga, AltaDetallada, ClaveMayorDefault) Is Nothing Then Throw New Exception("La Cuenta no pudo ser dada de alta; favor de dar de alta manual en el Catálogo de Cuentas.")
                            End If
                        End If
                    End If
                Next
            Else
                ' Without a usable project Id, the method raises only when GetSatelliteAlert
                ' returns a non-empty alert. Otherwise it finishes without creating any account.
                Dim aviso As String = GetSatelliteAlert(1, "CxC")
                If Not String.IsNullOrEmpty(aviso) Then Throw New Exception("No se pudo establecer la conexión con el proyecto CxC, no se podrá contabilizar.")
            End If
        Catch ex As Exception
            Throw New Exception("CuentaContableProdAutomatico: " & ex.Message)
        End Try
    End Function

End Class
