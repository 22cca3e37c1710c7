' Imports the parties and catalog items named in CFDI invoice and payroll XML files into the eBook
' catalogs: clients, suppliers, employees, products, supplier products and payroll concepts.
' CLS_AdditionalComponentsBAL works from one XML path, or walks the master records and downloads
' each one's XML. It chooses two of its six nested helpers from the record's origin text and
' passes the file to them. Each helper reads the raw text and picks the 3.2 or 3.3 parser from a
' version-attribute substring. It then queries the catalog for existing entries and builds a
' dataset that holds only the new rows. Each helper's Save overloads either write that dataset
' directly, write it through a caller's transaction, or merge it into a dataset the caller carries
' across files. The helpers can also create, on first use, a saved view and a subset that show
' each catalog with a fixed single-column field layout.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.PROCNASA.DataAccess

Namespace Business


    ''' <summary>
    ''' Routes an XML file to the nested import helpers and holds the connection string they
    ''' receive. The nested classes are catalog BALs of their own. They read only their inherited
    ''' ConnectionString, so a helper created outside this class uses whatever connection string it
    ''' is given, not this class's.
    ''' </summary>
    Public Class CLS_AdditionalComponentsBAL
#Region "Estructures"

#End Region

#Region "Class Atributes"
        ' Read/Write Private Member Variables
        ''' <summary>
        ''' Atributo publico del ConnectionString
        ''' </summary>
        ''' <remarks></remarks>
        Private m_ConnectionString As String
#End Region

