' Sets up the CartaPorte satellite's database and user interface inside the host framework by
' overriding the assembly hooks of CLS_AssemblyStructure. GetDefaultBookStruct gathers, in a fixed
' order, one book structure per catalog, configuration or Carta Porte complement class, nearly all
' tagged with the assembly name. ExecuteAssemblyBookStructure opens a CLS_CHKConnections set,
' publishes it through SqlHelper.CHKConnections and runs the base implementation. It then runs an
' ordered chain of fixes, table changes, default records, subsets, stored procedures, reports,
' help books, labels, menus and ribbon entries, committing at the end or rolling back when
' anything throws. Progress text flows through SetStatusMessage into ProgressTable and out to
' listeners via OnStatusMessageChange.
Imports System.Data.SqlClient
Imports CartaPorteCore.BusinessLayer.Catalogos
Imports CartaPorteCore.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.CLS_tcCFDITypes
Imports LORVAVEX.PROCNASA.Clases
Imports LORVAVEX.PROCNASA.DataAccess

Namespace BusinessLayer
''' <summary>
''' Every override below keys its work on GetAssemblyName, so that single string ties the books,
''' menus, ribbon page and satellite fix in this class together.
''' </summary>
Public Class CLS_CHK_BAL : Inherits CLS_AssemblyStructure

#Region "Comunicación con otras Capas"
    ''' <summary>
    ''' Raised only by SetStatusMessage, with Nothing as the EventArgs, so handlers must read the
    ''' current text from ProgressTable rather than from the event arguments.
    ''' </summary>
    Public Event OnStatusMessageChange As EventHandler

#End Region

#Region "Miembros Heredados de la Capa de Negocios"
    ''' <summary>
    ''' This value is passed to almost every book structure, menu item, ribbon call and the
    ''' satellite-name fix, and it also builds the launched executable name in VerifyMenu. Changing
    ''' it changes all of those keys at once.
    ''' </summary>
    Public Overrides Function GetAssemblyName() As String
      Return "CartaPorte"
    End Function

    ''' <summary>
    ''' Returns the same text as GetAssemblyName.
    ''' </summary>
    Public Overrides Function GetAssemblyDescription() As String
      Return "CartaPorte"
    End Function

    ''' <summary>
    ''' No icon is supplied for the assembly itself; the menu options in VerifyMenu carry their own
    ''' icons from My.Resources.
    ''' </summary>
    Public Overrides Function GetAssemblyIcon() As Drawing.Image
      Return Nothing
    End Function

    ''' <summary>
    ''' Whatever this returns is passed unchanged as the URL argument of every CreateMenuOption call
    ''' in VerifyMenu.
    ''' </summary>
    Public Overrides Function GetAssemblyUrl() As String
      Return ""
    End Function

    ''' <summary>
    ''' Builds the list by appending one entry per call, so list order equals call order. Company
    ''' info comes first, then the general invoicing books, the SAT catalogs, the Carta Porte
    ''' catalogs, the complement books, the helper books and the trailing configuration books. A new
    ''' book is added by appending one more GetBookStructure result in the right group.
    ''' </summary>
    Public Overrides Function GetDefaultBookStruct() As System.Collections.Generic.List(Of CLS_BookStructure)
      Dim vReturn As New List(Of CLS_BookStructure)

      Dim vCompaniaBAL As New DefaultBooks.CLS_CompaniaBAL
      vReturn.Add(vCompaniaBAL.GetCompanyInfoBookStructure(Me.GetAssemblyName))

      ' This call and the next take no argument, unlike the other book calls, which all receive
      ' the assembly name.
      Dim vTipoComprobanteBAL As New CLS_TipoComprobanteBAL
      vReturn.Add(vTipoComprobanteBAL.GetTipoOperacionBookStructure)

      Dim vTipoOperacionBAL As New CLS_TipoOperacionBAL
      vReturn.Add(vTipoOperacionBAL.GetTipoOperacionBookStructure)

      Dim vSucursalBAL As New CLS_SucursalBAL
      vReturn.Add(vSucursalBAL.GetSucursalesBookStructure(Me.GetAssemblyName))

      Dim vCertificateBAL As New CLS_CertificadoBAL
      vReturn.Add(vCertificateBAL.GetCertificateBookStructure(Me.GetAssemblyName))

      Dim vSerieBAL As New CLS_SerieBAL
      vReturn.Add(vSerieBAL.GetSeriesBookStructure(Me.GetAssemblyName))

      ' CLS_GeneralConfigBAL here and CLS_GeneralConfig_BAL further down are separate classes, and
      ' each adds its own entry.
      Dim vGeneralConfigBAL As New CLS_GeneralConfigBAL
      vReturn.Add(vGeneralConfigBAL.GetBookStructure(Me.GetAssemblyName))

      Dim vSucursalDefaultBooks As New DefaultBooks.Sucursal
      vReturn.Add(vSucursalDefaultBooks.GetSucursalBookStructure(Me.GetAssemblyName))

      Dim vClientDefaultBooks As New Client
      vReturn.Add(vClientDefaultBooks.GetClientsBookStructure(Me.GetAssemblyName))

      Dim vProductCategoryBAL As New DefaultBooks.CLS_ProductCategoryBAL
      vReturn.Add(vProductCategoryBAL.GetBookStructure(Me.GetAssemblyName))

      Dim vProductBAL As New CLS_ProductBAL
      vReturn.Add(vProductBAL.GetBookStructure(Me.GetAssemblyName))

      Dim vFoliosControlBAL As New CLS_FoliosControlBAL
      vReturn.Add(vFoliosControlBAL.GetBookStructure(Me.GetAssemblyName))

      Dim vRelationsTypeBAL As New CLS_TipoRelacionBAL
      vReturn.Add(vRelationsTypeBAL.GetBookStructure(Me.GetAssemblyName))

      Dim vDocumentRelationBAL As New CLS_DocumentoRelacionBAL
      vReturn.Add(vDocumentRelationBAL.GetBookStructure(Me.GetAssemblyName))

      ' Called through the type itself, with no instance created, unlike its neighbours.
      vReturn.Add(CLS_ConfiguracionPacBAL.GetBookStructure(Me.GetAssemblyName))

      Dim vSerieControlBAL As New CLS_UserSerieBAL
      vReturn.Add(vSerieControlBAL.GetBookStructure(Me.GetAssemblyName))

      Dim vSucursalControlBAL As New CLS_UserSucursalBAL
      vReturn.Add(vSucursalControlBAL.GetBookStructure(Me.GetAssemblyName))

      Dim vQrCodeBAL As New CLS_QRCodeBAL
      vReturn.Add(vQrCodeBAL.GetBookStructure(Me.GetAssemblyName))

      Dim vDesgloseFacCancelBAL As New CLS_FacturasCancelacion_BAL
      vReturn.Add(vDesgloseFacCancelBAL.GetBookStructure(Me.GetAssemblyName))

      Dim vIsoExtensionBAL As New DefaultBooks.CLS_Currency
      vReturn.Add(vIsoExtensionBAL.GetBookStructure(Me.GetAssemblyName))

      Dim vAddendaTypeBAL As New CLS_AddendaTypeBAL
      vReturn.Add(vAddendaTypeBAL.GetBookStructure(Me.GetAssemblyName))

      Dim vAddendaBAL As New CLS_AddendaBAL
      vReturn.Add(vAddendaBAL.GetBookStructure(Me.GetAssemblyName))

      Dim vMailAccountBAL As New CLS_EmailRulerBAL
      vReturn.Add(vMailAccountBAL.GetBookStructure(Me.GetAssemblyName))

      Dim vMailTemplateBAL As New CLS_MailTemplateBAL
      vReturn.Add(vMailTemplateBAL.GetEmailBookStructure(Me.GetAssemblyName))

      Dim vPrintBookBAL As New CLS_PrintTemplateBAL
      vReturn.Add(vPrintBookBAL.GetPrintTemplatesBookStructure(Me.GetAssemblyName))

      Dim vPrintRuleBAL As New CLS_PrintRuleBAL
      vReturn.Add(vPrintRuleBAL.GetPrintRulesBookStructure(Me.GetAssemblyName))

