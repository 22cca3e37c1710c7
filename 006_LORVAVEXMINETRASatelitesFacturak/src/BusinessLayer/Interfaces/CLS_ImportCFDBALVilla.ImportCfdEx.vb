Imports System.IO
Imports System.Xml
Imports System.Windows.Forms
Imports SupplierBAL = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL
Imports SupplierInfo = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo

Namespace BusinessLayer.Interfaces
    Partial Public Class CLS_ImportCFDBALVilla

#Region "Importación del CFD a la base de datos"

        ''' <summary>
        ''' The verification steps of SetVerificationStatus that are named in this class.
        ''' </summary>
        Public Enum ImportXMLVerificationFields As Short
            ''' <summary>8: the result was sent to the supplier (column IsResultSent).</summary>
            OnSendResultProviders = 8
        End Enum


        ''' <summary>
        ''' The suppliers of the book eSupplier by RFC (upper case), loaded once per batch by LoadSupplierInfo.
        ''' </summary>
        Private m_Suppliers As Dictionary(Of String, SupplierInfo)

        ''' <summary>
        ''' Loads the supplier catalogue once before a batch of imports. IsValidForImport reads it to give each received
        ''' invoice its supplier key (EmisorClave).
        ''' </summary>
        Public Sub LoadSupplierInfo()
            Try
                m_Suppliers = New Dictionary(Of String, SupplierInfo)(StringComparer.OrdinalIgnoreCase)
                For Each Supplier As SupplierInfo In New SupplierBAL().GetSuppliers()
                    If Not String.IsNullOrEmpty(Supplier.RFC) AndAlso Not m_Suppliers.ContainsKey(Supplier.RFC.Trim) Then m_Suppliers.Add(Supplier.RFC.Trim, Supplier)
                Next
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_ImportCFDBALVilla.LoadSupplierInfo: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Checks a validated invoice before it is stored: it must have been read, have passed the validation (unless
        ''' Forzar), carry a UUID, belong to the company (receiver RFC for received invoices, issuer RFC otherwise) and not
        ''' be stored already. Each failed check adds one to NumError and is written to the row as an import failure.
        ''' For a received invoice the row gets the supplier key of its issuer. True when no check failed.
        ''' </summary>
        Public Function IsValidForImport(ByVal Comprobante As Object, ByVal Row As DataRow, ByRef NumError As Integer,
                                         Optional ByVal Forzar As Boolean = False,
                                         Optional ByVal isForCFDExt2FE As Boolean = False,
                                         Optional ByVal FormForImportProcess As Form = Nothing) As Boolean
            Dim CompaniaRfc As String = (New Global.LORVAVEX.MINETRA.Satelites.Facturak.CLS_CompaniaBAL).GetCompaniaInfo.Rfc
            Return CheckForImport(Comprobante, Row, NumError, Forzar, New List(Of String) From {CompaniaRfc})
        End Function

        ''' <summary>
        ''' IsValidForImport for several companies: the invoice must belong to one of the RFCs of the multi-company
        ''' configuration instead of the company's own.
        ''' </summary>
        Public Function IsValidForImport_MultiRFC(ByVal Comprobante As Object, ByVal Row As DataRow, ByRef NumError As Integer) As Boolean
            Dim Rfcs As New List(Of String)
            Dim Companies = (New CLS_MultiEConfigInfo_BAL).GetConfiguration()
            If Companies IsNot Nothing AndAlso Companies.COMPANIES IsNot Nothing Then
                Rfcs.AddRange(Companies.COMPANIES.Select(Function(c) c.RFC))
            End If
            Return CheckForImport(Comprobante, Row, NumError, False, Rfcs)
        End Function

        Private Function CheckForImport(ByVal Comprobante As Object, ByVal Row As DataRow, ByRef NumError As Integer, ByVal Forzar As Boolean, ByVal CompanyRfcs As List(Of String)) As Boolean
            Dim Errores As New List(Of String)
            Try
                If Comprobante Is Nothing Then Errores.Add("No es posible leer el contenido del documento.")
                If Not Forzar AndAlso (IsDBNull(Row("IsValid")) OrElse Not CBool(Row("IsValid"))) Then Errores.Add("El comprobante no pasó la validación.")
                Dim UUID As String = Row("UUID").ToString.Trim
                If String.IsNullOrEmpty(UUID) Then Errores.Add("El CFDI indicado no cuenta con UUID asignado o no esta timbrado correctamente.")

                Dim Recibido As Boolean = CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                Dim Rfc As String = Row(If(Recibido, "ReceptorRFC", "EmisorRFC")).ToString.Trim
                If Not CompanyRfcs.Any(Function(r) String.Compare(If(r, "").Trim, Rfc, True) = 0) Then
                    Errores.Add(String.Format("El RFC {0} del {1} no corresponde a la empresa.", Rfc, If(Recibido, "receptor", "emisor")))
                End If

                If Not String.IsNullOrEmpty(UUID) Then
                    Dim Bal As New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}
                    Dim Existente As CLS_ComprobanteInfo = If(Recibido, Bal.GetComprobante(UUID, CLS_ReceivedComprobanteBAL.BookName), Bal.GetComprobante(UUID))
                    If Existente IsNot Nothing AndAlso Existente.Id > 0 Then Errores.Add("El comprobante ya se ha guardado previamente en la base de datos.")
                End If

                If Recibido Then
                    If m_Suppliers Is Nothing Then LoadSupplierInfo()
                    Dim Supplier As SupplierInfo = Nothing
                    If m_Suppliers.TryGetValue(Row("EmisorRFC").ToString.Trim, Supplier) Then Row("EmisorClave") = Supplier.Id.ToString
                End If
            Catch ex As Exception
                Errores.Add(ex.Message)
            End Try

            NumError += Errores.Count
            For Each Mensaje As String In Errores
                SetVerificationStatus(Row, eImportStatusCFD.Importado, False, String.Format("Importación: {0}", Mensaje))
            Next
            Return Errores.Count = 0
        End Function

        ''' <summary>
        ''' Stores the invoice of the file in the database and returns it with its new Id: a received invoice in the book
        ''' eFact_ReceivedCFD, an issued one in the comprobante book of its year under its serie, with the next free folio
        ''' (Folio, Folio-1, ...). isForCFDExt2FE first reads the accounting period (MesProceso/AnioProceso). The file
        ''' itself stays where it is: SaveAndFinishSesion files it.
        ''' </summary>
        Public Function ImportCfdEx(ByVal XMLPath As String, ByVal Version As String, ByVal Row As DataRow,
                                    Optional ByVal Sucursal As String = "1",
                                    Optional ByVal isForCFDExt2FE As Boolean = False,
                                    Optional ByVal FormForImportProcess As Form = Nothing) As CLS_ComprobanteInfo
            Try
                If isForCFDExt2FE Then cargaVariableGlobalesUsedForCFDExt2FE()
                Dim Comprobante As CLS_ComprobanteInfo = ReadComprobanteInfo(XMLPath, Version, Row, Sucursal)
                Return SaveImportedComprobante(Comprobante, Row, Me.ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_ImportCFDBALVilla.ImportCfdEx: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' ImportCfdEx for several companies: the invoice goes to the database (FacturakDb) of the company of the
        ''' multi-company configuration whose RFC it belongs to.
        ''' </summary>
        Public Function ImportCfdEx_MultiRFC(ByVal XMLPath As String, ByVal Version As String, ByVal Row As DataRow) As CLS_ComprobanteInfo
            Try
                Dim Comprobante As CLS_ComprobanteInfo = ReadComprobanteInfo(XMLPath, Version, Row, "1")
                Dim Rfc As String = If(CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, Comprobante.ReceptorRfc, CStr(Comprobante.EmisorRFC))
                Dim Companies = (New CLS_MultiEConfigInfo_BAL).GetConfiguration()
                Dim Company = If(Companies Is Nothing OrElse Companies.COMPANIES Is Nothing, Nothing,
                                 Companies.COMPANIES.FirstOrDefault(Function(c) String.Compare(If(c.RFC, "").Trim, If(Rfc, "").Trim, True) = 0))
                If Company Is Nothing Then Throw New Exception(String.Format("El RFC {0} no está configurado en multiempresa.", Rfc))

                Dim Conn As String = If(String.IsNullOrEmpty(Me.ConnectionString), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, Me.ConnectionString)
                If Not String.IsNullOrEmpty(Company.FacturakDb) Then
                    Conn = New System.Data.SqlClient.SqlConnectionStringBuilder(Conn) With {.InitialCatalog = Company.FacturakDb}.ConnectionString
                End If
                Return SaveImportedComprobante(Comprobante, Row, Conn)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_ImportCFDBALVilla.ImportCfdEx_MultiRFC: {0}", ex.Message))
            End Try
        End Function

        Private Function SaveImportedComprobante(ByVal Comprobante As CLS_ComprobanteInfo, ByVal Row As DataRow, ByVal Conn As String) As CLS_ComprobanteInfo
            Dim Bal As New CLS_ComprobanteBAL With {.ConnectionString = Conn}
            If CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas Then
                If Row.Table.Columns.Contains("EmisorClave") Then Comprobante.EmisorClave = Row("EmisorClave").ToString.Trim
                Comprobante.Id = Bal.Save(Comprobante, CLS_ReceivedComprobanteBAL.BookName)
            Else
                Dim Serie As CLS_SerieInfo = (New CLS_SerieBAL).GetSeriesBySerie(Comprobante.FolioSeries)
                If Serie Is Nothing Then Throw New Exception(String.Format("La serie [{0}] no existe; genérela antes de importar.", Comprobante.FolioSeries))
                Comprobante.SerieId = Serie.Id
                Comprobante.OperationType = Serie.OperationType
                Comprobante.OperationBookId = Serie.BookId
                Comprobante.FolioNumber = GetFolioPlusSufixForCFDI(Comprobante.UUID, Comprobante.InvoiceDate, Comprobante.FolioSeries, Comprobante.FolioNumber)
                Comprobante.Id = Bal.Save(Comprobante)
            End If
            If Comprobante.Id <= 0 Then Return Nothing
            Return Comprobante
        End Function

        ''' <summary>
        ''' The invoice of the row (its XML text, or the file when the row has none) as a CLS_ComprobanteInfo: header,
        ''' issuer, receiver, amounts and taxes of the document, and the stamp.
        ''' </summary>
        Private Function ReadComprobanteInfo(ByVal XMLPath As String, ByVal Version As String, ByVal Row As DataRow, ByVal Sucursal As String) As CLS_ComprobanteInfo
            Dim Xml As String = If(Row IsNot Nothing AndAlso Row.Table.Columns.Contains("CFDXMLString"), Row("CFDXMLString").ToString.Trim, "")
            If String.IsNullOrEmpty(Xml) Then Xml = ReadTextFile(XMLPath)
            Dim Doc As New XmlDocument
            Doc.LoadXml(Xml)
            Dim Handler As New CFDLib.Bussines.FacturaHandler
            Dim Prefix As String = If(Version.Trim = "2.0" OrElse Version.Trim = "2.2", "", "cfdi:")
            Dim Attr = Function(Name As String) Handler.GetDocumentAttribute(Doc, Name)
            Dim Dec = Function(Value As String) If(IsNumeric(Value), CDec(Value), 0D)

            Dim Info As New CLS_ComprobanteInfo
            With Info
                .Version = Version.Trim
                .CFDXML = Xml
                .FolioSeries = Attr("serie")
                .FolioNumber = Attr("folio")
                .InvoiceDate = CDate(Attr("fecha"))
                .CertificateSerialNumber = Attr("noCertificado")
                .DigitalSeal = Attr("sello")
                .FolioApprovalNumber = CInt(Dec(Attr("noAprobacion")))
                .FolioApprovalYear = CInt(Dec(Attr("anoAprobacion")))
                .SubTotal = Dec(Attr("subTotal"))
                .Descuento = Dec(Attr("descuento"))
                .Total = Dec(Attr("total"))
                .Moneda = Attr("moneda")
                .Paridad = Dec(Attr("tipoCambio"))
                .LugarExpedicion = Attr("lugarExpedicion")
                .EmisorRFC = Handler.GetAttributeFromNode(Doc, Prefix & "Emisor", "rfc")
                .EmisorName = Handler.GetAttributeFromNode(Doc, Prefix & "Emisor", "nombre")
                .ReceptorRfc = Handler.GetAttributeFromNode(Doc, Prefix & "Receptor", "rfc")
                .ReceptorName = Handler.GetAttributeFromNode(Doc, Prefix & "Receptor", "nombre")
                .Sucursal = Sucursal
                .CreatedOn = Now
                .IsValid = True
                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("EmisorEmail") Then .Email = Row("EmisorEmail").ToString.Trim
                If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("AgrupacionId") AndAlso Not IsDBNull(Row("AgrupacionId")) Then .AgrupacionId = CInt(Row("AgrupacionId"))

                ' The document's own taxes: the Impuestos node directly under Comprobante (the concepts carry their own).
                For Each Impuestos As XmlNode In Doc.DocumentElement.ChildNodes
                    If Impuestos.LocalName <> "Impuestos" Then Continue For
                    For Each Nodo As XmlNode In Impuestos.SelectNodes(".//*[local-name()='Traslado' or local-name()='Retencion']")
                        Dim Impuesto As String = If(Nodo.Attributes.GetNamedItem("Impuesto"), Nodo.Attributes.GetNamedItem("impuesto"))?.Value
                        Dim Importe As Decimal = Dec(If(Nodo.Attributes.GetNamedItem("Importe"), Nodo.Attributes.GetNamedItem("importe"))?.Value)
                        Dim EsIva As Boolean = Impuesto = "002" OrElse String.Compare(Impuesto, "IVA", True) = 0
                        If Nodo.LocalName = "Traslado" AndAlso EsIva Then
                            .Iva += Importe
                            Dim Tasa As XmlNode = If(Nodo.Attributes.GetNamedItem("TasaOCuota"), Nodo.Attributes.GetNamedItem("tasa"))
                            If Tasa IsNot Nothing Then .TasaIVA = Dec(Tasa.Value)
                        ElseIf Nodo.LocalName = "Retencion" AndAlso EsIva Then
                            .IvaRetenido += Importe
                        ElseIf Nodo.LocalName = "Retencion" Then
                            .IsrRetenido += Importe
                        End If
                    Next
                Next

                Dim Timbre As CFDLib.Entities.TimbreFiscalDigitalEntity = Handler.GetTimbreFiscalDigital(Xml)
                If Timbre IsNot Nothing AndAlso Not String.IsNullOrEmpty(Timbre.UUID) Then
                    .UUID = Timbre.UUID
                    .FechaTimbrado = Timbre.FechaTimbrado
                    .CertificadoSAT = Timbre.noCertificadoSAT
                    .DigitalSealSAT = Timbre.selloSAT
                ElseIf Row IsNot Nothing Then
                    .UUID = Row("UUID").ToString.Trim
                End If
            End With
            Return Info
        End Function

#End Region

    End Class
End Namespace