#Region "Properties Access (Get And Set)"
        ' Read/Write Public Properties
        ''' <summary>
        ''' Propiedad publica del ConecctionString
        ''' </summary>
        ''' <value>ConnectionString</value>
        ''' <returns>Retorna la cadena de conexión </returns>
        ''' <remarks></remarks>
        Public Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal Value As String)
                m_ConnectionString = Value
            End Set
        End Property

        ''' <summary>
        ''' Backing store for Transaction. In this class it is only stored and returned. The imports
        ''' here take no transaction from it, and the nested helpers receive a transaction only as a
        ''' method argument.
        ''' </summary>
        Private _Transaction As CLS_SqlCommandWithTransaction

        ''' <summary>
        ''' Plain get/set over _Transaction. Setting it has no effect on FillMissingInformation or
        ''' either FillAdditionalBooks overload.
        ''' </summary>
        Public Property Transaction() As CLS_SqlCommandWithTransaction
            Get
                Return _Transaction
            End Get
            Set(ByVal Value As CLS_SqlCommandWithTransaction)
                _Transaction = Value
            End Set
        End Property

#End Region

#Region "Method Access (Constructors And Destructors)"
        ''' <summary>
        ''' Takes the system-wide connection string when one is configured. When
        ''' CONFIG.SystemConnectionString is null or empty, the field stays Nothing, and
        ''' ConnectionString must be set before FillAdditionalBooks, because every helper is created
        ''' with this value.
        ''' </summary>
        Public Sub New()
            If Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then m_ConnectionString = CONFIG.SystemConnectionString
        End Sub

#End Region

#Region "Class Methods"
        ''' <summary>
        ''' Walks every master record and imports the parties and products referenced by its XML.
        ''' </summary>
        Public Sub FillMissingInformation()
            Try
                ' The master BAL and its record list are local to this call, so nothing about the
                ' run is kept on the instance between calls.
                Dim maestraBAL As New CLS_gMaestraBAL
                Dim maestraCollection As List(Of Entity.CLS_gMaestraInfo) = maestraBAL.GetEntityObjects()
                ' A null or empty master list ends the run quietly, with no imports and no error.
                If Not maestraCollection Is Nothing AndAlso maestraCollection.Count > 0 Then
                    For Each maestraInfo As Entity.CLS_gMaestraInfo In maestraCollection
                        ' Records without an XML reference are skipped, and nothing is downloaded
                        ' for them.
                        If Not String.IsNullOrEmpty(maestraInfo.XML) Then
                            ' DownloadXml turns the record's XML reference into a local path. That
                            ' file is treated as a temporary copy and deleted in the Finally
                            ' below, whether or not the import succeeded.
                            Dim xmlPath As String = maestraBAL.DownloadXml(maestraInfo.XML)
                            Try
                                ' Only the two-argument overload is used here, so AutoImport is
                                ' Nothing and both catalogs for the record's origin are imported.
                                ' Rows go straight to the database through each helper's
                                ' single-argument Save, not into accumulating datasets.
                                FillAdditionalBooks(maestraInfo.Origen, xmlPath)
                            Catch ex As Exception

                            Finally
                                ' The downloaded copy is removed once both catalogs for the record
                                ' have been processed, or when processing fails. A failed delete is
                                ' ignored so the loop moves on. An exception from FillAdditionalBooks
                                ' is ignored too, so later records are still processed in that run.
                                Try
                                    File.Delete(xmlPath)
                                Catch ex As Exception

                                End Try
                            End Try
                        End If
                    Next
                End If
            Catch ex As Exception
                ' Every failure is rethrown as a plain Exception that holds only the original
                ' message. Callers cannot filter by exception type, and the inner stack trace is
                ' not kept.
                Throw New Exception(ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Imports the catalogs tied to one XML file, writing through each helper's single-argument
        ''' Save. Origen must equal one of the three literals exactly, accent included; any other
        ''' value imports nothing and raises no error. AutoImport, when given, is read by fixed
        ''' index: 0 client, 1 supplier, 2 employee, 3 product, 4 supplier product, 5 payroll
        ''' concept. Only the two indexes for the chosen origin are read. The list still needs at
        ''' least 4 entries for "Clientes", 5 for "Proveedores" and 6 for "Recibos de Nómina", or
        ''' the indexer throws ArgumentOutOfRangeException.
        ''' </summary>
        Public Sub FillAdditionalBooks(ByVal Origen As String, ByVal xmlPath As String, Optional ByVal AutoImport As List(Of Boolean) = Nothing)
            ' Reads the general configuration through a BAL given this instance's connection
            ' string. A failure here stops the file before any helper runs, so nothing is written
            ' for it.
            Dim _GeneralConfigBAL As New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}
            Dim _GeneralConfigInfo As New Entity.CLS_GeneralConfigInfo
            _GeneralConfigInfo = _GeneralConfigBAL.GetGeneralConfig()

            Select Case Origen
                Case "Clientes"
                    ' Both helpers are created per call with this instance's connection string and
                    ' keep no state between files.
                    Dim eC As New eClient With {.ConnectionString = Me.ConnectionString}
                    Dim ep As New eProduct With {.ConnectionString = Me.ConnectionString}

                    ' With AutoImport given, each catalog is imported only when its flag is True.
                    ' With Nothing, both are imported. Example: {True, False, False, False, False,
                    ' False} with "Clientes" saves the client and skips the products. {False,
                    ' False, False, True, False, False} saves only the products.
                    If (Not AutoImport Is Nothing) Then
                        If (AutoImport(0) = True) Then
                            ' The client comes first. If SaveClient throws, the exception leaves
                            ' this method, and the products of the same file are not saved.
                            eC.SaveClient(xmlPath)
                        End If
                        If (AutoImport(3) = True) Then
                            ep.SaveProduct(xmlPath)
                        End If
                    Else
                        eC.SaveClient(xmlPath)
                        ep.SaveProduct(xmlPath)
                    End If
                ' Suppliers are taken from the invoice issuer (Emisor), while the client case
                ' above uses the receiver. Flags 1 and 4 govern this case.
                Case "Proveedores"
                    Dim es As New eSupplier With {.ConnectionString = Me.ConnectionString}
                    Dim eSP As New eProductSupplier With {.ConnectionString = Me.ConnectionString}

                    If (Not AutoImport Is Nothing) Then
                        If (AutoImport(1) = True) Then
                            es.SaveSupplier(xmlPath)
                        End If
                        If (AutoImport(4) = True) Then
                            eSP.SaveProductSupplier(xmlPath)
                        End If
                    Else
                        es.SaveSupplier(xmlPath)
                        eSP.SaveProductSupplier(xmlPath)
                    End If
                ' Payroll receipts import the employee (flag 2) and the payroll concepts (flag 5).
                ' SaveTrabajador goes through GetEmployeeFromXML, which recognizes an existing
                ' employee by employee number, not by RFC.
                Case "Recibos de Nómina"
                    Dim eT As New eTrabajador With {.ConnectionString = Me.ConnectionString}
                    Dim ePT As New eProductTrabajador With {.ConnectionString = Me.ConnectionString}

                    If (Not AutoImport Is Nothing) Then
                        If (AutoImport(2) = True) Then
                            eT.SaveTrabajador(xmlPath)
                        End If
                        If (AutoImport(5) = True) Then
                            ePT.SaveProductTrabajador(xmlPath)
                        End If
                    Else
                        eT.SaveTrabajador(xmlPath)
                        ePT.SaveProductTrabajador(xmlPath)
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Variant for batches. No helper writes to the database here; each one merges its new rows
        ''' into the ByRef datasets, which the caller carries from file to file. Only the two
        ''' datasets for the matching origin can change, and the other four come back as passed. A
        ''' dataset passed as Nothing or empty may be replaced by the helper's own dataset, or by
        ''' Nothing when the file adds nothing, so callers should re-test each dataset after every
        ''' call.
        ''' </summary>
        Public Sub FillAdditionalBooks(ByVal Origen As String, ByVal xmlPath As String, ByRef ClientsBookDataSet As CLS_BookDataset, ByRef SuppliersBookDataSet As CLS_BookDataset, ByRef TrabajadoresBookDataSet As CLS_BookDataset, ByRef ProductBookDataSet As CLS_BookDataset, ByRef SupplierProductBookDataSet As CLS_BookDataset, ByRef TrabajadorProductBookDataSet As CLS_BookDataset)
            Try
                Dim eC As New eClient With {.ConnectionString = Me.ConnectionString}
                Dim ep As New eProduct With {.ConnectionString = Me.ConnectionString}
                Dim es As New eSupplier With {.ConnectionString = Me.ConnectionString}
                Dim eSP As New eProductSupplier With {.ConnectionString = Me.ConnectionString}
                Dim eT As New eTrabajador With {.ConnectionString = Me.ConnectionString}
                Dim ePT As New eProductTrabajador With {.ConnectionString = Me.ConnectionString}

                ' Same origin literals as the other overload. An unmatched origin leaves all six
                ' datasets as they were passed.
                Select Case Origen
                    Case "Clientes"
                        ' Order matters on failure. If the product merge that follows throws, the
                        ' client row already merged stays in ClientsBookDataSet, because both
                        ' datasets are passed by reference.
                        eC.SaveClient(xmlPath, ClientsBookDataSet)
                        ep.SaveProduct(xmlPath, ProductBookDataSet)
                    Case "Proveedores"
                        es.SaveSupplier(xmlPath, SuppliersBookDataSet)
                        eSP.SaveProductSupplier(xmlPath, SupplierProductBookDataSet)
                    Case "Recibos de Nómina"
                        eT.SaveTrabajador(xmlPath, TrabajadoresBookDataSet)
                        ePT.SaveProductTrabajador(xmlPath, TrabajadorProductBookDataSet)
                End Select
            Catch ex As Exception
                ' Both merges run inside this Try, so a failure in either one ends the call with
                ' the message-only exception. Whatever the first merge added is kept.
                Throw New Exception(ex.Message)
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' Client catalog BAL extended with import from invoice XML, taking the client from the
        ''' invoice receiver (Receptor). A client counts as existing when any catalog record has the
        ''' same RFC. In that case nothing is imported for it, whatever its name or address says.
        ''' </summary>
        Public Class eClient
            Inherits DefaultBooks.Client
            ''' <summary>
            ''' The view is saved under this name, and a template with this name is looked up to
            ''' decide between update and create. Renaming it makes GetOrCreateeClient_ZalrevikView
            ''' create a new view instead of updating the old one.
            ''' </summary>
            Public Const eClient_Zalrevik As String = "eClient_Zalrevik_View"
            ''' <summary>
            ''' Key passed to GetSubSetConfiguration. Once a subset is saved under this code, every
            ''' later call reuses it.
            ''' </summary>
            Public Const SubsetCode As String = "eClient_Zalrevik_Subset"

            ''' <summary>
            ''' Builds the client view from the eClient book's template, saves it and returns its
            ''' Id. The view starts with every template field; the six listed fields are placed in
            ''' one column, and all others are hidden. When a template named eClient_Zalrevik
            ''' already exists, its Id is put on the view so Save updates that record; otherwise
            ''' Save creates one. GetOrCreateDefaultSubset calls this only after GetId("eClient") is
            ''' positive.
            ''' </summary>
            Function GetOrCreateeClient_ZalrevikView() As Integer
                Dim View As New CoreFoundation.eBook.BusinessLayer.CLS_View With {.ConnectionString = Me.ConnectionString}
                Dim BookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetBook("eClient")
                Dim Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template(BookInfo.TemplateId)

                ' New always yields an object, so the Is Nothing half of the test below always
                ' passes, and only Id > 0 tells whether a stored template was found.
                Dim TemplateBD As New CoreFoundation.eBook.BusinessLayer.CLS_Template(eClient_Zalrevik)
                View.Description = eClient_Zalrevik
                ' The view takes the book template's field objects. The loop below changes their
                ' layout properties before the view is saved.
                View.Fields = Template.Fields
                View.BookId = BookInfo.Id
                View.ParentTemplate = Template.Id
                If Not TemplateBD Is Nothing AndAlso TemplateBD.Id > 0 Then
                    ''si existe la plantilla, lo dejamos en modo update
                    View.Id = TemplateBD.Id
                End If


                ' Layout rule: listed fields stand in one column, 20 units apart, so TabIndex n
                ' sits at Y = 5 + 20 × (n − 1). For example, CveCtaContable with TabIndex 3 gets Y
                ' = 45, and DescDepartamento with TabIndex 6 gets Y = 105. RazonSocial is also
                ' widened to 112. A listed name that the template lacks matches no field and is
                ' skipped.
                Dim Fields() As String = {"RFC", "RazonSocial", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}
                For Each item As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In View.Fields
                    If Fields.Contains(item.FieldName) Then
                        Select Case item.FieldName
                            Case "RFC"
                                item.Coord_Y = 5 : item.TabIndex = 1 : item.Hide = False
                            Case "RazonSocial"
                                item.Coord_Y = 25 : item.TabIndex = 2 : item.Hide = False : item.Width = 112
                            Case "CveCtaContable"
                                item.Coord_Y = 45 : item.TabIndex = 3 : item.Hide = False
                            Case "DescCtaContable"
                                item.Coord_Y = 65 : item.TabIndex = 4 : item.Hide = False
                            Case "Departamento"
                                item.Coord_Y = 85 : item.TabIndex = 5 : item.Hide = False
                            Case "DescDepartamento"
                                item.Coord_Y = 105 : item.TabIndex = 6 : item.Hide = False
                        End Select
                        ' Every listed field shares X = 5. Hidden fields keep the template's
                        ' coordinates.
                        item.Coord_X = 5
                        ' RFC and RazonSocial are locked. Read_Only is only ever set to True, so
                        ' the other listed fields keep whatever Read_Only the template gave them.
                        If item.FieldName = "RFC" OrElse _
                            item.FieldName = "RazonSocial" Then
                            item.Read_Only = True
                        End If
                    Else
                        ' Fields outside the list are hidden but not removed, so the saved view
                        ' still carries every template field.
                        item.Hide = True
                    End If
                Next

                ' Save returns the record Id, either new or the one assigned from the existing
                ' template. It is stored on the view and returned, to serve as a subset's
                ' SourceId.
                View.Id = View.Save()
                Return View.Id
            End Function

            ''' <summary>
            ''' Returns the client subset, creating it together with its view on first use. Creation
            ''' needs the eClient book (GetId &gt; 0). Without that book the method returns Nothing
            ''' and creates neither a view nor a subset.
            ''' </summary>
            Public Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                Dim SubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet With {.ConnectionString = Me.ConnectionString}
                ' An existing subset with this code is returned as it is, and its view is not
                ' rebuilt. Changes to the field layout in GetOrCreateeClient_ZalrevikView
                ' therefore only reach databases where this subset does not exist yet.
                Dim SubsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = SubSetBAL.GetSubSetConfiguration(SubsetCode)
                If Not SubsetInfo Is Nothing Then
                    Return SubsetInfo
                Else
                    If New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetId("eClient") > 0 Then
                        ' The view is built or updated only here, while a new subset is being
                        ' created. SourceType 2 is passed as given, with the view Id as SourceId.
                        ' Every helper's subset uses the same flags and differs only in its code,
                        ' view and title.
                        SubsetInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode, .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True, .SourceId = GetOrCreateeClient_ZalrevikView(), .AllowEditOnGrid = True, .SourceType = 2, .Title = "Clientes"}
                        ' The Id returned by Save is copied onto the object, so the caller gets
                        ' the stored record's Id.
                        SubsetInfo.Id = SubSetBAL.Save(SubsetInfo)
                        Return SubsetInfo
                    Else
                        Return Nothing
                    End If
                End If
            End Function

            ''' <summary>
            ''' Returns a one-row eClient dataset for the receiver of the invoice at XmlPath. It
            ''' returns Nothing when the receiver's RFC is already in the catalog, when the text has
            ''' neither version marker, or when XmlPath is empty. Version 3.2 supplies the full
            ''' address from Receptor.Domicilio. In 3.3 the address columns are set to empty
            ''' strings. Errors raised inside either branch come back as plain Exceptions carrying
            ''' only the original message.
            ''' </summary>
            Public Function GetClientFromXML(ByVal XmlPath As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ' The raw text is read only to detect the version; the typed Comprobante is loaded
                ' again from the same path below. This read is outside the Try, so its errors
                ' propagate unchanged.
                ComprobanteInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

                ' InStr returns a 1-based position, or 0 when the text is not found, so <> 0 means
                ' the marker is present. Both spellings of the attribute are tried. The 3.2 test
                ' comes first, so text holding both markers is parsed as 3.2. Text containing only
                ' Version="3.3 fails both 3.2 tests and takes the ElseIf branch.
                If InStr(1, ComprobanteInfo.CFDXML, "version=""3.2") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.2") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        ' The path is tested only after the text read. An empty path gets here
                        ' only if ReadTextFile accepted it, and then falls through to the final
                        ' Return Nothing.
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As EntityObjects.cfdv3_2.Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                            ''validamos que no exista
                            Dim eClientBAL As New DefaultBooks.Client With {.ConnectionString = Me.ConnectionString}
                            Dim eClienteInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo With {.RFC = Comprobante.Receptor.rfc}
                            ' FindBy matches on the RFC set in the criteria object. One match or
                            ' more means the client already exists.
                            Dim eClientList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo) = eClientBAL.FindBy(eClienteInfo)
                            If Not eClientList Is Nothing AndAlso eClientList.Count >= 1 Then  ''no la validamos porque quizás puedan cambiar el domicilio
                                Return Nothing
                            Else
                                ' The condition "1 > 2" is never true, so the dataset opens with
                                ' no existing rows and supplies an empty eClient table for the
                                ' single new row.
                                Dim eClienteDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eClient", "1 > 2", , Me.ConnectionString)
                                Dim row As DataRow = eClienteDataSet.HeaderTable.NewRow
                                row("Referencia") = Comprobante.Receptor.Domicilio.referencia
                                row("RFC") = Comprobante.Receptor.rfc
                                row("RazonSocial") = Comprobante.Receptor.nombre
                                ' The receiver name fills both the legal name and the commercial
                                ' name.
                                row("NombreComercial") = Comprobante.Receptor.nombre
                                row("Calle") = Comprobante.Receptor.Domicilio.calle
                                row("NoExterior") = Comprobante.Receptor.Domicilio.noExterior
                                row("NoInterior") = Comprobante.Receptor.Domicilio.noInterior
                                row("Colonia") = Comprobante.Receptor.Domicilio.colonia
                                row("Localidad") = Comprobante.Receptor.Domicilio.localidad
                                row("Municipio") = Comprobante.Receptor.Domicilio.municipio
                                row("Estado") = Comprobante.Receptor.Domicilio.estado
                                row("Pais") = Comprobante.Receptor.Domicilio.pais
                                row("CodigoPostal") = Comprobante.Receptor.Domicilio.codigoPostal
                                ' The row is only added to the in-memory table. SaveClient or the
                                ' merge overload decides whether it is written or merged.
                                eClienteDataSet.HeaderTable.Rows.Add(row)
                                Return eClienteDataSet
                            End If


                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                ElseIf InStr(1, ComprobanteInfo.CFDXML, "version=""3.3") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.3") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            ' 3.3 objects use PascalCase members (Rfc, Nombre), and this branch
                            ' reads no receiver address, so the address columns get empty strings.
                            Dim Comprobante As EntityObjects.cfdv3_3.Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                            ''validamos que no exista
                            Dim eClientBAL As New DefaultBooks.Client With {.ConnectionString = Me.ConnectionString}
                            Dim eClienteInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo With {.RFC = Comprobante.Receptor.Rfc}
                            Dim eClientList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo) = eClientBAL.FindBy(eClienteInfo)
                            ' Any existing record with this RFC suppresses the import, so a 3.3
                            ' invoice never changes the name of a client that was first imported
                            ' from a 3.2 file.
                            If Not eClientList Is Nothing AndAlso eClientList.Count >= 1 Then  ''no la validamos porque quizás puedan cambiar el domicilio
                                Return Nothing
                            Else
                                Dim eClienteDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eClient", "1 > 2", , Me.ConnectionString)
                                Dim row As DataRow = eClienteDataSet.HeaderTable.NewRow
                                ' Referencia is not assigned in this branch, so it keeps the
                                ' column default. The transactional overload sets it to an empty
                                ' string instead.
                                row("RFC") = Comprobante.Receptor.Rfc
                                row("RazonSocial") = Comprobante.Receptor.Nombre
                                row("NombreComercial") = Comprobante.Receptor.Nombre
                                row("Calle") = ""
                                row("NoExterior") = ""
                                row("NoInterior") = ""
                                row("Colonia") = ""
                                row("Localidad") = ""
                                row("Municipio") = ""
                                row("Estado") = ""
                                row("Pais") = ""
                                row("CodigoPostal") = ""
                                eClienteDataSet.HeaderTable.Rows.Add(row)
                                Return eClienteDataSet
                            End If


                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                ' Reached when no version marker matched or XmlPath was empty.
                Return Nothing
            End Function
            ''' <summary>
            ''' Same result as the single-argument GetClientFromXML, but the existence check runs
            ''' through FindBy with the caller's transaction. Neither the client BAL nor the dataset
            ''' here is given a connection string. The transaction is not passed to the dataset;
            ''' only SaveClient's Update(Transaction) uses it for the write. In 3.3, Referencia is
            ''' set to an empty string.
            ''' </summary>
            Public Function GetClientFromXML(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ComprobanteInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

                If InStr(1, ComprobanteInfo.CFDXML, "version=""3.2") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.2") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As EntityObjects.cfdv3_2.Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                            ''validamos que no exista
                            Dim eClientBAL As New DefaultBooks.Client()
                            Dim eClienteInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo With {.RFC = Comprobante.Receptor.rfc}
                            ' The lookup goes through the caller's transaction, so the duplicate
                            ' check belongs to the same unit of work as the write that follows.
                            Dim eClientList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo) = eClientBAL.FindBy(eClienteInfo, Transaction)
                            If Not eClientList Is Nothing AndAlso eClientList.Count >= 1 Then  ''no la validamos porque quizás puedan cambiar el domicilio
                                Return Nothing
                            Else
                                ' Built from the book name and the never-true condition only, with
                                ' no connection string and no transaction.
                                Dim eClienteDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eClient", "1 > 2")
                                Dim row As DataRow = eClienteDataSet.HeaderTable.NewRow
                                row("Referencia") = Comprobante.Receptor.Domicilio.referencia
                                row("RFC") = Comprobante.Receptor.rfc
                                row("RazonSocial") = Comprobante.Receptor.nombre
                                row("NombreComercial") = Comprobante.Receptor.nombre
                                row("Calle") = Comprobante.Receptor.Domicilio.calle
                                row("NoExterior") = Comprobante.Receptor.Domicilio.noExterior
                                row("NoInterior") = Comprobante.Receptor.Domicilio.noInterior
                                row("Colonia") = Comprobante.Receptor.Domicilio.colonia
                                row("Localidad") = Comprobante.Receptor.Domicilio.localidad
                                row("Municipio") = Comprobante.Receptor.Domicilio.municipio
                                row("Estado") = Comprobante.Receptor.Domicilio.estado
                                row("Pais") = Comprobante.Receptor.Domicilio.pais
                                row("CodigoPostal") = Comprobante.Receptor.Domicilio.codigoPostal
                                eClienteDataSet.HeaderTable.Rows.Add(row)
                                Return eClienteDataSet
                            End If


                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                ElseIf InStr(1, ComprobanteInfo.CFDXML, "version=""3.3") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.3") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As EntityObjects.cfdv3_3.Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                            ''validamos que no exista
                            Dim eClientBAL As New DefaultBooks.Client()
                            Dim eClienteInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo With {.RFC = Comprobante.Receptor.Rfc}
                            Dim eClientList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo) = eClientBAL.FindBy(eClienteInfo, Transaction)
                            If Not eClientList Is Nothing AndAlso eClientList.Count >= 1 Then  ''no la validamos porque quizás puedan cambiar el domicilio
                                Return Nothing
                            Else
                                ' Empty address strings again, as in the non-transactional 3.3
                                ' branch, plus an explicit empty Referencia.
                                Dim eClienteDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eClient", "1 > 2")
                                Dim row As DataRow = eClienteDataSet.HeaderTable.NewRow
                                row("Referencia") = ""
                                row("RFC") = Comprobante.Receptor.Rfc
                                row("RazonSocial") = Comprobante.Receptor.Nombre
                                row("NombreComercial") = Comprobante.Receptor.Nombre
                                row("Calle") = ""
                                row("NoExterior") = ""
                                row("NoInterior") = ""
                                row("Colonia") = ""
                                row("Localidad") = ""
                                row("Municipio") = ""
                                row("Estado") = ""
                                row("Pais") = ""
                                row("CodigoPostal") = ""
                                eClienteDataSet.HeaderTable.Rows.Add(row)
                                Return eClienteDataSet
                            End If
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                Return Nothing
            End Function

            ''' <summary>
            ''' Writes the new client straight to the database through the dataset's Update, and
            ''' only when GetClientFromXML built a row. Nothing is written when the client already
            ''' exists or the version is unknown. The function never assigns its result, so it
            ''' returns 0 in every case.
            ''' </summary>
            Public Function SaveClient(ByVal XmlPath As String) As Integer
                Dim _eClientDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetClientFromXML(XmlPath)
                If Not _eClientDataSet Is Nothing _
                AndAlso Not _eClientDataSet.HeaderTable Is Nothing _
                AndAlso _eClientDataSet.HeaderTable.Rows.Count > 0 Then
                    _eClientDataSet.Update()
                End If
            End Function
            ''' <summary>
            ''' Both the existence check and Update use Transaction. This method neither commits nor
            ''' rolls back, so that stays with the caller. It returns 0 in every case.
            ''' </summary>
            Public Function SaveClient(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
                Dim _eClientDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetClientFromXML(XmlPath, Transaction)
                If Not _eClientDataSet Is Nothing _
                AndAlso Not _eClientDataSet.HeaderTable Is Nothing _
                AndAlso _eClientDataSet.HeaderTable.Rows.Count > 0 Then
                    _eClientDataSet.Update(Transaction)
                End If
            End Function

            ''' <summary>
            ''' Merges the file's new client into a dataset the caller accumulates, without writing
            ''' to the database. If BookDataSet already has rows, the first row of the new dataset
            ''' is copied column by column into a new row, and that row is added unless one with the
            ''' same RFC exists. If BookDataSet is Nothing or empty, it is replaced by the new
            ''' dataset, which may itself be Nothing. The method always returns True.
            ''' </summary>
            Public Function SaveClient(ByVal XmlPath As String, ByRef BookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset) As Boolean
                Dim _eClientDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetClientFromXML(XmlPath)
                If Not BookDataSet Is Nothing AndAlso Not BookDataSet.HeaderTable Is Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                    If Not _eClientDataSet Is Nothing AndAlso Not _eClientDataSet.HeaderTable Is Nothing AndAlso _eClientDataSet.HeaderTable.Rows.Count > 0 Then
                        Dim Row As DataRow = BookDataSet.HeaderTable.NewRow
                        ' Columns are copied by name, so BookDataSet must contain every column of
                        ' the eClient dataset. A missing column makes the DataRow indexer throw
                        ' ArgumentException.
                        For Each column As DataColumn In _eClientDataSet.HeaderTable.Columns
                            Row(column.ColumnName) = _eClientDataSet.HeaderTable.Rows(0).Item(column.ColumnName)
                        Next
                        ' Example: BookDataSet holds RFCs X1 and X2. A file whose receiver is X2
                        ' finds one match and is skipped; receiver X3 finds none and is appended
                        ' as a third row. This check also catches the same new RFC arriving in two
                        ' files of one batch, which the database lookup cannot see, since neither
                        ' row has been saved yet.
                        Dim rows As DataRow() = BookDataSet.HeaderTable.Select("RFC = '" + Row("RFC") + "'")
                        If rows Is Nothing OrElse rows.Count < 1 Then
                            BookDataSet.HeaderTable.Rows.Add(Row)
                        End If
                    End If
                Else
                    ' Also taken when BookDataSet is empty but not Nothing. The caller's dataset
                    ' is then replaced outright, so an empty dataset combined with a file that
                    ' adds nothing comes back as Nothing.
                    BookDataSet = _eClientDataSet
                End If

                Return True
            End Function
        End Class

        ''' <summary>
        ''' Supplier catalog BAL extended with import from invoice XML, taking the supplier from the
        ''' issuer (Emisor). It follows eClient's rules: a supplier exists when its RFC is found,
        ''' and the view, subset and Save variants behave the same way.
        ''' </summary>
        Public Class eSupplier
            Inherits CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL
            ''' <summary>
            ''' The supplier view is saved under this name, which is also the name looked up to find
            ''' an existing template to update.
            ''' </summary>
            Public Const eSupplier_Zalrevik As String = "eSupplier_Zalrevik_View"
            Public Const SubsetCode As String = "eSupplier_Zalrevik_Subset"

            ''' <summary>
            ''' Builds and saves the supplier view from the eSupplier book's template with the
            ''' client view's layout: six fields in one column at X 5, Y from 5 in steps of 20, RFC
            ''' and RazonSocial read-only, all others hidden. When a template named
            ''' eSupplier_Zalrevik exists, that record is updated.
            ''' </summary>
            Function GetOrCreateeSupplier_ZalrevikView() As Integer
                Dim View As New CoreFoundation.eBook.BusinessLayer.CLS_View With {.ConnectionString = Me.ConnectionString}
                Dim BookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetBook("eSupplier")
                Dim Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template(BookInfo.TemplateId)

                Dim TemplateBD As New CoreFoundation.eBook.BusinessLayer.CLS_Template(eSupplier_Zalrevik)
                View.Description = eSupplier_Zalrevik
                View.Fields = Template.Fields
                View.BookId = BookInfo.Id
                View.ParentTemplate = Template.Id
                If Not TemplateBD Is Nothing AndAlso TemplateBD.Id > 0 Then
                    ''si existe la plantilla, lo dejamos en modo update
                    View.Id = TemplateBD.Id
                End If


                ' Same field list as the client view. A listed name that the supplier template
                ' lacks matches no field and is skipped.
                Dim Fields() As String = {"RFC", "RazonSocial", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}
                For Each item As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In View.Fields
                    If Fields.Contains(item.FieldName) Then
                        Select Case item.FieldName
                            Case "RFC"
                                item.Coord_Y = 5 : item.TabIndex = 1 : item.Hide = False
                            Case "RazonSocial"
                                item.Coord_Y = 25 : item.TabIndex = 2 : item.Hide = False : item.Width = 112
                            Case "CveCtaContable"
                                item.Coord_Y = 45 : item.TabIndex = 3 : item.Hide = False
                            Case "DescCtaContable"
                                item.Coord_Y = 65 : item.TabIndex = 4 : item.Hide = False
                            Case "Departamento"
                                item.Coord_Y = 85 : item.TabIndex = 5 : item.Hide = False
                            Case "DescDepartamento"
                                item.Coord_Y = 105 : item.TabIndex = 6 : item.Hide = False
                        End Select
                        item.Coord_X = 5
                        If item.FieldName = "RFC" OrElse _
                            item.FieldName = "RazonSocial" Then
                            item.Read_Only = True
                        End If
                    Else
                        item.Hide = True
                    End If
                Next

                View.Id = View.Save()
                Return View.Id
            End Function

            ''' <summary>
            ''' Same get-or-create as eClient.GetOrCreateDefaultSubset, for the eSupplier book with
            ''' the title "Proveedores". An existing subset is returned without touching its view.
            ''' </summary>
            Public Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                Dim SubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet With {.ConnectionString = Me.ConnectionString}
                Dim SubsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = SubSetBAL.GetSubSetConfiguration(SubsetCode)
                If Not SubsetInfo Is Nothing Then
                    Return SubsetInfo
                Else
                    If New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetId("eSupplier") > 0 Then
                        SubsetInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode, .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True, .SourceId = GetOrCreateeSupplier_ZalrevikView(), .AllowEditOnGrid = True, .SourceType = 2, .Title = "Proveedores"}
                        SubsetInfo.Id = SubSetBAL.Save(SubsetInfo)
                        Return SubsetInfo
                    Else
                        Return Nothing
                    End If
                End If
            End Function
            ''' <summary>
            ''' Returns a one-row eSupplier dataset for the issuer of the invoice at XmlPath. It
            ''' returns Nothing when the issuer's RFC is already a supplier, when no version marker
            ''' is found, or when the path is empty. In 3.2 every value, including the address from
            ''' Emisor.DomicilioFiscal, goes through Funciones.sqlEscape before it enters the row.
            ''' The 3.3 branch stores Rfc and Nombre as read and uses empty strings for the address.
            ''' </summary>
            Public Function GetSupplierFromXML(ByVal XmlPath As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ComprobanteInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

                If InStr(1, ComprobanteInfo.CFDXML, "version=""3.2") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.2") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As EntityObjects.cfdv3_2.Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                            ''validamos que no exista
                            Dim eSupplierBAL As New DefaultBooks.CLS_SupplierBAL With {.ConnectionString = Me.ConnectionString}
                            ' The existence check uses the RFC as read from the XML, while the row
                            ' below stores the sqlEscape result.
                            Dim eSupplierInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_SupplierInfo With {.RFC = Comprobante.Emisor.rfc}
                            Dim eSupplierList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_SupplierInfo) = eSupplierBAL.FindBy(eSupplierInfo)
                            If Not eSupplierList Is Nothing AndAlso eSupplierList.Count >= 1 Then  ''no la validamos porque quizás puedan cambiar el domicilio
                                Return Nothing
                            Else
                                ' Opens the eSupplier table empty with the never-true condition,
                                ' using this helper's connection string.
                                Dim eSupplierDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eSupplier", "1 > 2", , Me.ConnectionString)
                                Dim row As DataRow = eSupplierDataSet.HeaderTable.NewRow
                                row("Referencia") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.referencia)
                                row("RFC") = Funciones.sqlEscape(Comprobante.Emisor.rfc)
                                row("RazonSocial") = Funciones.sqlEscape(Comprobante.Emisor.nombre)
                                row("NombreComercial") = Funciones.sqlEscape(Comprobante.Emisor.nombre)
                                row("Calle") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.calle)
                                row("NoExterior") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.noExterior)
                                row("NoInterior") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.noInterior)
                                row("Colonia") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.colonia)
                                row("Localidad") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.localidad)
                                row("Municipio") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.municipio)
                                row("Estado") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.estado)
                                row("Pais") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.pais)
                                row("CodigoPostal") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.codigoPostal)
                                eSupplierDataSet.HeaderTable.Rows.Add(row)
                                Return eSupplierDataSet
                            End If


                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                ElseIf InStr(1, ComprobanteInfo.CFDXML, "version=""3.3") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.3") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As EntityObjects.cfdv3_3.Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                            ''validamos que no exista
                            Dim eSupplierBAL As New DefaultBooks.CLS_SupplierBAL With {.ConnectionString = Me.ConnectionString}
                            Dim eSupplierInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_SupplierInfo With {.RFC = Comprobante.Emisor.Rfc}
                            Dim eSupplierList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_SupplierInfo) = eSupplierBAL.FindBy(eSupplierInfo)
                            If Not eSupplierList Is Nothing AndAlso eSupplierList.Count >= 1 Then  ''no la validamos porque quizás puedan cambiar el domicilio
                                Return Nothing
                            Else
                                Dim eSupplierDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eSupplier", "1 > 2", , Me.ConnectionString)
                                Dim row As DataRow = eSupplierDataSet.HeaderTable.NewRow
                                row("Referencia") = ""
                                row("RFC") = Comprobante.Emisor.Rfc
                                row("RazonSocial") = Comprobante.Emisor.Nombre
                                row("NombreComercial") = Comprobante.Emisor.Nombre
                                row("Calle") = ""
                                row("NoExterior") = ""
                                row("NoInterior") = ""
                                row("Colonia") = ""
                                row("Localidad") = ""
                                row("Municipio") = ""
                                row("Estado") = ""
                                row("Pais") = ""
                                row("CodigoPostal") = ""
                                eSupplierDataSet.HeaderTable.Rows.Add(row)
                                Return eSupplierDataSet
                            End If


                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                Return Nothing
            End Function
            ''' <summary>
            ''' Transactional counterpart of GetSupplierFromXML. The lookup uses FindBy with
            ''' Transaction, and the dataset receives Transaction as its third constructor argument,
            ''' whereas the client variant builds its dataset without it. Branches, escaping and
            ''' returned values otherwise match the non-transactional method.
            ''' </summary>
            Public Function GetSupplierFromXML(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ComprobanteInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

                If InStr(1, ComprobanteInfo.CFDXML, "version=""3.2") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.2") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As EntityObjects.cfdv3_2.Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                            ''validamos que no exista
                            Dim eSupplierBAL As New DefaultBooks.CLS_SupplierBAL()
                            Dim eSupplierInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_SupplierInfo With {.RFC = Comprobante.Emisor.rfc}
                            Dim eSupplierList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_SupplierInfo) = eSupplierBAL.FindBy(eSupplierInfo, Transaction)
                            If Not eSupplierList Is Nothing AndAlso eSupplierList.Count >= 1 Then  ''no la validamos porque quizás puedan cambiar el domicilio
                                Return Nothing
                            Else
                                ' Here the transaction is passed to the dataset constructor, and
                                ' no connection string is given.
                                Dim eSupplierDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eSupplier", "1 > 2", Transaction)
                                Dim row As DataRow = eSupplierDataSet.HeaderTable.NewRow
                                row("Referencia") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.referencia)
                                row("RFC") = Funciones.sqlEscape(Comprobante.Emisor.rfc)
                                row("RazonSocial") = Funciones.sqlEscape(Comprobante.Emisor.nombre)
                                row("NombreComercial") = Funciones.sqlEscape(Comprobante.Emisor.nombre)
                                row("Calle") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.calle)
                                row("NoExterior") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.noExterior)
                                row("NoInterior") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.noInterior)
                                row("Colonia") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.colonia)
                                row("Localidad") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.localidad)
                                row("Municipio") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.municipio)
                                row("Estado") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.estado)
                                row("Pais") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.pais)
                                row("CodigoPostal") = Funciones.sqlEscape(Comprobante.Emisor.DomicilioFiscal.codigoPostal)
                                eSupplierDataSet.HeaderTable.Rows.Add(row)
                                Return eSupplierDataSet
                            End If


                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                ElseIf InStr(1, ComprobanteInfo.CFDXML, "version=""3.3") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.3") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As EntityObjects.cfdv3_3.Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                            ''validamos que no exista
                            Dim eSupplierBAL As New DefaultBooks.CLS_SupplierBAL()
                            Dim eSupplierInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_SupplierInfo With {.RFC = Comprobante.Emisor.Rfc}
                            Dim eSupplierList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_SupplierInfo) = eSupplierBAL.FindBy(eSupplierInfo, Transaction)
                            If Not eSupplierList Is Nothing AndAlso eSupplierList.Count >= 1 Then  ''no la validamos porque quizás puedan cambiar el domicilio
                                Return Nothing
                            Else
                                Dim eSupplierDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eSupplier", "1 > 2", Transaction)
                                Dim row As DataRow = eSupplierDataSet.HeaderTable.NewRow
                                row("Referencia") = ""
                                row("RFC") = Comprobante.Emisor.Rfc
                                row("RazonSocial") = Comprobante.Emisor.Nombre
                                row("NombreComercial") = Comprobante.Emisor.Nombre
                                row("Calle") = ""
                                row("NoExterior") = ""
                                row("NoInterior") = ""
                                row("Colonia") = ""
                                row("Localidad") = ""
                                row("Municipio") = ""
                                row("Estado") = ""
                                row("Pais") = ""
                                row("CodigoPostal") = ""
                                eSupplierDataSet.HeaderTable.Rows.Add(row)
                                Return eSupplierDataSet
                            End If
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                Return Nothing
            End Function
            ''' <summary>
            ''' Writes the new supplier with Update when one was built. The result is never
            ''' assigned, so it returns 0.
            ''' </summary>
            Public Function SaveSupplier(ByVal XmlPath As String) As Integer
                Dim _eSupplierDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetSupplierFromXML(XmlPath)
                If Not _eSupplierDataSet Is Nothing _
                AndAlso Not _eSupplierDataSet.HeaderTable Is Nothing _
                AndAlso _eSupplierDataSet.HeaderTable.Rows.Count > 0 Then
                    _eSupplierDataSet.Update()
                End If
            End Function
            ''' <summary>
            ''' Both the lookup and the write use Transaction, and committing stays with the caller.
            ''' It returns 0.
            ''' </summary>
            Public Function SaveSupplier(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
                Dim _eSupplierDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetSupplierFromXML(XmlPath, Transaction)
                If Not _eSupplierDataSet Is Nothing _
                AndAlso Not _eSupplierDataSet.HeaderTable Is Nothing _
                AndAlso _eSupplierDataSet.HeaderTable.Rows.Count > 0 Then
                    _eSupplierDataSet.Update(Transaction)
                End If
            End Function
            ''' <summary>
            ''' Merge keyed by RFC, with the same replacement rules as eClient's merge: only the
            ''' first new row is copied, and an empty or missing BookDataSet is replaced. It returns
            ''' −1. FillAdditionalBooks ignores the value.
            ''' </summary>
            Public Function SaveSupplier(ByVal XmlPath As String, ByRef BookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset) As Integer
                Dim _eSupplierDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetSupplierFromXML(XmlPath)

                If Not BookDataSet Is Nothing AndAlso Not BookDataSet.HeaderTable Is Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                    If Not _eSupplierDataSet Is Nothing AndAlso Not _eSupplierDataSet.HeaderTable Is Nothing AndAlso _eSupplierDataSet.HeaderTable.Rows.Count > 0 Then
                        Dim Row As DataRow = BookDataSet.HeaderTable.NewRow
                        For Each column As DataColumn In _eSupplierDataSet.HeaderTable.Columns
                            Row(column.ColumnName) = _eSupplierDataSet.HeaderTable.Rows(0).Item(column.ColumnName)
                        Next

                        ' Example: a batch of three invoices from the same new issuer adds one
                        ' row. The second and third files find that RFC already in BookDataSet and
                        ' are skipped.
                        Dim rows As DataRow() = BookDataSet.HeaderTable.Select("RFC = '" + Row("RFC") + "'")
                        If rows Is Nothing OrElse rows.Count < 1 Then
                            BookDataSet.HeaderTable.Rows.Add(Row)
                        End If
                    End If
                Else
                    BookDataSet = _eSupplierDataSet
                End If

                Return -1
            End Function
        End Class

        ''' <summary>
        ''' Employee import helper for payroll receipts. It inherits the client BAL, but its import
        ''' path, GetEmployeeFromXML, fills the eEmployee book and detects duplicates by employee
        ''' number through CLS_EmployeeBAL. GetTrabajadorFromXML instead builds an eTrabajador row
        ''' checked by RFC. The view and subset methods target the eTrabajador book.
        ''' </summary>
        Public Class eTrabajador
            Inherits CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
            Public Const eTrabajador_Zalrevik As String = "eTrabajador_Zalrevik_View"
            Public Const SubsetCode As String = "eTrabajador_Zalrevik_Subset"

            ''' <summary>
            ''' Same layout as the client view, for the eTrabajador book: six fields in one column,
            ''' RFC and RazonSocial read-only, everything else hidden.
            ''' </summary>
            Function GetOrCreateeTrabajador_ZalrevikView() As Integer
                Dim View As New CoreFoundation.eBook.BusinessLayer.CLS_View With {.ConnectionString = Me.ConnectionString}
                Dim BookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetBook("eTrabajador")
                Dim Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template(BookInfo.TemplateId)

                Dim TemplateBD As New CoreFoundation.eBook.BusinessLayer.CLS_Template(eTrabajador_Zalrevik)
                View.Description = eTrabajador_Zalrevik
                View.Fields = Template.Fields
                View.BookId = BookInfo.Id
                View.ParentTemplate = Template.Id
                If Not TemplateBD Is Nothing AndAlso TemplateBD.Id > 0 Then
                    ''si existe la plantilla, lo dejamos en modo update
                    View.Id = TemplateBD.Id
                End If


                Dim Fields() As String = {"RFC", "RazonSocial", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}
                For Each item As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In View.Fields
                    If Fields.Contains(item.FieldName) Then
                        Select Case item.FieldName
                            Case "RFC"
                                item.Coord_Y = 5 : item.TabIndex = 1 : item.Hide = False
                            Case "RazonSocial"
                                item.Coord_Y = 25 : item.TabIndex = 2 : item.Hide = False : item.Width = 112
                            Case "CveCtaContable"
                                item.Coord_Y = 45 : item.TabIndex = 3 : item.Hide = False
                            Case "DescCtaContable"
                                item.Coord_Y = 65 : item.TabIndex = 4 : item.Hide = False
                            Case "Departamento"
                                item.Coord_Y = 85 : item.TabIndex = 5 : item.Hide = False
                            Case "DescDepartamento"
                                item.Coord_Y = 105 : item.TabIndex = 6 : item.Hide = False
                        End Select
                        item.Coord_X = 5
                        ' Or evaluates both sides, unlike OrElse in the client view. For two plain
                        ' string comparisons the result is the same.
                        If item.FieldName = "RFC" Or _
                            item.FieldName = "RazonSocial" Then
                            item.Read_Only = True
                        End If
                    Else
                        item.Hide = True
                    End If
                Next

                View.Id = View.Save()
                Return View.Id
            End Function

            ''' <summary>
            ''' Get-or-create for the eTrabajador subset with the title "Trabajador". Both the view
            ''' and the subset are created only when the eTrabajador book exists.
            ''' </summary>
            Public Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                Dim SubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet With {.ConnectionString = Me.ConnectionString}
                Dim SubsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = SubSetBAL.GetSubSetConfiguration(SubsetCode)
                If Not SubsetInfo Is Nothing Then
                    Return SubsetInfo
                Else
                    If New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetId("eTrabajador") > 0 Then
                        SubsetInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode, .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True, .SourceId = GetOrCreateeTrabajador_ZalrevikView(), .AllowEditOnGrid = True, .SourceType = 2, .Title = "Trabajador"}
                        SubsetInfo.Id = SubSetBAL.Save(SubsetInfo)
                        Return SubsetInfo
                    Else
                        Return Nothing
                    End If
                End If
            End Function

            ''' <summary>
            ''' Builds a one-row eTrabajador dataset from the invoice receiver, or returns Nothing
            ''' when DefaultBooks.Trabajador.FindBy already finds the RFC. As in the client import,
            ''' 3.2 supplies the receiver's address. In 3.3 the country column takes
            ''' Receptor.ResidenciaFiscal, and the other address columns are empty.
            ''' </summary>
            Public Function GetTrabajadorFromXML(ByVal XmlPath As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ComprobanteInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

                If InStr(1, ComprobanteInfo.CFDXML, "version=""3.2") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.2") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As EntityObjects.cfdv3_2.Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                            ''validamos que no exista
                            Dim TrabajadorBAL As New DefaultBooks.Trabajador With {.ConnectionString = Me.ConnectionString}
                            Dim TrabajadorInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo With {.RFC = Comprobante.Receptor.rfc}
                            ' The criteria object is a CLS_ClientInfo even though the BAL is
                            ' DefaultBooks.Trabajador. Only its RFC is set.
                            Dim TrabajadorList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo) = TrabajadorBAL.FindBy(TrabajadorInfo)
                            If Not TrabajadorList Is Nothing AndAlso TrabajadorList.Count >= 1 Then  ''no la validamos porque quizás puedan cambiar el domicilio
                                Return Nothing
                            Else
                                ' Opens the eTrabajador table empty through the never-true
                                ' condition.
                                Dim TrabajadorDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eTrabajador", "1 > 2", , Me.ConnectionString)
                                Dim row As DataRow = TrabajadorDataSet.HeaderTable.NewRow
                                row("Referencia") = Comprobante.Receptor.Domicilio.referencia
                                row("RFC") = Comprobante.Receptor.rfc
                                row("RazonSocial") = Comprobante.Receptor.nombre
                                row("NombreComercial") = Comprobante.Receptor.nombre
                                row("Calle") = Comprobante.Receptor.Domicilio.calle
                                row("NoExterior") = Comprobante.Receptor.Domicilio.noExterior
                                row("NoInterior") = Comprobante.Receptor.Domicilio.noInterior
                                row("Colonia") = Comprobante.Receptor.Domicilio.colonia
                                row("Localidad") = Comprobante.Receptor.Domicilio.localidad
                                row("Municipio") = Comprobante.Receptor.Domicilio.municipio
                                row("Estado") = Comprobante.Receptor.Domicilio.estado
                                row("Pais") = Comprobante.Receptor.Domicilio.pais
                                row("CodigoPostal") = Comprobante.Receptor.Domicilio.codigoPostal
                                TrabajadorDataSet.HeaderTable.Rows.Add(row)
                                Return TrabajadorDataSet
                            End If


                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                ElseIf InStr(1, ComprobanteInfo.CFDXML, "version=""3.3") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.3") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As EntityObjects.cfdv3_3.Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                            ''validamos que no exista
                            Dim TrabajadorBAL As New DefaultBooks.Trabajador With {.ConnectionString = Me.ConnectionString}
                            Dim TrabajadorInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo With {.RFC = Comprobante.Receptor.Rfc}
                            Dim TrabajadorList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo) = TrabajadorBAL.FindBy(TrabajadorInfo)
                            If Not TrabajadorList Is Nothing AndAlso TrabajadorList.Count >= 1 Then  ''no la validamos porque quizás puedan cambiar el domicilio
                                Return Nothing
                            Else
                                Dim TrabajadorDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eTrabajador", "1 > 2", , Me.ConnectionString)
                                Dim row As DataRow = TrabajadorDataSet.HeaderTable.NewRow
                                row("Referencia") = ""
                                row("RFC") = Comprobante.Receptor.Rfc
                                row("RazonSocial") = Comprobante.Receptor.Nombre
                                row("NombreComercial") = Comprobante.Receptor.Nombre
                                row("Calle") = ""
                                row("NoExterior") = ""
                                row("NoInterior") = ""
                                row("Colonia") = ""
                                row("Localidad") = ""
                                row("Municipio") = ""
                                row("Estado") = ""
                                ' The only 3.3 address value copied is the receiver's fiscal
                                ' residence, placed in the country column.
                                row("Pais") = Comprobante.Receptor.ResidenciaFiscal
                                row("CodigoPostal") = ""
                                TrabajadorDataSet.HeaderTable.Rows.Add(row)
                                Return TrabajadorDataSet
                            End If


                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                End If

                Return Nothing
            End Function

            ''' <summary>
            ''' Builds a one-row eEmployee dataset from a payroll receipt. Receiver and issuer
            ''' identity come from the invoice, and employment data from the payroll complement. It
            ''' returns Nothing when an employee with the complement's NumEmpleado already exists
            ''' (Id &gt; 0). A column is set only when its source value is non-empty, so missing
            ''' data keeps the column default rather than storing an empty string. Every error,
            ''' parse failures included, is rethrown as a plain Exception carrying only its message.
            ''' </summary>
            Public Function GetEmployeeFromXML(ByVal XmlPath As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ComprobanteInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)
                Try
                    ' These start empty. A value missing from the chosen version stays empty, and
                    ' the non-empty checks below then leave its column unset.
                    Dim rfcReceptor As String = String.Empty
                    Dim nameReceptor As String = String.Empty
                    Dim rfcEmisor As String = String.Empty
                    Dim nameEmisor As String = String.Empty
                    Dim metodoPago As String = String.Empty
                    ' entrada is typed Object so that one variable can hold either Comprobante
                    ' version. Member access on it is late-bound and resolved at run time, which
                    ' requires Option Strict Off for this file.
                    Dim entrada As Object
                    ' The two version tests are separate Ifs, not an ElseIf. Text with both
                    ' markers is loaded twice, and any non-empty 3.3 value replaces the 3.2 one.
                    If InStr(1, ComprobanteInfo.CFDXML, "version=""3.2") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.2") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                        entrada = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                        If Not String.IsNullOrEmpty(entrada.Receptor.rfc) Then
                            rfcReceptor = entrada.Receptor.rfc
                        End If
                        If Not String.IsNullOrEmpty(entrada.Receptor.nombre) Then
                            nameReceptor = entrada.Receptor.nombre
                        End If

                        If Not String.IsNullOrEmpty(entrada.Emisor.rfc) Then
                            rfcEmisor = entrada.Emisor.rfc
                        End If
                        If Not String.IsNullOrEmpty(entrada.Emisor.nombre) Then
                            nameEmisor = entrada.Emisor.nombre
                        End If

                        ' 3.2 names the payment method metodoDePago, and 3.3 names it MetodoPago.
                        ' Both end up in the MetodoDePago column.
                        If Not String.IsNullOrEmpty(entrada.metodoDePago) Then
                            metodoPago = entrada.metodoDePago
                        End If
                    End If
                    If InStr(1, ComprobanteInfo.CFDXML, "version=""3.3") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.3") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                        ' Loads the same path with the 3.3 types. The property names read below
                        ' differ from 3.2 only in casing, apart from the payment method.
                        entrada = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                        If Not String.IsNullOrEmpty(entrada.Receptor.Rfc) Then
                            rfcReceptor = entrada.Receptor.Rfc
                        End If
                        If Not String.IsNullOrEmpty(entrada.Receptor.Nombre) Then
                            nameReceptor = entrada.Receptor.Nombre
                        End If

                        If Not String.IsNullOrEmpty(entrada.Emisor.Rfc) Then
                            rfcEmisor = entrada.Emisor.Rfc
                        End If
                        If Not String.IsNullOrEmpty(entrada.Emisor.Nombre) Then
                            nameEmisor = entrada.Emisor.Nombre
                        End If

                        If Not String.IsNullOrEmpty(entrada.MetodoPago) Then
                            metodoPago = entrada.MetodoPago
                        End If
                    End If
                    ' The dataset targets the eEmployee book, not eTrabajador, and opens empty
                    ' through the never-true "1 > 2" condition.
                    Dim eEmployeeBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EmployeeBAL
                    eEmployeeBAL.ConnectionString = Me.ConnectionString
                    Dim eEmployeeDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eEmployee", "1 > 2", , Me.ConnectionString)
                    Dim row As DataRow = eEmployeeDataSet.HeaderTable.NewRow

                    ' Parses the payroll complement from Complemento.Any. When neither version
                    ' matched, entrada is still Nothing, and this late-bound access throws; the
                    ' Catch turns that into a plain Exception.
                    Dim receptorEntity As CFDLib.Entities.Complementos.Nomina12.NominaEntity = New CLS_ReciboBAL().CreateReceptorNominaObject(entrada.Complemento.Any)

                    ' RFC and Nombre come from the invoice receiver. RFCEmpresa and RazonSocial
                    ' further down come from the issuer, so in this book RazonSocial holds the
                    ' issuer's name, not the employee's.
                    If Not String.IsNullOrEmpty(rfcReceptor) Then
                        row("RFC") = rfcReceptor
                    End If
                    If Not String.IsNullOrEmpty(nameReceptor) Then
                        row("Nombre") = nameReceptor
                    End If

                    If (Not String.IsNullOrEmpty(receptorEntity.Receptor.Curp)) Then
                        row("Curp") = receptorEntity.Receptor.Curp
                    End If

                    If (Not String.IsNullOrEmpty(receptorEntity.Receptor.NumEmpleado)) Then
                        row("NumEmpleado") = receptorEntity.Receptor.NumEmpleado
                    End If
                    If (Not String.IsNullOrEmpty(receptorEntity.Receptor.Departamento)) Then
                        row("Departamento") = receptorEntity.Receptor.Departamento
                    End If
                    If (Not String.IsNullOrEmpty(receptorEntity.Receptor.Puesto)) Then
                        row("Puesto") = receptorEntity.Receptor.Puesto
                    End If
                    ' The source member is spelled Antigüedad, with the diaeresis, while the
                    ' column is Antiguedad, without it.
                    If (Not String.IsNullOrEmpty(receptorEntity.Receptor.Antigüedad)) Then
                        row("Antiguedad") = receptorEntity.Receptor.Antigüedad
                    End If
                    If (Not String.IsNullOrEmpty(receptorEntity.Receptor.NumSeguridadSocial)) Then
                        row("NumSeguridadSocial") = receptorEntity.Receptor.NumSeguridadSocial
                    End If
                    If (Not String.IsNullOrEmpty(receptorEntity.Receptor.RiesgoPuesto)) Then
                        row("RiesgoPuesto") = receptorEntity.Receptor.RiesgoPuesto
                    End If
                    If (Not String.IsNullOrEmpty(receptorEntity.Receptor.TipoRegimen)) Then
                        row("TipoRegimen") = receptorEntity.Receptor.TipoRegimen
                    End If
                    If (Not String.IsNullOrEmpty(receptorEntity.Receptor.TipoJornada)) Then
                        row("TipoJornada") = receptorEntity.Receptor.TipoJornada
                    End If
                    If (Not String.IsNullOrEmpty(receptorEntity.Receptor.TipoContrato)) Then
                        row("TipoContrato") = receptorEntity.Receptor.TipoContrato
                    End If
                    If (Not String.IsNullOrEmpty(receptorEntity.Receptor.Sindicalizado)) Then
                        row("Sindicalizado") = receptorEntity.Receptor.Sindicalizado
                    End If
                    ' A date in year 1 is what an unset .NET DateTime holds (DateTime.MinValue).
                    ' Such a start date is treated as absent, and the column keeps its default.
                    If (Not String.IsNullOrEmpty(receptorEntity.Receptor.FechaInicioRelLaboral)) Then
                        If (receptorEntity.Receptor.FechaInicioRelLaboral.Year <> 1) Then
                            row("FechaInicioRelLaboral") = receptorEntity.Receptor.FechaInicioRelLaboral
                        End If
                    End If
                    If (Not String.IsNullOrEmpty(receptorEntity.Receptor.PeriodicidadPago)) Then
                        row("PeriodicidadPago") = receptorEntity.Receptor.PeriodicidadPago
                    End If
                    If (Not String.IsNullOrEmpty(receptorEntity.Receptor.SalarioBaseCotApor)) Then
                        row("SalarioBaseCotApor") = receptorEntity.Receptor.SalarioBaseCotApor
                    End If
                    If (Not String.IsNullOrEmpty(receptorEntity.Receptor.SalarioDiarioIntegrado)) Then
                        row("SalarioDiarioIntegrado") = receptorEntity.Receptor.SalarioDiarioIntegrado
                    End If
                    If (Not String.IsNullOrEmpty(receptorEntity.Receptor.CuentaBancaria)) Then
                        row("CuentaBancaria") = receptorEntity.Receptor.CuentaBancaria
                    End If
                    If (Not String.IsNullOrEmpty(receptorEntity.Receptor.Banco)) Then
                        row("Banco") = receptorEntity.Receptor.Banco
                    End If
                    If (Not String.IsNullOrEmpty(receptorEntity.Receptor.ClaveEntFed)) Then
                        row("ClaveEntFed") = receptorEntity.Receptor.ClaveEntFed
                    End If
                    If Not String.IsNullOrEmpty(rfcEmisor) Then
                        row("RFCEmpresa") = rfcEmisor
                    End If
                    If Not String.IsNullOrEmpty(nameEmisor) Then
                        row("RazonSocial") = nameEmisor
                    End If

                    If Not String.IsNullOrEmpty(metodoPago) Then
                        row("MetodoDePago") = metodoPago
                    End If

                    ' Always 0 for a newly imported employee; nothing in this method sets another
                    ' value.
                    row("EstatusMigracionEspirit") = 0
                    ' The complement's Emisor section may be missing. RegistroPatronal is set only
                    ' when that section exists and the value is non-empty.
                    If Not (receptorEntity.Emisor Is Nothing) Then
                        If (Not String.IsNullOrEmpty(receptorEntity.Emisor.RegistroPatronal)) Then
                            row("RegistroPatronal") = receptorEntity.Emisor.RegistroPatronal
                        End If
                    End If

                    ' Duplicates are judged by NumEmpleado alone, after the whole row is built.
                    ' Example: a receipt with NumEmpleado 105, when an employee with that number
                    ' and Id 12 exists, returns Nothing. With no match, the row is added and the
                    ' dataset returned. An empty NumEmpleado is passed to the lookup as it is.
                    Dim empleadoResult As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_EmployeeInfo = eEmployeeBAL.GetEmployeeByNumEmpleado(receptorEntity.Receptor.NumEmpleado)

                    If (Not empleadoResult Is Nothing AndAlso empleadoResult.Id > 0) Then
                        Return Nothing
                    Else
                        ' The row joins the table only after the lookup, so an existing employee
                        ' leaves nothing to save.
                        eEmployeeDataSet.HeaderTable.Rows.Add(row)
                        Return eEmployeeDataSet
                    End If
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try

                Return Nothing
            End Function

            ''' <summary>
            ''' Writes the employee from GetEmployeeFromXML to the eEmployee book when it is new,
            ''' and returns 0 in every case. FillAdditionalBooks uses this for "Recibos de Nómina".
            ''' </summary>
            Public Function SaveTrabajador(ByVal XmlPath As String) As Integer
                Dim _eTrabajadorDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetEmployeeFromXML(XmlPath)
                If Not _eTrabajadorDataSet Is Nothing _
                AndAlso Not _eTrabajadorDataSet.HeaderTable Is Nothing _
                AndAlso _eTrabajadorDataSet.HeaderTable.Rows.Count > 0 Then
                    _eTrabajadorDataSet.Update()
                End If
            End Function

            ''' <summary>
            ''' Merge keyed by NumEmpleado instead of RFC, otherwise following eClient's merge: the
            ''' first new row is copied and added unless its number is present, and an empty or
            ''' missing BookDataSet is replaced. It returns True.
            ''' </summary>
            Public Function SaveTrabajador(ByVal XmlPath As String, ByRef BookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset) As Boolean
                Dim _eTrabajadorDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetEmployeeFromXML(XmlPath)

                If Not BookDataSet Is Nothing AndAlso Not BookDataSet.HeaderTable Is Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                    If Not _eTrabajadorDataSet Is Nothing AndAlso Not _eTrabajadorDataSet.HeaderTable Is Nothing AndAlso _eTrabajadorDataSet.HeaderTable.Rows.Count > 0 Then
                        Dim Row As DataRow = BookDataSet.HeaderTable.NewRow
                        For Each column As DataColumn In _eTrabajadorDataSet.HeaderTable.Columns
                            Row(column.ColumnName) = _eTrabajadorDataSet.HeaderTable.Rows(0).Item(column.ColumnName)
                        Next
                        ' Example: two receipts for employee number 105 in one batch. The first
                        ' adds a row; the second finds a match for "NumEmpleado = '105'" and is
                        ' skipped.
                        Dim rows As DataRow() = BookDataSet.HeaderTable.Select("NumEmpleado = '" + Row("NumEmpleado") + "'")
                        If rows Is Nothing OrElse rows.Count < 1 Then
                            BookDataSet.HeaderTable.Rows.Add(Row)
                        End If
                    End If
                Else
                    BookDataSet = _eTrabajadorDataSet
                End If

                Return True
            End Function

        End Class


        ''' <summary>
        ''' Product catalog helper for invoice concepts in the "Clientes" flow. A concept's
        ''' identification number is its product code, and "Sin clasificar" is used when that is
        ''' empty. One row is built for each code found neither in the catalog nor earlier in the
        ''' same file.
        ''' </summary>
        Public Class eProduct
            Inherits DefaultBooks.CLS_ProductBAL
            Public Const eProduct_Zalrevik As String = "eProduct_Zalrevik_View"
            Public Const SubsetCode As String = "eProduct_Zalrevik_Subset"

            ''' <summary>
            ''' Builds the product view: seven fields in one column from Y 5 to Y 125, with Clave
            ''' and Descripcion read-only and Descripcion widened to 112. An existing template named
            ''' eProduct_Zalrevik is updated instead of creating a new one.
            ''' </summary>
            Public Function GetOrCreateeProduct_ZalrevikView() As Integer
                Dim View As New CoreFoundation.eBook.BusinessLayer.CLS_View With {.ConnectionString = Me.ConnectionString}
                Dim BookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetBook("eProduct")
                Dim Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template(BookInfo.TemplateId)

                Dim TemplateBD As New CoreFoundation.eBook.BusinessLayer.CLS_Template(eProduct_Zalrevik)
                View.Description = eProduct_Zalrevik
                View.Fields = Template.Fields
                View.BookId = BookInfo.Id
                View.ParentTemplate = Template.Id
                If Not TemplateBD Is Nothing AndAlso TemplateBD.Id > 0 Then
                    ''si existe la plantilla, lo dejamos en modo update
                    View.Id = TemplateBD.Id
                End If


                ' Same Y = 5 + 20 × (n − 1) rule as the client view. For example, DescDepartamento
                ' with TabIndex 7 gets Y = 125.
                Dim Fields() As String = {"Clave", "RFCProveedor", "Descripcion", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}
                For Each item As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In View.Fields
                    If Fields.Contains(item.FieldName) Then
                        Select Case item.FieldName
                            Case "Clave"
                                item.Coord_Y = 5 : item.TabIndex = 1 : item.Hide = False
                            Case "RFCProveedor"
                                item.Coord_Y = 25 : item.TabIndex = 2 : item.Hide = False
                            Case "Descripcion"
                                item.Coord_Y = 45 : item.TabIndex = 3 : item.Hide = False : item.Width = 112
                            Case "CveCtaContable"
                                item.Coord_Y = 65 : item.TabIndex = 4 : item.Hide = False
                            Case "DescCtaContable"
                                item.Coord_Y = 85 : item.TabIndex = 5 : item.Hide = False
                            Case "Departamento"
                                item.Coord_Y = 105 : item.TabIndex = 6 : item.Hide = False
                            Case "DescDepartamento"
                                item.Coord_Y = 125 : item.TabIndex = 7 : item.Hide = False
                        End Select
                        item.Coord_X = 5
                        ' Only the code and description are locked. Supplier RFC and the
                        ' accounting fields keep the template's Read_Only setting.
                        If item.FieldName = "Clave" OrElse
                           item.FieldName = "Descripcion" Then
                            item.Read_Only = True
                        End If
                    Else
                        item.Hide = True
                    End If
                Next

                View.Id = View.Save()
                Return View.Id
            End Function

            ''' <summary>
            ''' Get-or-create for the eProduct subset with the title "Productos", again only when
            ''' the eProduct book exists.
            ''' </summary>
            Public Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                Dim SubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet With {.ConnectionString = Me.ConnectionString}
                Dim SubsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = SubSetBAL.GetSubSetConfiguration(SubsetCode)
                If Not SubsetInfo Is Nothing Then
                    Return SubsetInfo
                Else
                    If New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetId("eProduct") > 0 Then
                        SubsetInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode, .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True, .SourceId = GetOrCreateeProduct_ZalrevikView(), .AllowEditOnGrid = True, .SourceType = 2, .Title = "Productos"}
                        SubsetInfo.Id = SubSetBAL.Save(SubsetInfo)
                        Return SubsetInfo
                    Else
                        Return Nothing
                    End If
                End If
            End Function

            ''' <summary>
            ''' Returns an eProduct dataset with one row for each concept code that is new to the
            ''' catalog and to the file. The dataset may have zero rows, unlike the client helpers,
            ''' which return Nothing when there is nothing to add. Nothing is returned only when no
            ''' version marker matched or the path is empty. Existing codes are fetched with a
            ''' single FindByCodes call for the whole invoice.
            ''' </summary>
            Public Function GetProductFromXML(ByVal XmlPath As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ComprobanteInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

                If InStr(1, ComprobanteInfo.CFDXML, "version=""3.2") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.2") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As EntityObjects.cfdv3_2.Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            Dim eProductDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProduct", "1 > 2", , Me.ConnectionString)

                            ' First pass: each code is escaped in place on the concept object, and
                            ' the distinct codes are collected. Because the escaped value is
                            ' written back into item, the second pass reads the same codes without
                            ' escaping them again.
                            Dim CodesS As New List(Of String)
                            For Each item As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto In Comprobante.Conceptos
                                item.noIdentificacion = Funciones.sqlEscape(item.noIdentificacion)
                                Dim ProductCode As String = item.noIdentificacion
                                ' Concepts without an identifier share the code "Sin clasificar",
                                ' so at most one such row is added per file.
                                If String.IsNullOrEmpty(item.noIdentificacion) Then ProductCode = "Sin clasificar"
                                If Not CodesS.Contains(ProductCode) Then CodesS.Add(ProductCode)
                            Next
                            ' One query covers all codes, instead of one query per concept as in
                            ' the transactional overload.
                            Dim productList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL With {.ConnectionString = Me.ConnectionString}.FindByCodes(CodesS)

                            ''validamos que no exista
                            For Each item As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto In Comprobante.Conceptos
                                Dim ProductCode As String = item.noIdentificacion
                                If String.IsNullOrEmpty(item.noIdentificacion) Then ProductCode = "Sin clasificar"
                                ' The catalog match ignores case, so "ab-1" on the invoice matches
                                ' a stored "AB-1". Example: concept codes A1, empty, A1 and B2,
                                ' with B2 already stored, give CodesS = {A1, Sin clasificar, B2}
                                ' and two new rows, A1 and Sin clasificar. The second A1 is caught
                                ' by the Select below.
                                If Not productList.Exists(Function(x) x.Code.ToUpper = ProductCode.ToUpper) Then
                                    Dim eProductDataRow() As DataRow = eProductDataSet.HeaderTable.Select("Clave = '" + ProductCode + "'")
                                    ' The Then branch is empty on purpose. A code already added
                                    ' from an earlier concept is skipped, so the first concept's
                                    ' unit, description and price are the ones kept.
                                    If Not eProductDataRow Is Nothing AndAlso eProductDataRow.Count > 0 Then
                                    Else
                                        Dim row As DataRow = eProductDataSet.HeaderTable.NewRow
                                        row("Clave") = ProductCode
                                        row("Medida") = item.unidad
                                        row("Descripcion") = item.descripcion
                                        row("ValorUnitario") = item.valorUnitario
                                        eProductDataSet.HeaderTable.Rows.Add(row)
                                    End If
                                End If
                            Next
                            Return eProductDataSet
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                ElseIf InStr(1, ComprobanteInfo.CFDXML, "version=""3.3") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.3") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As EntityObjects.cfdv3_3.Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim eProductDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProduct", "1 > 2", , Me.ConnectionString)

                            ''para validar si  ya existe el Producto
                            Dim CodesS As New List(Of String)
                            ' Same two-pass scheme as the 3.2 branch, using the 3.3 member names.
                            For Each item As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConcepto In Comprobante.Conceptos
                                item.NoIdentificacion = Funciones.sqlEscape(item.NoIdentificacion)
                                Dim ProductCode As String = item.NoIdentificacion
                                If String.IsNullOrEmpty(item.NoIdentificacion) Then ProductCode = "Sin clasificar"
                                If Not CodesS.Contains(ProductCode) Then CodesS.Add(ProductCode)
                            Next
                            Dim productList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL With {.ConnectionString = Me.ConnectionString}.FindByCodes(CodesS)

                            ''validamos que no exista
                            For Each item As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConcepto In Comprobante.Conceptos
                                Dim ProductCode As String = item.NoIdentificacion
                                If String.IsNullOrEmpty(item.NoIdentificacion) Then ProductCode = "Sin clasificar"
                                If Not productList.Exists(Function(x) x.Code.ToUpper = ProductCode.ToUpper) Then
                                    Dim eProductDataRow() As DataRow = eProductDataSet.HeaderTable.Select("Clave = '" + ProductCode + "'")
                                    If Not eProductDataRow Is Nothing AndAlso eProductDataRow.Count > 0 Then
                                    Else
                                        ' In 3.3, a concept whose ClaveProdServ is exactly
                                        ' "01010101" adds no product, although its code was still
                                        ' sent to FindByCodes.
                                        If (item.ClaveProdServ <> "01010101") Then
                                            Dim row As DataRow = eProductDataSet.HeaderTable.NewRow
                                            row("Clave") = ProductCode
                                            row("Medida") = item.Unidad
                                            row("Descripcion") = item.Descripcion
                                            row("ValorUnitario") = item.ValorUnitario
                                            eProductDataSet.HeaderTable.Rows.Add(row)
                                        End If
                                    End If
                                End If
                            Next
                            Return eProductDataSet
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                Return Nothing
            End Function
            ''' <summary>
            ''' Transactional variant. Each concept is checked with its own FindBy through
            ''' Transaction instead of one batch query, and the 3.3 branch applies no ClaveProdServ
            ''' filter. The BAL and the dataset are created without a connection string.
            ''' </summary>
            Public Function GetProductFromXML(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ComprobanteInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

                If InStr(1, ComprobanteInfo.CFDXML, "version=""3.2") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.2") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As EntityObjects.cfdv3_2.Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            Dim eProductDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProduct", "1 > 2")
                            ''validamos que no exista
                            Dim eProductcode As String = String.Empty
                            For Each item As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto In Comprobante.Conceptos
                                ' The escaped code is both the lookup key and the Clave that gets
                                ' stored.
                                item.noIdentificacion = Funciones.sqlEscape(item.noIdentificacion)
                                eProductcode = item.noIdentificacion
                                If String.IsNullOrEmpty(item.noIdentificacion) Then eProductcode = "Sin clasificar"
                                Dim eProductBAL As New DefaultBooks.CLS_ProductBAL
                                Dim eProductInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = eProductcode}
                                ' Any FindBy result counts as existing, so the matching rule here
                                ' is FindBy's, not the case-insensitive comparison used by the
                                ' other overload.
                                Dim eProductList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = eProductBAL.FindBy(eProductInfo, Transaction)
                                If Not eProductList Is Nothing AndAlso eProductList.Count > 0 Then
                                Else
                                    Dim eProductDataRow() As DataRow = eProductDataSet.HeaderTable.Select("Clave = '" + eProductcode + "'")
                                    If Not eProductDataRow Is Nothing AndAlso eProductDataRow.Count > 0 Then
                                    Else
                                        Dim row As DataRow = eProductDataSet.HeaderTable.NewRow
                                        row("Clave") = eProductcode
                                        row("Medida") = item.unidad
                                        row("Descripcion") = item.descripcion
                                        row("ValorUnitario") = item.valorUnitario
                                        eProductDataSet.HeaderTable.Rows.Add(row)
                                    End If
                                End If
                            Next
                            Return eProductDataSet
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                ElseIf InStr(1, ComprobanteInfo.CFDXML, "version=""3.3") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.3") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As EntityObjects.cfdv3_3.Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim eProductDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProduct", "1 > 2")
                            ''validamos que no exista
                            Dim eProductcode As String = String.Empty
                            For Each item As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConcepto In Comprobante.Conceptos
                                item.NoIdentificacion = Funciones.sqlEscape(item.NoIdentificacion)
                                eProductcode = item.NoIdentificacion
                                If String.IsNullOrEmpty(item.NoIdentificacion) Then eProductcode = "Sin clasificar"
                                Dim eProductBAL As New DefaultBooks.CLS_ProductBAL
                                Dim eProductInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = eProductcode}
                                Dim eProductList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = eProductBAL.FindBy(eProductInfo, Transaction)
                                If Not eProductList Is Nothing AndAlso eProductList.Count > 0 Then
                                Else
                                    Dim eProductDataRow() As DataRow = eProductDataSet.HeaderTable.Select("Clave = '" + eProductcode + "'")
                                    If Not eProductDataRow Is Nothing AndAlso eProductDataRow.Count > 0 Then
                                    Else
                                        Dim row As DataRow = eProductDataSet.HeaderTable.NewRow
                                        row("Clave") = eProductcode
                                        row("Medida") = item.Unidad
                                        row("Descripcion") = item.Descripcion
                                        row("ValorUnitario") = item.ValorUnitario
                                        eProductDataSet.HeaderTable.Rows.Add(row)
                                    End If
                                End If
                            Next
                            Return eProductDataSet
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                Return Nothing
            End Function
            ''' <summary>
            ''' Writes only when at least one new product row was built; a zero-row dataset from
            ''' GetProductFromXML is skipped. It returns 0.
            ''' </summary>
            Public Function SaveProduct(ByVal XmlPath As String) As Integer
                Dim _eProductDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetProductFromXML(XmlPath)
                If Not _eProductDataSet Is Nothing _
                AndAlso Not _eProductDataSet.HeaderTable Is Nothing _
                AndAlso _eProductDataSet.HeaderTable.Rows.Count > 0 Then
                    _eProductDataSet.Update()
                End If
            End Function
            Public Function SaveProduct(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
                Dim _eProductDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetProductFromXML(XmlPath, Transaction)
                If Not _eProductDataSet Is Nothing _
                AndAlso Not _eProductDataSet.HeaderTable Is Nothing _
                AndAlso _eProductDataSet.HeaderTable.Rows.Count > 0 Then
                    _eProductDataSet.Update(Transaction)
                End If
            End Function
            ''' <summary>
            ''' Unlike the client merge, every new row is copied, and each is checked by Clave
            ''' against BookDataSet. Example: BookDataSet holding Clave A1, merged with a file that
            ''' adds A1 and C3, ends with A1 once and C3 appended. An empty or missing BookDataSet
            ''' is replaced by the new dataset, which may have zero rows.
            ''' </summary>
            Public Function SaveProduct(ByVal XmlPath As String, ByRef BookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset) As Boolean
                Dim _eProductDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetProductFromXML(XmlPath)

                If Not BookDataSet Is Nothing AndAlso Not BookDataSet.HeaderTable Is Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                    If Not _eProductDataSet Is Nothing AndAlso Not _eProductDataSet.HeaderTable Is Nothing AndAlso _eProductDataSet.HeaderTable.Rows.Count > 0 Then
                        For Each SourceRow As DataRow In _eProductDataSet.HeaderTable.Rows
                            Dim Row As DataRow = BookDataSet.HeaderTable.NewRow
                            For Each column As DataColumn In _eProductDataSet.HeaderTable.Columns
                                Row(column.ColumnName) = SourceRow.Item(column.ColumnName)
                            Next

                            Dim rows As DataRow() = BookDataSet.HeaderTable.Select("Clave = '" + Row("Clave") + "'")
                            If rows Is Nothing OrElse rows.Count < 1 Then
                                BookDataSet.HeaderTable.Rows.Add(Row)
                            End If
                        Next
                    End If
                Else
                    BookDataSet = _eProductDataSet
                End If

                Return True
            End Function
        End Class

        ''' <summary>
        ''' Supplier-product helper for the "Proveedores" flow. Each concept becomes a product tied
        ''' to the issuer's RFC and name. A product counts as existing only when both its code and
        ''' the issuer's RFC match, so the same code from two suppliers gives two catalog records.
        ''' </summary>
        Public Class eProductSupplier
            Inherits DefaultBooks.CLS_ProductSupplier
            Public Const eProductSupplier_Zalrevik As String = "eProductSupplier_Zalrevik_View"
            Public Const SubsetCode As String = "eProductSupplier_Zalrevik_Subset"

            ''' <summary>
            ''' Builds the supplier-product view: eight fields in one column from Y 5 to Y 145. The
            ''' supplier RFC and name fields get new Description values, and the code, description,
            ''' RFC and name are read-only.
            ''' </summary>
            Public Function GetOrCreateeProductSupplier_ZalrevikView() As Integer
                Dim View As New CoreFoundation.eBook.BusinessLayer.CLS_View With {.ConnectionString = Me.ConnectionString}
                Dim BookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetBook("eProductSupplier")
                Dim Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template(BookInfo.TemplateId)

                Dim TemplateBD As New CoreFoundation.eBook.BusinessLayer.CLS_Template(eProductSupplier_Zalrevik)
                View.Description = eProductSupplier_Zalrevik
                View.Fields = Template.Fields
                View.BookId = BookInfo.Id
                View.ParentTemplate = Template.Id
                If Not TemplateBD Is Nothing AndAlso TemplateBD.Id > 0 Then
                    ''si existe la plantilla, lo dejamos en modo update
                    View.Id = TemplateBD.Id
                End If


                Dim Fields() As String = {"Clave", "RFCProveedor", "RazonSocialProveedor", "Descripcion", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}
                For Each item As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In View.Fields
                    If Fields.Contains(item.FieldName) Then
                        Select Case item.FieldName
                            Case "Clave"
                                item.Coord_Y = 5 : item.TabIndex = 1 : item.Hide = False
                            Case "RFCProveedor"
                                item.Coord_Y = 25 : item.TabIndex = 2 : item.Description = "RFC Proveedor" : item.Hide = False
                            Case "RazonSocialProveedor"
                                item.Coord_Y = 45 : item.TabIndex = 3 : item.Description = "Razon Social Proveedor" : item.Hide = False
                            Case "Descripcion"
                                item.Coord_Y = 65 : item.TabIndex = 4 : item.Hide = False
                            Case "CveCtaContable"
                                item.Coord_Y = 85 : item.TabIndex = 5 : item.Hide = False
                            Case "DescCtaContable"
                                item.Coord_Y = 105 : item.TabIndex = 6 : item.Hide = False
                            Case "Departamento"
                                item.Coord_Y = 125 : item.TabIndex = 7 : item.Hide = False
                            Case "DescDepartamento"
                                item.Coord_Y = 145 : item.TabIndex = 8 : item.Hide = False
                        End Select
                        item.Coord_X = 5
                        If item.FieldName = "Clave" Or _
                        item.FieldName = "Descripcion" Or _
                        item.FieldName = "RFCProveedor" Or _
                        item.FieldName = "RazonSocialProveedor" Then
                            item.Read_Only = True
                        End If
                    Else
                        item.Hide = True
                    End If
                Next

                View.Id = View.Save()
                Return View.Id
            End Function

            ''' <summary>
            ''' Get-or-create for the eProductSupplier subset with the title "Productos
            ''' proveedores", only when that book exists.
            ''' </summary>
            Public Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                Dim SubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet With {.ConnectionString = Me.ConnectionString}
                Dim SubsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = SubSetBAL.GetSubSetConfiguration(SubsetCode)
                If Not SubsetInfo Is Nothing Then
                    Return SubsetInfo
                Else
                    If New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetId("eProductSupplier") > 0 Then
                        SubsetInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode, .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True, .SourceId = GetOrCreateeProductSupplier_ZalrevikView(), .AllowEditOnGrid = True, .SourceType = 2, .Title = "Productos proveedores"}
                        SubsetInfo.Id = SubSetBAL.Save(SubsetInfo)
                        Return SubsetInfo
                    Else
                        Return Nothing
                    End If
                End If
            End Function

            ''' <summary>
            ''' Returns an eProductSupplier dataset with one row per new code on the invoice,
            ''' possibly with zero rows. Nothing is returned only when no version marker matched or
            ''' the path is empty. Unlike eProduct, the database is queried once per concept, and
            ''' the default code is written into the concept itself. Rows carry the issuer's RFC and
            ''' name, escaped in 3.2 and as read in 3.3.
            ''' </summary>
            Public Function GetProductSupplierFromXML(ByVal XmlPath As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ComprobanteInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

                If InStr(1, ComprobanteInfo.CFDXML, "version=""3.2") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.2") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As EntityObjects.cfdv3_2.Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            Dim eProductDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProductSupplier", "1 > 2", , Me.ConnectionString)

                            Dim eProductcode As String = String.Empty
                            ''validamos que no exista
                            For Each item As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto In Comprobante.Conceptos
                                item.noIdentificacion = Funciones.sqlEscape(item.noIdentificacion)
                                ' The default code is written back into the item, so the Select
                                ' and the stored Clave below both see "Sin clasificar".
                                If String.IsNullOrEmpty(item.noIdentificacion) Then item.noIdentificacion = "Sin clasificar"
                                eProductcode = item.noIdentificacion
                                Dim eProductBAL As New DefaultBooks.CLS_ProductSupplier() With {.ConnectionString = Me.ConnectionString}
                                ' The lookup uses the code together with the issuer's RFC. The
                                ' issuer is the same for every concept on the invoice.
                                Dim eProductInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = eProductcode, .RFCProveedor = Comprobante.Emisor.rfc}
                                Dim eProductList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = eProductBAL.FindBy(eProductInfo)
                                If Not eProductList Is Nothing AndAlso eProductList.Count > 0 Then
                                Else
                                    ' The in-file duplicate check needs only Clave, because every
                                    ' row in this dataset carries the same issuer. The trailing
                                    ' space inside the filter is ignored by the expression parser.
                                    Dim eProductDataRow() As DataRow = eProductDataSet.HeaderTable.Select("Clave = '" + item.noIdentificacion + "' ")
                                    If Not eProductDataRow Is Nothing AndAlso eProductDataRow.Count > 0 Then
                                    Else

                                        Dim row As DataRow = eProductDataSet.HeaderTable.NewRow
                                        row("Clave") = eProductcode
                                        ' In 3.2 the unit, description, RFC and name are escaped
                                        ' before storage; the unit price is stored as read.
                                        row("Medida") = Funciones.sqlEscape(item.unidad)
                                        row("Descripcion") = Funciones.sqlEscape(item.descripcion)
                                        row("ValorUnitario") = item.valorUnitario
                                        row("RFCProveedor") = Funciones.sqlEscape(Comprobante.Emisor.rfc)
                                        row("RazonSocialProveedor") = Funciones.sqlEscape(Comprobante.Emisor.nombre)
                                        eProductDataSet.HeaderTable.Rows.Add(row)
                                    End If
                                End If

                            Next
                            Return eProductDataSet
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                ElseIf InStr(1, ComprobanteInfo.CFDXML, "version=""3.3") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.3") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As EntityObjects.cfdv3_3.Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            ' Same per-concept flow as the 3.2 branch, but no value other than the
                            ' code is escaped.
                            Dim eProductDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProductSupplier", "1 > 2", , Me.ConnectionString)

                            Dim eProductcode As String = String.Empty
                            ''validamos que no exista
                            For Each item As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConcepto In Comprobante.Conceptos
                                item.NoIdentificacion = Funciones.sqlEscape(item.NoIdentificacion)
                                If String.IsNullOrEmpty(item.NoIdentificacion) Then item.NoIdentificacion = "Sin clasificar"
                                eProductcode = item.NoIdentificacion
                                Dim eProductBAL As New DefaultBooks.CLS_ProductSupplier() With {.ConnectionString = Me.ConnectionString}
                                Dim eProductInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = eProductcode, .RFCProveedor = Comprobante.Emisor.Rfc}
                                Dim eProductList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = eProductBAL.FindBy(eProductInfo)
                                If Not eProductList Is Nothing AndAlso eProductList.Count > 0 Then
                                Else
                                    Dim eProductDataRow() As DataRow = eProductDataSet.HeaderTable.Select("Clave = '" + item.NoIdentificacion + "' ")
                                    If Not eProductDataRow Is Nothing AndAlso eProductDataRow.Count > 0 Then
                                    Else

                                        Dim row As DataRow = eProductDataSet.HeaderTable.NewRow
                                        row("Clave") = eProductcode
                                        row("Medida") = item.Unidad
                                        row("Descripcion") = item.Descripcion
                                        row("ValorUnitario") = item.ValorUnitario
                                        row("RFCProveedor") = Comprobante.Emisor.Rfc
                                        row("RazonSocialProveedor") = Comprobante.Emisor.Nombre
                                        eProductDataSet.HeaderTable.Rows.Add(row)
                                    End If
                                End If

                            Next
                            Return eProductDataSet
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                Return Nothing
            End Function
            ''' <summary>
            ''' Transactional variant, with lookups made through Transaction and the dataset
            ''' constructed with it. In 3.2 the code is not escaped before the lookup; the escaped
            ''' form is used in the Select and stored in Clave, and the unit, description, RFC and
            ''' name are escaped too. The 3.3 branch escapes nothing.
            ''' </summary>
            Public Function GetProductSupplierFromXML(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ComprobanteInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

                If InStr(1, ComprobanteInfo.CFDXML, "version=""3.2") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.2") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As EntityObjects.cfdv3_2.Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            Dim eProductDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProductSupplier", "1 > 2", Transaction)

                            Dim eProductcode As String = String.Empty
                            ''validamos que no exista
                            For Each item As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto In Comprobante.Conceptos
                                If String.IsNullOrEmpty(item.noIdentificacion) Then item.noIdentificacion = "Sin clasificar"
                                eProductcode = item.noIdentificacion
                                Dim eProductBAL As New DefaultBooks.CLS_ProductSupplier
                                Dim eProductInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = eProductcode, .RFCProveedor = Comprobante.Emisor.rfc}
                                Dim eProductList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = eProductBAL.FindBy(eProductInfo, Transaction)
                                If Not eProductList Is Nothing AndAlso eProductList.Count > 0 Then
                                Else
                                    ' The Select uses the escaped code, which is also the form
                                    ' stored in Clave below.
                                    Dim eProductDataRow() As DataRow = eProductDataSet.HeaderTable.Select("Clave = '" + Funciones.sqlEscape(item.noIdentificacion) + "' ")
                                    If Not eProductDataRow Is Nothing AndAlso eProductDataRow.Count > 0 Then
                                    Else

                                        Dim row As DataRow = eProductDataSet.HeaderTable.NewRow
                                        row("Clave") = Funciones.sqlEscape(eProductcode)
                                        row("Medida") = Funciones.sqlEscape(item.unidad)
                                        row("Descripcion") = Funciones.sqlEscape(item.descripcion)
                                        row("ValorUnitario") = item.valorUnitario
                                        row("RFCProveedor") = Funciones.sqlEscape(Comprobante.Emisor.rfc)
                                        row("RazonSocialProveedor") = Funciones.sqlEscape(Comprobante.Emisor.nombre)
                                        eProductDataSet.HeaderTable.Rows.Add(row)
                                    End If
                                End If
                            Next
                            Return eProductDataSet
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                ElseIf InStr(1, ComprobanteInfo.CFDXML, "version=""3.3") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.3") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As EntityObjects.cfdv3_3.Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim eProductDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProductSupplier", "1 > 2", Transaction)

                            Dim eProductcode As String = String.Empty
                            ''validamos que no exista
                            For Each item As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConcepto In Comprobante.Conceptos
                                If String.IsNullOrEmpty(item.NoIdentificacion) Then item.NoIdentificacion = "Sin clasificar"
                                eProductcode = item.NoIdentificacion
                                Dim eProductBAL As New DefaultBooks.CLS_ProductSupplier
                                Dim eProductInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = eProductcode, .RFCProveedor = Comprobante.Emisor.Rfc}
                                Dim eProductList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = eProductBAL.FindBy(eProductInfo, Transaction)
                                If Not eProductList Is Nothing AndAlso eProductList.Count > 0 Then
                                Else
                                    Dim eProductDataRow() As DataRow = eProductDataSet.HeaderTable.Select("Clave = '" + item.NoIdentificacion + "' ")
                                    If Not eProductDataRow Is Nothing AndAlso eProductDataRow.Count > 0 Then
                                    Else

                                        Dim row As DataRow = eProductDataSet.HeaderTable.NewRow
                                        row("Clave") = eProductcode
                                        row("Medida") = item.Unidad
                                        row("Descripcion") = item.Descripcion
                                        row("ValorUnitario") = item.ValorUnitario
                                        row("RFCProveedor") = Comprobante.Emisor.Rfc
                                        row("RazonSocialProveedor") = Comprobante.Emisor.Nombre
                                        eProductDataSet.HeaderTable.Rows.Add(row)
                                    End If
                                End If
                            Next
                            Return eProductDataSet
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                Return Nothing
            End Function
            ''' <summary>
            ''' Writes the new supplier products when at least one row was built, and returns 0.
            ''' </summary>
            Public Function SaveProductSupplier(ByVal XmlPath As String) As Integer
                Dim _eProductDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetProductSupplierFromXML(XmlPath)
                If Not _eProductDataSet Is Nothing _
                AndAlso Not _eProductDataSet.HeaderTable Is Nothing _
                AndAlso _eProductDataSet.HeaderTable.Rows.Count > 0 Then
                    _eProductDataSet.Update()
                End If
            End Function
            ''' <summary>
            ''' Both the lookups and the write use Transaction, and the caller commits. It returns
            ''' 0.
            ''' </summary>
            Public Function SaveProductSupplier(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
                Dim _eProductDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetProductSupplierFromXML(XmlPath, Transaction)
                If Not _eProductDataSet Is Nothing _
                AndAlso Not _eProductDataSet.HeaderTable Is Nothing _
                AndAlso _eProductDataSet.HeaderTable.Rows.Count > 0 Then
                    _eProductDataSet.Update(Transaction)
                End If
            End Function

            ''' <summary>
            ''' Copies every new row into BookDataSet, skipping codes already present, and replaces
            ''' an empty or missing BookDataSet. The match is on Clave alone: within one merged
            ''' dataset, a code already added from supplier S1 keeps the same code from supplier S2
            ''' out, even though the database check counted them as different. It returns True.
            ''' </summary>
            Public Function SaveProductSupplier(ByVal XmlPath As String, ByRef BookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset) As Boolean
                Dim _eProductDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetProductSupplierFromXML(XmlPath)

                If Not BookDataSet Is Nothing AndAlso Not BookDataSet.HeaderTable Is Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                    If Not _eProductDataSet Is Nothing AndAlso Not _eProductDataSet.HeaderTable Is Nothing AndAlso _eProductDataSet.HeaderTable.Rows.Count > 0 Then
                        For Each SourceRow As DataRow In _eProductDataSet.HeaderTable.Rows
                            Dim Row As DataRow = BookDataSet.HeaderTable.NewRow
                            For Each column As DataColumn In _eProductDataSet.HeaderTable.Columns
                                Row(column.ColumnName) = SourceRow.Item(column.ColumnName)
                            Next

                            Dim rows As DataRow() = BookDataSet.HeaderTable.Select("Clave = '" + Row("Clave") + "'")
                            If rows Is Nothing OrElse rows.Count < 1 Then
                                BookDataSet.HeaderTable.Rows.Add(Row)
                            End If
                        Next
                    End If
                Else
                    BookDataSet = _eProductDataSet
                End If

                Return True
            End Function
        End Class

        ''' <summary>
        ''' Payroll-concept helper for the "Recibos de Nómina" flow. Perceptions, deductions,
        ''' overtime and disabilities from the payroll complement become catalog entries marked P,
        ''' D, H or I. The letter is passed as BarCode in the lookup and stored as CodigoProducto in
        ''' the row, so the same code under two letters gives two entries.
        ''' </summary>
        Public Class eProductTrabajador
            Inherits DefaultBooks.CLS_ProductTrabajadorBAL
            Public Const eProductTrabajador_Zalrevik As String = "eProductTrabajador_Zalrevik_View"
            Public Const SubsetCode As String = "eProductTrabajador_Zalrevik_Subset"

            ''' <summary>
            ''' Builds the payroll-concept view from the eProductTrabajador book's template,
            ''' updating an existing template named eProductTrabajador_Zalrevik. DescripcionLarga is
            ''' positioned and its Description set to "Trabajador", but it is explicitly hidden.
            ''' Fields outside the array are hidden as in the other views.
            ''' </summary>
            Public Function GetOrCreateeProductTrabajador_ZalrevikView() As Integer
                Dim View As New CoreFoundation.eBook.BusinessLayer.CLS_View With {.ConnectionString = Me.ConnectionString}
                Dim BookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetBook("eProductTrabajador")
                Dim Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template(BookInfo.TemplateId)

                Dim TemplateBD As New CoreFoundation.eBook.BusinessLayer.CLS_Template(eProductTrabajador_Zalrevik)
                View.Description = eProductTrabajador_Zalrevik
                View.Fields = Template.Fields
                View.BookId = BookInfo.Id
                View.ParentTemplate = Template.Id
                If Not TemplateBD Is Nothing AndAlso TemplateBD.Id > 0 Then
                    ''si existe la plantilla, lo dejamos en modo update
                    View.Id = TemplateBD.Id
                End If


                Dim Fields() As String = {"Clave", "Descripcion", "DescripcionLarga", "CodigoProducto", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}
                For Each item As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In View.Fields
                    If Fields.Contains(item.FieldName) Then
                        Select Case item.FieldName
                            Case "Clave"
                                item.Coord_Y = 5 : item.TabIndex = 1 : item.Hide = False
                            Case "Descripcion"
                                item.Coord_Y = 25 : item.TabIndex = 2 : item.Hide = False : item.Width = 112
                            Case "RFCProveedor"
                                item.Coord_Y = 45 : item.TabIndex = 3 : item.Description = "RFC Trabajador" : item.Hide = False
                            Case "DescripcionLarga"
                                item.Coord_Y = 65 : item.TabIndex = 4 : item.Hide = True : item.Width = 112 : item.Description = "Trabajador"
                            Case "CodigoProducto"
                                item.Coord_Y = 85 : item.TabIndex = 5 : item.Hide = False : item.Width = 112
                            Case "CveCtaContable"
                                item.Coord_Y = 105 : item.TabIndex = 6 : item.Hide = False
                            Case "DescCtaContable"
                                item.Coord_Y = 125 : item.TabIndex = 7 : item.Hide = False
                            Case "Departamento"
                                item.Coord_Y = 145 : item.TabIndex = 8 : item.Hide = False
                            Case "DescDepartamento"
                                item.Coord_Y = 165 : item.TabIndex = 9 : item.Hide = False
                        End Select
                        item.Coord_X = 5
                        If item.FieldName = "Clave" Or _
                        item.FieldName = "Descripcion" Or _
                        item.FieldName = "CodigoProducto" Or _
                        item.FieldName = "DescripcionLarga" Or _
                        item.FieldName = "RFCProveedor" Then
                            item.Read_Only = True
                        End If
                    Else
                        item.Hide = True
                    End If
                Next

                View.Id = View.Save()
                Return View.Id
            End Function

            ''' <summary>
            ''' Get-or-create for the eProductTrabajador subset with the title "Percepciones
            ''' Deducciones Trabajadores", only when that book exists.
            ''' </summary>
            Public Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                Dim SubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet With {.ConnectionString = Me.ConnectionString}
                Dim SubsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = SubSetBAL.GetSubSetConfiguration(SubsetCode)
                If Not SubsetInfo Is Nothing Then
                    Return SubsetInfo
                Else
                    If New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetId("eProductTrabajador") > 0 Then
                        SubsetInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode, .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True, .SourceId = GetOrCreateeProductTrabajador_ZalrevikView(), .AllowEditOnGrid = True, .SourceType = 2, .Title = "Percepciones Deducciones Trabajadores"}
                        SubsetInfo.Id = SubSetBAL.Save(SubsetInfo)
                        Return SubsetInfo
                    Else
                        Return Nothing
                    End If
                End If
            End Function

            ''' <summary>
            ''' Builds an eProductTrabajador dataset from the payroll complement that
            ''' CLS_ReciboBAL.GetNominaObject reads. Every entry gets the unit "Servicio" and a
            ''' price of 0; amounts from the receipt are not copied. The four sections run in the
            ''' order P, D, H, I, and a section that is Nothing or empty adds nothing. The dataset
            ''' is returned even with zero rows; Nothing comes back only when no version marker
            ''' matched or the path is empty. The 3.2 and 3.3 branches differ only in the
            ''' Comprobante type loaded.
            ''' </summary>
            Public Function GetProductTrabajadorFromXML(ByVal XmlPath As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ComprobanteInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

                If InStr(1, ComprobanteInfo.CFDXML, "version=""3.2") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.2") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim BALRecibo As New CLS_ReciboBAL With {.ConnectionString = Me.ConnectionString}
                            Dim Comprobante As EntityObjects.cfdv3_2.Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            ' The payroll data comes from GetNominaObject reading the file again,
                            ' not from the Comprobante loaded just above.
                            Dim ReciboEntity As CFDLib.Entities.NominaEntity = BALRecibo.GetNominaObject(XmlPath)
                            Dim eTrabajadorProductoDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProductTrabajador", "1 > 2", , Me.ConnectionString)

                            If Not ReciboEntity.PercepcionesEntity Is Nothing AndAlso Not ReciboEntity.PercepcionesEntity.PersepcionEntity Is Nothing AndAlso ReciboEntity.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                                Dim eProductcode As String = String.Empty
                                For Each item As CFDLib.Entities.PercepcionEntity In ReciboEntity.PercepcionesEntity.PersepcionEntity
                                    eProductcode = item.Clave
                                    Dim eProductBAL As New DefaultBooks.CLS_ProductTrabajadorBAL() With {.ConnectionString = Me.ConnectionString}
                                    ' The letter P goes into the lookup as BarCode, so an existing
                                    ' deduction with the same Clave does not count as this
                                    ' perception.
                                    Dim eProductInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = eProductcode, .BarCode = "P"}
                                    Dim eProductList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = eProductBAL.FindBy(eProductInfo)
                                    If Not eProductList Is Nothing AndAlso eProductList.Count > 0 Then
                                    Else
                                        Dim eProductDataRow() As DataRow = eTrabajadorProductoDataSet.HeaderTable.Select("Clave = '" + eProductcode + "' ")
                                        If Not eProductDataRow Is Nothing AndAlso eProductDataRow.Count > 0 Then
                                        Else
                                            Dim row As DataRow = eTrabajadorProductoDataSet.HeaderTable.NewRow
                                            row("Clave") = eProductcode
                                            row("Medida") = "Servicio"
                                            row("Descripcion") = item.Concepto
                                            ' Val(0) yields the Double 0, so every concept is
                                            ' stored with a zero unit price.
                                            row("ValorUnitario") = Val(0)
                                            row("CodigoProducto") = "P"
                                            eTrabajadorProductoDataSet.HeaderTable.Rows.Add(row)
                                        End If
                                    End If
                                Next
                            End If

                            If Not ReciboEntity.DeduccionesEntity Is Nothing AndAlso ReciboEntity.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                                Dim eProductcode As String = String.Empty
                                For Each item As CFDLib.Entities.DeduccionEntity In ReciboEntity.DeduccionesEntity.DeduccionEntity
                                    eProductcode = item.Clave
                                    Dim eProductBAL As New DefaultBooks.CLS_ProductTrabajadorBAL() With {.ConnectionString = Me.ConnectionString}
                                    Dim eProductInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = eProductcode, .BarCode = "D"}
                                    Dim eProductList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = eProductBAL.FindBy(eProductInfo)
                                    If Not eProductList Is Nothing AndAlso eProductList.Count > 0 Then
                                    Else
                                        ' The deduction check includes the type, so a perception
                                        ' with the same Clave added earlier does not block it.
                                        Dim eProductDataRow() As DataRow = eTrabajadorProductoDataSet.HeaderTable.Select("Clave = '" + eProductcode + "' AND CodigoProducto = 'D'")
                                        If Not eProductDataRow Is Nothing AndAlso eProductDataRow.Count > 0 Then
                                        Else
                                            Dim row As DataRow = eTrabajadorProductoDataSet.HeaderTable.NewRow
                                            row("Clave") = eProductcode
                                            row("Medida") = "Servicio"
                                            row("Descripcion") = item.Concepto
                                            row("ValorUnitario") = Val(0)
                                            row("CodigoProducto") = "D"
                                            eTrabajadorProductoDataSet.HeaderTable.Rows.Add(row)
                                        End If
                                    End If
                                Next
                            End If

                            If Not ReciboEntity.HorasExtraEntity Is Nothing AndAlso ReciboEntity.HorasExtraEntity.Count > 0 Then
                                Dim eProductcode As String = String.Empty
                                For Each item As CFDLib.Entities.HoraExtraEntity In ReciboEntity.HorasExtraEntity
                                    ' An overtime entry uses its hours type as both its code and
                                    ' its description.
                                    eProductcode = item.TipoHoras
                                    Dim eProductBAL As New DefaultBooks.CLS_ProductTrabajadorBAL() With {.ConnectionString = Me.ConnectionString}
                                    Dim eProductInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = eProductcode, .BarCode = "H"}
                                    Dim eProductList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = eProductBAL.FindBy(eProductInfo)
                                    If Not eProductList Is Nothing AndAlso eProductList.Count > 0 Then
                                    Else
                                        Dim eProductDataRow() As DataRow = eTrabajadorProductoDataSet.HeaderTable.Select("Clave = '" + eProductcode + "' ")
                                        If Not eProductDataRow Is Nothing AndAlso eProductDataRow.Count > 0 Then
                                        Else
                                            Dim row As DataRow = eTrabajadorProductoDataSet.HeaderTable.NewRow
                                            row("Clave") = eProductcode
                                            row("Medida") = "Servicio"
                                            row("Descripcion") = item.TipoHoras
                                            row("ValorUnitario") = Val(0)
                                            row("CodigoProducto") = "H"
                                            eTrabajadorProductoDataSet.HeaderTable.Rows.Add(row)
                                        End If
                                    End If
                                Next
                            End If

                            If Not ReciboEntity.IncapacidadEntity Is Nothing AndAlso ReciboEntity.IncapacidadEntity.Count > 0 Then
                                Dim eProductcode As String = String.Empty
                                For Each item As CFDLib.Entities.IncapacidadEntity In ReciboEntity.IncapacidadEntity
                                    ' The disability type serves as the code and also selects the
                                    ' description below.
                                    eProductcode = item.TipoIncapacidad
                                    Dim eProductBAL As New DefaultBooks.CLS_ProductTrabajadorBAL() With {.ConnectionString = Me.ConnectionString}
                                    Dim eProductInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = eProductcode, .BarCode = "I"}
                                    Dim eProductList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = eProductBAL.FindBy(eProductInfo)
                                    If Not eProductList Is Nothing AndAlso eProductList.Count > 0 Then
                                    Else
                                        Dim eProductDataRow() As DataRow = eTrabajadorProductoDataSet.HeaderTable.Select("Clave = '" + eProductcode + "' ")
                                        If Not eProductDataRow Is Nothing AndAlso eProductDataRow.Count > 0 Then
                                        Else
                                            Dim row As DataRow = eTrabajadorProductoDataSet.HeaderTable.NewRow
                                            row("Clave") = eProductcode
                                            row("Medida") = "Servicio"
                                            ' Types 1, 2 and 3 map to fixed descriptions. Any
                                            ' other type leaves Descripcion at the column default.
                                            Select Case item.TipoIncapacidad
                                                Case 1
                                                    row("Descripcion") = "Riesgo de trabajo"
                                                Case 2
                                                    row("Descripcion") = "Enfermedad en general"
                                                Case 3
                                                    row("Descripcion") = "Maternidad"
                                            End Select
                                            row("ValorUnitario") = Val(0)
                                            row("CodigoProducto") = "I"
                                            eTrabajadorProductoDataSet.HeaderTable.Rows.Add(row)
                                        End If
                                    End If
                                Next
                            End If

                            ' Returned after all four sections, even when none of them added a
                            ' row.
                            Return eTrabajadorProductoDataSet
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                ElseIf InStr(1, ComprobanteInfo.CFDXML, "version=""3.3") <> 0 Or InStr(1, ComprobanteInfo.CFDXML, "Version=""3.3") <> 0 Then  ''se saca versión del CFDI para saber con que versión toca parsear el XML
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim BALRecibo As New CLS_ReciboBAL With {.ConnectionString = Me.ConnectionString}
                            Dim Comprobante As EntityObjects.cfdv3_3.Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            ' As in 3.2, the concepts come from GetNominaObject, not from the 3.3
                            ' Comprobante object.
                            Dim ReciboEntity As CFDLib.Entities.NominaEntity = BALRecibo.GetNominaObject(XmlPath)
                            Dim eTrabajadorProductoDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProductTrabajador", "1 > 2", , Me.ConnectionString)

                            If Not ReciboEntity.PercepcionesEntity Is Nothing AndAlso Not ReciboEntity.PercepcionesEntity.PersepcionEntity Is Nothing AndAlso ReciboEntity.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                                Dim eProductcode As String = String.Empty
                                For Each item As CFDLib.Entities.PercepcionEntity In ReciboEntity.PercepcionesEntity.PersepcionEntity
                                    eProductcode = item.Clave
                                    Dim eProductBAL As New DefaultBooks.CLS_ProductTrabajadorBAL() With {.ConnectionString = Me.ConnectionString}
                                    Dim eProductInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = eProductcode, .BarCode = "P"}
                                    Dim eProductList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = eProductBAL.FindBy(eProductInfo)
                                    If Not eProductList Is Nothing AndAlso eProductList.Count > 0 Then
                                    Else
                                        Dim eProductDataRow() As DataRow = eTrabajadorProductoDataSet.HeaderTable.Select("Clave = '" + eProductcode + "' ")
                                        If Not eProductDataRow Is Nothing AndAlso eProductDataRow.Count > 0 Then
                                        Else
                                            Dim row As DataRow = eTrabajadorProductoDataSet.HeaderTable.NewRow
                                            row("Clave") = eProductcode
                                            row("Medida") = "Servicio"
                                            row("Descripcion") = item.Concepto
                                            row("ValorUnitario") = Val(0)
                                            row("CodigoProducto") = "P"
                                            eTrabajadorProductoDataSet.HeaderTable.Rows.Add(row)
                                        End If
                                    End If
                                Next
                            End If

                            If Not ReciboEntity.DeduccionesEntity Is Nothing AndAlso ReciboEntity.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                                Dim eProductcode As String = String.Empty
                                For Each item As CFDLib.Entities.DeduccionEntity In ReciboEntity.DeduccionesEntity.DeduccionEntity
                                    eProductcode = item.Clave
                                    Dim eProductBAL As New DefaultBooks.CLS_ProductTrabajadorBAL() With {.ConnectionString = Me.ConnectionString}
                                    Dim eProductInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = eProductcode, .BarCode = "D"}
                                    Dim eProductList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = eProductBAL.FindBy(eProductInfo)
                                    If Not eProductList Is Nothing AndAlso eProductList.Count > 0 Then
                                    Else
                                        ' Same type-aware check for deductions as in the 3.2
                                        ' branch.
                                        Dim eProductDataRow() As DataRow = eTrabajadorProductoDataSet.HeaderTable.Select("Clave = '" + eProductcode + "' AND CodigoProducto = 'D'")
                                        If Not eProductDataRow Is Nothing AndAlso eProductDataRow.Count > 0 Then
                                        Else
                                            Dim row As DataRow = eTrabajadorProductoDataSet.HeaderTable.NewRow
                                            row("Clave") = eProductcode
                                            row("Medida") = "Servicio"
                                            row("Descripcion") = item.Concepto
                                            row("ValorUnitario") = Val(0)
                                            row("CodigoProducto") = "D"
                                            eTrabajadorProductoDataSet.HeaderTable.Rows.Add(row)
                                        End If
                                    End If
                                Next
                            End If

                            If Not ReciboEntity.HorasExtraEntity Is Nothing AndAlso ReciboEntity.HorasExtraEntity.Count > 0 Then
                                Dim eProductcode As String = String.Empty
                                For Each item As CFDLib.Entities.HoraExtraEntity In ReciboEntity.HorasExtraEntity
                                    eProductcode = item.TipoHoras
                                    Dim eProductBAL As New DefaultBooks.CLS_ProductTrabajadorBAL() With {.ConnectionString = Me.ConnectionString}
                                    Dim eProductInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = eProductcode, .BarCode = "H"}
                                    Dim eProductList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = eProductBAL.FindBy(eProductInfo)
                                    If Not eProductList Is Nothing AndAlso eProductList.Count > 0 Then
                                    Else
                                        Dim eProductDataRow() As DataRow = eTrabajadorProductoDataSet.HeaderTable.Select("Clave = '" + eProductcode + "' ")
                                        If Not eProductDataRow Is Nothing AndAlso eProductDataRow.Count > 0 Then
                                        Else
                                            Dim row As DataRow = eTrabajadorProductoDataSet.HeaderTable.NewRow
                                            row("Clave") = eProductcode
                                            row("Medida") = "Servicio"
                                            row("Descripcion") = item.TipoHoras
                                            row("ValorUnitario") = Val(0)
                                            row("CodigoProducto") = "H"
                                            eTrabajadorProductoDataSet.HeaderTable.Rows.Add(row)
                                        End If
                                    End If
                                Next
                            End If

                            If Not ReciboEntity.IncapacidadEntity Is Nothing AndAlso ReciboEntity.IncapacidadEntity.Count > 0 Then
                                Dim eProductcode As String = String.Empty
                                For Each item As CFDLib.Entities.IncapacidadEntity In ReciboEntity.IncapacidadEntity
                                    eProductcode = item.TipoIncapacidad
                                    Dim eProductBAL As New DefaultBooks.CLS_ProductTrabajadorBAL() With {.ConnectionString = Me.ConnectionString}
                                    Dim eProductInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = eProductcode, .BarCode = "I"}
                                    Dim eProductList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = eProductBAL.FindBy(eProductInfo)
                                    If Not eProductList Is Nothing AndAlso eProductList.Count > 0 Then
                                    Else
                                        Dim eProductDataRow() As DataRow = eTrabajadorProductoDataSet.HeaderTable.Select("Clave = '" + eProductcode + "' ")
                                        If Not eProductDataRow Is Nothing AndAlso eProductDataRow.Count > 0 Then
                                        Else
                                            Dim row As DataRow = eTrabajadorProductoDataSet.HeaderTable.NewRow
                                            row("Clave") = eProductcode
                                            row("Medida") = "Servicio"
                                            Select Case item.TipoIncapacidad
                                                Case 1
                                                    row("Descripcion") = "Riesgo de trabajo"
                                                Case 2
                                                    row("Descripcion") = "Enfermedad en general"
                                                Case 3
                                                    row("Descripcion") = "Maternidad"
                                            End Select
                                            row("ValorUnitario") = Val(0)
                                            row("CodigoProducto") = "I"
                                            eTrabajadorProductoDataSet.HeaderTable.Rows.Add(row)
                                        End If
                                    End If
                                Next
                            End If

                            ' Returned after all four sections, possibly with zero rows.
                            Return eTrabajadorProductoDataSet
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                Return Nothing
            End Function

            ''' <summary>
            ''' Writes the new payroll concepts when at least one row was built, and returns 0.
            ''' </summary>
            Public Function SaveProductTrabajador(ByVal XmlPath As String) As Integer
                Dim _eTrabajadorProductoDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetProductTrabajadorFromXML(XmlPath)
                If Not _eTrabajadorProductoDataSet Is Nothing _
                AndAlso Not _eTrabajadorProductoDataSet.HeaderTable Is Nothing _
                AndAlso _eTrabajadorProductoDataSet.HeaderTable.Rows.Count > 0 Then
                    _eTrabajadorProductoDataSet.Update()
                End If
            End Function

            ''' <summary>
            ''' Merges into a review dataset, keyed by Clave and CodigoProducto. Otherwise the rules are the same as
            ''' SaveClient's merge, and the result is always True.
            ''' </summary>
            Public Function SaveProductTrabajador(ByVal XmlPath As String, ByRef BookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset) As Boolean
                Dim _eProductTrabajadorDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetProductTrabajadorFromXML(XmlPath)

                If Not BookDataSet Is Nothing AndAlso Not BookDataSet.HeaderTable Is Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                    If Not _eProductTrabajadorDataSet Is Nothing AndAlso Not _eProductTrabajadorDataSet.HeaderTable Is Nothing AndAlso _eProductTrabajadorDataSet.HeaderTable.Rows.Count > 0 Then
                        For Each SourceRow As DataRow In _eProductTrabajadorDataSet.HeaderTable.Rows
                            Dim Row As DataRow = BookDataSet.HeaderTable.NewRow
                            For Each column As DataColumn In _eProductTrabajadorDataSet.HeaderTable.Columns
                                Row(column.ColumnName) = SourceRow.Item(column.ColumnName)
                            Next

                            ' Example: BookDataSet holding 001/P, merged with a file that adds
                            ' 001/P and 001/D, keeps a single 001/P and appends 001/D.
                            Dim rows As DataRow() = BookDataSet.HeaderTable.Select("Clave = '" + Row("Clave") + "' AND CodigoProducto = '" + Row("CodigoProducto") + "'")
                            If rows Is Nothing OrElse rows.Count < 1 Then
                                BookDataSet.HeaderTable.Rows.Add(Row)
                            End If
                        Next
                    End If
                Else
                    BookDataSet = _eProductTrabajadorDataSet
                End If

                Return True
            End Function

        End Class
    End Class
End Namespace