#Region "Catálogos del SAT"
      ' All catalog objects are created first and their structures appended afterwards in the same
      ' order. The list therefore gets these catalogs in declaration order, from Aduana through
      ' FraccionArancelaria.
      Dim vCFDIAduanaBAL As New Business.CLS_CFDIAduanaBAL
      Dim vCFDIClaveProdServBAL As New Business.CLS_CFDIClaveProdServBAL
      Dim vCFDIClaveUnidadBAL As New Business.CLS_CFDIClaveUnidadBAL
      Dim vCFDICodigoPostalBAL As New Business.CLS_CFDICodigoPostalBAL
      Dim vCFDICodigoPostal2BAL As New Business.CLS_CFDICodigoPostal2BAL
      Dim vCFDIFormaPagoBAL As New Business.CLS_CFDIFormaPagoBAL
      Dim vCFDIImpuestoBAL As New Business.CLS_CFDIImpuestoBAL
      Dim vCFDIMetodoPagoBAL As New Business.CLS_CFDIMetodoPagoBAL
      Dim vCFDIMonedaBAL As New Business.CLS_CFDIMonedaBAL
      Dim vCFDINumPedimentoAduanaBAL As New Business.CLS_CFDINumPedimentoAduanaBAL
      Dim vCFDIPaisBAL As New Business.CLS_CFDIPaisBAL
      Dim vCFDIPatenteAduanalBAL As New Business.CLS_CFDIPatenteAduanalBAL
      Dim vCFDIRegimenFiscalBAL As New Business.CLS_CFDIRegimenFiscalBAL
      Dim vCFDITipoComprobanteBAL As New Business.CLS_CFDITipoComprobanteBAL
      Dim vCFDITipoFactorBAL As New Business.CLS_CFDITipoFactorBAL
      Dim vCFDITipoRelacionBAL As New Business.CLS_CFDITipoRelacionBAL
      Dim vCFDIUsoCfdiBAL As New Business.CLS_CFDIUsoCfdiBAL
      Dim vCFDIExportacionBAL As New CLS_CFDIExportacionBAL
      Dim vCFDIPeriodocidadBAL As New CLS_CFDIPeriodicidadBAL
      Dim vCFDIMesesBAL As New CLS_CDFIMesesBAL
      Dim vCFDIObjetoImpuestoBAL As New Business.CLS_CFDIObjetoImpuestoBAL
      Dim vCFDIColoniasBAL As New Business.CLS_CCEColoniaBAL
      Dim vCFDIEstadosBAL As New Business.CLS_CCEEstadoBAL
      Dim vCFDIIncotermBAL As New Business.CLS_CCEIncotermBAL
      Dim vCFDILocalidadBAL As New Business.CLS_CCELocalidadBAL
      Dim vCFDIMotivoTrasladoBAL As New Business.CLS_CCEMotivoTrasladoBAL
      Dim vCFDIMunicipioBAL As New Business.CLS_CCEMunicipioBAL
      Dim vCFDIUnidadAduanaBAL As New Business.CLS_CCEUnidadAduanaBAL
      Dim vCFDIFraccionArancelariaBAL As New Business.CLS_CCEFraccionArancelariaBAL

      ' Each SAT catalog contributes exactly one entry; the Localidad, Municipio and Colonia
      ' classes here are the CCE ones, distinct from the Carta Porte classes of the same names
      ' added in the next region.
      vReturn.Add(vCFDIAduanaBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIClaveProdServBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIClaveUnidadBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDICodigoPostalBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDICodigoPostal2BAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIFormaPagoBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIImpuestoBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIMetodoPagoBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIMonedaBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDINumPedimentoAduanaBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIPaisBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIPatenteAduanalBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIRegimenFiscalBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDITipoComprobanteBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDITipoFactorBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDITipoRelacionBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIUsoCfdiBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIExportacionBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIPeriodocidadBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIMesesBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIObjetoImpuestoBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIColoniasBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIEstadosBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIIncotermBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDILocalidadBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIMotivoTrasladoBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIMunicipioBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIUnidadAduanaBAL.GetBookStructure(Me.GetAssemblyName))
      vReturn.Add(vCFDIFraccionArancelariaBAL.GetBookStructure(Me.GetAssemblyName))
