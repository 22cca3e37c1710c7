' Runs an endless polling loop that turns pending invoice headers and payment headers from a
' generic SQL interface database into stamped CFDI documents in each issuing company's database.
' Each pass verifies the interface connection and runs the import process. It then walks the
' invoice rows: for each one it resolves the company, switches the global system database to it,
' validates the series, saves the operation, creates missing accounting accounts, stamps or
' cancels the comprobante, prints or mails it and writes feedback. Next it walks the payment rows,
' either generating and booking a payment complement or cancelling an existing one. Rows share
' state through module-level globals (gSystemConfig, gGeneralConfig, CP_gGeneralConfig and
' CONFIG.DbSystem) that each row overwrites, so every step after the company switch reads the
' current row's company. Each row has its own Try, so a failing row is reported and the loop
' continues; each pass ends with a five-second sleep.
Imports System.Threading
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos


Namespace BusinessLayer
Partial Public Class CLS_InterfaseGenericSQLBAL
    Implements LORVAVEX.MINETRA.Satelites.Facturak.IFacturakGenericSQLInterfase

    ''' <summary>
    ''' Returns only when an exception escapes the per-row handlers, for example from
    ''' VerifyInterfaseConnection, from fetching the invoice or payment tables, or from the fallback
    ''' SimpleUpdate calls. Such an exception reaches the outer Catch, which shows it in a message
    ''' box and ends the loop for good.
    ''' </summary>
    Public Sub ProcessFacturasMultiEmpresa() Implements LORVAVEX.MINETRA.Satelites.Facturak.IFacturakGenericSQLInterfase.ProcessFacturasMultiEmpresa
        Try
            ' The culture is set on the polling thread before any conversion runs. Because of
            ' this, CLng, CDec and CDbl on text columns, and formats such as saldo.ToString("c2")
            ' in the payment checks, follow es-MX conventions, whatever the machine's regional
            ' settings are.
            Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")
            ' Declared outside both row loops so each Catch block can still read the item of the
            ' row that failed. It is replaced with a new instance at the start of every invoice
            ' row and every payment row.
            Dim uxOperationItem As CLS_InterfaseGenericOperationInfo = Nothing
            ' Assigned a fresh empty instance at the top of each invoice row, before the row's
            ' Try. The invoice Catch therefore only ever sees the current row's comprobante, or
            ' that empty object when stamping never ran.
            Dim lComprobante As CLS_ComprobanteInfo
            Dim lSerie As CLS_SerieInfo
            ' Holds the optional print-rule suffix of the success message. It is cleared for every
            ' successful invoice row, so a rule from an earlier row is never shown again.
            Dim sMensaje As String = ""
            Dim gSystemConnectionString As String = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            Dim gSystemProyectoDBName As String = LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbSystem
            Dim lAddenda As CLS_AddendaInfo

            ' These client and product business objects are created once and reused for every row
            ' of every pass. They run the catalog lookups and the automatic catalog saves in both
            ' the invoice section and the payment section.
            Dim oClienteBAL As New CLS_ClienteBAL
            Dim oProductoBAL As New CLS_ProductoBAL

            'Agregado para que tome la referencia de Facturak para procesos heredados.
            Dim configurationList As List(Of CartaPorteCore.EntityObjects.CLS_ConfiguracionInfo) = CLS_ConfiguracionBAL.GetProjectConfigurationList
            ' Loaded only when no general configuration exists yet. Once a company has been
            ' selected, each invoice row loads it again, and each payment row loads it again
            ' through a BAL bound to that company's connection string.
            If IsNothing(gGeneralConfig) Then
                gGeneralConfig = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            End If
            ' Loaded only when missing. Invoice rows reload it after switching company, but
            ' payment rows only load it when it is still Nothing, so a payment row keeps the value
            ' left by the last invoice row processed.
            If IsNothing(CP_gGeneralConfig) = True Then CP_gGeneralConfig = (New CLS_GeneralConfig_BAL).GetGeneralConfig
            ' The interface's own configuration, kept for the rows whose issuer RFC matches no company.
            Dim interfaseConfig = gSystemConfig
            ' This loop has no exit condition. It stops only when an exception reaches the outer
            ' Catch, and each pass ends with a five-second sleep.
            Do
                ''''Verifica conexion de Cartas Porte
                VerifyInterfaseConnection()
                ' Import failures are caught here and shown only as a status message. The rows
                ' already waiting in the interface tables are still processed in the same pass.
                Try
                    ' configurationList is read once, before the loop, so projects added later are
                    ' not seen by this import call or by the company lookups until the method is
                    ' started again.
                    ExecuteImportProcess(configurationList)
                Catch ex As Exception
                    LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(String.Format("Error en importación: {0}", ex.Message))
                End Try
                ' The DAO is rebuilt on every pass with the interface connection string. Its
                ' FacturakConnectionString is set per invoice row once the company is known, and
                ' that value stays in place for the following rows until it is overwritten.
                Me.m_InterfaseDAO = New CartaPorteCore.DataLayer.CLS_GenericSQLInterfaseDAO(Me.GenericSQLConnectionString)
                ' The columns read below from each row are Id, NoDeControl, NoDeOrden,
                ' NoDeRemision, Serie, Fecha, RFC, FacturakFileNameTXT, NoFacturaFolio and
                ' TipoDocumento; a missing column raises inside the row's Try.
                Dim invoices As DataTable = Me.m_InterfaseDAO.GetInvoicesToProcessMultiEmpresa()
                Dim vDatarow As DataRow = Nothing
                ' Given a value only when a company matches the row. When none matches, the row
                ' throws before any code that reads this variable, so the series lookup and the
                ' later steps always get the current company's connection string.
                Dim gSystemConnectionStringByCompany As String
                ' Each row runs inside its own Try. A failure in one header is turned into
                ' feedback, an error file move and an error mail, and then the next header is
                ' processed.
                For Each itemRow As DataRow In invoices.Rows

                    lComprobante = New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo
                    Try
                        ' The item starts with the header's key fields. GetGenericSQLOperation
                        ' later replaces it with the full operation, and the fields filled in
                        ' there are the ones the stamping and feedback steps use.
                        uxOperationItem = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo
                        Dim lOperacion As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo
                        Dim lCliente As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ClienteInfo
                        ' When Id is DBNull, the item keeps its default Id. Both the error text
                        ' sCampoValor and the fallback SimpleUpdate then use that default.
                        If IsDBNull(itemRow("Id")) = False Then uxOperationItem.Id = itemRow("Id")
                        ' The trimmed control number later identifies the row in status messages
                        ' and in the error text. The cancellation path also matches it against the
                        ' noControl column of the cancelled-comprobantes table.
                        uxOperationItem.NumeroControl = itemRow("NoDeControl").ToString.Trim
                        uxOperationItem.NumeroOrden = itemRow("NoDeOrden").ToString.Trim
                        uxOperationItem.NumeroRemision = itemRow("NoDeRemision").ToString.Trim
                        ' This trimmed series feeds the folio assignment, the series catalog
                        ' lookup and the third entry of every feedback list built for this row.
                        uxOperationItem.Serie.Serie = itemRow("Serie").ToString.Trim

                        ' A null date leaves FechaFactura at its default; otherwise the column
                        ' value is assigned directly.
                        If IsDBNull(itemRow("Fecha")) = False Then uxOperationItem.FechaFactura = itemRow("Fecha")

                        uxOperationItem.RfcEmisor = itemRow("RFC")

                        ' SetNewMensaje returns the status DataRow for this item. Every later
                        ' progress or error message for the row is sent to that returned vDatarow,
                        ' so the call has to come before any other status update.
                        vDatarow = LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(uxOperationItem, 0, False, "Procesando registro (0).")

                        'Si es multiEmpresa hay que buscar toda la información por empresa
                        gSystemConfig = GetCompanyFacturakDatabase(itemRow, configurationList)
                        ' GetCompanyFacturakDatabase puts its result in the global gSystemConfig.
                        ' Nothing means the row's issuer matched no configured company, and the
                        ' Else branch handles that case.
                        If Not gSystemConfig Is Nothing Then
                            ' DbSystem is set before SystemConnectionString is read. The string
                            ' read next is the one given to the DAO and to the series lookup as
                            ' this company's connection.
                            LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbSystem = gSystemConfig.FacturakDatabase
                            gSystemConnectionStringByCompany = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                            ' From here on, the DAO's Facturak calls for this row go to the
                            ' selected company. The setting stays until a later row changes it.
                            Me.m_InterfaseDAO.FacturakConnectionString = gSystemConnectionStringByCompany
                        Else
                            ' The interface configuration is restored before throwing.
                            ' ImportProcess can then be read here and in the row Catch, and no
                            ' later row starts with a Nothing configuration.
                            gSystemConfig = interfaseConfig
                            ' Feedback lists always hold seven strings in this order: source file
                            ' name, UUID, series, folio, result code, "title (detail)" text and
                            ' stamping date. Here the UUID and the date are empty because nothing
                            ' was stamped.
                            If gSystemConfig.ImportProcess = 30 Then
                                Dim lData As New List(Of String)
                                lData.Add(itemRow("FacturakFileNameTXT").ToString)
                                lData.Add("")
                                lData.Add(uxOperationItem.Serie.Serie)
                                lData.Add(itemRow("NoFacturaFolio").ToString)
                                lData.Add("007")
                                lData.Add(String.Format("{0} ({1})", "Error en RF emisor", "El RFC emisor del encabezado no se encuentra en la configuracion general  de Facturak."))
                                lData.Add("")
                                ExecuteFeedBackProcess(Nothing, Nothing, lData)
                            End If
                            ' With ImportProcess 30, this throw reaches the row Catch, which
                            ' writes a second feedback entry with code 002. The header therefore
                            ' gets both the 007 entry above and a 002 entry.
                            Throw New Exception(String.Format("No fue posible cargar la configuracion general de Facturak de este RFC Emisor [{0}]. Favor de revisar el campo RFC de FacturaEncabezado.", itemRow("RFC").ToString))
                        End If

                        'Agregado para que tome la referencia de Facturak para procesos heredados.
                        Dim generalconfigBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
                        ' Reloaded after DbSystem has been switched, so that gGeneralConfig, which
                        ' the later steps read (automatic CxC posting, for example), is loaded
                        ' with the current company's database set.
                        gGeneralConfig = generalconfigBAL.LoadGeneralConfiguracion()
                        CP_gGeneralConfig = (New CLS_GeneralConfig_BAL).GetGeneralConfig

                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, True, "Obteniendo información de archivo (1).")
                        ' Replaces the item with the full operation read through the DAO. Later
                        ' code reads IDCliente, TipoRelacionCFDIRelacionado, UUIDCFDIRelacionado,
                        ' MontoCFDisRelacionados, esEditable and Estatus from the returned object.
                        uxOperationItem = Me.m_InterfaseDAO.GetGenericSQLOperation(uxOperationItem)


                        ' The receiver key is copied before SetValuesToOperation runs, so the
                        ' operation already carries the client key when it is filled.
                        lOperacion.Receptor.ClaveCliente = uxOperationItem.IDCliente

                        ' The series and document-type checks run only when ImportProcess is 30.
                        ' With any other setting these three validations are skipped.
                        If gSystemConfig.ImportProcess = 30 Then
                            Dim FilesGenericDAO As New CLS_FilesGenericDAO(gSystemConnectionStringByCompany)
                            ' The series row comes from the company database through the
                            ' connection selected above. CFDType, TypeDescription and
                            ' OperationType are read from it.
                            Dim drSerie As DataRow = FilesGenericDAO.GetCatalogoSeries(itemRow("Serie").ToString.Trim)
                            Dim strTipoCFD As String = ""

                            Dim strMsgError As List(Of String)
                            ' A series whose CFDType is 1 rejects only TipoDocumento "CR".
                            ' Example: a CR header on such a series produces feedback 027 naming
                            ' "Nota Crédito", and the row is aborted.
                            If drSerie("CFDType") = 1 Then
                                If itemRow("TipoDocumento").ToString = "CR" Then
                                    strTipoCFD = "Nota Crédito"
                                    strMsgError = New List(Of String)
                                    strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                    strMsgError.Add("")
                                    strMsgError.Add(uxOperationItem.Serie.Serie)
                                    strMsgError.Add(itemRow("NoFacturaFolio").ToString)
                                    strMsgError.Add("027")
                                    strMsgError.Add(String.Format("{0} ({1})", "Error en tipo de comprobante de la serie", String.Format("Tipo de comprobante de la serie [{0}] no coincide con el tipo de documento del  encabezado [{1}].", drSerie("TypeDescription"), strTipoCFD)))
                                    strMsgError.Add("")
                                    ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                    Throw New Exception(String.Format("Tipo de comprobante de la serie [{0}] no coincide con el tipo de documento del  encabezado [{1}].", drSerie("TypeDescription"), strTipoCFD))
                                End If
                            End If
                            ' A series whose CFDType is 2 rejects F, CA, CP and RH headers, and
                            ' any other TipoDocumento passes. A CFDType other than 1 or 2 skips
                            ' both checks.
                            If drSerie("CFDType") = 2 Then
                                ' Each of the four codes is mapped to the text put into the
                                ' message. For example, "CP" becomes "CARTA PORTE" in the 027
                                ' detail.
                                If itemRow("TipoDocumento").ToString = "F" Or itemRow("TipoDocumento").ToString = "CA" Or itemRow("TipoDocumento").ToString = "CP" Or itemRow("TipoDocumento").ToString = "RH" Then
                                    If itemRow("TipoDocumento").ToString = "F" Then strTipoCFD = "FACTURA"
                                    If itemRow("TipoDocumento").ToString = "CA" Then strTipoCFD = "NOTA CARGO"
                                    If itemRow("TipoDocumento").ToString = "RH" Then strTipoCFD = "REC. HONORARIOS"
                                    If itemRow("TipoDocumento").ToString = "CP" Then strTipoCFD = "CARTA PORTE"
                                    strMsgError = New List(Of String)
                                    strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                    strMsgError.Add("")
                                    strMsgError.Add(uxOperationItem.Serie.Serie)
                                    strMsgError.Add(itemRow("NoFacturaFolio").ToString)
                                    strMsgError.Add("027")
                                    strMsgError.Add(String.Format("{0} ({1})", "Error en tipo de comprobante de la serie", String.Format("Tipo de comprobante de la serie [{0}] no coincide con el tipo de documento del  encabezado [{1}].", drSerie("TypeDescription"), strTipoCFD)))
                                    strMsgError.Add("")
                                    ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                    Throw New Exception(String.Format("Tipo de comprobante de la serie [{0}] no coincide con el tipo de documento del  encabezado [{1}].", drSerie("TypeDescription"), strTipoCFD))
                                End If
                            End If

                            ' A series whose OperationType equals GetNC needs both the relation
                            ' type and the related UUID. If either is empty, feedback 026 is
                            ' written and the row is aborted.
                            If drSerie("OperationType") = FilesGenericDAO.GetNC Then
                                If String.IsNullOrEmpty(uxOperationItem.TipoRelacionCFDIRelacionado) Or String.IsNullOrEmpty(uxOperationItem.UUIDCFDIRelacionado) Then
                                    Dim ListMsgError As List(Of String)
                                    ListMsgError = New List(Of String)
                                    ListMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                    ListMsgError.Add("")
                                    ListMsgError.Add(uxOperationItem.Serie.Serie)
                                    ListMsgError.Add(itemRow("NoFacturaFolio").ToString)
                                    ListMsgError.Add("026")
                                    ListMsgError.Add(String.Format("{0} ({1})", "Error en el TipoRelacion o CFDIsRelacionados relacionado Nota de Crédito", "Se encuentra vacio el TipoRelacionn(Posicion 17 )  o CFDIsRelacionados(Posicion 18 )  para la serie de Nota de Crédito."))
                                    ListMsgError.Add("")
                                    ExecuteFeedBackProcess(Nothing, Nothing, ListMsgError)
                                    Throw New Exception("Error en el TipoRelacion o CFDIsRelacionados relacionado Nota de Crédito.")
                                End If
                            End If
                        End If

                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, True, "Obteniendo informacion de folios (2)")

                        ' With ImportProcess 30, the header's own folio is used first. For
                        ' example, NoFacturaFolio "1520" sets FacturakFolio to 1520 before
                        ' SetFolioNumber runs. A non-numeric folio makes CLng throw into the row
                        ' Catch.
                        If gSystemConfig.ImportProcess = 30 Then
                            uxOperationItem.FacturakFolio = CLng(itemRow("NoFacturaFolio").ToString)
                            ' In both branches, lSerie is read after SetFolioNumber, so it
                            ' reflects whatever SetFolioNumber left on the item's series.
                            Me.SetFolioNumber(uxOperationItem)
                            lSerie = uxOperationItem.Serie
                        Else
                            Me.SetFolioNumber(uxOperationItem)
                            lSerie = uxOperationItem.Serie
                        End If

                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 1, False, "Guardando información de documento (3)")
                        ' Moves the interface item's values into lOperacion, the object that the
                        ' catalog saves, the client lookup and the operation save below all work
                        ' on.
                        Me.SetValuesToOperation(uxOperationItem, lOperacion)
                        ' For version 3.3 operations, the receiver and the detail lines are always
                        ' saved to the catalogs. For other versions, each save depends on its own
                        ' AutoSaveClients or AutoSaveProducts flag.
                        If lOperacion.Version = "3.3" Then
                            oClienteBAL.SaveToFillCatalog(lOperacion.Receptor)
                            oProductoBAL.SaveToFillCatalog(lOperacion.Detalle)
                        Else
                            If (gSystemConfig.AutoSaveClients) Then
                                oClienteBAL.SaveToFillCatalog(lOperacion.Receptor)
                            End If
                            If (gSystemConfig.AutoSaveProducts) Then
                                oProductoBAL.SaveToFillCatalog(lOperacion.Detalle)
                            End If
                        End If

                        ' With no client key, the client is looked up by RFC alone; otherwise by
                        ' RFC and key. When a client is found, its catalog Id replaces the
                        ' operation's IDCliente. When none is found, lCliente is Nothing and the
                        ' row fails further down with 009.
                        If lOperacion.IDCliente = 0 Then
                            lCliente = oClienteBAL.GetClienteByRfc(lOperacion.Receptor.Rfc)
                            If lCliente IsNot Nothing Then
                                lOperacion.IDCliente = lCliente.Id
                            End If
                        Else
                            lCliente = oClienteBAL.GetClienteByRfcClave(lOperacion.Receptor.Rfc, lOperacion.IDCliente)
                            If lCliente IsNot Nothing Then
                                lOperacion.IDCliente = lCliente.Id
                            End If
                        End If
                        Dim oOperacionBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_OperacionBAL
                        ' Save returns the new operation id. It is stored back on the operation
                        ' because the relation documents, the extra fields and the cancellation
                        ' lookup by serie and id all need the saved row.
                        Dim lID As Integer = oOperacionBAL.Save(lSerie, lOperacion)
                        lOperacion.Id = lID
                        lOperacion.Serie = uxOperationItem.Serie
                        ' Only relation type "01" adds related documents, using the amount read
                        ' from the interface for the related CFDIs.
                        If lOperacion.TipoRelacionCFDIRelacionado = "01" Then
                            Me.AddDocumentosRelacion(lOperacion, uxOperationItem.MontoCFDisRelacionados)
                        End If
                        AddAditionalFieldsToOperacion(uxOperationItem, lOperacion)

                        ' Both a Nothing list and an empty list skip the foreign-trade complement;
                        ' it is saved only when it has at least one entry.
                        If lOperacion.CCE IsNot Nothing Then
                            If lOperacion.CCE.Count > 0 Then
                                LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 1, False, "Guardando información de complemento comercio exterior (3)")
                                oOperacionBAL.SaveTo(LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_ComercioExteriorBAL.BookName, lOperacion)
                            End If
                        End If


                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 1, True, "Información almacenada correctamente(3)")
                        ' An existing client gets an accounting account only when it has none and
                        ' the configured CFD version is CFDI33. A failure is written to the event
                        ' log and the row continues; the bitacora entry is saved only after the
                        ' account is created.
                        If lCliente IsNot Nothing Then
                            If (String.IsNullOrEmpty(lCliente.CveCtaContable) AndAlso CP_gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33) Then ' CFDI 3.3
                                ' si no se le ha creado cuenta contable entonces se la creo '
                                Dim idclie As Integer = lCliente.Id
                                Dim tipoclienteproducto = "C"
                                Try
                                    Call CuentaContableClieProdAutomatico(tipoclienteproducto, idclie)
                                    Dim oLogBal As New CLS_BitacoraWelvoNiaBAL
                                    oLogBal.Save(FillBitacoraObject(lOperacion, "Genera CtaContable a Cliente", 0))
                                Catch ex As Exception
                                    LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                                End Try
                            End If
                        Else
                            ' A missing client is fatal for the row. With ImportProcess 30 the
                            ' specific 009 feedback is written first, and the row Catch then adds
                            ' its 002 entry.
                            If gSystemConfig.ImportProcess = 30 Then
                                Dim strMsgError As New List(Of String)
                                strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                strMsgError.Add("")
                                strMsgError.Add(uxOperationItem.Serie.Serie)
                                strMsgError.Add(itemRow("NoFacturaFolio").ToString)
                                strMsgError.Add("009")
                                strMsgError.Add(String.Format("{0} ({1})", "Error en el cliente, capturado en encabezado", "No se encontró al cliente en el catálogo de clientes o no se pudo dar de alta."))
                                strMsgError.Add("")
                                ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                            End If
                            Throw New System.Exception(String.Format("No encontré al cliente {0} en el catálogo de clientes", lOperacion.Receptor.Rfc))
                        End If

                        Dim productosDT As DataTable = Nothing
                        ' The list of products without an account is read once per row. Each
                        ' detail line whose key is in that list gets an account created, so a
                        ' product repeated in two lines is sent twice. Any error here is logged,
                        ' and `it` is logged as the line index.
                        If lOperacion.Detalle.Count > 0 Then
                            If CP_gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then ' CFDI 3.3
                                productosDT = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta()
                                For it As Integer = 0 To (lOperacion.Detalle.Count - 1)
                                    ' Single quotes in the product key are doubled so the Select
                                    ' filter stays valid. For example, the key O'X becomes the
                                    ' filter Clave='O''X'.
                                    Dim rows As DataRow() = productosDT.Select("Clave='" + lOperacion.Detalle(it).Identificacion.ToString.Replace("'", "''") + "'")
                                    If Not IsNothing(rows) Then
                                        If rows.Length > 0 Then
                                            ' Only the first matching row is used. Its Num_Doc is
                                            ' the product id passed to the account creation.
                                            Dim idprod As Integer = rows(0)("Num_Doc")
                                            Dim tipoclienteproducto = "P"
                                            Try
                                                ' si no se le ha creado cuenta contable entonces se la creo '
                                                Call CuentaContableClieProdAutomatico(tipoclienteproducto, idprod)
                                                Dim oLogBal As New CLS_BitacoraWelvoNiaBAL
                                                oLogBal.Save(FillBitacoraObject(lOperacion, "Genera CtaContable a Producto", it))
                                            Catch ex As Exception
                                                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                                            End Try
                                        End If
                                    End If
                                Next
                            End If
                        End If

                        ' Editable documents stop here. The item is marked processed without
                        ' error, its feedback is written directly and a prefactura is printed.
                        ' Continue For also skips the UpdateFeedBackInfo call at the end of the
                        ' row.
                        If uxOperationItem.esEditable Then
                            'Detiene codigo y guarda el comprobante en estatus de prefactura
                            uxOperationItem.IsError = False
                            uxOperationItem.FacturakProcesado = True
                            Me.m_InterfaseDAO.UpdateFeedBackInfo(uxOperationItem)

                            LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 1, True, "Imprimiendo una prefactura...(4)")
                            oOperacionBAL.PrintPrefactura(lOperacion)
                            LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, False, "Procesado ...OK.")
                            Continue For
                        End If

                        ' An Ingreso comprobante with payment method "PUE" is flagged with GenPago
                        ' before stamping. Every other type or method leaves GenPago unchanged.
                        If lOperacion.TipoComprobante.TipoCfd = TypeCFD.Ingreso Then
                            If lOperacion.MetodoPago = "PUE" Then
                                lOperacion.GenPago = True
                            End If
                        End If

                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 2, False, "Generando sello digital CFD (4)")
                        Dim oComprobanteBAL As New CLS_ComprobanteBAL

                        ' Estatus "C" means the header asks for a cancellation. Every other status
                        ' goes to stamping and optional CxC posting.
                        If Not (uxOperationItem.Estatus = "C") Then
                            lAddenda = GetAddendaToOperacion(lOperacion)
                            Try
                                ' If the error text mentions the transfer-limits message,
                                ' m_ErrorLimites is set and stamping is tried exactly once more. A
                                ' second failure is not caught here and goes to the row Catch.
                                lComprobante = oOperacionBAL.CreateCfdWithLorvavexLibrary2(lOperacion, lAddenda)
                            Catch ex As Exception
                                If ex.Message.Contains("Traslado no se encuentra entre el limite inferior y superior") Then
                                    oOperacionBAL.m_ErrorLimites = True
                                    lComprobante = oOperacionBAL.CreateCfdWithLorvavexLibrary2(lOperacion, lAddenda)
                                Else
                                    If gSystemConfig.ImportProcess = 30 Then
                                        ' Line breaks and known "Class.Method:" prefixes are
                                        ' removed so the feedback text carries only the message
                                        ' itself. For example, "CLS_SerieDAO.GetSerieBySerie:
                                        ' Serie no existe" becomes " Serie no existe".
                                        Dim strErrorTimbrado As String = ex.Message.ToString.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "").Replace("CLS_OperacionBAL.EsPrefacturaValida:", "").Replace("CreateCfdWithLORVAVEXLibrary2:", "").Replace("CLS_ComprobanteDAO.GetComprobante:", "").Replace("CLS_CertificadoDAO.GetCertificadoActivo:", "").Replace("CLS_CertificadoDAO.GetCertificado:", "").Replace("CLS_CertificadoBAL.RestoreCertificadoFileFromDb:", "").Replace("CLS_SerieDAO.GetSerieBySerie:", "").Replace("CLS_InvoiceControlDAO.Insert:", "").Replace("CLS_OperacionBAL.Convert2Comprobante33:", "").Replace("CLS_OperacionBAL.Convert2Comprobante:", "").Replace("CLS_ConfiguracionBAL.Save:", "").Replace("CreateCfdWithLORVAVEXLibrary2.CreateCfdSinTimbrar:", "")
                                        Dim strMsgError As New List(Of String)
                                        strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                        strMsgError.Add("")
                                        strMsgError.Add(uxOperationItem.Serie.Serie)
                                        strMsgError.Add(itemRow("NoFacturaFolio").ToString)
                                        strMsgError.Add("002")
                                        strMsgError.Add(String.Format("{0} ({1})", "Error de timbrado", strErrorTimbrado))
                                        strMsgError.Add("")
                                        ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                    End If
                                    ' The error is thrown again with the same message. With
                                    ' ImportProcess 30, the row Catch then writes another 002
                                    ' entry whose text is cleaned the same way.
                                    Throw New System.Exception(ex.Message)
                                End If
                            End Try

                            'Aqui va la cunCXC
                            If (gGeneralConfig.CxCContabilizaAutomatica) Then
                                Dim strMensajeCont As String = ""
                                Dim oPolizasBAL As New CLS_ContabilizaBAL
                                Dim lSerieId As Integer = lSerie.BookId
                                Dim lFolio As String = lOperacion.FolioNumber
                                If (New CLS_TipoComprobanteBAL()).GetTipoComprobante(lSerie.OperationType).TipoCfd = TypeCFD.Ingreso Then
                                    Dim uxComprobanteInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = oPolizasBAL.ObtenInfoFACTURA(lSerie.Serie, lFolio)
                                    strMensajeCont = oPolizasBAL.ContabilizaFactura(lFolio, uxComprobanteInfo)
                                End If
                                If (New CLS_TipoComprobanteBAL()).GetTipoComprobante(lSerie.OperationType).TipoCfd = TypeCFD.Egreso Then
                                    Dim uxComprobanteInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = oPolizasBAL.ObtenInfoFACTURA(lSerie.Serie, lFolio)
                                    strMensajeCont = oPolizasBAL.ContabilizaNotaDeCredito(lFolio, uxComprobanteInfo)
                                End If
                            End If

                        Else
                            Dim lComprobanteCancel As New CLS_ComprobanteInfo
                            Dim listDocuRelac As New List(Of CLS_DoctoRelacionado)
                            Dim oPagosBAL As New CLS_RecepcionPagosBAL
                            ' The comprobante is looked up by series and by the operation id saved
                            ' just above.
                            lComprobante = oComprobanteBAL.GetComprobante(lSerie.Serie, lID)
                            ' When a comprobante is found, it is cancelled, the cancellation is
                            ' posted, and every payment complement that lists its UUID is
                            ' cancelled and posted as well.
                            If Not IsNothing(lComprobante) Then
                                Dim Resultado As Integer = oComprobanteBAL.CancelaComprobante(lComprobante, False)
                                lOperacion.FolioNumber = lComprobante.FolioNumber
                                ContabilizaFactCancelada(Resultado, lOperacion)
                                ' Each related document's OperacionId leads to the row holding the
                                ' payment's ComprobanteId and ComprobanteBookId. That comprobante
                                ' is cancelled with the second argument True, while the invoice
                                ' above was cancelled with False.
                                listDocuRelac = oPagosBAL.GetDocuByUUID(lComprobante.UUID)
                                If listDocuRelac.Count > 0 Then
                                    For d As Integer = 0 To listDocuRelac.Count - 1
                                        Dim oOOPagosBAL As New CLS_RecepcionPagosBAL
                                        Dim rowID As DataRow = oOOPagosBAL.GetNum_DocBookIdByOperationID(listDocuRelac(d).OperacionId)
                                        lComprobanteCancel = oComprobanteBAL.GetComprobanteByBookIdNum_Doc(rowID("ComprobanteId"), rowID("ComprobanteBookId"))
                                        Dim Resultado2 As Integer = oComprobanteBAL.CancelaComprobante(lComprobanteCancel, True)
                                        ContabilizaPagoCancelado(lComprobanteCancel, listDocuRelac(d).OperacionId)
                                    Next
                                End If
                            Else
                                ' When no comprobante exists for the new operation, an operation
                                ' not yet generated is deleted first. The cancelled-comprobantes
                                ' table is then searched by control number.
                                If (lOperacion.IsGenerated = False) Then
                                    'Si no hay sello digital de un comprobante eliminar la operacion
                                    oOperacionBAL.Delete(lOperacion.BookId, lOperacion.Id)
                                End If

                                Dim dt As DataTable = oComprobanteBAL.GetComprobantesCanceladosTable
                                ' Only the first row whose noControl matches is used; its UUID
                                ' loads the comprobante that will be cancelled.
                                Dim rows() As DataRow = dt.Select(String.Format("noControl = '{0}'", lOperacion.NumeroControl.ToString))
                                If rows.Length > 0 Then
                                    lComprobante = oComprobanteBAL.GetComprobante(rows(0).Item("UUID").ToString)
                                End If
                                ' A comprobante found this way is cancelled and posted, and then
                                ' goes on to the common success path. With ImportProcess 30 it
                                ' therefore gets this 001 entry and another 001 entry after
                                ' printing.
                                If Not IsNothing(lComprobante) Then
                                    Dim Resultado As Integer = oComprobanteBAL.CancelaComprobante(lComprobante, False)
                                    ContabilizaFactCancelada(Resultado, lOperacion)

                                    If gSystemConfig.ImportProcess = 30 Then
                                        Dim strMsgError As New List(Of String)
                                        strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                        strMsgError.Add(lComprobante.UUID)
                                        strMsgError.Add(lComprobante.FolioSeries)
                                        strMsgError.Add(lComprobante.FolioNumber)
                                        strMsgError.Add("001")
                                        strMsgError.Add(String.Format("{0} ({1})", "OK", "Finalizado correctamente."))
                                        strMsgError.Add(lComprobante.FechaTimbrado.ToString("yyyy/MM/dd"))
                                        ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                    End If
                                Else
                                    ' When nothing can be found to cancel, the row is simply
                                    ' marked processed without error and its feedback is written
                                    ' here. Continue For skips printing and the final feedback
                                    ' update.
                                    uxOperationItem.IsError = False
                                    uxOperationItem.FacturakProcesado = True
                                    Me.m_InterfaseDAO.UpdateFeedBackInfo(uxOperationItem)
                                    LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, False, "Procesado ...OK.")
                                    If gSystemConfig.ImportProcess = 30 Then
                                        ' An empty comprobante is used so the 001 entry carries
                                        ' empty UUID and folio fields.
                                        lComprobante = New CLS_ComprobanteInfo
                                        Dim strMsgError As New List(Of String)
                                        strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                        strMsgError.Add(lComprobante.UUID)
                                        strMsgError.Add(lComprobante.FolioSeries)
                                        strMsgError.Add(lComprobante.FolioNumber)
                                        strMsgError.Add("001")
                                        strMsgError.Add(String.Format("{0} ({1})", "OK", "Finalizado correctamente."))
                                        strMsgError.Add(lComprobante.FechaTimbrado.ToString("yyyy/MM/dd"))
                                        ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                    End If
                                    Continue For
                                End If
                            End If
                        End If
                        ' These fields copy the stamped or cancelled result onto the interface
                        ' item. UpdateFeedBackInfo at the end of the row writes them back to the
                        ' interface database.
                        uxOperationItem.IsGenerated = True
                        uxOperationItem.FacturakFolio = lComprobante.FolioNumber
                        uxOperationItem.FacturakSerie = lComprobante.FolioSeries
                        uxOperationItem.FacturakSerieFolio = String.Format("{0}{1}", lComprobante.FolioSeries, lComprobante.FolioNumber)
                        uxOperationItem.FacturakXml = lComprobante.CFDXML
                        uxOperationItem.FacturakFhaHoraCFD = lComprobante.InvoiceDate
                        uxOperationItem.FacturakUUID = lComprobante.UUID

                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 2, True, "Sello generado correctamente(4)")

                        Dim strReimprimir As String = ""
                        ' strReimprimir is "30" only when ImportProcess is 30; otherwise it stays
                        ' empty. It is passed unchanged to every SendByMail3 call below.
                        If gSystemConfig.ImportProcess = 30 Then
                            strReimprimir = gSystemConfig.ImportProcess.ToString()
                        End If

                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 3, False, "Imprimiendo comprobante (5)")

                        ' The comprobante type picks the copy count, the mail and print flags and
                        ' the printers. Example: Impresiones 3 gives 3 copies, while Impresiones 1
                        ' with NumberOfCopiesFactura 2 gives 2 copies for an Ingreso.
                        Select Case (New CLS_TipoComprobanteBAL()).GetTipoComprobante(lComprobante.OperationType).TipoCfd
                            Case TypeCFD.Ingreso
                                If (lOperacion.Impresiones > 1) Then
                                    lComprobante.Impresiones = lOperacion.Impresiones
                                Else
                                    lComprobante.Impresiones = gSystemConfig.NumberOfCopiesFactura
                                End If
                                oComprobanteBAL.SendByMail3(lComprobante, lOperacion, gSystemConfig.AutomaticSendToMailFactura, gSystemConfig.AutomaticSendToPrinterFactura, gSystemConfig.PrinterNameFacturas, gSystemConfig.PrinterNameFacturasAux, strReimprimir, itemRow("FacturakFileNameTXT").ToString)
                            Case TypeCFD.Egreso
                                If (lOperacion.Impresiones > 1) Then
                                    lComprobante.Impresiones = lOperacion.Impresiones
                                Else
                                    lComprobante.Impresiones = gSystemConfig.NumberOfCopiesNotas
                                End If
                                oComprobanteBAL.SendByMail3(lComprobante, lOperacion, gSystemConfig.AutomaticSendToMailNota, gSystemConfig.AutomaticSendToPrinterNota, gSystemConfig.PrinterNameNotas, "", strReimprimir, itemRow("FacturakFileNameTXT").ToString)
                            Case Else
                                ' Any type other than Ingreso or Egreso is always mailed and
                                ' printed on the invoice printer, whatever the mail and print
                                ' flags say.
                                oComprobanteBAL.SendByMail3(lComprobante, lOperacion, True, True, gSystemConfig.PrinterNameFacturas, "", strReimprimir, itemRow("FacturakFileNameTXT").ToString)
                        End Select

                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 3, True, "Impresión/Envio de forma correcta(5)")

                        ' With ImportProcess 30, the result is reported as a seven-entry 001 list.
                        ' With any other setting, ExecuteFeedBackProcess gets the item and the
                        ' comprobante instead.
                        If gSystemConfig.ImportProcess = 30 Then
                            Dim strMsgError As New List(Of String)
                            strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                            strMsgError.Add(lComprobante.UUID)
                            strMsgError.Add(lComprobante.FolioSeries)
                            strMsgError.Add(lComprobante.FolioNumber)
                            strMsgError.Add("001")
                            strMsgError.Add(String.Format("{0} ({1})", "OK", "Finalizado correctamente."))
                            strMsgError.Add(lComprobante.FechaTimbrado.ToString("yyyy/MM/dd"))
                            ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                        Else
                            ExecuteFeedBackProcess(uxOperationItem, lComprobante, Nothing)
                        End If

                        uxOperationItem.IsError = False
                        uxOperationItem.FacturakProcesado = True
                        uxOperationItem.FacturakErrorMessage = ""
                        sMensaje = ""
                        ' When a print rule was applied, its name and printer are appended to the
                        ' status. For example, rule "R" on printer "P" gives " (R/P)".
                        If Not (lComprobante.PrintRule Is Nothing) Then
                            sMensaje = String.Format(" ({0}/{1})", lComprobante.PrintRule.Nombre.Trim, lComprobante.PrintRule.PrinterName.Trim)
                        End If
                        ' A control number that contains "***" adds a trailing "*" to the message.
                        ' For example, it gives "Procesado ...OK (R/P).*".
                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, False, String.Format("Procesado ...OK{0}.{1}", sMensaje, IIf(InStr(lComprobante.NumeroControl, "***") <> 0, "*", "")))


                    Catch ex As Exception

                        ' With ImportProcess 30, every failed invoice row is reported with code
                        ' 002. Its text goes through the same prefix removal used for stamping
                        ' errors.
                        If gSystemConfig IsNot Nothing AndAlso gSystemConfig.ImportProcess = 30 Then
                            Dim strErrorTimbrado As String = ex.Message.ToString.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "").Replace("CLS_OperacionBAL.EsPrefacturaValida:", "").Replace("CreateCfdWithLORVAVEXLibrary2:", "").Replace("CLS_ComprobanteDAO.GetComprobante:", "").Replace("CLS_CertificadoDAO.GetCertificadoActivo:", "").Replace("CLS_CertificadoDAO.GetCertificado:", "").Replace("CLS_CertificadoBAL.RestoreCertificadoFileFromDb:", "").Replace("CLS_SerieDAO.GetSerieBySerie:", "").Replace("CLS_InvoiceControlDAO.Insert:", "").Replace("CLS_OperacionBAL.Convert2Comprobante33:", "").Replace("CLS_OperacionBAL.Convert2Comprobante:", "").Replace("CLS_ConfiguracionBAL.Save:", "").Replace("CreateCfdWithLORVAVEXLibrary2.CreateCfdSinTimbrar:", "")
                            ' The four fields start empty and are filled only from values present
                            ' on the comprobante. A row that failed before stamping reports empty
                            ' UUID and folio fields.
                            Dim UUID As String = ""
                            Dim FolioSeries As String = ""
                            Dim FolioNumber As String = ""
                            Dim FechaTimbrado As String = ""

                            If Not lComprobante Is Nothing Then
                                If Not String.IsNullOrEmpty(lComprobante.UUID) Then
                                    UUID = lComprobante.UUID
                                End If
                                If Not String.IsNullOrEmpty(CStr(lComprobante.FechaTimbrado)) Then
                                    FechaTimbrado = lComprobante.FechaTimbrado.ToString("yyyy/MM/dd")
                                End If
                                If Not String.IsNullOrEmpty(lComprobante.FolioSeries) Then
                                    FolioSeries = lComprobante.FolioSeries
                                End If
                                If Not String.IsNullOrEmpty(lComprobante.FolioNumber) Then
                                    FolioNumber = lComprobante.FolioNumber
                                End If
                            End If

                            Dim strMsgError As New List(Of String)
                            strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                            strMsgError.Add(UUID)
                            strMsgError.Add(FolioSeries)
                            strMsgError.Add(FolioNumber)
                            strMsgError.Add("002")
                            strMsgError.Add(String.Format("{0} ({1})", "Error de timbrado", strErrorTimbrado))
                            strMsgError.Add(FechaTimbrado)
                            ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                        End If

                        ' sCampoValor identifies the header by id, series and control number. The
                        ' same text goes into the wrapped exception and into the error mail.
                        Dim sCampoValor As String = "FacturaEncabezado_ID:" & uxOperationItem.Id & "  Serie:" & uxOperationItem.FolioSerie & "  NoControl:" & uxOperationItem.NumeroControl
                        ' While the item is not yet flagged, the exception is wrapped in a
                        ' CoreException carrying sCampoValor. The wrapped message is the one
                        ' shown, stored on the item and mailed.
                        If Not uxOperationItem.IsError Then
                            ex = New LORVAVEX.MINETRA.Satelites.Facturak.CoreException(ex.Message, sCampoValor)
                        End If
                        uxOperationItem.IsError = True
                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 999, True, ex.Message)

                        uxOperationItem.FacturakProcesado = True
                        uxOperationItem.IsError = True
                        uxOperationItem.FacturakErrorMessage = ex.Message

                        ' The row's processed files are moved to the error location and an error
                        ' mail is sent, after the item already carries the error text.
                        CoreException.CoreException_MoverArchivosProcesados_AError(uxOperationItem)
                        CoreException.CoreException_EnviarCorreoError(sCampoValor, ex.Message)
                    End Try

                    Try
                        ' Runs for every row that did not leave through Continue For, so both
                        ' successful and failed headers are written back.
                        Me.m_InterfaseDAO.UpdateFeedBackInfo(uxOperationItem)
                    Catch ex As Exception
                        ' If the full feedback update fails, the fallback updates the row by Id
                        ' only, and the update error is shown on the row.
                        Me.m_InterfaseDAO.SimpleUpdate(uxOperationItem.Id)
                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 999, True, ex.Message)
                    End Try
                Next

                'Prerecepción de Pagos del proceso de Facturak
                Dim oConfigBAL As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ConfiguracionBAL
                ' The interface configuration is loaded once per pass. Only its SavePrepago flag
                ' is read, in the payment error handler.
                Dim oConfiguracion As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ConfiguracionInfo
                oConfiguracion = oConfigBAL.LoadConfiguracionInterfase
                ' IntcreoPre and strUUID are set after a payment is stamped. Together with
                ' bolPrepago they decide, in the payment Catch, whether SavePrePago runs.
                Dim bolPrepago As Boolean = False
                Dim IntcreoPre As Boolean = False
                Dim strUUID As String = String.Empty
                Dim strEmail As String = Nothing
                Dim mensajeerror As String = ""
                Dim pagosFile As DataTable
                'Cambio para procesar pagos en forma multiempresa

                Dim interfaceDao As New CartaPorteCore.DataLayer.CLS_GenericSQLInterfaseDAO(Me.GenericSQLConnectionString)
                pagosFile = interfaceDao.GetInvoicesToProcessPago()

                ' Both a Nothing table and an empty table skip the whole payment section.
                If pagosFile IsNot Nothing Then
                    If pagosFile.Rows.Count > 0 Then
                        For Each itemRow As DataRow In pagosFile.Rows

                            ' These objects are new for each payment row. The payment Catch can
                            ' therefore hand the row's own document list and operation to
                            ' SavePrePago.
                            Dim listDocum As New List(Of CLS_Pago)
                            Dim oRecepcionPagosBAL As New CLS_RecepcionPagosBAL
                            Dim oOperacionPago As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo
                            Dim oOperacionBAL As New CLS_OperacionBAL
                            Dim idOpPago As Integer = 0
                            uxOperationItem = New CLS_InterfaseGenericOperationInfo
                            If IsDBNull(itemRow("NUM_DOC")) = False Then uxOperationItem.Id = itemRow("NUM_DOC")
                            vDatarow = Nothing
                            ' The source file name is saved before the Try. The error path writes
                            ' it back onto the item, because the cancellation branch replaces the
                            ' item and the generation branch never sets that field.
                            mensajeerror = IIf(Not IsDBNull(itemRow("FacturakFileNameTXT")), itemRow("FacturakFileNameTXT"), "")

                            Try
                                '<FacturaEncabezadoPago.ID> | Nulo | entero | 10 | SI | NO | Registro
                                'de la tabla de pagos | El ID del pago | No debe repetirse y si existe se reemplaza por
                                'el nuevo
                                '<FacturaEncabezadoPago.FECHAPAGO> | Nulo | fecha | 16 (día-mes-año hora:
                                'minuto:segundo) | NO | NO | Hora en que se registró el pago | La Fecha en que se paga la factura o nota de cargo cuando es crédito
                                '<FacturaEncabezadoPago.RFC> | Nulo | caracteres | 13 | SI | SI | Registro de la tabla de pagos | El RFC del cliente que paga | Debe existir en catalogoClientes y asociado al folio.
                                '<FacturaEncabezadoPago.CUENTAPAGO> | Nulo | caracteres | 50 | SI | SI | Registro de la tabla de pagos | La cuenta con la que se realizó el pago | En la tabla CatalogoCuentas
                                '<FacturaEncabezadoPago.CLAVEMONEDA> | Nulo | caracteres | 3 | SI | SI | 2do Acuse | La clave de la moneda con la que se realizó el pago | En la tabla catalogoMoneda
                                LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gSystemConfig = Me.GetCompanyFacturakDatabasePago(itemRow, configurationList)
                                ' Unlike invoice rows, a payment whose issuer matches no company
                                ' fails right away, with no specific feedback entry and without
                                ' restoring the interface configuration.
                                If Not IsNothing(gSystemConfig) Then
                                    LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbSystem = gSystemConfig.FacturakDatabase
                                    gSystemConnectionStringByCompany = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                                    interfaceDao.FacturakConnectionString = gSystemConnectionStringByCompany
                                Else
                                    Throw New Exception("No fue posible cargar la configuracion general de Facturak.")
                                End If
                                ' Both business objects are bound explicitly to the company
                                ' connection string picked for this payment.
                                oRecepcionPagosBAL = New CLS_RecepcionPagosBAL With {.ConnectionString = gSystemConnectionStringByCompany}
                                Dim oConfigGeneralBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL With {.ConnectionString = gSystemConnectionStringByCompany}

                                ' The general configuration is reloaded for every payment row from
                                ' the selected company, but CP_gGeneralConfig is loaded only when
                                ' it is still Nothing.
                                MOD_General.gGeneralConfig = oConfigGeneralBAL.LoadGeneralConfiguracion()
                                If IsNothing(CP_gGeneralConfig) = True Then CP_gGeneralConfig = (New CLS_GeneralConfig_BAL).GetGeneralConfig

                                ' Payments are processed only when the configured CFD version is
                                ' CFDI33. Any other version aborts the row and names the issuer
                                ' RFC from EmisorRFC.
                                If Not CP_gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                                    Throw New Exception(String.Format("El proyecto de Facturak para la empresa {0} no tiene CFDI versión 3.3", itemRow("EmisorRFC")))
                                End If

                                ' OrElse keeps a DBNull status from being compared. Null or any
                                ' status other than "C" generates a payment; "C" runs the
                                ' cancellation branch.
                                If IsDBNull(itemRow("Estatus")) = True OrElse itemRow("Estatus") <> "C" Then 'Status = C Pendiente de cancelación

                                    Dim strSerieP As String = gGeneralConfig.SeriePAGDefault
                                    Dim oPago As New CLS_Pago
                                    Dim oCliente As New CLS_ClienteInfo
                                    Dim oPRODUCTOINFO As New CLS_ProductoInfo
                                    Dim oSucursal As New CLS_SurcursalInfo
                                    Dim oSucursalDAO As New CLS_SucursalDAO
                                    Dim oOperacionDAO As New CLS_OperacionDAO
                                    Dim lComprobanteP As New CLS_ComprobanteInfo
                                    Dim lSerieP As New CLS_SerieInfo
                                    Dim oSerieBAL As New CLS_SerieBAL
                                    Dim IdCliente As Integer = 0

                                    ' The row fails when it has no CuentaPago and the default
                                    ' account "C001" cannot be found. Otherwise the missing
                                    ' account is replaced by that default on the next lines.
                                    If IsDBNull(itemRow("CuentaPago")) And String.IsNullOrEmpty(New CLS_RecepcionPagosDAO().VerificaCtaContable("C001")) Then
                                        Throw New Exception("No se declaró CuentaPago en el archivo y CtaContable default no encontrada en la configuración general")
                                    End If

                                    oPago.Id = IIf(Not IsDBNull(itemRow("NUM_DOC")), itemRow("NUM_DOC"), "")
                                    oPago.CuentaPago = IIf(Not IsDBNull(itemRow("CuentaPago")), itemRow("CuentaPago"), (New CLS_RecepcionPagosDAO().VerificaCtaContable("C001")))
                                    oPago.RFC = IIf(Not IsDBNull(itemRow("RFC")), itemRow("RFC"), "")
                                    ' The payment date is formatted as "yyyy-MM-ddTHH:mm:ss". When
                                    ' it is null, the current date and time are used.
                                    oPago.FechaPago = If(Not IsDBNull(itemRow("FechaPago")), Convert.ToDateTime(itemRow("FechaPago")).ToString("yyyy-MM-ddTHH:mm:ss"), Convert.ToDateTime(Date.Now).ToString("yyyy-MM-ddTHH:mm:ss"))
                                    oPago.NoDeControl = IIf(Not IsDBNull(itemRow("NoDeControl")), itemRow("NoDeControl").ToString(), "")
                                    oOperacionPago.Receptor.Email = IIf(Not IsDBNull(itemRow("ReceptorEmail")), itemRow("ReceptorEmail"), "")
                                    strEmail = oOperacionPago.Receptor.Email

                                    uxOperationItem.Id = oPago.Id
                                    ' When EmisorRFC is null, the payer's RFC is used as the
                                    ' issuer RFC.
                                    uxOperationItem.RfcEmisor = IIf(Not IsDBNull(itemRow("EmisorRFC")), itemRow("EmisorRFC"), oPago.RFC)

                                    ' The payment series is always the general configuration's
                                    ' SeriePAGDefault; the file gives no series for payments.
                                    uxOperationItem.Serie.Serie = strSerieP
                                    uxOperationItem.FechaFactura = oPago.FechaPago
                                    uxOperationItem.NumeroControl = IIf(Not IsDBNull(itemRow("NoDeControl")), itemRow("NoDeControl").ToString.Trim, "")
                                    uxOperationItem.FolioSerie = strSerieP

                                    ' A null or False EsEditable gives 0, and anything else gives
                                    ' 1. An editable payment is saved as a prepayment and is not
                                    ' stamped.
                                    uxOperationItem.esEditable = If(IsDBNull(itemRow("EsEditable")) OrElse itemRow("EsEditable") = False, 0, 1)

                                    vDatarow = LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(uxOperationItem, 0, False, "Procesando archivo (0).")
                                    Dim etapa As String = ""
                                    ' Payment stamping needs a SINF project id greater than zero;
                                    ' otherwise the row fails with 014. A missing general
                                    ' configuration fails with no feedback entry.
                                    If Not IsNothing(gGeneralConfig) Then
                                        If gGeneralConfig.IdSINFProject <= 0 Then
                                            If gSystemConfig.ImportProcess = 30 Then
                                                Dim strMsgError As New List(Of String)
                                                strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                                strMsgError.Add("")
                                                strMsgError.Add(uxOperationItem.Serie.Serie)
                                                strMsgError.Add("")
                                                strMsgError.Add("014")
                                                strMsgError.Add(String.Format("{0} ({1})", "Error en SINF", "No tiene configurado el proyecto de SINF en la configuración general de Facturak, usted no podra timbrar los pagos."))
                                                strMsgError.Add("")
                                                ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                            End If
                                            Throw New Exception("No tiene configurado el proyecto de SINF en la configuración general de Facturak, usted no podra timbrar los pagos.")
                                        End If
                                    Else
                                        Throw New Exception("No fue posible cargar la configuración general de facturak.")
                                    End If

                                    ' The payment must have a processed invoice linked to it. If
                                    ' GetInvoiceProcessedFAC2PAG returns False, the row fails with
                                    ' 015.
                                    Dim existeLigaDeComprobantePago As Boolean = interfaceDao.GetInvoiceProcessedFAC2PAG(oPago.Id, gSystemConnectionStringByCompany)
                                    If existeLigaDeComprobantePago = False Then
                                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 999, True, "El Folio y/o Serie de la factura relacionada a este pago podría no existir.")

                                        If gSystemConfig.ImportProcess = 30 Then
                                            Dim strMsgError As New List(Of String)
                                            strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                            strMsgError.Add("")
                                            strMsgError.Add(uxOperationItem.Serie.Serie)
                                            strMsgError.Add("")
                                            strMsgError.Add("015")
                                            strMsgError.Add(String.Format("{0} ({1})", "Error en el Folio y/o Serie", "El Folio y/o Serie de la factura relacionada a este pago podría no existir."))
                                            strMsgError.Add("")
                                            ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                        End If
                                        Throw New Exception("El Folio y/o Serie de la factura relacionada a este pago podría no existir.")
                                    End If

                                    LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, True, "Obteniendo información de archivo (1).")
                                    ' The header and its detail documents are read through
                                    ' m_InterfaseDAO. The observation and extra-number fields are
                                    ' then copied onto the item so SetValuesToOperation puts them
                                    ' on the operation.
                                    oPago = m_InterfaseDAO.GetGenericSQLOperationPago(oPago)
                                    oPago.Documentos = m_InterfaseDAO.GetGenericSQLOperationPagoDetail(oPago.Id)
                                    uxOperationItem.Observaciones1 = oPago.Observaciones
                                    uxOperationItem.Observaciones2 = oPago.Observaciones2
                                    uxOperationItem.Observaciones3 = oPago.Observaciones3
                                    uxOperationItem.Observaciones4 = oPago.Observaciones4
                                    uxOperationItem.Observaciones5 = oPago.Observaciones5
                                    uxOperationItem.Observaciones6 = oPago.Observaciones6
                                    uxOperationItem.Observaciones7 = oPago.Observaciones7
                                    uxOperationItem.Observaciones8 = oPago.Observaciones8
                                    uxOperationItem.Observaciones9 = oPago.Observaciones9
                                    uxOperationItem.Observaciones10 = oPago.Observaciones10
                                    uxOperationItem.ExtraNumerico1 = oPago.Extranumerico
                                    uxOperationItem.ExtraNumerico2 = oPago.Extranumerico2
                                    uxOperationItem.ExtraNumerico3 = oPago.Extranumerico3
                                    uxOperationItem.ExtraNumerico4 = oPago.Extranumerico4
                                    uxOperationItem.ExtraNumerico5 = oPago.Extranumerico5
                                    uxOperationItem.ExtraNumerico6 = oPago.Extranumerico6
                                    uxOperationItem.ExtraNumerico7 = oPago.Extranumerico7
                                    uxOperationItem.ExtraNumerico8 = oPago.Extranumerico8
                                    uxOperationItem.ExtraNumerico9 = oPago.Extranumerico9
                                    uxOperationItem.ExtraNumerico10 = oPago.Extranumerico10
                                    uxOperationItem.TipoRelacionCFDIRelacionado = oPago.TipoRelacionCFDIRelacionado
                                    uxOperationItem.UUIDCFDIRelacionado = oPago.UUIDCFDIRelacionado
                                    uxOperationItem.IDCliente = oPago.IDCliente

                                    oOperacionPago.NumeroControl = itemRow("NoDeControl").ToString.Trim
                                    oOperacionPago.Receptor.Rfc = oPago.RFC

                                    ' An editable payment is saved as not generated, and a
                                    ' non-editable one as generated, before the operation is
                                    ' saved.
                                    If uxOperationItem.esEditable Then
                                        oOperacionPago.IsGenerated = False
                                    Else
                                        oOperacionPago.IsGenerated = True
                                    End If
                                    ' The client is resolved as in the invoice path. The found Id
                                    ' is also kept in IdCliente, which later overrides the
                                    ' operation's client after SetValuesToOperation and after
                                    ' CreateOperacionPago.
                                    If uxOperationItem.IDCliente = 0 Then
                                        oCliente = oClienteBAL.GetClienteByRfc(oOperacionPago.Receptor.Rfc)
                                        If Not IsNothing(oCliente) Then
                                            oOperacionPago.IDCliente = oCliente.Id
                                            uxOperationItem.IDCliente = oCliente.Id
                                            IdCliente = oCliente.Id
                                        End If
                                    Else
                                        oCliente = oClienteBAL.GetClienteByRfcClave(oOperacionPago.Receptor.Rfc, uxOperationItem.IDCliente)
                                        If Not IsNothing(oCliente) Then
                                            oOperacionPago.IDCliente = oCliente.Id
                                            uxOperationItem.IDCliente = oCliente.Id
                                            IdCliente = oCliente.Id
                                        End If
                                    End If


                                    ' A missing client fails the row with 009. A client without an
                                    ' accounting account gets one here, and unlike the invoice
                                    ' path, an error during that creation fails the payment.
                                    If oCliente Is Nothing Then
                                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 999, True, "No se encontró el cliente en el catálogo de clientes.")
                                        If gSystemConfig.ImportProcess = 30 Then
                                            Dim strMsgError As New List(Of String)
                                            strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                            strMsgError.Add("")
                                            strMsgError.Add(uxOperationItem.Serie.Serie)
                                            strMsgError.Add("")
                                            strMsgError.Add("009")
                                            strMsgError.Add(String.Format("{0} ({1})", "Error en el cliente, capturado en encabezado", "No se encontró al cliente en el catálogo de clientes o no se pudo dar de alta."))

                                            strMsgError.Add("")
                                            ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                        End If
                                        Throw New Exception("No se encontró el cliente en el catálogo de clientes.")
                                    Else
                                        If String.IsNullOrEmpty(oCliente.CveCtaContable) Then
                                            'Ahora se la crea
                                            Dim tipoclienteproducto = "C"
                                            CreateCuentaContable(tipoclienteproducto, oCliente.Id)
                                        End If
                                    End If

                                    ' For each related document, the detail product keys are
                                    ' matched against the products that have no account. Each
                                    ' match calls CreateCuentaContable with the NUM_DOC of that
                                    ' detail row.
                                    If oPago.Documentos.Count > 0 Then
                                        Dim rows() As DataRow = Nothing
                                        Dim productosDT As DataTable = Nothing
                                        productosDT = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta()
                                        For paysobre As Integer = 0 To (oPago.Documentos.Count - 1)
                                            Dim dataPushTableDetail As DataTable
                                            dataPushTableDetail = interfaceDao.GetCveProdPagoDET(oPago.Id, oPago.Documentos(paysobre).Serie, gSystemConnectionStringByCompany)
                                            If dataPushTableDetail IsNot Nothing Then
                                                If dataPushTableDetail.Rows.Count > 0 Then
                                                    For Each itemdetaRow As DataRow In dataPushTableDetail.Rows
                                                        rows = productosDT.Select("Clave='" & CStr(itemdetaRow("ClaveProducto")) & "'")
                                                        If Not IsNothing(rows) Then
                                                            If rows.Length > 0 Then
                                                                CreateCuentaContable("P", itemdetaRow("NUM_DOC"))
                                                            End If
                                                        End If

                                                    Next
                                                End If
                                            End If
                                        Next
                                    End If

                                    LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, True, "Obteniendo informacion de folios (1.2)")

                                    Dim MultiProyecto As Integer = 0
                                    ' The SINF connection string is set globally before the
                                    ' related documents are looked up.
                                    If gGeneralConfig.IdSINFProject > 0 Then
                                        gSinfConnectionString = MOD_Funciones.GetSinfConnectionString()
                                    Else
                                        'Intentará buscar la informacion en la llave de facturak para darle compatibilidad con las versiones anteriores.
                                        Dim generalAlert As String = Me.GetSatelliteAlert("CxC")
                                        If Not String.IsNullOrEmpty(generalAlert) Then
                                            If gSystemConfig.ImportProcess = 30 Then
                                                Dim strMsgError As New List(Of String)
                                                strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                                strMsgError.Add("")
                                                strMsgError.Add(uxOperationItem.Serie.Serie)
                                                strMsgError.Add("")
                                                strMsgError.Add("016")
                                                strMsgError.Add(String.Format("{0} ({1})", "Error conexión con el proyecto CxC", "No se pudo establecer la conexión con el proyecto CxC, no se podrá contabilizar el pago."))
                                                strMsgError.Add("")
                                                ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                            End If
                                            Throw New Exception("No se pudo establecer la conexión con el proyecto CxC, no se podrá contabilizar el pago.")
                                        End If
                                    End If

                                    lSerie = uxOperationItem.Serie

                                    ' The payment series is reloaded from the company's catalog,
                                    ' so the operation is saved with the catalog's series data.
                                    lSerie = oSerieBAL.GetSeriesBySerie(lSerie.Serie)

                                    Dim cont As Integer = 0
                                    Dim abono As Double = 0
                                    ' cont follows the same position as the For Each. It is
                                    ' increased only after the lookups, so the ResidenciaFiscal,
                                    ' NumRegIdTrib and IdDocumento updates land on the current
                                    ' document.
                                    For Each documentoItem As CLS_DoctoRelacionado In oPago.Documentos
                                        Dim lista As List(Of String)
                                        lSerieP = oSerieBAL.GetSeriesBySerie(documentoItem.Serie)

                                        ' A related document whose series is not in the catalog
                                        ' fails the row with 017 before any lookup.
                                        If lSerieP Is Nothing Then
                                            If gSystemConfig.ImportProcess = 30 Then
                                                Dim strMensajeErr As List(Of String) = New List(Of String)
                                                strMensajeErr.Add(itemRow("FacturakFileNameTXT").ToString)
                                                strMensajeErr.Add("")
                                                strMensajeErr.Add(uxOperationItem.Serie.Serie)
                                                strMensajeErr.Add("")
                                                strMensajeErr.Add("017")
                                                strMensajeErr.Add(String.Format("{0} ({1})", "Error en serie documentos relacionados", "La serie del documento relacionado no existe."))
                                                strMensajeErr.Add("")
                                                ExecuteFeedBackProcess(Nothing, Nothing, strMensajeErr)
                                            End If
                                            Throw New Exception("La serie " & documentoItem.Serie & " no existe")
                                        End If
                                        ' With an IdDocumento, the invoice is found by that id.
                                        ' Without one, it is found by control number, and its id
                                        ' is taken from entry 2 of the returned list.
                                        If Not String.IsNullOrWhiteSpace(documentoItem.IdDocumento) Then 'verifica que el iddocumento no sea nulo
                                            lista = GetOperations(documentoItem.IdDocumento, CStr(lSerieP.BookId), lSerieP.Serie, gSystemConnectionStringByCompany)
                                            oPago.Documentos(cont).ResidenciaFiscal = lista(5)
                                            oPago.Documentos(cont).NumRegIdTrib = lista(6)

                                            If Not String.IsNullOrEmpty(lista(8)) Then
                                                ' Order numbers of related invoices are joined with
                                                ' "|". For example, an empty NumeroOrden followed by
                                                ' "A" and then "B" gives "A|B".
                                                uxOperationItem.NumeroOrden += IIf(String.IsNullOrEmpty(uxOperationItem.NumeroOrden), lista(8), "|" + lista(8))
                                            End If
                                        Else ' aqui se hace por clave de facturak
                                            lista = GetOperationsByNoControl(documentoItem.NoControl, CStr(lSerieP.BookId), lSerieP.Serie, gSystemConnectionStringByCompany)
                                            oPago.Documentos(cont).IdDocumento = lista(2)
                                            oPago.Documentos(cont).ResidenciaFiscal = lista(5)
                                            oPago.Documentos(cont).NumRegIdTrib = lista(6)
                                            If Not String.IsNullOrEmpty(lista(8)) Then
                                                uxOperationItem.NumeroOrden += IIf(String.IsNullOrEmpty(uxOperationItem.NumeroOrden), lista(8), "|" + lista(8))
                                            End If
                                            ' When the lookup by control number returns an empty
                                            ' id, the related invoice is treated as having no UUID
                                            ' and the row fails with 018.
                                            If oPago.Documentos(cont).IdDocumento = "" Then
                                                'si no existe el documento relacionado
                                                If gSystemConfig.ImportProcess = 30 Then
                                                    Dim strMensajeErr As List(Of String) = New List(Of String)
                                                    strMensajeErr.Add(itemRow("FacturakFileNameTXT").ToString)
                                                    strMensajeErr.Add("")
                                                    strMensajeErr.Add(uxOperationItem.Serie.Serie)
                                                    strMensajeErr.Add("")
                                                    strMensajeErr.Add("018")
                                                    strMensajeErr.Add(String.Format("{0} ({1})", "Error UUID Factura relacionada", "La factura relacionada no tiene UUID."))
                                                    strMensajeErr.Add("")
                                                    ExecuteFeedBackProcess(Nothing, Nothing, strMensajeErr)
                                                End If
                                                Throw New Exception("La factura relacionada [" + documentoItem.NoControl + "] no tiene UUID")
                                            End If
                                        End If
                                        cont += 1

                                        ' The open balance comes from GetSaldoFacturak, using
                                        ' entries 2 and 4 and entry 7 converted to Decimal. The
                                        ' balance is also added to abono.
                                        Dim saldo As Double = CDbl(GetSaldoFacturak(lista(2), lista(4), CDec(lista(7))))
                                        abono += saldo
                                        ' With ImportProcess 30, GetValidaCantidadesPagadas checks
                                        ' the paid, previous and remaining amounts and the
                                        ' installment number. Any non-empty result fails the row
                                        ' with 030 before the balance check.
                                        If gSystemConfig.ImportProcess = 30 Then
                                            Dim cadenaSalida As String
                                            cadenaSalida = GetValidaCantidadesPagadas(lista(2), CDec(lista(7)), CDec(documentoItem.ImpPagado), CDec(documentoItem.ImpSaldoAnt), CDec(documentoItem.ImpSaldoInsoluto), CInt(documentoItem.NumParcialidad))
                                            If Not String.IsNullOrEmpty(cadenaSalida) Then
                                                Dim strMsgError As New List(Of String)
                                                strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                                strMsgError.Add("")
                                                strMsgError.Add(uxOperationItem.Serie.Serie)
                                                strMsgError.Add("")
                                                strMsgError.Add("030")
                                                strMsgError.Add(String.Format("{0} ({1})", "Error al validar cantidades a pagar en el detalle del pago", cadenaSalida))
                                                strMsgError.Add("")
                                                ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                                Throw New Exception(cadenaSalida)
                                            End If
                                        End If

                                        ' A balance of zero or less means the invoice is already
                                        ' paid and fails the row with 019. For example, a balance
                                        ' of 0 shows "Saldo: $0.00" under es-MX.
                                        If saldo <= 0 Then
                                            'Mensaje de error
                                            If gSystemConfig.ImportProcess = 30 Then
                                                Dim strMsgError As New List(Of String)
                                                strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                                strMsgError.Add("")
                                                strMsgError.Add(uxOperationItem.Serie.Serie)
                                                strMsgError.Add("")
                                                strMsgError.Add("019")
                                                strMsgError.Add(String.Format("{0} ({1})", "Error Factura pagada", "Se selecciono al menos una factura pagada en su totalidad."))
                                                strMsgError.Add("")
                                                ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                            End If
                                            Throw New System.Exception("Se selecciono al menos una factura pagada en su totalidad. Cliente: " + oCliente.CveCtaContable + ", Folio: " + lista(3) + ", Saldo: " + saldo.ToString("c2"))
                                        End If
                                    Next
                                    ' Residence and tax registration are taken only from the first
                                    ' related document. The loop above guarantees the list is not
                                    ' empty.
                                    uxOperationItem.ResidenciaFiscal = oPago.Documentos(0).ResidenciaFiscal
                                    uxOperationItem.NumRegIdTrib = oPago.Documentos(0).NumRegIdTrib

                                    LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 1, False, "Guardando información de documento (1.3)")
                                    ' The item filled above is moved into the payment operation,
                                    ' which is then saved with the catalog series.
                                    SetValuesToOperation(uxOperationItem, oOperacionPago)

                                    Dim strGenericSQLConnectionString As String = LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbSystem

                                    If IdCliente > 0 Then
                                        oOperacionPago.IDCliente = IdCliente
                                    End If
                                    ' The returned id is kept in lIDOperacion because the
                                    ' operation rebuilt by CreateOperacionPago must carry it
                                    ' before the second save.
                                    Dim lIDOperacion As Integer = oOperacionBAL.Save(lSerie, oOperacionPago)
                                    oOperacionPago.Id = lIDOperacion
                                    oOperacionPago.Serie = lSerie
                                    LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 1, True, "Información almacenada correctamente(1.3)")

                                    LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, False, "Llenando Operación (2)")
                                    Dim lOperacionList As New List(Of CLS_OperacionInfo)
                                    ' The saved operation is read back by payment id on the
                                    ' interface connection. Its branch, receiver, relation UUID
                                    ' and control number feed CreateOperacionPago.
                                    lOperacionList.Add(oOperacionBAL.GetOperacionByComprobantePago(oPago.Id, Me.GenericSQLConnectionString))


                                    listDocum.Add(oPago)

                                    ' The issuing branch must exist, because its postal code
                                    ' becomes the ExpedidoEn code of the payment. A missing branch
                                    ' fails the row with 020.
                                    oSucursal = oSucursalDAO.GetSucursal(lOperacionList(0).Sucursal.Id)
                                    If oSucursal Is Nothing Then
                                        If gSystemConfig.ImportProcess = 30 Then
                                            Dim strMsgError As New List(Of String)
                                            strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                            strMsgError.Add("")
                                            strMsgError.Add(uxOperationItem.Serie.Serie)
                                            strMsgError.Add("")
                                            strMsgError.Add("020")
                                            strMsgError.Add(String.Format("{0} ({1})", "Error en sucursal", "No se puede encontrar la sucursal."))
                                            strMsgError.Add("")
                                            ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                        End If
                                        Throw New System.Exception("No se puede encontrar la sucursal [" + lOperacionList(0).Sucursal.Id.ToString + "]")
                                    End If

                                    lOperacionList(0).ExpedidoEn.CodigoPostal = oSucursal.CodigoPostal.ToString.Trim
                                    ' Null receiver and tax values are replaced with empty strings
                                    ' before they are passed to CreateOperacionPago.
                                    lOperacionList(0).UsoCFDI = IIf(String.IsNullOrEmpty(oCliente.UsoCFDI), "", oCliente.UsoCFDI)
                                    lOperacionList(0).ResidenciaFiscal = IIf(String.IsNullOrEmpty(uxOperationItem.ResidenciaFiscal), "", uxOperationItem.ResidenciaFiscal)
                                    lOperacionList(0).NumRegIdTrib = IIf(String.IsNullOrEmpty(uxOperationItem.NumRegIdTrib), "", uxOperationItem.NumRegIdTrib)
                                    ' CreateOperacionPago builds a new operation object. The saved
                                    ' id is then set on it, so the single-argument Save below
                                    ' receives the already-saved operation.
                                    oOperacionPago = oRecepcionPagosBAL.CreateOperacionPago(lOperacionList(0).ExpedidoEn.CodigoPostal.ToString.Trim, lOperacionList(0).Receptor.Rfc.ToString.Trim, lOperacionList(0).Receptor.RazonSocial.ToString.Trim, lOperacionList(0).ResidenciaFiscal, lOperacionList(0).NumRegIdTrib, lOperacionList(0).UUIDCFDIRelacionado.ToString.Trim, lOperacionList(0).NumeroControl, lOperacionList(0), "")
                                    oOperacionPago.Id = lIDOperacion

                                    If IdCliente > 0 Then
                                        oOperacionPago.IDCliente = IdCliente
                                    End If

                                    ' idOpPago keeps this save's result. It is passed to
                                    ' SavePrePago when the payment Catch saves a prepayment.
                                    idOpPago = oOperacionBAL.Save(oOperacionPago)

                                    Dim oComprobanteBAL As New CLS_ComprobanteBAL
                                    Dim lComprobantePago As New CLS_ComprobanteInfo

                                    ' The payment's Id is cleared before the payment is stored;
                                    ' Save further down gives it the id it returns.
                                    listDocum(0).Id = 0
                                    'Timbra la factura

                                    If Not uxOperationItem.esEditable Then
                                        ' Only non-editable payments are stamped. Editable ones go
                                        ' to the Else branch and are stored as prepayments.
                                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 2, False, "Generando sello digital CFD (3)")
                                        lAddenda = GetAddendaToOperacion(oOperacionPago)
                                        Try
                                            ' The payment list is converted into the payment
                                            ' complement that is stamped together with the
                                            ' operation and its addenda. A failure gives 002 with
                                            ' the cleaned text and is thrown again.
                                            lComprobantePago = oRecepcionPagosBAL.CreateCfdWithLorvavexLibrary2(oOperacionPago, oRecepcionPagosBAL.ConvertPagotoCFDPago(listDocum), lAddenda, Nothing)
                                        Catch ex As Exception
                                            If gSystemConfig.ImportProcess = 30 Then
                                                Dim strErrorTimbrado As String = ex.Message.ToString.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "").Replace("CLS_OperacionBAL.EsPrefacturaValida:", "").Replace("CreateCfdWithLORVAVEXLibrary2:", "").Replace("CLS_ComprobanteDAO.GetComprobante:", "").Replace("CLS_CertificadoDAO.GetCertificadoActivo:", "").Replace("CLS_CertificadoDAO.GetCertificado:", "").Replace("CLS_CertificadoBAL.RestoreCertificadoFileFromDb:", "").Replace("CLS_SerieDAO.GetSerieBySerie:", "").Replace("CLS_InvoiceControlDAO.Insert:", "").Replace("CLS_OperacionBAL.Convert2Comprobante33:", "").Replace("CLS_OperacionBAL.Convert2Comprobante:", "").Replace("CLS_ConfiguracionBAL.Save:", "").Replace("CreateCfdWithLORVAVEXLibrary2.CreateCfdSinTimbrar:", "")
                                                Dim strMsgError As New List(Of String)
                                                strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                                strMsgError.Add("")
                                                strMsgError.Add(uxOperationItem.Serie.Serie)
                                                strMsgError.Add("")
                                                strMsgError.Add("002")
                                                strMsgError.Add(String.Format("{0} ({1})", "Error de timbrado", strErrorTimbrado))
                                                strMsgError.Add("")
                                                ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                            End If
                                            Throw New System.Exception(ex.Message)
                                        End Try
                                        ' Set only after stamping succeeds. From this point, the
                                        ' SavePrePago condition in the payment Catch can no longer
                                        ' be met.
                                        IntcreoPre = True
                                        bolPrepago = False
                                        strUUID = lComprobantePago.UUID
                                        oOperacionPago.BookId = lComprobantePago.OperationBookId
                                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 2, True, "Sello digital CFD Generado(3)")

                                        ' The operation is marked as generated through a DAO bound
                                        ' explicitly to the company connection.
                                        oOperacionDAO = New LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionDAO With {.ConnectionString = gSystemConnectionStringByCompany}
                                        oOperacionDAO.UpdateStatusGenerado(oOperacionPago, "")

                                        Dim oComprobanteBALPago As New CLS_ComprobanteBAL With {.ConnectionString = gSystemConnectionStringByCompany}
                                        Dim oSerieinfoPAgo As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo
                                        Dim oserieBAlo As New CLS_SerieBAL
                                        ' The stamped comprobante takes the OperationType of its
                                        ' series from the catalog before it is saved.
                                        oSerieinfoPAgo = oserieBAlo.GetSeriesBySerie(lComprobantePago.FolioSeries)
                                        lComprobantePago.OperationType = oSerieinfoPAgo.OperationType

                                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, False, "Guardando Comprobante (4)")
                                        oComprobanteBALPago.Save(lComprobantePago, Date.MinValue)

                                        ' lSerie now holds the first related document's series. A
                                        ' blank folio is filled from that series' BookId and the
                                        ' control number before posting.
                                        lSerie = oSerieBAL.GetSeriesBySerie(oPago.Documentos(0).Serie)
                                        If String.IsNullOrWhiteSpace(oPago.Documentos(0).Folio) Then
                                            oPago.Documentos(0).Folio = interfaceDao.GetFoliobyNoControl(CStr(lSerie.BookId), oPago.Documentos(0).NoControl, gSystemConnectionStringByCompany)
                                        End If
                                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, False, "Contabilizando pago (5)")
                                        ' The payment is posted with False here; the cancellation
                                        ' branch posts with True. The returned policy folio is
                                        ' stored on the operation and later saved by
                                        ' UpdateFolioPolizaCXC.
                                        oOperacionPago.cxcFolioPoliza = oRecepcionPagosBAL.GenerarPolizaPago(oPago, False, IdCliente, Nothing, Date.MinValue)
                                        ' The payment is stored and its id kept on the first list
                                        ' entry. UpdatePagoGen uses that id to link the payment to
                                        ' the comprobante and to the operation.
                                        listDocum(0).Id = oRecepcionPagosBAL.Save(listDocum)
                                        oOperacionBAL.UpdateFolioPolizaCXC(oOperacionPago, oOperacionPago.IsCancelled)
                                        If Not lComprobantePago Is Nothing Then
                                            oRecepcionPagosBAL.UpdatePagoGen(listDocum(0), lComprobantePago.Id, lComprobantePago.ComprobanteBookId, oOperacionPago.Id)
                                        End If
                                    Else
                                        ' Editable payments are saved as prepayments and printed
                                        ' as a prefactura. Continue For skips the mailing, the
                                        ' feedback and the UpdateFeedBackPagoInfo call.
                                        SavePrePago(uxOperationItem, m_InterfaseDAO, oOperacionBAL, listDocum, oRecepcionPagosBAL, oOperacionPago, vDatarow, 0)
                                        oOperacionBAL.PrintPrefactura(oOperacionPago)
                                        Continue For
                                    End If

                                    ' The stamped folio, series, XML, UUID and stamping date are
                                    ' copied onto the item. UpdateFeedBackPagoInfo writes them
                                    ' back at the end of the row.
                                    uxOperationItem.IsError = False
                                    uxOperationItem.FacturakProcesado = True
                                    uxOperationItem.IsError = False
                                    uxOperationItem.FacturakErrorMessage = ""
                                    uxOperationItem.FacturakFolio = lComprobantePago.FolioNumber
                                    uxOperationItem.FacturakSerie = lComprobantePago.FolioSeries
                                    uxOperationItem.FacturakSerieFolio = String.Concat(lComprobantePago.FolioSeries, lComprobantePago.FolioNumber)
                                    uxOperationItem.FacturakXml = lComprobantePago.CFDXML
                                    uxOperationItem.FacturakUUID = lComprobantePago.UUID
                                    uxOperationItem.FacturakFhaHoraCFD = lComprobantePago.FechaTimbrado


                                    LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 3, False, "Imprimiendo comprobante (6)")

                                    'Cambio importar pagos
                                    Dim strReimprimir As String = ""
                                    ' As for invoices, the reprint argument is "30" only when
                                    ' ImportProcess is 30.
                                    If gSystemConfig.ImportProcess = 30 Then
                                        strReimprimir = gSystemConfig.ImportProcess.ToString()
                                    End If

                                    ' The recipient list starts with the receiver's e-mail, and
                                    ' DefaultMail is appended after ";" when not already contained
                                    ' in it. Example: receiver "R" and default "D" give "R;D", and
                                    ' an empty receiver gives "D". A send error is shown as the
                                    ' row's error; the payment still reports success.
                                    Dim envioPagoCorrecto As Boolean = True
                                    If gSystemConfig.AutomaticSendToMailPagos OrElse gSystemConfig.AutomaticSendToPrinterPagos Then
                                        Try
                                            Dim oRecepcionPagosBAL1 As New CLS_RecepcionPagosBAL

                                            Dim lEmailReceptor As String = String.Empty
                                            lEmailReceptor &= If(Not String.IsNullOrEmpty(strEmail), strEmail, String.Empty)
                                            lEmailReceptor &= If(Not lEmailReceptor.Contains(gSystemConfig.DefaultMail), If(Not String.IsNullOrEmpty(gSystemConfig.DefaultMail), If(Not String.IsNullOrEmpty(lEmailReceptor), String.Format(";{0}", gSystemConfig.DefaultMail), gSystemConfig.DefaultMail), String.Empty), String.Empty)


                                            'El envio debe ser desde la dll, porque solo viene una seleccion en facturak de automatico
                                            If gSystemConfig.ImportProcess = 30 Then
                                                ' With ImportProcess 30, the reprint value and the
                                                ' file name go to the mail routine; with any other
                                                ' setting, empty strings are passed.
                                                Call oRecepcionPagosBAL1.EnvioCorreoPago(listDocum(0).Id, lEmailReceptor, True, False, False, strReimprimir, itemRow("FacturakFileNameTXT").ToString)
                                            Else
                                                Call oRecepcionPagosBAL1.EnvioCorreoPago(listDocum(0).Id, lEmailReceptor, True, False, False, "", "")

                                            End If


                                        Catch ex As Exception
                                            envioPagoCorrecto = False
                                            LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 999, True, ex.Message)
                                        End Try
                                    End If
                                    If envioPagoCorrecto Then
                                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 3, True, "Impresión/Envio de forma correcta(6)")
                                    End If


                                    ' The payment outcome is reported as a 001 list with
                                    ' ImportProcess 30, or as the item and the comprobante
                                    ' otherwise. This runs even when sending failed above.
                                    If gSystemConfig.ImportProcess = 30 Then
                                        Dim strMsgError As New List(Of String)
                                        strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                        strMsgError.Add(lComprobantePago.UUID)
                                        strMsgError.Add(lComprobantePago.FolioSeries)
                                        strMsgError.Add(lComprobantePago.FolioNumber)
                                        strMsgError.Add("001")
                                        strMsgError.Add(String.Format("{0} ({1})", "OK", "Finalizado correctamente."))
                                        strMsgError.Add(lComprobantePago.FechaTimbrado.ToString("yyyy/MM/dd"))
                                        ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                    Else
                                        ExecuteFeedBackProcess(uxOperationItem, lComprobantePago, Nothing)
                                    End If

                                    ' Sending to Zalrevik runs only when a Zalrevik project is
                                    ' configured and automatic sending is on. A failure is written
                                    ' to the bitacora and does not change the payment result.
                                    Try
                                        If Not gGeneralConfig Is Nothing Then
                                            If gGeneralConfig.Id > 0 Then
                                                If gGeneralConfig.IdZalrevikProject > 0 Then
                                                    gZalrevikConnectionString = MOD_Funciones.GetSinfConnectionString()
                                                    If Not String.IsNullOrEmpty(gZalrevikConnectionString) Then
                                                        If gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                                            Dim oZalrevikBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
                                                            ' The payment id and the stamped UUID are sent; the
                                                            ' integer result is not checked.
                                                            Dim iResp As Integer = oZalrevikBAL.Save_Pago("Clientes", gZalrevikConnectionString, CStr(listDocum(0).Id), lComprobantePago.UUID)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception
                                        Dim bitacoraBAL As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                                        bitacoraBAL.PushBitacora(LORVAVEX.PROCNASA.GLOBAL.gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Actualizar, ex.Message)
                                    End Try


                                    ' "Procesado ...OK." is shown for every payment that gets
                                    ' here, even when the mail or Zalrevik step reported an error
                                    ' earlier.
                                    LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, False, "Procesado ...OK.")

                                Else
                                    'aqui comienza la sección de cancelación
                                    uxOperationItem = New CLS_InterfaseGenericOperationInfo
                                    Dim ValidaCancelacion As Integer = 0
                                    Dim lComprobanteCanc As New CLS_ComprobanteInfo
                                    Dim strSerieP As String = gGeneralConfig.SeriePAGDefault
                                    Dim lSerieP1 As New CLS_SerieInfo
                                    Dim oSerieBAL As New CLS_SerieBAL
                                    Dim IDPAGO As Integer = 0
                                    Dim oPago As New CLS_Pago
                                    Dim oCliente As New CLS_ClienteInfo
                                    ' The payment to cancel is searched in the default payment
                                    ' series' book.
                                    lSerieP1 = oSerieBAL.GetSeriesBySerie(strSerieP)

                                    uxOperationItem.Id = IIf(Not IsDBNull(itemRow("NUM_DOC")), itemRow("NUM_DOC"), "")
                                    uxOperationItem.Serie.Serie = lSerieP1.Serie
                                    uxOperationItem.NumeroControl = itemRow("NoDeControl").ToString.Trim
                                    uxOperationItem.FacturakFileNameTXT = IIf(Not IsDBNull(itemRow("FacturakFileNameTXT")), itemRow("FacturakFileNameTXT"), "")

                                    vDatarow = LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(uxOperationItem, 0, False, "Procesando archivo (0).")

                                    Dim lNumOperacionBAL As New CLS_RecepcionPagosBAL
                                    ' GetNumDocByNoControl returns "0" when no payment matches the
                                    ' control number, and that case fails with 021.
                                    Dim mcIdComprob As String = lNumOperacionBAL.GetNumDocByNoControl(itemRow("NoDeControl"), lSerieP1.BookId)

                                    Try
                                        If (mcIdComprob = "0") Then
                                            If gSystemConfig.ImportProcess = 30 Then
                                                Dim strMensajeErr As List(Of String) = New List(Of String)
                                                strMensajeErr.Add(itemRow("FacturakFileNameTXT").ToString)
                                                strMensajeErr.Add(lComprobanteCanc.UUID)
                                                strMensajeErr.Add(lComprobanteCanc.FolioSeries)
                                                strMensajeErr.Add(lComprobanteCanc.FolioNumber)
                                                strMensajeErr.Add("021")
                                                strMensajeErr.Add(String.Format("{0} ({1})", "Error pago cancelacion de pago", "Este pago a cancelar podría no existir."))
                                                strMensajeErr.Add(lComprobanteCanc.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                ExecuteFeedBackProcess(Nothing, Nothing, strMensajeErr)
                                            End If
                                            Throw New Exception("Este pago podría no existir.")
                                        Else
                                            LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 1, True, "Obteniendo Comprobante.")
                                            ' The complement has to exist and have a positive Id.
                                            ' Otherwise "No se encontró el objeto Comprobante" is
                                            ' thrown, and the cancellation Catch reports it as
                                            ' 024.
                                            Dim ObjComplementoInfo As CLS_Pago = lNumOperacionBAL.GetComplementoByNumDoc(IIf(Not IsDBNull(mcIdComprob), mcIdComprob, 0))

                                            If Not IsNothing(ObjComplementoInfo) Then
                                                If ObjComplementoInfo.Id > 0 Then
                                                    Dim lObjGetComprobanteBal As New CLS_ComprobanteBAL
                                                    lComprobanteCanc.Id = CInt(ObjComplementoInfo.ComprobanteId)
                                                    lComprobanteCanc.ComprobanteBookId = CInt(ObjComplementoInfo.ComprobanteBookId)
                                                    ' The comprobante is reloaded from its Id and
                                                    ' ComprobanteBookId, both taken from the complement.
                                                    lComprobanteCanc = lObjGetComprobanteBal.GetComprobante(lComprobanteCanc)

                                                    If Not IsNothing(lComprobanteCanc) Then
                                                        Dim cancPago As Integer = 0
                                                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, False, "Cancelando pago.")

                                                        ' A comprobante already cancelled locally with
                                                        ' version 3.0, 3.2, 3.3 or 4.0 is only sent to the PAC
                                                        ' when the SAT side is not yet cancelled. Any other
                                                        ' version is rejected with 022. When SAT was already
                                                        ' cancelled, cancPago stays 0, so ValidaCancelacion
                                                        ' is 1 but the acuse e-mail further down is not
                                                        ' sent.
                                                        If lComprobanteCanc.IsCancelled Then
                                                            If lComprobanteCanc.Version = "3.2" OrElse lComprobanteCanc.Version = "3.0" OrElse lComprobanteCanc.Version = "3.3" OrElse lComprobanteCanc.Version = "4.0" Then
                                                                If lComprobanteCanc.isCancelledSAT Then
                                                                    CLS_ComprobanteBAL.SetCanceloDocumento(True)
                                                                    LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, False, "El Comprobante CFDI, ya está Cancelado correctamente en el sistema y también en el SAT.")
                                                                    ValidaCancelacion = 1
                                                                Else
                                                                    'Cancela un pago que ya esta cancelado en la tabla de comprobantes
                                                                    LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, False, "El Comprobante CFDI, está Cancelado en el sistema; ahora se enviará al PAC para que su registro en el SAT.")
                                                                    CLS_ComprobanteBAL.SetCanceloDocumento(True)
                                                                    cancPago = lObjGetComprobanteBal.CancelaCFDIRetry(lComprobanteCanc, True)
                                                                    If cancPago > 0 Then
                                                                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 2, True, "Comprobante CFDI Cancelado correctamente en el SAT")
                                                                        ValidaCancelacion = 1
                                                                    End If
                                                                End If
                                                            Else
                                                                If gSystemConfig.ImportProcess = 30 Then
                                                                    Dim strMsgError As New List(Of String)
                                                                    strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                                                    strMsgError.Add(lComprobanteCanc.UUID)
                                                                    strMsgError.Add(lComprobanteCanc.FolioSeries)
                                                                    strMsgError.Add(lComprobanteCanc.FolioNumber)
                                                                    strMsgError.Add("022")
                                                                    strMsgError.Add(String.Format("{0} ({1})", "Error el Comprobante CFD, ya está Cancelado", "El Comprobante CFD, ya está Cancelado, no será necesario enviarse al PAC."))
                                                                    strMsgError.Add(lComprobanteCanc.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                                    ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                                                End If
                                                                LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, False, "El Comprobante CFD, ya está Cancelado, no será necesario enviarse al PAC.")
                                                                Throw New System.Exception("El Comprobante CFD, ya está Cancelado, no será necesario enviarse al PAC.")
                                                            End If
                                                        Else
                                                            'permite cancelar una pago que no esta cancelada en la tabla de comprobantes
                                                            cancPago = lObjGetComprobanteBal.CancelaComprobante(lComprobanteCanc, True)
                                                            If cancPago > 0 Then
                                                                LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 2, True, "Factura(PAGO), cancelada correctamente")
                                                                ValidaCancelacion = 1
                                                            End If
                                                        End If

                                                        ' The payment is rebuilt from the row and the
                                                        ' interface detail only to resolve the client id
                                                        ' used by the cancellation posting.
                                                        oPago.Id = IIf(Not IsDBNull(itemRow("NUM_DOC")), itemRow("NUM_DOC"), "")
                                                        oPago.CuentaPago = IIf(Not IsDBNull(itemRow("CuentaPago")), itemRow("CuentaPago"), "")
                                                        oPago.RFC = IIf(Not IsDBNull(itemRow("RFC")), itemRow("RFC"), "")

                                                        oPago.FechaPago = If(Not IsDBNull(itemRow("FechaPago")), Convert.ToDateTime(itemRow("FechaPago")).ToString("yyyy-MM-ddTHH:mm:ss"), "")

                                                        oPago.NoDeControl = IIf(Not IsDBNull(itemRow("NoDeControl")), itemRow("NoDeControl").ToString(), "")
                                                        oPago = m_InterfaseDAO.GetGenericSQLOperationPago(oPago)

                                                        ' With no client key, the client is found by RFC
                                                        ' alone; otherwise by RFC and key. A client that is
                                                        ' not found leaves IDPAGO at 0.
                                                        If oPago.IDCliente = 0 Then
                                                            oCliente = oClienteBAL.GetClienteByRfc(oPago.RFC)
                                                            If Not IsNothing(oCliente) Then
                                                                IDPAGO = oCliente.Id
                                                            End If
                                                        Else
                                                            oCliente = oClienteBAL.GetClienteByRfcClave(oPago.RFC, oPago.IDCliente)
                                                            If Not IsNothing(oCliente) Then
                                                                IDPAGO = oCliente.Id
                                                            End If
                                                        End If

                                                        Dim ooRecepcionPagosDAL As New CLS_InterphasePagosDAL
                                                        ' Booking the cancellation and cancelling in
                                                        ' Zalrevik both happen only when GetSeCancelo
                                                        ' returns true.
                                                        Dim Secanceloatiempo As Boolean = ooRecepcionPagosDAL.GetSeCancelo()
                                                        If Secanceloatiempo Then
                                                            ' Payments whose comprobante series is "PAG" take
                                                            ' that series from the catalog; other series keep
                                                            ' the default payment series.
                                                            If lComprobanteCanc.FolioSeries = "PAG" Then
                                                                lSerieP1 = oSerieBAL.GetSeriesBySerie("PAG")
                                                            End If

                                                            'Valida si el pago ya se contabilizo
                                                            LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, False, "Contabilizando pago cancelado.")

                                                            oConfigGeneralBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL With {.ConnectionString = gSystemConnectionStringByCompany}
                                                            If IsNothing(gGeneralConfig) OrElse gGeneralConfig Is Nothing Then
                                                                gGeneralConfig = oConfigGeneralBAL.LoadGeneralConfiguracion()
                                                            End If
                                                            If IsNothing(CP_gGeneralConfig) = True Then CP_gGeneralConfig = (New CLS_GeneralConfig_BAL).GetGeneralConfig
                                                            Dim ooOperacionBAL As New CLS_OperacionBAL
                                                            ' The posted operation is found by series and UUID.
                                                            ' Its cancellation folio decides whether the
                                                            ' cancellation is posted now or is already posted.
                                                            Dim oOperacionPoliza As CLS_OperacionInfo = ooOperacionBAL.GetOperacionPolizaCXCByUUID(lSerieP1, lComprobanteCanc.UUID)

                                                            If Not IsNothing(oOperacionPoliza) Then
                                                                ' An empty folio or "0" means the cancellation is
                                                                ' not posted yet. Any other value fails with 021 and
                                                                ' names that folio.
                                                                If String.IsNullOrEmpty(oOperacionPoliza.cxcFolioPolizaCanc) OrElse oOperacionPoliza.cxcFolioPolizaCanc = "0" Then
                                                                    oOperacionPoliza.cxcFolioPolizaCanc = lNumOperacionBAL.GenerarPolizaPago(ObjComplementoInfo, True, IDPAGO, Nothing, Date.MinValue)
                                                                    ooOperacionBAL.UpdateFolioPolizaCXC(oOperacionPoliza, True)
                                                                    LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, False, "Pago cancelado Contabilizado.")
                                                                Else
                                                                    If gSystemConfig.ImportProcess = 30 Then
                                                                        Dim strMsgError As New List(Of String)
                                                                        strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                                                        strMsgError.Add(lComprobanteCanc.UUID)
                                                                        strMsgError.Add(lComprobanteCanc.FolioSeries)
                                                                        strMsgError.Add(lComprobanteCanc.FolioNumber)
                                                                        strMsgError.Add("021")
                                                                        strMsgError.Add(String.Format("{0} ({1})", "Error pago cancelacion de pago", String.Concat("La Cancelación del PAGO ya está Contabilizado: ", oOperacionPoliza.cxcFolioPolizaCanc)))
                                                                        strMsgError.Add(lComprobanteCanc.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                                        ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                                                    End If
                                                                    LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, False, String.Concat("La Cancelación del PAGO ya está Contabilizado: ", oOperacionPoliza.cxcFolioPolizaCanc))
                                                                    Throw New Exception(String.Concat("La Cancelación del PAGO ya está Contabilizado: ", oOperacionPoliza.cxcFolioPolizaCanc))
                                                                End If
                                                            Else
                                                                If gSystemConfig.ImportProcess = 30 Then
                                                                    Dim strMsgError As New List(Of String)
                                                                    strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                                                    strMsgError.Add(lComprobanteCanc.UUID)
                                                                    strMsgError.Add(lComprobanteCanc.FolioSeries)
                                                                    strMsgError.Add(lComprobanteCanc.FolioNumber)
                                                                    strMsgError.Add("021")
                                                                    strMsgError.Add(String.Format("{0} ({1})", "Error pago cancelacion de pago", "No se encontró la Operación, No se Contabilizó."))
                                                                    strMsgError.Add(lComprobanteCanc.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                                    ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                                                End If
                                                                LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 999, True, "No se encontró la Operación, No se Contabilizó.")
                                                                Throw New Exception("No se encontró la Operación, No se Contabilizó.")
                                                            End If
                                                        End If
                                                        'Cancela Zalrevik
                                                        If Secanceloatiempo Then
                                                            If Not CP_gGeneralConfig Is Nothing Then
                                                                If gGeneralConfig.IdZalrevikProject > 0 Then
                                                                    If gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                                                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, False, "Enviando a Zalrevik.")
                                                                        ' The license service is called first. The project
                                                                        ' comes from the system catalog, or else from the
                                                                        ' license service, and its server, user, password
                                                                        ' and database build the connection string.
                                                                        Dim currentInstance As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                                                                        currentInstance.LicenseServiceActive()
                                                                        Dim lProject As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                                                                        Dim oProjectBAL As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                                                                        lProject = oProjectBAL.GetProjectFromSys(gGeneralConfig.IdZalrevikProject)
                                                                        'Se mantiene por compatibilidad con versiones anteriores.
                                                                        If lProject Is Nothing Then
                                                                            lProject = currentInstance.GetProject(gGeneralConfig.IdZalrevikProject)
                                                                        End If
                                                                        Dim strConnetionStringZalrevik As String = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(lProject.EbookServer, lProject.EbookUser, lProject.EbookPassword, lProject.EbookDatabase)

                                                                        Dim oZalrevikBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
                                                                        Dim res As Integer = 0

                                                                        Try
                                                                            Dim SplashScreenManager1 As New DevExpress.XtraSplashScreen.SplashScreenManager()
                                                                            ' The result table and the count in res are not
                                                                            ' read. Only an exception changes what is reported.
                                                                            Dim resultado As Hashtable = oZalrevikBAL.StartCancelacion(lComprobanteCanc.UUID, strConnetionStringZalrevik, SplashScreenManager1, "Clientes", res)
                                                                        Catch ex As Exception
                                                                            ' A Zalrevik cancellation error is reported with 029
                                                                            ' and shown. It does not make the payment
                                                                            ' cancellation fail.
                                                                            If gSystemConfig.ImportProcess = 30 Then
                                                                                Dim strMsgError As New List(Of String)
                                                                                strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                                                                strMsgError.Add(lComprobanteCanc.UUID)
                                                                                strMsgError.Add(lComprobanteCanc.FolioSeries)
                                                                                strMsgError.Add(lComprobanteCanc.FolioNumber)
                                                                                strMsgError.Add("029")
                                                                                strMsgError.Add(String.Format("{0} ({1})", "Error al cancelar en Zalrevik", ex.Message.Replace(vbLf, "").Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")))
                                                                                strMsgError.Add(lComprobanteCanc.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                                                ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                                                            End If
                                                                            LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 999, True, ex.Message)
                                                                        End Try
                                                                    End If
                                                                End If
                                                            End If
                                                        End If

                                                        ' The acuse mail needs a cancellation done in this
                                                        ' run, automatic acuse sending, and a non-empty
                                                        ' AcuseCancelado after reloading the comprobante.
                                                        If cancPago > 0 Then
                                                            If gGeneralConfig.IsAutoSendAcuse Then
                                                                LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 888, False, "Enviando Acuse.")
                                                                If Not IsNothing(lComprobanteCanc) Then
                                                                    If lComprobanteCanc.Id > 0 Then
                                                                        lComprobanteCanc = lObjGetComprobanteBal.GetComprobante(lComprobanteCanc)
                                                                        Dim strAcuse As String = If(IsDBNull(lComprobanteCanc.AcuseCancelado), "", lComprobanteCanc.AcuseCancelado)
                                                                        If strAcuse <> "" Then
                                                                            Dim oRecepcionPagosBAL1 As New CLS_RecepcionPagosBAL
                                                                            Call oRecepcionPagosBAL1.EnvioCorreoPago(CInt(mcIdComprob), "", False, False, False, "", "")
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    Else
                                                        ' When the comprobante could not be reloaded, an
                                                        ' empty one is used so the 024 entry has empty UUID
                                                        ' and folio fields.
                                                        lComprobanteCanc = New CLS_ComprobanteInfo
                                                        If gSystemConfig.ImportProcess = 30 Then
                                                            Dim strMsgError As New List(Of String)
                                                            strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                                            strMsgError.Add(lComprobanteCanc.UUID)
                                                            strMsgError.Add(lComprobanteCanc.FolioSeries)
                                                            strMsgError.Add(lComprobanteCanc.FolioNumber)
                                                            strMsgError.Add("024")
                                                            strMsgError.Add(String.Format("{0} ({1})", "Error de Cancelacion", "No se encontró el Pago, este pago podría no existir."))
                                                            strMsgError.Add(lComprobanteCanc.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                            ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                                        End If
                                                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 999, True, "No se encontró el Pago, este pago podría no existir.")
                                                        Throw New Exception("No se encontró el Pago, este pago podría no existir.")
                                                    End If
                                                    uxOperationItem.IsError = False
                                                    uxOperationItem.FacturakProcesado = True
                                                    uxOperationItem.IsError = False
                                                    uxOperationItem.FacturakErrorMessage = ""
                                                    uxOperationItem.FacturakFolio = lComprobanteCanc.FolioNumber
                                                    uxOperationItem.FacturakSerie = lComprobanteCanc.FolioSeries
                                                    uxOperationItem.FacturakSerieFolio = String.Concat(lComprobanteCanc.FolioSeries, lComprobanteCanc.FolioNumber)
                                                    uxOperationItem.FacturakXml = lComprobanteCanc.CFDXML
                                                    uxOperationItem.FacturakUUID = lComprobanteCanc.UUID
                                                    uxOperationItem.FacturakFhaHoraCFD = lComprobanteCanc.FechaTimbrado


                                                    ' This is the only feedback call here that passes
                                                    ' the item, the comprobante and the list together.
                                                    If gSystemConfig.ImportProcess = 30 Then
                                                        Dim strMsgError As New List(Of String)
                                                        strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                                        strMsgError.Add(lComprobanteCanc.UUID)
                                                        strMsgError.Add(lComprobanteCanc.FolioSeries)
                                                        strMsgError.Add(lComprobanteCanc.FolioNumber)
                                                        strMsgError.Add("001")
                                                        strMsgError.Add(String.Format("{0} ({1})", "OK", "Finalizado correctamente."))
                                                        strMsgError.Add(lComprobanteCanc.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                        ExecuteFeedBackProcess(uxOperationItem, lComprobanteCanc, strMsgError)
                                                    End If
                                                    ' The final OK status appears only when a
                                                    ' cancellation actually happened in this run or was
                                                    ' already confirmed by the SAT.
                                                    If ValidaCancelacion > 0 Then
                                                        LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 3, True, "Procesado ...OK.")
                                                    End If
                                                Else
                                                    Throw New Exception("No se encontró el objeto Comprobante")
                                                End If
                                            Else
                                                Throw New Exception("No se encontró el objeto Comprobante")
                                            End If
                                        End If
                                    Catch ex As Exception
                                        ' Any cancellation error is reported as 024 with line
                                        ' breaks removed. It is then thrown again with the prefix
                                        ' "Error Al Cancelar pago: ", so the outer Catch also adds
                                        ' a 002 entry.
                                        If gSystemConfig.ImportProcess = 30 Then
                                            Dim strMsgError As New List(Of String)
                                            strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                            strMsgError.Add(lComprobanteCanc.UUID)
                                            strMsgError.Add(lComprobanteCanc.FolioSeries)
                                            strMsgError.Add(lComprobanteCanc.FolioNumber)
                                            strMsgError.Add("024")
                                            strMsgError.Add(String.Format("{0} ({1})", "Error de Cancelacion", ex.Message.ToString.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")))
                                            strMsgError.Add(lComprobanteCanc.FechaTimbrado.ToString("yyyy/MM/dd"))
                                            ExecuteFeedBackProcess(uxOperationItem, lComprobanteCanc, strMsgError)
                                        End If
                                        Throw New Exception("Error Al Cancelar pago: " + ex.Message)
                                    End Try
                                End If

                            Catch ex As Exception
                                ' With ImportProcess 30, every failed payment row is reported with
                                ' code 002. The UUID, folio and date come from the item, not from
                                ' a comprobante.
                                If gSystemConfig IsNot Nothing AndAlso gSystemConfig.ImportProcess = 30 Then
                                    Dim strErrorTimbrado As String = ex.Message.ToString.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "").Replace("CLS_OperacionBAL.EsPrefacturaValida:", "").Replace("CreateCfdWithLORVAVEXLibrary2:", "").Replace("CLS_ComprobanteDAO.GetComprobante:", "").Replace("CLS_CertificadoDAO.GetCertificadoActivo:", "").Replace("CLS_CertificadoDAO.GetCertificado:", "").Replace("CLS_CertificadoBAL.RestoreCertificadoFileFromDb:", "").Replace("CLS_SerieDAO.GetSerieBySerie:", "").Replace("CLS_InvoiceControlDAO.Insert:", "").Replace("CLS_OperacionBAL.Convert2Comprobante33:", "").Replace("CLS_OperacionBAL.Convert2Comprobante:", "").Replace("CLS_ConfiguracionBAL.Save:", "").Replace("CreateCfdWithLORVAVEXLibrary2.CreateCfdSinTimbrar:", "")
                                    Dim UUID As String = ""
                                    Dim FolioSeries As String = ""
                                    Dim FolioNumber As String = ""
                                    Dim FechaTimbrado As String = ""

                                    If Not uxOperationItem Is Nothing Then
                                        If Not String.IsNullOrEmpty(uxOperationItem.UUID) Then
                                            UUID = uxOperationItem.UUID
                                        End If
                                        If Not String.IsNullOrEmpty(CStr(uxOperationItem.FechaTimbrado)) Then
                                            FechaTimbrado = uxOperationItem.FechaTimbrado.ToString("yyyy/MM/dd")
                                        End If
                                        If Not String.IsNullOrEmpty(uxOperationItem.FolioSerie) Then
                                            FolioSeries = uxOperationItem.FolioSerie
                                        End If
                                        If Not String.IsNullOrEmpty(uxOperationItem.FolioNumber) Then
                                            FolioNumber = uxOperationItem.FolioNumber
                                        End If
                                    End If

                                    Dim strMsgError As New List(Of String)
                                    strMsgError.Add(itemRow("FacturakFileNameTXT").ToString)
                                    strMsgError.Add(UUID)
                                    strMsgError.Add(FolioSeries)
                                    strMsgError.Add(FolioNumber)
                                    strMsgError.Add("002")
                                    strMsgError.Add(String.Format("{0} ({1})", "Error de timbrado", strErrorTimbrado))
                                    strMsgError.Add(FechaTimbrado)
                                    ExecuteFeedBackProcess(Nothing, Nothing, strMsgError)
                                End If

                                If Not oConfiguracion Is Nothing Then
                                    If (oConfiguracion.SavePrepago = True) Then
                                        ' A prepayment is saved here only when SavePrepago is on,
                                        ' bolPrepago is True, stamping has not finished and no
                                        ' UUID was captured.
                                        If bolPrepago And Not IntcreoPre And String.IsNullOrEmpty(strUUID) Then

                                            SavePrePago(uxOperationItem, m_InterfaseDAO, oOperacionBAL, listDocum, oRecepcionPagosBAL, oOperacionPago, vDatarow, idOpPago)

                                        End If
                                    End If
                                End If

                                ' The payment text names PagoEncabezado_ID, so error mails tell
                                ' payment rows apart from invoice rows.
                                Dim sCampoValor As String = "PagoEncabezado_ID:" & uxOperationItem.Id & "  Serie:" & uxOperationItem.Serie.Serie & "  NoControl:" & uxOperationItem.NumeroControl
                                If Not uxOperationItem.IsError Then
                                    ex = New LORVAVEX.MINETRA.Satelites.Facturak.CoreException(ex.Message, sCampoValor)
                                End If
                                uxOperationItem.IsError = True
                                ' Payment errors also go to the Windows event log under
                                ' "WelvoNia"; invoice errors are only shown and mailed.
                                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                                LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 999, True, ex.Message)

                                uxOperationItem.FacturakProcesado = True
                                uxOperationItem.IsError = True
                                uxOperationItem.FacturakErrorMessage = ex.Message
                                ' The file name saved at the start of the row is put back on the
                                ' item before the files are moved, since the item may have been
                                ' replaced.
                                uxOperationItem.FacturakFileNameTXT = mensajeerror


                                CoreException.CoreException_MoverArchivosProcesados_AErrorPago(uxOperationItem)
                                CoreException.CoreException_EnviarCorreoError(sCampoValor, ex.Message)
                            End Try

                            Try
                                ' Runs for every payment row that did not leave through Continue
                                ' For. If it fails, SimpleUpdatePago updates the row by Id and the
                                ' error is shown on the row.
                                Me.m_InterfaseDAO.UpdateFeedBackPagoInfo(uxOperationItem)
                            Catch ex As Exception
                                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                                Me.m_InterfaseDAO.SimpleUpdatePago(uxOperationItem.Id)
                                LORVAVEX.MINETRA.Satelites.Facturak.MOD_Interfase.SetNewMensaje(vDatarow, 999, True, ex.Message)
                            End Try

                        Next
                    End If
                End If

                ' A fixed five-second pause separates the passes. When both tables are empty, the
                ' interface is polled roughly every five seconds plus the import time.
                Thread.Sleep(5000)
            Loop
        Catch ex As Exception
            ' The only exit from the polling loop. The message is shown in a modal box, and the
            ' method ends until it is called again.
            MessageBox.Show(ex.Message)
        End Try
    End Sub


End Class
End Namespace