#End Region

#Region " Catálogos Carta Porte "
      ' From here on each object is created inline and used once, because nothing else in this
      ' method needs it afterwards.
      vReturn.Add(New CLS_ClaveProdServCP_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_ClaveProdSTCC_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_ClaveTipoCarga_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_ClaveUnidadPeso_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_ConfigAutoTransporte_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_Contenedor_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_ContenedorMaritimo_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_CveTransporte_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_DerechosDePaso_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_Estaciones_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_MaterialPeligroso_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_NumAutorizacionNaviero_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_SubTipoRem_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_TipoCarro_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_TipoDeServicio_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_TipoEmbalaje_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_TipoEstacion_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_TipoPermiso_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_CodigoTransporteAereo_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_ConfigMaritima_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_Localidad_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_Municipio_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_Colonia_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_TipoDeTrafico_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_ParteTransporte_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_FiguraTransporte_BAL().GetBookStructure(GetAssemblyName()))
      ' The catalog-versions book is the last entry of this catalog group.
      vReturn.Add(New CLS_CartaPorteCatalogosVersiones_BAL().GetBookStructure(GetAssemblyName()))
#End Region

      'Complemento de Carta Porte
      vReturn.Add(New CLS_CartaPorteOperador_BAL().GetBookStructure(GetAssemblyName()))
      ' These complement books follow the catalogs. CLS_ComplementoCartaPorte_BAL closes the group
      ' after the per-section books for parties, transport modes, locations and goods.
      vReturn.Add(New CLS_CartaPortePropietario_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_CartaPorteArrendatario_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_CartaPorteNotificado_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_CartaPortePedimento_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_CartaPorteGuiaIdentificacion_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_CartaPorteAutoTransporteFederal_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_CartaPorteTransporteMaritimo_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_CartaPorteTransporteAereo_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_CartaPorteTransporteFerroviario_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_CartaPorteTransporteFerroviarioCarro_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_CartaPorteUbicacion_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_CartaPorteMercancia_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_ComplementoCartaPorte_BAL().GetBookStructure(GetAssemblyName()))

      'Ayudas Operador
      vReturn.Add(New CLS_eOperador_BAL().GetBookStructure(GetAssemblyName()))
      ' The e-prefixed classes form a separate helper group, and several of them are set up again
      ' later by VerifySubConjuntos and CreateHelpBooks.
      vReturn.Add(New CLS_ePropietario_BAL().GetBookStructure(GetAssemblyName()))            'Propietario del Vehículo- Rem
      vReturn.Add(New CLS_eArrendatario_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_eNotificado_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_eUbicacion_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_eAutoTransporteFederal_BAL().GetBookStructure(GetAssemblyName()))
      vReturn.Add(New CLS_eMercancia_BAL().GetBookStructure(GetAssemblyName()))

      vReturn.Add(New CLS_EDICartaPorte_BAL().GetBookStructure(GetAssemblyName()))

      vReturn.Add(New CLS_GeneralConfig_BAL().GetBookStructure(GetAssemblyName()))

      vReturn.Add(New CLS_AyudasGenerales_BAL().GetBookStructure(GetAssemblyName()))

      vReturn.Add(New CLS_RelacionSerieIntegrador_BAL().GetBookStructure(GetAssemblyName()))

      vReturn.Add(New CLS_ConfiguracionBAL().GetBookStructure(GetAssemblyName()))

      ' Referenced by its fully qualified name, while the other classes in this method rely on the
      ' imported namespaces.
      vReturn.Add(New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_BitacoraWelvoNiaBAL().GetBookStructure(GetAssemblyName()))

      Return vReturn
    End Function

    ''' <summary>
    ''' Runs all setup inside one CLS_CHKConnections scope and returns the base class's result, or 0
    ''' when no connection was obtained. The order of steps matters: the base books are processed
    ''' first, then fixes and table changes, then default data, then objects that depend on them,
    ''' and commit happens only after VerifyRibbon completes. Any exception rolls back and surfaces
    ''' as a new Exception.
    ''' </summary>
    Public Overrides Function ExecuteAssemblyBookStructure() As Integer
      Dim vReturn As Integer = 0
      Dim vChkConnections As New CLS_CHKConnections
      Try
        ' Connections and transactions must exist before the reflection check below inspects them.
        vChkConnections.StartConnectionsAndTransactions()

        ' Reads every public property of the connections object by reflection. If all are Nothing,
        ' no connection was opened and the method returns 0 without touching SqlHelper or the
        ' database. A type with no public properties also ends here, because All over an empty
        ' sequence is True.
        If vChkConnections.GetType.GetProperties.All(Function(p) p.GetValue(vChkConnections) Is Nothing) Then
          Return vReturn
        End If

        ' Publishes the open connections on SqlHelper before any data work, so every step below
        ' runs after this assignment.
        SqlHelper.CHKConnections = vChkConnections

        ' The base result becomes this method's return value; the steps after it only affect the
        ' return by throwing.
        vReturn = MyBase.ExecuteAssemblyBookStructure()

        'Fixes

        SetStatusMessage("Realizando ajustes...")
        ' The satellite-name fix runs before the invoice control table and the other table changes
        ' that follow.
        Fixes()
        CLS_InvoiceControlBAL.CreateInvoiceControlTable()

        SetStatusMessage("Ajustando books...")
        ' From here to the next status message, each call adjusts an existing table's fields,
        ' before any default records are checked.
        CLS_ComprobanteCartaPorte_BAL.VerifyDataBase()

        Dim vCertificado As New CLS_CertificadoBAL
        ' The certificate table is altered before its fields are checked, so CheckFields sees the
        ' altered table.
        vCertificado.AlterTableCertificateTable()
        vCertificado.CheckFields()

        Dim vCFDIType As New CLS_TipoComprobanteBAL
        ' vCFDIType is kept and reused below for VerifyDefaultCFDTypes, after the other table
        ' changes have run.
        vCFDIType.AlterTableFieldReport()

        CLS_QRCodeBAL.AlterTableFieldQRCode()

        Dim vAddenda As New CLS_AddendaBAL
        vAddenda.AlterTableFieldAddenda()

        Dim vTemplate As New CLS_PrintTemplateBAL
        vTemplate.AlterTableFieldTemplate()

        SetStatusMessage("Verificando registros default...")
        ' Default records are checked only after all table changes above, so inserts meet the
        ' altered tables.
        vCFDIType.VerifyDefaultCFDTypes()

        Dim vOpType As New CLS_TipoOperacionBAL
        ' CLS_TipoOperacionBAL has a method of the same name, VerifyDefaultCFDTypes, called on its
        ' own instance.
        vOpType.VerifyDefaultCFDTypes()

        CLS_ClienteBAL.VerifyDefaultClients()

        Dim vCategoryBAL As New DefaultBooks.CLS_ProductCategoryBAL
        vCategoryBAL.VerifyDefaultCategories()

        ' Runs after VerifyDefaultCategories, so default product checks come after default
        ' categories.
        CLS_ProductoBAL.VerifyDefaultProduct()

        CLS_ConfiguracionPacBAL.DefaultValue()

        Dim vTipoRelacion As New CLS_TipoRelacionBAL
        vTipoRelacion.VerifyDefault()

        Dim vAyudasGenerales As New CLS_AyudasGenerales_BAL
        vAyudasGenerales.VerifyDefault()

        ' The next few calls are made on the types directly, with no instance.
        CLS_CancelacionCFDI.VerifySeriesCancelacionEmitidas()

        CLS_Currency.VerifyData()
        CLS_AddendaTypeBAL.VerifyData()

        CLS_MailTemplateBAL.VerifyDefaultTemplatesCfg()

        SetStatusMessage("Verificando subconjuntos...")
        ' Subsets, stored procedures, reports, help books and labels follow the default-data
        ' phase. Each helper below groups one kind of object.
        VerifySubConjuntos()

        SetStatusMessage("Verificando procedimientos almacenados...")
        VerifyStoreProcedure()

        SetStatusMessage("Verificando reportes...")
        VerifyReport()

        SetStatusMessage("Verificando ayudas...")
        CreateHelpBooks()

        SetStatusMessage("Verificando controles complementarios...")
        VerifyComplementaryControls()

        SetStatusMessage("Verificando menús...")
        ' Menus and ribbon are built last before commit; VerifyRibbon names items whose titles are
        ' also created by VerifyMenu.
        VerifyMenu()

        SetStatusMessage("Verificando accesos rápidos...")
        VerifyRibbon()

        SetStatusMessage("Finalizando...")
        ' Commit happens only when every step above returned without throwing.
        vChkConnections.CloseWithCommit()

      Catch ex As Exception
        ' Rolls back the local connections object, guarded on SqlHelper.CHKConnections. The new
        ' exception carries only the text: a message "Timeout" becomes
        ' "CLS_CHK_BAL.ExecuteAssemblyBookStructure: Timeout", which is also written to the
        ' console.
        If Not SqlHelper.CHKConnections Is Nothing Then vChkConnections.CloseWithRollBack()
        Dim vMsg As String = String.Format("CLS_CHK_BAL.ExecuteAssemblyBookStructure: {0}", ex.Message)
        Console.WriteLine(vMsg)
        Throw New Exception(vMsg)
      End Try

      Return vReturn
    End Function

    ''' <summary>
    ''' Any failure is swallowed here, so a missing ProgressTable or an empty Rows collection loses
    ''' the message silently. Because the row is written before the event is raised, a failed write
    ''' also skips the event.
    ''' </summary>
    Public Sub SetStatusMessage(ByVal message As String)
      Try
        With ProgressTable
          ' Only the first row's "Message" column is overwritten; earlier messages are not kept.
          .Rows(0).Item("Message") = message
        End With

        RaiseEvent OnStatusMessageChange(Me, Nothing)
      Catch
      End Try
    End Sub

    ''' <summary>
    ''' Builds a menu tree whose ids chain through CreateMenuItem return values. Root (parent 0) →
    ''' "Configuración" and "Operación"; "Configuración" → "Configuración inicial" and
    ''' "Configuración básica"; "Configuración básica" → "Cátalogos complementarios". Options are
    ''' attached to these ids, so items must be created before any option that uses their id.
    ''' </summary>
    Private Sub VerifyMenu()
      Dim vMenuBAL As New CLS_MENU
      ' With GetAssemblyName returning "CartaPorte", this becomes "CartaPorte.exe", the program
      ' every option below launches.
      Dim vScript As String = Me.GetAssemblyName & ".exe"
      ' Parent 0 places the root item at the top level; its returned id becomes the parent of the
      ' two branches.
      Dim vRootId As Integer = vMenuBAL.CreateMenuItem(0, Me.GetAssemblyName, "", Me.GetAssemblyName)

      Dim vConfigId As Integer = vMenuBAL.CreateMenuItem(vRootId, "Configuración", "", Me.GetAssemblyName)
      Dim vOperacionId As Integer = vMenuBAL.CreateMenuItem(vRootId, "Operación", "", Me.GetAssemblyName)

      Dim vConfigInicial As Integer = vMenuBAL.CreateMenuItem(vConfigId, "Configuración inicial", "", Me.GetAssemblyName)
      Dim vConfigBasica As Integer = vMenuBAL.CreateMenuItem(vConfigId, "Configuración básica", "", Me.GetAssemblyName)

      ' This item is nested under "Configuración básica", not directly under "Configuración".
      Dim vCtlgComplementarios As Integer = vMenuBAL.CreateMenuItem(vConfigBasica, "Cátalogos complementarios", "", Me.GetAssemblyName)

      'MENÚ CONFIGURACIÓN INICIAL
      vMenuBAL.CreateMenuOption(vConfigInicial, "Asistente de Configuración", "", "EXE", vScript, "&USR &PASS CPAJ", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Asistente), Me.GetAssemblyUrl, Me.GetAssemblyName, "")
      ' Every option launches the same executable with arguments "&USR &PASS" plus a four-letter
      ' code. The options in this method differ in their code, so a new option needs a code not
      ' yet used here.
      vMenuBAL.CreateMenuOption(vConfigInicial, "Datos de la empresa", "", "EXE", vScript, "&USR &PASS CPAA", General.CLS_Funciones.BmpToBytes(My.Resources.ico_DatosEmpresa), Me.GetAssemblyUrl, Me.GetAssemblyName, "")
      vMenuBAL.CreateMenuOption(vConfigInicial, "Certificados", "", "EXE", vScript, "&USR &PASS CPAB", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Certificados), Me.GetAssemblyUrl, Me.GetAssemblyName, "")
      vMenuBAL.CreateMenuOption(vConfigInicial, "Configuración general", "", "EXE", vScript, "&USR &PASS CPAC", General.CLS_Funciones.BmpToBytes(My.Resources.ico_GeneralConfig), Me.GetAssemblyUrl, Me.GetAssemblyName, "")
      vMenuBAL.CreateMenuOption(vConfigInicial, "Series/Folios", "", "EXE", vScript, "&USR &PASS CPAD", General.CLS_Funciones.BmpToBytes(My.Resources.ico_SeriesFolios), Me.GetAssemblyUrl, Me.GetAssemblyName, "")
      vMenuBAL.CreateMenuOption(vConfigInicial, "Config. de Capturas", "", "EXE", vScript, "&USR &PASS CPAU", General.CLS_Funciones.BmpToBytes(My.Resources.ico_ControlCapturas), Me.GetAssemblyUrl, Me.GetAssemblyName, "")
      vMenuBAL.CreateMenuOption(vConfigInicial, "Control de Folios", "", "EXE", vScript, "&USR &PASS CPAE", General.CLS_Funciones.BmpToBytes(My.Resources.ico_ControlFolios), Me.GetAssemblyUrl, Me.GetAssemblyName, "")
      vMenuBAL.CreateMenuOption(vConfigInicial, "Descargar Catálogos", "", "EXE", vScript, "&USR &PASS CPAI", General.CLS_Funciones.BmpToBytes(My.Resources.ico_ControlCatalogos), Me.GetAssemblyUrl, Me.GetAssemblyName, "")

      'MENÚ CONTROL DE OPERACIÓN
      vMenuBAL.CreateMenuOption(vCtlgComplementarios, "Sucursales", "", "EXE", vScript, "&USR &PASS CPAQ", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Sucursal), Me.GetAssemblyUrl, Me.GetAssemblyName, "")
      ' Each option gets its icon by converting a bitmap resource to bytes with
      ' General.CLS_Funciones.BmpToBytes.
      vMenuBAL.CreateMenuOption(vCtlgComplementarios, "Clientes", "", "EXE", vScript, "&USR &PASS CPAP", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Cliente), Me.GetAssemblyUrl, Me.GetAssemblyName, "")
      vMenuBAL.CreateMenuOption(vCtlgComplementarios, "Productos", "", "EXE", vScript, "&USR &PASS CPAR", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Producto), Me.GetAssemblyUrl, Me.GetAssemblyName, "")

      ' These options hang under the "Cátalogos complementarios" id, even though the preceding
      ' comment names control of operation.
      vMenuBAL.CreateMenuOption(vCtlgComplementarios, "Mercancias CP", "", "EXE", vScript, "&USR &PASS CPAW", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Mercancias), Me.GetAssemblyUrl, Me.GetAssemblyName, "")
      vMenuBAL.CreateMenuOption(vCtlgComplementarios, "Ubicaciones", "", "EXE", vScript, "&USR &PASS CPAO", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Ubicaciones), Me.GetAssemblyUrl, Me.GetAssemblyName, "")
      vMenuBAL.CreateMenuOption(vCtlgComplementarios, "Operadores", "", "EXE", vScript, "&USR &PASS CPAK", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Operador), Me.GetAssemblyUrl, Me.GetAssemblyName, "")
      vMenuBAL.CreateMenuOption(vCtlgComplementarios, "Propietarios", "", "EXE", vScript, "&USR &PASS CPAL", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Propietario), Me.GetAssemblyUrl, Me.GetAssemblyName, "")
      vMenuBAL.CreateMenuOption(vCtlgComplementarios, "Arrendatarios", "", "EXE", vScript, "&USR &PASS CPAM", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Arrendatario), Me.GetAssemblyUrl, Me.GetAssemblyName, "")
      vMenuBAL.CreateMenuOption(vCtlgComplementarios, "Notificados", "", "EXE", vScript, "&USR &PASS CPAN", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Notificado), Me.GetAssemblyUrl, Me.GetAssemblyName, "")
      vMenuBAL.CreateMenuOption(vCtlgComplementarios, "Autotransportes", "", "EXE", vScript, "&USR &PASS CPAS", General.CLS_Funciones.BmpToBytes(My.Resources.ico_ATF), Me.GetAssemblyUrl, Me.GetAssemblyName, "")

      ' Operational options attach straight to the "Operación" branch. Only this one passes an
      ' extra trailing argument, " 1", after its code.
      vMenuBAL.CreateMenuOption(vOperacionId, "Captura de Prefactura", "", "EXE", vScript, "&USR &PASS CPAF 1", General.CLS_Funciones.BmpToBytes(My.Resources.ico_CapturaPrefactura), Me.GetAssemblyUrl, Me.GetAssemblyName, "")
      vMenuBAL.CreateMenuOption(vOperacionId, "Pendientes por Emitir", "", "EXE", vScript, "&USR &PASS CPAG", General.CLS_Funciones.BmpToBytes(My.Resources.ico_PendientesPorEmitir), Me.GetAssemblyUrl, Me.GetAssemblyName, "")
      vMenuBAL.CreateMenuOption(vOperacionId, "Comprobantes Emitidos", "", "EXE", vScript, "&USR &PASS CPAH", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Emitidos), Me.GetAssemblyUrl, Me.GetAssemblyName, "")
    End Sub

    ''' <summary>
    ''' Adds one ribbon page named after the assembly and a single "Operación" group in position 1,
    ''' then lists its items by caption. vGroupsName is declared as Nothing and replaced by a new
    ''' list before use.
    ''' </summary>
    Private Sub VerifyRibbon()
      Dim vGroupsName As List(Of String) = Nothing
      Dim vMenuBAL As New CLS_RibbonConfiguration
      Dim vPageId As Integer = vMenuBAL.RibbonAddPage(GetAssemblyName, GetAssemblyName)
      ' Runs on the page id right after the page is added and before any group is created.
      vMenuBAL.RibbonFixGroupProgramCode(vPageId, GetAssemblyName)
      Dim vGroupId As Integer = vMenuBAL.RibbonAddGroup(vPageId, 1, "Operación", GetAssemblyName)
      vGroupsName = New List(Of String)
      ' These captions are character for character the three option titles created under
      ' "Operación" in VerifyMenu, which runs just before this. Renaming one side without the
      ' other leaves them different.
      vGroupsName.Add("Captura de Prefactura")
      vGroupsName.Add("Pendientes por Emitir")
      vGroupsName.Add("Comprobantes Emitidos")
      vMenuBAL.RibbonAddItems(vGroupId, vGroupsName, GetAssemblyName)
    End Sub

    ''' <summary>
    ''' Calls GetOrCreateDefaultSubset on ten objects in sequence: the six e-prefixed helper classes
    ''' first, then client, branch, product and the federal motor transport helper. Each object is
    ''' used once.
    ''' </summary>
    Private Sub VerifySubConjuntos()
      Dim OperadorBAL As New BusinessLayer.CLS_eOperador_BAL
      OperadorBAL.GetOrCreateDefaultSubset()

      Dim PropietarioBAL As New BusinessLayer.CLS_ePropietario_BAL
      PropietarioBAL.GetOrCreateDefaultSubset()

      Dim ArrendatarioBAL As New BusinessLayer.CLS_eArrendatario_BAL
      ArrendatarioBAL.GetOrCreateDefaultSubset()

      Dim NotificadoBAL As New BusinessLayer.CLS_eNotificado_BAL
      NotificadoBAL.GetOrCreateDefaultSubset()

      Dim UbicacionBAL As New BusinessLayer.CLS_eUbicacion_BAL
      UbicacionBAL.GetOrCreateDefaultSubset()

      Dim MercanciaBAL As New BusinessLayer.CLS_eMercancia_BAL
      MercanciaBAL.GetOrCreateDefaultSubset()

      ' Client comes from the imported DefaultBooks namespace, as in GetDefaultBookStruct.
      Dim vClienteBAL As New Client
      vClienteBAL.GetOrCreateDefaultSubset()

      Dim vSucursalBAL As New CLS_SucursalBAL
      vSucursalBAL.GetOrCreateDefaultSubset()

      Dim vProductoBAL As New CLS_ProductoBAL
      vProductoBAL.GetOrCreateDefaultSubset()

      Dim AutoTransporteFederalBAL As New CLS_eAutoTransporteFederal_BAL
      AutoTransporteFederalBAL.GetOrCreateDefaultSubset()
    End Sub

    ''' <summary>
    ''' Creates or alters stored procedures in three groups: pending operations, issued vouchers and
    ''' the EDI Carta Porte data. The alter-create calls for the USP_CP procedures then reuse the
    ''' issued-voucher object.
    ''' </summary>
    Private Sub VerifyStoreProcedure()
      'Pendientes por emitir
      Dim vOperacionBAL As New BusinessLayer.CLS_OperacionCartaPorte_BAL
      vOperacionBAL.CreateProcedure_GetOperacionCartaPorte()
      vOperacionBAL.CreateProcedure_SetOperacionCartaPorteId()
      vOperacionBAL.CreateProcedure_CartaPorteMercanciasAConceptos()

      'Comprobantes emitidos
      Dim vComprobanteCPBAL As New BusinessLayer.CLS_ComprobanteCartaPorte_BAL
      vComprobanteCPBAL.CreateProcedure_GetFolAct()
      vComprobanteCPBAL.CreateProcedure_CopyOperation()

      Dim vCartaPorteBAL As New BusinessLayer.CLS_EDICartaPorte_BAL
      vCartaPorteBAL.CreateProcedure_GetCartaPorteById()
      vCartaPorteBAL.CreateProcedure_SetCartaPorteOperacionId()
      vCartaPorteBAL.CreateProcedure_DeleteCartaPorte()

      ' vComprobanteCPBAL, created in the issued-vouchers group above, is reused for these
      ' alter-create calls, so they run after the EDI procedures.
      vComprobanteCPBAL.AlterCreateProcedure_USP_CP_FK_Comprobante()
      vComprobanteCPBAL.AlterCreateProcedure_USP_CP_FK_Conceptos()
      vComprobanteCPBAL.AlterCreateProcedure_USP_CP_FK_Mercancias()
      vComprobanteCPBAL.AlterCreateProcedure_USP_CP_FK_Ubicacion()
      vComprobanteCPBAL.AlterCreateProcedure_USP_CP_FK_Ubicaciones()
      vComprobanteCPBAL.AlterCreateProcedure_USP_CP_FK_Autotransporte()
      vComprobanteCPBAL.AlterCreateProcedure_USP_CP_FK_AutotransporteDet()
      vComprobanteCPBAL.AlterCreateProcedure_USP_CP_FK_CartaPorte()
      vComprobanteCPBAL.AlterCreateProcedure_USP_CP_FK_TiposFigura()
      vComprobanteCPBAL.AlterCreateProcedure_USP_CP_FK_QrCode()
      vComprobanteCPBAL.AlterCreateProcedure_USP_CP_GETCOMPROBANTE()
      vComprobanteCPBAL.AlterCreateProcedure_USP_RPT_CP_Retenciones()
    End Sub

    ''' <summary>
    ''' Requests the two Carta Porte reports through one CLS_ComprobanteCartaPorte_BAL instance, the
    ''' main report before the transfer complement one.
    ''' </summary>
    Private Sub VerifyReport()
      Dim vComprobanteCP_BAL As New CLS_ComprobanteCartaPorte_BAL

      vComprobanteCP_BAL.GetOrCreateReporteCartaPorte()
      vComprobanteCP_BAL.GetOrCreateReporteComplementoCartaPorteTraslado()
    End Sub

    ''' <summary>
    ''' Calls CreateDefaultLabel for the pedimento and identification-guide sections only.
    ''' </summary>
    Private Sub VerifyComplementaryControls()
      Dim vPedimentoCP_BAL As New CLS_CartaPortePedimento_BAL
      vPedimentoCP_BAL.CreateDefaultLabel()

      Dim vGuiaIdentificacionCP_BAL As New CLS_CartaPorteGuiaIdentificacion_BAL
      vGuiaIdentificacionCP_BAL.CreateDefaultLabel()
    End Sub

    ''' <summary>
    ''' Help books are requested in a fixed order: addenda fields first, then each Carta Porte
    ''' complement section, then the e-prefixed helpers. Several sections, such as operator, owner,
    ''' lessee and notified party, get helps from both their complement class and their e-prefixed
    ''' class.
    ''' </summary>
    Private Sub CreateHelpBooks()
      Dim vAddendaBAL As New CLS_AddendaBAL
      vAddendaBAL.VerifyClientHelpInFieldAddenda()
      ' The same CLS_AddendaBAL instance handles both the client help and the addenda-type help.
      vAddendaBAL.VerifyHelpInFieldAddendaType()

      Dim vMercanciaBAL As New CLS_CartaPorteMercancia_BAL
      vMercanciaBAL.GetOrCreateHelpsMercancia()
      Dim vUbicacionBAL As New CLS_CartaPorteUbicacion_BAL
      vUbicacionBAL.GetOrCreateHelpsUbicacion()
      Dim vAutoTransporteFederalBAL As New CLS_CartaPorteAutoTransporteFederal_BAL
      vAutoTransporteFederalBAL.GetOrCreateHelpsAutoTransporteFederal()
      Dim vOperadorBAL As New CLS_CartaPorteOperador_BAL
      vOperadorBAL.GetOrCreateHelpsOperador()
      Dim vPropietarioBAL As New CLS_CartaPortePropietario_BAL
      vPropietarioBAL.GetOrCreateHelpsPropietario()
      Dim vArrendatarioBAL As New CLS_CartaPorteArrendatario_BAL
      vArrendatarioBAL.GetOrCreateHelpsArrendatario()
      Dim vNotificadoBAL As New CLS_CartaPorteNotificado_BAL
      vNotificadoBAL.GetOrCreateHelpsNotificado()
      Dim veOperadorBAL As New CLS_eOperador_BAL
      veOperadorBAL.GetOrCreateHelpsOperador()
      Dim vePropietarioBAL As New CLS_ePropietario_BAL
      vePropietarioBAL.GetOrCreateHelpsPropietario()
      Dim veArrendatarioBAL As New CLS_eArrendatario_BAL
      veArrendatarioBAL.GetOrCreateHelpsArrendatario()
      Dim veNotificadoBAL As New CLS_eNotificado_BAL
      veNotificadoBAL.GetOrCreateHelpsNotificado()
      Dim vTransporteMaritimoBAL As New CLS_CartaPorteTransporteMaritimo_BAL
      vTransporteMaritimoBAL.GetOrCreateHelpsTransporteMaritimo()
      Dim vTransporteAereoBAL As New CLS_CartaPorteTransporteAereo_BAL
      vTransporteAereoBAL.GetOrCreateHelpsTransporteAereo()
      Dim vTransporteFerroviarioBAL As New CLS_CartaPorteTransporteFerroviario_BAL
      vTransporteFerroviarioBAL.GetOrCreateHelpsTransporteFerroviario()
      Dim vTransporteFerroviarioCarroBAL As New CLS_CartaPorteTransporteFerroviarioCarro_BAL
      vTransporteFerroviarioCarroBAL.GetOrCreateHelpsTransporteFerroviarioCarro()

      Dim vComplementoBAL As New CLS_ComplementoCartaPorte_BAL
      ' The complement-level help comes after all section helps, and the remaining e-prefixed
      ' location, transport and goods helps follow it.
      vComplementoBAL.GetOrCreateHelpsComplementoCartaPorte()

      Dim veUbicacionBAL As New CLS_eUbicacion_BAL
      veUbicacionBAL.GetOrCreateHelpseUbicacion()
      Dim veAutoTransporteFederalBAL As New CLS_eAutoTransporteFederal_BAL
      veAutoTransporteFederalBAL.GetOrCreateHelpsAutoTransporteFederal()
      Dim veMercanciaBAL As New CLS_eMercancia_BAL
      veMercanciaBAL.GetOrCreateHelpsMercancia()
    End Sub

    ''' <summary>
    ''' Holds a single step, FixSatelliteName with the assembly name. ExecuteAssemblyBookStructure
    ''' runs it before any table change.
    ''' </summary>
    Private Sub Fixes()
      CLS_Fixes_DAL.FixSatelliteName(GetAssemblyName)
    End Sub

#End Region


End Class
End Namespace
