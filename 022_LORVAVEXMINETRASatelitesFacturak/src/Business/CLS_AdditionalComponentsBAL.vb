' Imports supporting catalog records from CFD comprobante XML files, versions 3.2 and 3.3, into
' book datasets. These records are clients, suppliers, workers, client products, supplier products
' and payroll concepts. The outer class maps an origin text to a pair of nested book classes and
' runs them on one file, either writing to the database or merging into datasets the caller holds.
' Each nested class finds the voucher version by searching the raw text, loads it with the
' matching typed loader, checks the database for records that already exist and builds a dataset
' that holds only the new rows. Each nested class can also create a named view and subset that lay
' out a fixed set of its book's fields. Its Save methods either call Update on the built dataset
' or merge its rows into a ByRef dataset, so many files can be collected before a single write.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Namespace Business
''' <summary>
''' Holds the connection string that the dispatch methods copy into every nested book object they
''' create. The nested classes are separate types: inside them, ConnectionString is the member
''' inherited from their base book classes, because a nested class cannot reach an instance property
''' of the outer class.
''' </summary>
Public Class CLS_AdditionalComponentsBAL

    ''' <summary>
    ''' Copied into each book object built by the FillAdditionalBooks overloads. It stays Nothing
    ''' when the global system connection string was empty at construction and nothing assigned it
    ''' later.
    ''' </summary>
    Public Property ConnectionString As String
    Public Property Transaction As EVRERA.DataAccess.CLS_SqlCommandWithTransaction

    ''' <summary>
    ''' Takes the global system connection string only when it is non-empty, so a caller can build
    ''' the object first and set ConnectionString afterward. That must happen before any
    ''' FillAdditionalBooks call, because each call copies the value at the moment it runs.
    ''' </summary>
    Public Sub New()
        If Not String.IsNullOrEmpty(EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
            ConnectionString = EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End If

    End Sub

    ''' <summary>
    ''' For each master entity that has a non-empty XML value, downloads the file to a local path,
    ''' imports it under the entity's Origen, then deletes the local copy. It calls the first
    ''' FillAdditionalBooks overload without an AutoImport list, so both books of the origin are
    ''' written directly to the database.
    ''' </summary>
    Public Sub FillMissingInformation()
        Try
            ' The same CLS_gMaestraBAL instance supplies the entity list and does each download,
            ' so both use whatever configuration that object was built with.
            Dim bal As New CLS_gMaestraBAL
            Dim Entities As List(Of Entity.CLS_gMaestraInfo) = bal.GetEntityObjects
            Dim xmlpath As String = String.Empty

            ' A Nothing or empty entity list ends the method quietly, with no download and no
            ' error.
            If Entities IsNot Nothing AndAlso Entities.Count > 0 Then
                For Each E As Entity.CLS_gMaestraInfo In Entities
                    ' Entities with no XML value are skipped before any download, so no local file
                    ' exists for them and nothing needs deleting.
                    If Not String.IsNullOrEmpty(E.XML) Then
                        ' The returned local path is both the import source and the file deleted
                        ' in the Finally block, so the import has finished reading by the time the
                        ' delete runs.
                        xmlpath = bal.DownloadXml(E.XML)
                        ' If the import throws, the error is ignored, so its downloaded file is
                        ' still deleted and the entities after it are still processed.
                        Try
                            ' Origen must be one of the three texts recognised by
                            ' FillAdditionalBooks; any other value imports nothing, and the
                            ' downloaded file is still deleted.
                            FillAdditionalBooks(E.Origen, xmlpath)
                        Catch ex As Exception

                        Finally
                            Try
                                ' Delete errors, such as a file that is locked or already gone,
                                ' are ignored as well, so cleanup never stops the loop over the
                                ' remaining entities.
                                System.IO.File.Delete(xmlpath)
                            Catch ex As Exception

                            End Try
                        End Try
                    End If
                Next

            End If


        Catch ex As Exception
            ' Failures outside the per-entity block, such as reading the entity list or a failed
            ' download, are rethrown as a plain Exception with only the original message. Callers
            ' see neither the original exception type nor its stack trace.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the books tied to one origin straight to the database. Clientes writes the client and
    ''' its products, Proveedores the supplier and its products, and Recibos de Nómina the employee
    ''' and its payroll concepts. Flag positions in AutoImport are 0 clients, 1 suppliers, 2
    ''' workers, 3 products, 4 supplier products and 5 payroll concepts. With no list, every book of
    ''' the origin runs.
    ''' </summary>
    Public Sub FillAdditionalBooks(Origen As String, xmlPath As String, Optional ByVal AutoImport As List(Of Boolean) = Nothing)

        Dim GeneralConfigBAL As New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}
        Dim eGeneralConfig As New Entity.CLS_GeneralConfigInfo
        eGeneralConfig = GeneralConfigBAL.GetGeneralConfig()

        ' The origin texts are matched exactly under the module's string comparison, which is
        ' binary unless Option Compare Text is set. Case and the accent in Nómina therefore
        ' matter, and an unmatched origin falls through without doing anything.
        Select Case Origen
            Case "Clientes"

                ' Both book objects get this instance's connection string; each one then reads the
                ' same XML file on its own.
                Dim Client As New eClient With {.ConnectionString = ConnectionString}
                Dim Product As New eProduct With {.ConnectionString = ConnectionString}

                ' The flag list is indexed by position, so it must be long enough for the origin.
                ' Clientes reads positions 0 and 3 and needs at least four entries, Proveedores
                ' reads 1 and 4 and needs five, and Recibos de Nómina reads 2 and 5 and needs six.
                ' A shorter list throws ArgumentOutOfRangeException.
                If AutoImport IsNot Nothing Then

                    ' Example: a list of six flags True, False, False, False, True, False with
                    ' origin Clientes saves the client and skips the products, because position 3
                    ' is False.
                    If AutoImport(0) Then
                        Client.SaveClient(xmlPath)
                    End If

                    If AutoImport(3) Then
                        Product.SaveProduct(xmlPath)
                    End If
                Else
                    ' With no flags the client is written first and the products second. Nothing
                    ' here catches errors, so if SaveClient throws, SaveProduct never runs for
                    ' that file.
                    Client.SaveClient(xmlPath)
                    Product.SaveProduct(xmlPath)
                End If


            Case "Proveedores"

                ' Supplier and supplier-product objects both use this instance's connection
                ' string; each reads the issuer data from the same file.
                Dim Supplier As New eSupplier With {.ConnectionString = ConnectionString}
                Dim ProductSupplier As New eProductSupplier With {.ConnectionString = ConnectionString}

                If AutoImport IsNot Nothing Then

                    ' Position 1 controls the supplier and position 4 the supplier products. The
                    ' two checks are independent, so either book can run without the other.
                    If AutoImport(1) Then
                        Supplier.SaveSupplier(xmlPath)
                    End If

                    If AutoImport(4) Then
                        ProductSupplier.SaveProductSupplier(xmlPath)
                    End If
                Else
                    ' Without flags the supplier is saved before its products. An exception from
                    ' the first call skips the second, because there is no Try block here.
                    Supplier.SaveSupplier(xmlPath)
                    ProductSupplier.SaveProductSupplier(xmlPath)
                End If


            Case "Recibos de Nómina"
                ' For payroll receipts the employee book and the payroll-concept book both read
                ' the receipt's payroll complement from the same file.
                Dim Trabajador As New eTrabajador With {.ConnectionString = ConnectionString}
                Dim ProductTrabajador As New eProductTrabajador With {.ConnectionString = ConnectionString}


                If AutoImport IsNot Nothing Then

                    ' Position 2 controls the employee and position 5 the payroll concepts; these
                    ' are the highest positions used, which is why this origin needs six flags.
                    If AutoImport(2) Then
                        Trabajador.SaveTrabajador(xmlPath)
                    End If

                    If AutoImport(5) Then
                        ProductTrabajador.SaveProductTrabajador(xmlPath)
                    End If
                Else
                    ' SaveTrabajador builds its row through GetEmployeeFromXML, so a receipt for
                    ' an employee number already stored writes nothing here, while its new
                    ' concepts are still written below.
                    Trabajador.SaveTrabajador(xmlPath)
                    ProductTrabajador.SaveProductTrabajador(xmlPath)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Instead of writing, each Save merges the file's new rows into the caller's ByRef dataset for
    ''' that book, so a batch of files can be collected and written later. Only the two datasets
    ''' that belong to the origin are touched; the other four pass through unchanged. All six book
    ''' objects are created whatever the origin is.
    ''' </summary>
    Public Sub FillAdditionalBooks(Origen As String, xmlPath As String, ByRef ClientsBookDataSet As CLS_BookDataset, ByRef SuppliersBookDataSet As CLS_BookDataset, ByRef TrabajadoresBookDataSet As CLS_BookDataset, ByRef ProductBookDataSet As CLS_BookDataset, ByRef SupplierProductBookDataSet As CLS_BookDataset, ByRef TrabajadorProductBookDataSet As CLS_BookDataset)
        Try
            Dim Client As New eClient With {.ConnectionString = ConnectionString}
            Dim Product As New eProduct With {.ConnectionString = ConnectionString}
            Dim Supplier As New eSupplier With {.ConnectionString = ConnectionString}
            Dim ProductSupplier As New eProductSupplier With {.ConnectionString = ConnectionString}
            Dim Trabajador As New eTrabajador With {.ConnectionString = ConnectionString}
            Dim ProductTrabajador As New eProductTrabajador With {.ConnectionString = ConnectionString}


            ' When a caller passes a dataset that is Nothing or empty, the Save call replaces it
            ' with the freshly built dataset, or with Nothing when the file gives no rows. The
            ' replacement reaches the caller through the ByRef parameter, so callers must check it
            ' for Nothing afterward.
            Select Case Origen
                Case "Clientes"
                    ' The client merge is deduplicated by RFC and the product merge by Clave, so
                    ' calling this again for the same file adds nothing new.
                    Client.SaveClient(xmlPath, ClientsBookDataSet)
                    Product.SaveProduct(xmlPath, ProductBookDataSet)
                Case "Proveedores"
                    ' The supplier merge uses RFC and the supplier-product merge uses Clave to
                    ' decide whether a row is already present in the caller's dataset.
                    Supplier.SaveSupplier(xmlPath, SuppliersBookDataSet)
                    ProductSupplier.SaveProductSupplier(xmlPath, SupplierProductBookDataSet)
                Case "Recibos de Nómina"
                    ' The employee merge is keyed by NumEmpleado, and the payroll-concept merge by
                    ' Clave together with the kind letter in CodigoProducto.
                    Trabajador.SaveTrabajador(xmlPath, TrabajadoresBookDataSet)
                    ProductTrabajador.SaveProductTrabajador(xmlPath, TrabajadorProductBookDataSet)
            End Select

        Catch ex As Exception
            ' Every failure is rethrown as a plain Exception with the message only, which drops
            ' the original type and stack trace.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Client book helper. It reads the receiver party of a voucher as a new client and can build
    ''' the client view and subset. Existing clients are recognised by RFC alone.
    ''' </summary>
    Public Class eClient
        Inherits eBOOK.BusinessLayer.DefaultBooks.Client

        'Punto 6 - Clientes
        Public Const eClient_Zalrevik As String = "eClient_Zalrevik_View"
        ''' <summary>
        ''' Lookup key for the client subset. GetOrCreateDefaultSubset creates a subset under this
        ''' code only when the lookup returns Nothing, so changing the text would make the next call
        ''' create a new subset.
        ''' </summary>
        Public Const SubsetCode As String = "eClient_Zalrevik_Subset"

        ''' <summary>
        ''' Builds a view of the eClient book from the book's default template. It reuses the Id of
        ''' an existing template named by the view constant, lays out six fields in one column,
        ''' hides all the others and saves. It returns the Id that Save gives back, which becomes
        ''' the source of the client subset.
        ''' </summary>
        Public Function GetOrCreateeClient_ZalrevikView() As Integer
            Dim ViewBAL As New CLS_View With {.ConnectionString = ConnectionString}
            Dim bbal As New eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}
            ' Requires the eClient book to exist, because BookInfo is used straight away to find
            ' the default template.
            Dim BookInfo As eBook.EntityObjects.CLS_BookInfo = bbal.GetBook("eClient")
            ' The default template supplies the complete field list; the loop below changes those
            ' field objects in place before the view is saved.
            Dim DefaultTemplate As New CLS_Template(BookInfo.TemplateId)
            ' The custom template is looked up by the view's description text, and its Id is above
            ' zero only when a template with that name is already stored.
            Dim CustomTemplate As New CLS_Template(eClient_Zalrevik)

            ViewBAL.Description = eClient_Zalrevik
            ViewBAL.Fields = DefaultTemplate.Fields
            ViewBAL.BookId = BookInfo.Id
            ViewBAL.ParentTemplate = DefaultTemplate.Id

            ' Carrying the stored Id into Save ties this save to the view already kept under this
            ' name. When none exists, Id keeps whatever initial value CLS_View gave it.
            If CustomTemplate IsNot Nothing AndAlso CustomTemplate.Id > 0 Then
                ViewBAL.Id = CustomTemplate.Id
            End If
            ' Only the names listed here stay visible; the Select Case below sets their order, not
            ' their position in this array.
            Dim FieldsToShow As String() = {"RFC", "RazonSocial", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}


            ' Layout rule: rows are 20 units apart starting at Y = 5, and the tab order follows
            ' the same sequence. The six fields therefore sit at Y 5, 25, 45, 65, 85 and 105 with
            ' TabIndex 1 to 6. A seventh field would need Y 125 and TabIndex 7, and must also be
            ' added to FieldsToShow or the Else branch hides it.
            For Each Field As CLS_Template_Fields In ViewBAL.Fields
                If FieldsToShow.Contains(Field.FieldName) Then
                    Select Case Field.FieldName
                        Case "RFC"
                            Field.Coord_Y = 5
                            Field.TabIndex = 1
                            Field.Hide = False

                        Case "RazonSocial"
                            Field.Coord_Y = 25
                            Field.TabIndex = 2
                            Field.Hide = False
                            ' RazonSocial alone is widened to 112, since company names run longer
                            ' than the other values in this column.
                            Field.Width = 112

                        Case "CveCtaContable"
                            Field.Coord_Y = 45
                            Field.TabIndex = 3
                            Field.Hide = False

                        Case "DescCtaContable"
                            Field.Coord_Y = 65
                            Field.TabIndex = 4
                            Field.Hide = False

                        Case "Departamento"
                            Field.Coord_Y = 85
                            Field.TabIndex = 5
                            Field.Hide = False

                        Case "DescDepartamento"
                            Field.Coord_Y = 105
                            Field.TabIndex = 6
                            Field.Hide = False
                    End Select

                    ' Every shown field shares X = 5, so together they form a single column of
                    ' rows.
                    Field.Coord_X = 5

                    ' RFC and RazonSocial come from the imported voucher and are locked; the
                    ' accounting account and department fields stay editable for the user to fill
                    ' in.
                    If Field.FieldName = "RFC" OrElse Field.FieldName = "RazonSocial" Then
                        Field.Read_Only = True
                    End If
                Else
                    ' Fields not in the list stay in the view but are hidden, so the view still
                    ' carries the book's complete field set.
                    Field.Hide = True
                End If
            Next

            ' Save returns the stored Id; keeping it on the view as well as returning it keeps
            ' both the same.
            ViewBAL.Id = ViewBAL.Save
            Return ViewBAL.Id
        End Function

        ''' <summary>
        ''' Returns the subset stored under SubsetCode and creates it on first use. Creating it
        ''' requires the eClient book, meaning an Id above zero; without the book the method returns
        ''' Nothing and saves nothing. The view is built only on the creation path, inside the
        ''' initializer, so a stored subset never causes a view save.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Dim bal As New InternalBooks.CLS_SubSet With {.ConnectionString = ConnectionString}
            Dim Subset As CLS_SubsetInfo = bal.GetSubSetConfiguration(SubsetCode)

            If Subset IsNot Nothing Then
                Return Subset
            Else
                Dim BBAL As New eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}
                ' GetId returns the book's Id; a value of zero or less means the book is missing,
                ' and in that case no view or subset is created.
                Dim BookId As Integer = BBAL.GetId("eClient")

                If BookId > 0 Then
                    ' The new subset takes the saved view as its source (SourceType IsView) and
                    ' allows editing, deleting and grid editing, plus the email, Excel and preview
                    ' buttons. It is titled Clientes.
                    Subset = New CLS_SubsetInfo With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode,
                                                 .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True,
                                                 .SourceId = GetOrCreateeClient_ZalrevikView(), .AllowEditOnGrid = True,
                                                 .SourceType = CLS_SubsetInfo.eSubSetSourceType.IsView, .Title = "Clientes"}
                    ' The Id returned by Save is stored back on the object, so the caller gets a
                    ' subset that already carries its stored Id.
                    Subset.Id = bal.Save(Subset)
                    Return Subset
                Else
                    Return Nothing
                End If
            End If
        End Function

        ''' <summary>
        ''' Reads the voucher text, picks the loader by version, and returns a one-row eClient
        ''' dataset built from the receiver when no client with that RFC exists yet. It returns
        ''' Nothing when the client already exists, when XmlPath is empty, or when the text names
        ''' neither version. Loader and lookup failures are rethrown with only their message.
        ''' </summary>
        Public Function GetClientFromXML(XmlPath As String) As CLS_BookDataset
            Dim obj As New CLS_ComprobanteInfo

            ' The raw text is read first so that the version can be found by a plain substring
            ' search before any typed loading is tried.
            obj.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

            ' Select Case True runs the first case whose condition is True. Version 3.2 is tested
            ' before 3.3, and each test accepts the attribute with a lowercase or an uppercase V.
            ' Example: text containing Version="3.3" gives 0 for both 3.2 searches and a positive
            ' position for the second 3.3 search, so only the 3.3 branch runs.
            Select Case True
                Case InStr(1, obj.CFDXML, "version=""3.2") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.2") <> 0
                    Try
                        ' The empty-path check comes after the text read, so it only protects the
                        ' typed load and the lookup that follow it.
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim D = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            Dim bal As New eBOOK.BusinessLayer.DefaultBooks.Client With {.ConnectionString = ConnectionString}
                            ' Existence is judged by the receiver RFC alone; a matching RFC means
                            ' no row is built and the method returns Nothing.
                            Dim ec = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo With {.RFC = D.Receptor.rfc})

                            If ec Is Nothing OrElse ec.Count < 1 Then
                                ' The condition 1 > 2 is never true, so the dataset should start
                                ' with the eClient columns and none of the stored rows, ready to
                                ' hold only the new client.
                                Dim db As New CLS_BookDataset("eClient", "1 > 2", Nothing, ConnectionString)
                                Dim dn As DataRow = db.HeaderTable.NewRow
                                ' Version 3.2 receivers carry a Domicilio, so its reference and
                                ' address parts are copied one by one; RazonSocial and
                                ' NombreComercial both take the receiver's name.
                                dn("Referencia") = D.Receptor.Domicilio.referencia
                                dn("RFC") = D.Receptor.rfc
                                dn("RazonSocial") = D.Receptor.nombre
                                dn("NombreComercial") = D.Receptor.nombre
                                dn("Calle") = D.Receptor.Domicilio.calle
                                dn("NoExterior") = D.Receptor.Domicilio.noExterior
                                dn("NoInterior") = D.Receptor.Domicilio.noInterior
                                dn("Colonia") = D.Receptor.Domicilio.colonia
                                dn("Localidad") = D.Receptor.Domicilio.localidad
                                dn("Municipio") = D.Receptor.Domicilio.municipio
                                dn("Estado") = D.Receptor.Domicilio.estado
                                dn("Pais") = D.Receptor.Domicilio.pais
                                dn("CodigoPostal") = D.Receptor.Domicilio.codigoPostal
                                db.HeaderTable.Rows.Add(dn)
                                ' Returning from inside the Try hands back exactly one row; every
                                ' other path falls through to the final Return Nothing.
                                Return db
                            End If
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                Case InStr(1, obj.CFDXML, "version=""3.3") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.3") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim D = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim bal As New eBOOK.BusinessLayer.DefaultBooks.Client With {.ConnectionString = ConnectionString}
                            Dim ec = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo With {.RFC = D.Receptor.Rfc})

                            ' A client found by RFC produces no dataset at all, so the Save
                            ' methods that test for Nothing and for a row count write nothing.
                            If ec Is Nothing OrElse ec.Count < 1 Then
                                Dim db As New CLS_BookDataset("eClient", "1 > 2", Nothing, ConnectionString)
                                Dim dn As DataRow = db.HeaderTable.NewRow
                                ' Only RFC and name are taken from a 3.3 receiver; the address
                                ' columns are set to empty strings, and Referencia is not assigned
                                ' in this branch.
                                dn("RFC") = D.Receptor.Rfc
                                dn("RazonSocial") = D.Receptor.Nombre
                                dn("NombreComercial") = D.Receptor.Nombre
                                dn("Calle") = ""
                                dn("NoExterior") = ""
                                dn("NoInterior") = ""
                                dn("Colonia") = ""
                                dn("Localidad") = ""
                                dn("Municipio") = ""
                                dn("Estado") = ""
                                dn("Pais") = ""
                                dn("CodigoPostal") = ""
                                db.HeaderTable.Rows.Add(dn)
                                Return db
                            End If
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                ' Text that names neither version is not parsed, and the method falls through to
                ' Return Nothing.
                Case Else
                    'No leer


            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Same steps as the overload above, but the client lookup runs on the caller's
        ''' transaction. Neither the lookup object nor the dataset is given a connection string, and
        ''' the file read still passes Nothing as its second argument.
        ''' </summary>
        Public Function GetClientFromXML(XmlPath As String, Transaction As EVRERA.DataAccess.CLS_SqlCommandWithTransaction) As CLS_BookDataset
            Dim obj As New CLS_ComprobanteInfo

            obj.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

            Select Case True
                Case InStr(1, obj.CFDXML, "version=""3.2") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.2") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim D = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            Dim bal As New eBOOK.BusinessLayer.DefaultBooks.Client
                            ' The transaction is passed only to FindBy, so the duplicate check
                            ' sees rows the same transaction has written but not yet committed.
                            Dim ec = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo With {.RFC = D.Receptor.rfc}, Transaction)

                            If ec Is Nothing OrElse ec.Count < 1 Then
                                ' This dataset is built from the book name and filter alone, with
                                ' no connection string and no transaction.
                                Dim db As New CLS_BookDataset("eClient", "1 > 2")
                                Dim dn As DataRow = db.HeaderTable.NewRow
                                dn("Referencia") = D.Receptor.Domicilio.referencia
                                dn("RFC") = D.Receptor.rfc
                                dn("RazonSocial") = D.Receptor.nombre
                                dn("NombreComercial") = D.Receptor.nombre
                                dn("Calle") = D.Receptor.Domicilio.calle
                                dn("NoExterior") = D.Receptor.Domicilio.noExterior
                                dn("NoInterior") = D.Receptor.Domicilio.noInterior
                                dn("Colonia") = D.Receptor.Domicilio.colonia
                                dn("Localidad") = D.Receptor.Domicilio.localidad
                                dn("Municipio") = D.Receptor.Domicilio.municipio
                                dn("Estado") = D.Receptor.Domicilio.estado
                                dn("Pais") = D.Receptor.Domicilio.pais
                                dn("CodigoPostal") = D.Receptor.Domicilio.codigoPostal
                                db.HeaderTable.Rows.Add(dn)
                                Return db
                            End If
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                Case InStr(1, obj.CFDXML, "version=""3.3") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.3") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim D = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim bal As New eBOOK.BusinessLayer.DefaultBooks.Client
                            Dim ec = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo With {.RFC = D.Receptor.Rfc}, Transaction)

                            If ec Is Nothing OrElse ec.Count < 1 Then
                                Dim db As New CLS_BookDataset("eClient", "1 > 2")
                                Dim dn As DataRow = db.HeaderTable.NewRow
                                ' In this overload's 3.3 branch, Referencia is set to an empty
                                ' string along with the address columns.
                                dn("Referencia") = ""
                                dn("RFC") = D.Receptor.Rfc
                                dn("RazonSocial") = D.Receptor.Nombre
                                dn("NombreComercial") = D.Receptor.Nombre
                                dn("Calle") = ""
                                dn("NoExterior") = ""
                                dn("NoInterior") = ""
                                dn("Colonia") = ""
                                dn("Localidad") = ""
                                dn("Municipio") = ""
                                dn("Estado") = ""
                                dn("Pais") = ""
                                dn("CodigoPostal") = ""
                                db.HeaderTable.Rows.Add(dn)
                                Return db
                            End If
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                Case Else
                    'No leer


            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds the client dataset and writes it with Update only when it holds at least one row.
        ''' The function has no Return statement, so its Integer result is 0 whenever it completes.
        ''' </summary>
        Public Function SaveClient(XmlPath As String) As Integer
            Dim db As CLS_BookDataset = GetClientFromXML(XmlPath)
            If db IsNot Nothing AndAlso db.HeaderTable IsNot Nothing AndAlso db.HeaderTable.Rows.Count > 0 Then
                db.Update()
            End If
        End Function

        ''' <summary>
        ''' Transaction variant: both the client lookup and Update receive the caller's transaction.
        ''' Its result is 0 like the overload above.
        ''' </summary>
        Public Function SaveClient(XmlPath As String, Transaction As EVRERA.DataAccess.CLS_SqlCommandWithTransaction) As Integer
            Dim db As CLS_BookDataset = GetClientFromXML(XmlPath, Transaction)
            If db IsNot Nothing AndAlso db.HeaderTable IsNot Nothing AndAlso db.HeaderTable.Rows.Count > 0 Then
                db.Update(Transaction)
            End If
        End Function

        ''' <summary>
        ''' Merges the file's client into a dataset the caller holds instead of writing it. Only the
        ''' first built row is used, which covers everything because GetClientFromXML adds at most
        ''' one row. The row is added only when no row in BookDataSet already has its RFC. It
        ''' returns True whenever it completes.
        ''' </summary>
        Public Function SaveClient(XmlPath As String, ByRef BookDataSet As CLS_BookDataset) As Boolean
            Dim db As CLS_BookDataset = GetClientFromXML(XmlPath)

            ' The caller's dataset must already hold at least one row to be merged into; when it
            ' does not, the Else branch replaces it outright.
            If BookDataSet IsNot Nothing AndAlso BookDataSet.HeaderTable IsNot Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                If db IsNot Nothing AndAlso db.HeaderTable IsNot Nothing AndAlso db.HeaderTable.Rows.Count > 0 Then
                    Dim NewRow As DataRow = BookDataSet.HeaderTable.NewRow()

                    ' Values are copied by column name from the built table, so every column of
                    ' the eClient dataset must also exist in the caller's header table, or the
                    ' assignment throws.
                    For Each col As DataColumn In db.HeaderTable.Columns
                        NewRow(col.ColumnName) = db.HeaderTable.Rows(0).Item(col.ColumnName)
                    Next

                    ' The RFC check runs against every row already in BookDataSet, including rows
                    ' merged from earlier files in the same batch. Example: with a row for RFC X1
                    ' present, a second file for X1 is skipped, while a file for X2 adds a row.
                    Dim drows As DataRow() = BookDataSet.HeaderTable.Select("RFC = '" + NewRow("RFC") + "'")

                    If drows Is Nothing OrElse drows.Count < 1 Then
                        BookDataSet.HeaderTable.Rows.Add(NewRow)
                    End If
                End If
            Else
                ' The replacement can be Nothing when the client already exists in the database,
                ' so after one call the caller may hold Nothing rather than a dataset.
                BookDataSet = db
            End If

            Return True
        End Function

    End Class

    ''' <summary>
    ''' Supplier book helper, parallel to eClient but built from the issuer (Emisor) of the voucher
    ''' instead of its receiver. In the 3.2 branches every stored text passes through
    ''' EVRERA.Funciones.sqlEscape; the 3.3 branches store the values as read.
    ''' </summary>
    Public Class eSupplier
        Inherits eBOOK.BusinessLayer.DefaultBooks.CLS_SupplierBAL

        'Punto 7 - Proveedores
        Public Const eSupplier_Zalrevik As String = "eSupplier_Zalrevik_View"
        ''' <summary>
        ''' Lookup key for the supplier subset; a subset is created under it only when none is
        ''' found.
        ''' </summary>
        Public Const SubsetCode As String = "eSupplier_Zalrevik_Subset"

        ''' <summary>
        ''' Applies the client view's layout to the eSupplier book: six fields at Y 5 to 105 in
        ''' steps of 20, TabIndex 1 to 6, X = 5, RazonSocial width 112, RFC and RazonSocial locked,
        ''' and every other field hidden.
        ''' </summary>
        Public Function GetOrCreateeSupplier_ZalrevikView() As Integer
            Dim fbal As New CLS_View With {.ConnectionString = ConnectionString}
            Dim bbal As New eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}
            ' Requires the eSupplier book to exist, because its template Id is read without a
            ' check.
            Dim BookInfo As eBook.EntityObjects.CLS_BookInfo = bbal.GetBook("eSupplier")
            Dim DefaultTemplate As New CLS_Template(BookInfo.TemplateId)
            Dim CustomTemplate As New CLS_Template(eSupplier_Zalrevik)

            fbal.Description = eSupplier_Zalrevik
            fbal.Fields = DefaultTemplate.Fields
            fbal.BookId = BookInfo.Id
            fbal.ParentTemplate = DefaultTemplate.Id

            ' An existing template named by the supplier view constant lends its Id, so the save
            ' applies to that stored view.
            If CustomTemplate IsNot Nothing AndAlso CustomTemplate.Id > 0 Then
                fbal.Id = CustomTemplate.Id
            End If

            Dim FieldsToShow As String() = {"RFC", "RazonSocial", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}

            For Each Field As CLS_Template_Fields In fbal.Fields
                If FieldsToShow.Contains(Field.FieldName) Then
                    Select Case Field.FieldName
                        Case "RFC"
                            Field.Coord_Y = 5
                            Field.TabIndex = 1
                            Field.Hide = False

                        Case "RazonSocial"
                            Field.Coord_Y = 25
                            Field.TabIndex = 2
                            Field.Hide = False
                            Field.Width = 112

                        Case "CveCtaContable"
                            Field.Coord_Y = 45
                            Field.TabIndex = 3
                            Field.Hide = False

                        Case "DescCtaContable"
                            Field.Coord_Y = 65
                            Field.TabIndex = 4
                            Field.Hide = False

                        Case "Departamento"
                            Field.Coord_Y = 85
                            Field.TabIndex = 5
                            Field.Hide = False

                        Case "DescDepartamento"
                            Field.Coord_Y = 105
                            Field.TabIndex = 6
                            Field.Hide = False
                    End Select

                    Field.Coord_X = 5

                    If Field.FieldName = "RFC" OrElse Field.FieldName = "RazonSocial" Then
                        Field.Read_Only = True
                    End If
                Else
                    Field.Hide = True
                End If
            Next

            ' The Id returned by Save is kept on the view and becomes the SourceId of the supplier
            ' subset.
            fbal.Id = fbal.Save
            Return fbal.Id
        End Function

        ''' <summary>
        ''' Returns the supplier subset, creating one titled Proveedores on first use. It returns
        ''' Nothing without saving anything when the eSupplier book is missing.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Dim bal As New InternalBooks.CLS_SubSet With {.ConnectionString = ConnectionString}
            Dim Subset As CLS_SubsetInfo = bal.GetSubSetConfiguration(SubsetCode)

            If Subset IsNot Nothing Then
                Return Subset
            Else
                Dim BBAL As New eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}
                Dim BookId As Integer = BBAL.GetId("eSupplier")

                If BookId > 0 Then
                    Subset = New CLS_SubsetInfo With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode,
                                                 .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True,
                                                 .SourceId = GetOrCreateeSupplier_ZalrevikView(), .AllowEditOnGrid = True,
                                                 .SourceType = CLS_SubsetInfo.eSubSetSourceType.IsView, .Title = "Proveedores"}
                    Subset.Id = bal.Save(Subset)
                    Return Subset
                Else
                    Return Nothing
                End If
            End If
        End Function

        ''' <summary>
        ''' Builds a one-row eSupplier dataset from the issuer when no supplier with the issuer's
        ''' RFC is found. It returns Nothing when the supplier exists, when the path is empty, or
        ''' when the version is unknown.
        ''' </summary>
        Public Function GetSupplierFromXML(XmlPath As String) As CLS_BookDataset
            Dim obj As New CLS_ComprobanteInfo

            obj.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

            Select Case True
                Case InStr(1, obj.CFDXML, "version=""3.2") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.2") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim D = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_SupplierBAL With {.ConnectionString = ConnectionString}
                            ' The database check uses the issuer RFC exactly as the loader read
                            ' it, before any escaping.
                            Dim ec = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_SupplierInfo With {.RFC = D.Emisor.rfc})

                            If ec Is Nothing OrElse ec.Count < 1 Then
                                ' The condition 1 > 2 matches no row, so the dataset is expected
                                ' to start empty apart from the eSupplier columns.
                                Dim db As New CLS_BookDataset("eSupplier", "1 > 2", Nothing, ConnectionString)
                                Dim dn As DataRow = db.HeaderTable.NewRow
                                ' 3.2 issuers carry a DomicilioFiscal, so each fiscal address part
                                ' is copied, passed through sqlEscape on the way in.
                                dn("Referencia") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.referencia)
                                dn("RFC") = EVRERA.Funciones.sqlEscape(D.Emisor.rfc)
                                dn("RazonSocial") = EVRERA.Funciones.sqlEscape(D.Emisor.nombre)
                                dn("NombreComercial") = EVRERA.Funciones.sqlEscape(D.Emisor.nombre)
                                dn("Calle") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.calle)
                                dn("NoExterior") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.noExterior)
                                dn("NoInterior") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.noInterior)
                                dn("Colonia") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.colonia)
                                dn("Localidad") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.localidad)
                                dn("Municipio") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.municipio)
                                dn("Estado") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.estado)
                                dn("Pais") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.pais)
                                dn("CodigoPostal") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.codigoPostal)
                                db.HeaderTable.Rows.Add(dn)
                                Return db
                            End If
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                Case InStr(1, obj.CFDXML, "version=""3.3") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.3") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim D = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_SupplierBAL With {.ConnectionString = ConnectionString}
                            Dim ec = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_SupplierInfo With {.RFC = D.Emisor.Rfc})
                            If ec Is Nothing OrElse ec.Count < 1 Then
                                Dim db As New CLS_BookDataset("eSupplier", "1 > 2", Nothing, ConnectionString)
                                Dim dn As DataRow = db.HeaderTable.NewRow

                                ' A 3.3 issuer supplies only RFC and name here; Referencia and the
                                ' address columns are set to empty strings.
                                dn("Referencia") = ""
                                dn("RFC") = D.Emisor.Rfc
                                dn("RazonSocial") = D.Emisor.Nombre
                                dn("NombreComercial") = D.Emisor.Nombre
                                dn("Calle") = ""
                                dn("NoExterior") = ""
                                dn("NoInterior") = ""
                                dn("Colonia") = ""
                                dn("Localidad") = ""
                                dn("Municipio") = ""
                                dn("Estado") = ""
                                dn("Pais") = ""
                                dn("CodigoPostal") = ""

                                db.HeaderTable.Rows.Add(dn)
                                Return db
                            End If
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                ' Text that names neither version returns Nothing without any lookup.
                Case Else
                    'No leer

            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Transaction variant: the supplier lookup and the dataset both receive the caller's
        ''' transaction, and the lookup object is given no connection string.
        ''' </summary>
        Public Function GetSupplierFromXML(XmlPath As String, Transaction As EVRERA.DataAccess.CLS_SqlCommandWithTransaction) As CLS_BookDataset
            Dim obj As New CLS_ComprobanteInfo

            obj.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

            Select Case True
                Case InStr(1, obj.CFDXML, "version=""3.2") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.2") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim D = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_SupplierBAL
                            Dim ec = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_SupplierInfo With {.RFC = D.Emisor.rfc}, Transaction)

                            If ec Is Nothing OrElse ec.Count < 1 Then
                                ' Unlike the client transaction overload, this dataset is built
                                ' with the transaction itself.
                                Dim db As New CLS_BookDataset("eSupplier", "1 > 2", Transaction)
                                Dim dn As DataRow = db.HeaderTable.NewRow
                                dn("Referencia") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.referencia)
                                dn("RFC") = EVRERA.Funciones.sqlEscape(D.Emisor.rfc)
                                dn("RazonSocial") = EVRERA.Funciones.sqlEscape(D.Emisor.nombre)
                                dn("NombreComercial") = EVRERA.Funciones.sqlEscape(D.Emisor.nombre)
                                dn("Calle") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.calle)
                                dn("NoExterior") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.noExterior)
                                dn("NoInterior") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.noInterior)
                                dn("Colonia") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.colonia)
                                dn("Localidad") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.localidad)
                                dn("Municipio") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.municipio)
                                dn("Estado") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.estado)
                                dn("Pais") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.pais)
                                dn("CodigoPostal") = EVRERA.Funciones.sqlEscape(D.Emisor.DomicilioFiscal.codigoPostal)
                                db.HeaderTable.Rows.Add(dn)
                                Return db
                            End If
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                Case InStr(1, obj.CFDXML, "version=""3.3") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.3") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim D = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_SupplierBAL
                            Dim ec = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_SupplierInfo With {.RFC = D.Emisor.Rfc}, Transaction)
                            If ec Is Nothing OrElse ec.Count < 1 Then
                                Dim db As New CLS_BookDataset("eSupplier", "1 > 2", Transaction)
                                Dim dn As DataRow = db.HeaderTable.NewRow

                                dn("Referencia") = ""
                                dn("RFC") = D.Emisor.Rfc
                                dn("RazonSocial") = D.Emisor.Nombre
                                dn("NombreComercial") = D.Emisor.Nombre
                                dn("Calle") = ""
                                dn("NoExterior") = ""
                                dn("NoInterior") = ""
                                dn("Colonia") = ""
                                dn("Localidad") = ""
                                dn("Municipio") = ""
                                dn("Estado") = ""
                                dn("Pais") = ""
                                dn("CodigoPostal") = ""

                                db.HeaderTable.Rows.Add(dn)
                                Return db
                            End If
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                Case Else
                    'No leer

            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Writes the new supplier row through Update when one was built; no Return is reached, so
        ''' the result is 0.
        ''' </summary>
        Public Function SaveSupplier(XmlPath As String) As Integer
            Dim db As CLS_BookDataset = GetSupplierFromXML(XmlPath)
            If db IsNot Nothing AndAlso db.HeaderTable IsNot Nothing AndAlso db.HeaderTable.Rows.Count > 0 Then
                db.Update()
            End If
        End Function

        ''' <summary>
        ''' Same as above on the caller's transaction, for both the lookup and Update; the result is
        ''' 0.
        ''' </summary>
        Public Function SaveSupplier(XmlPath As String, Transaction As EVRERA.DataAccess.CLS_SqlCommandWithTransaction) As Integer
            Dim db As CLS_BookDataset = GetSupplierFromXML(XmlPath, Transaction)
            If db IsNot Nothing AndAlso db.HeaderTable IsNot Nothing AndAlso db.HeaderTable.Rows.Count > 0 Then
                db.Update(Transaction)
            End If
        End Function

        ''' <summary>
        ''' Merges the supplier row into the caller's dataset, deduplicated by RFC. It returns -1
        ''' rather than True; the FillAdditionalBooks dispatch ignores the result.
        ''' </summary>
        Public Function SaveSupplier(XmlPath As String, ByRef BookDataSet As CLS_BookDataset) As Integer
            Dim db As CLS_BookDataset = GetSupplierFromXML(XmlPath)
            If BookDataSet IsNot Nothing AndAlso BookDataSet.HeaderTable IsNot Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                If db IsNot Nothing AndAlso db.HeaderTable IsNot Nothing AndAlso db.HeaderTable.Rows.Count > 0 Then
                    ' Only the first built row is copied; GetSupplierFromXML adds at most one, so
                    ' nothing is lost.
                    Dim NewRow As DataRow = BookDataSet.HeaderTable.NewRow()

                    For Each col As DataColumn In db.HeaderTable.Columns
                        NewRow(col.ColumnName) = db.HeaderTable.Rows(0).Item(col.ColumnName)
                    Next

                    ' The filter compares RFCs with the rows already merged, so one supplier
                    ' shared by several files of a batch is added only once.
                    Dim drows As DataRow() = BookDataSet.HeaderTable.Select("RFC = '" + NewRow("RFC") + "'")

                    If drows Is Nothing OrElse drows.Count < 1 Then
                        BookDataSet.HeaderTable.Rows.Add(NewRow)
                    End If
                End If
            Else
                ' When the caller's dataset is Nothing or empty it is replaced by the built one,
                ' which itself may be Nothing when the supplier is already stored.
                BookDataSet = db
            End If

            Return -1
        End Function

    End Class

    ''' <summary>
    ''' Worker book helper. It inherits from the client book class. SaveTrabajador builds rows
    ''' through GetEmployeeFromXML into the eEmployee book, keyed by employee number.
    ''' GetTrabajadorFromXML builds a different row, for the eTrabajador book, keyed by RFC.
    ''' </summary>
    Public Class eTrabajador
        Inherits eBOOK.BusinessLayer.DefaultBooks.Client

        'Punto 8 - Trabajadores
        Public Const eTrabajador_Zalrevik As String = "eTrabajador_Zalrevik_View"
        ''' <summary>
        ''' Lookup key for the worker subset; it is created under this code only on the first call
        ''' that finds none.
        ''' </summary>
        Public Const SubsetCode As String = "eTrabajador_Zalrevik_Subset"

        ''' <summary>
        ''' Applies the single-column layout to the eTrabajador book: six fields at Y 5 to 105,
        ''' TabIndex 1 to 6, RFC and RazonSocial locked, all other fields hidden. It returns the
        ''' saved view's Id.
        ''' </summary>
        Public Function GetOrCreateeTrabajador_ZalrevikView() As Integer

            Dim fbal As New CLS_View With {.ConnectionString = ConnectionString}
            Dim bbal As New eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}
            ' Requires the eTrabajador book to exist, since its template is read straight from
            ' BookInfo.
            Dim BookInfo As eBook.EntityObjects.CLS_BookInfo = bbal.GetBook("eTrabajador")
            Dim DefaultTemplate As New CLS_Template(BookInfo.TemplateId)
            Dim CustomTemplate As New CLS_Template(eTrabajador_Zalrevik)

            fbal.Description = eTrabajador_Zalrevik
            fbal.Fields = DefaultTemplate.Fields
            fbal.BookId = BookInfo.Id
            fbal.ParentTemplate = DefaultTemplate.Id

            If CustomTemplate IsNot Nothing AndAlso CustomTemplate.Id > 0 Then
                fbal.Id = CustomTemplate.Id
            End If

            Dim FieldsToShow As String() = {"RFC", "RazonSocial", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}

            For Each Field As CLS_Template_Fields In fbal.Fields
                If FieldsToShow.Contains(Field.FieldName) Then
                    Select Case Field.FieldName
                        Case "RFC"
                            Field.Coord_Y = 5
                            Field.TabIndex = 1
                            Field.Hide = False

                        Case "RazonSocial"
                            Field.Coord_Y = 25
                            Field.TabIndex = 2
                            Field.Hide = False
                            Field.Width = 112

                        Case "CveCtaContable"
                            Field.Coord_Y = 45
                            Field.TabIndex = 3
                            Field.Hide = False

                        Case "DescCtaContable"
                            Field.Coord_Y = 65
                            Field.TabIndex = 4
                            Field.Hide = False

                        Case "Departamento"
                            Field.Coord_Y = 85
                            Field.TabIndex = 5
                            Field.Hide = False

                        Case "DescDepartamento"
                            Field.Coord_Y = 105
                            Field.TabIndex = 6
                            Field.Hide = False
                    End Select

                    Field.Coord_X = 5

                    If Field.FieldName = "RFC" Or Field.FieldName = "RazonSocial" Then
                        Field.Read_Only = True
                    End If
                Else
                    Field.Hide = True
                End If
            Next

            fbal.Id = fbal.Save
            Return fbal.Id

        End Function

        ''' <summary>
        ''' Returns the worker subset, creating one titled Trabajador on first use, or returns
        ''' Nothing when the eTrabajador book is missing.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Dim bal As New InternalBooks.CLS_SubSet With {.ConnectionString = ConnectionString}
            Dim Subset As CLS_SubsetInfo = bal.GetSubSetConfiguration(SubsetCode)

            If Subset IsNot Nothing Then
                Return Subset
            Else
                Dim BBAL As New eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}
                Dim BookId As Integer = BBAL.GetId("eTrabajador")

                If BookId > 0 Then
                    Subset = New CLS_SubsetInfo With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode,
                                                 .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True,
                                                 .SourceId = GetOrCreateeTrabajador_ZalrevikView(), .AllowEditOnGrid = True,
                                                 .SourceType = CLS_SubsetInfo.eSubSetSourceType.IsView, .Title = "Trabajador"}
                    Subset.Id = bal.Save(Subset)
                    Return Subset
                Else
                    Return Nothing
                End If
            End If
        End Function

        ''' <summary>
        ''' Builds a one-row eTrabajador dataset from the receiver when no record with that RFC is
        ''' found. The lookup uses a Trabajador book object with a CLS_ClientInfo filter that
        ''' carries only the RFC.
        ''' </summary>
        Public Function GetTrabajadorFromXML(XmlPath As String) As CLS_BookDataset
            Dim obj As New CLS_ComprobanteInfo

            obj.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

            Select Case True
                Case InStr(1, obj.CFDXML, "version=""3.2") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.2") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim D = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            Dim bal As New eBOOK.BusinessLayer.DefaultBooks.Trabajador With {.ConnectionString = ConnectionString}
                            Dim ec = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo With {.RFC = D.Receptor.rfc})

                            If ec Is Nothing OrElse ec.Count < 1 Then
                                Dim db As New CLS_BookDataset("eTrabajador", "1 > 2", Nothing, ConnectionString)
                                Dim dn As DataRow = db.HeaderTable.NewRow
                                ' Version 3.2 receivers supply the full Domicilio, so every
                                ' address part is copied along with RFC and name.
                                dn("Referencia") = D.Receptor.Domicilio.referencia
                                dn("RFC") = D.Receptor.rfc
                                dn("RazonSocial") = D.Receptor.nombre
                                dn("NombreComercial") = D.Receptor.nombre
                                dn("Calle") = D.Receptor.Domicilio.calle
                                dn("NoExterior") = D.Receptor.Domicilio.noExterior
                                dn("NoInterior") = D.Receptor.Domicilio.noInterior
                                dn("Colonia") = D.Receptor.Domicilio.colonia
                                dn("Localidad") = D.Receptor.Domicilio.localidad
                                dn("Municipio") = D.Receptor.Domicilio.municipio
                                dn("Estado") = D.Receptor.Domicilio.estado
                                dn("Pais") = D.Receptor.Domicilio.pais
                                dn("CodigoPostal") = D.Receptor.Domicilio.codigoPostal
                                db.HeaderTable.Rows.Add(dn)
                                Return db
                            End If
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                Case InStr(1, obj.CFDXML, "version=""3.3") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.3") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim D = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim bal As New eBOOK.BusinessLayer.DefaultBooks.Trabajador With {.ConnectionString = ConnectionString}
                            Dim ec = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo With {.RFC = D.Receptor.Rfc})

                            If ec Is Nothing OrElse ec.Count < 1 Then
                                Dim db As New CLS_BookDataset("eTrabajador", "1 > 2", Nothing, ConnectionString)
                                Dim dn As DataRow = db.HeaderTable.NewRow
                                dn("Referencia") = ""
                                dn("RFC") = D.Receptor.Rfc
                                dn("RazonSocial") = D.Receptor.Nombre
                                dn("NombreComercial") = D.Receptor.Nombre
                                dn("Calle") = ""
                                dn("NoExterior") = ""
                                dn("NoInterior") = ""
                                dn("Colonia") = ""
                                dn("Localidad") = ""
                                dn("Municipio") = ""
                                dn("Estado") = ""
                                ' In 3.3 the Pais column takes the receiver's ResidenciaFiscal;
                                ' every other address column is an empty string, and Referencia is
                                ' blank.
                                dn("Pais") = D.Receptor.ResidenciaFiscal
                                dn("CodigoPostal") = ""
                                db.HeaderTable.Rows.Add(dn)
                                Return db
                            End If
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                Case Else
                    'No leer

            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds a one-row eEmployee dataset for the receiver of a payroll voucher, combining the
        ''' voucher's parties with the payroll complement read by CLS_ReciboBAL. It returns Nothing
        ''' when an employee with the same NumEmpleado is already stored. Each field is written only
        ''' when its source is non-empty, so missing data leaves the column at its default instead
        ''' of an empty string.
        ''' </summary>
        Public Function GetEmployeeFromXML(XmlPath As String) As CLS_BookDataset
            Dim obj As New CLS_ComprobanteInfo

            obj.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

            Try
                ' These start as empty strings and take a value only from a non-empty voucher
                ' attribute, which lets the later assignments skip anything the file did not
                ' supply.
                Dim RFCCliente As String = String.Empty
                Dim NombreCliente As String = String.Empty
                Dim RFCEmpresa As String = String.Empty
                Dim RazonSocial As String = String.Empty
                Dim MetodoDePago As String = String.Empty
                ' Declared As Object so that either version's voucher fits. Every member access on
                ' C is late bound and resolved at run time, which is why the 3.2 lowercase names
                ' and the 3.3 Pascal-case names both compile.
                Dim C As Object

                'Versión 3.2
                If InStr(1, obj.CFDXML, "version=""3.2") <> 0 Or
                    InStr(1, obj.CFDXML, "Version=""3.2") <> 0 Then

                    ' The two version tests are separate If blocks, not ElseIf, so a text
                    ' containing both markers is loaded twice and the 3.3 values overwrite the 3.2
                    ' ones. When the text contains neither marker, C stays Nothing and the first
                    ' access to C.Complemento throws; the Catch rethrows that with only its
                    ' message.
                    C = cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                    If Not String.IsNullOrEmpty(C.Receptor.rfc) Then
                        RFCCliente = C.Receptor.rfc
                    End If

                    If Not String.IsNullOrEmpty(C.Receptor.nombre) Then
                        NombreCliente = C.Receptor.nombre
                    End If

                    If Not String.IsNullOrEmpty(C.Emisor.rfc) Then
                        RFCEmpresa = C.Emisor.rfc
                    End If

                    If Not String.IsNullOrEmpty(C.Emisor.nombre) Then
                        RazonSocial = C.Emisor.nombre
                    End If

                    ' The payment method attribute is named metodoDePago in 3.2 and MetodoPago in
                    ' 3.3; both fill the same column.
                    If Not String.IsNullOrEmpty(C.metodoDePago) Then
                        MetodoDePago = C.metodoDePago
                    End If
                End If

                'Versión 3.3
                If InStr(1, obj.CFDXML, "version=""3.3") <> 0 Or
                    InStr(1, obj.CFDXML, "Version=""3.3") <> 0 Then

                    C = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                    If Not String.IsNullOrEmpty(C.Receptor.Rfc) Then
                        RFCCliente = C.Receptor.Rfc
                    End If

                    If Not String.IsNullOrEmpty(C.Receptor.Nombre) Then
                        NombreCliente = C.Receptor.Nombre
                    End If

                    If Not String.IsNullOrEmpty(C.Emisor.Rfc) Then
                        RFCEmpresa = C.Emisor.Rfc
                    End If
                    If Not String.IsNullOrEmpty(C.Emisor.Nombre) Then
                        RazonSocial = C.Emisor.Nombre
                    End If

                    If Not String.IsNullOrEmpty(C.MetodoPago) Then
                        MetodoDePago = C.MetodoPago
                    End If
                End If

                Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_EmployeeBAL With {.ConnectionString = ConnectionString}
                ' The condition 1 > 2 matches no row, so the dataset should hold only the
                ' eEmployee columns; bal is used later for the employee-number check.
                Dim ds As New CLS_BookDataset("eEmployee", "1 > 2", Nothing, ConnectionString)

                Dim dn As DataRow = ds.HeaderTable.NewRow

                ' The payroll object is created from C.Complemento.Any, the voucher's raw
                ' complement elements, and supplies the Receptor and Emisor parts read below.
                Dim Recibo = New CLS_ReciboBAL().CreateReceptorNominaObject(C.Complemento.Any)

                ' Each guarded assignment leaves a column at its default when the source is empty,
                ' so a partial receipt still produces a row.
                If Not String.IsNullOrEmpty(RFCCliente) Then
                    dn("RFC") = RFCCliente
                End If
                If Not String.IsNullOrEmpty(NombreCliente) Then
                    dn("Nombre") = NombreCliente
                End If
                If Not String.IsNullOrEmpty(Recibo.Receptor.Curp) Then
                    dn("Curp") = Recibo.Receptor.Curp
                End If
                If Not String.IsNullOrEmpty(Recibo.Receptor.NumEmpleado) Then
                    dn("NumEmpleado") = Recibo.Receptor.NumEmpleado
                End If
                If Not String.IsNullOrEmpty(Recibo.Receptor.Departamento) Then
                    dn("Departamento") = Recibo.Receptor.Departamento
                End If
                If Not String.IsNullOrEmpty(Recibo.Receptor.Puesto) Then
                    dn("Puesto") = Recibo.Receptor.Puesto
                End If
                If Not String.IsNullOrEmpty(Recibo.Receptor.Antigüedad) Then
                    dn("Antiguedad") = Recibo.Receptor.Antigüedad
                End If
                If Not String.IsNullOrEmpty(Recibo.Receptor.NumSeguridadSocial) Then
                    dn("NumSeguridadSocial") = Recibo.Receptor.NumSeguridadSocial
                End If
                If Not String.IsNullOrEmpty(Recibo.Receptor.RiesgoPuesto) Then
                    dn("RiesgoPuesto") = Recibo.Receptor.RiesgoPuesto
                End If
                If Not String.IsNullOrEmpty(Recibo.Receptor.TipoRegimen) Then
                    dn("TipoRegimen") = Recibo.Receptor.TipoRegimen
                End If
                If Not String.IsNullOrEmpty(Recibo.Receptor.TipoJornada) Then
                    dn("TipoJornada") = Recibo.Receptor.TipoJornada
                End If
                If Not String.IsNullOrEmpty(Recibo.Receptor.TipoContrato) Then
                    dn("TipoContrato") = Recibo.Receptor.TipoContrato
                End If
                If Not String.IsNullOrEmpty(Recibo.Receptor.Sindicalizado) Then
                    dn("Sindicalizado") = Recibo.Receptor.Sindicalizado
                End If
                ' A date whose year is 1 is the default Date value, meaning no start date was
                ' read, so it is left out.
                If Not String.IsNullOrEmpty(Recibo.Receptor.FechaInicioRelLaboral) AndAlso Recibo.Receptor.FechaInicioRelLaboral.Year <> 1 Then
                    dn("FechaInicioRelLaboral") = Recibo.Receptor.FechaInicioRelLaboral
                End If
                If Not String.IsNullOrEmpty(Recibo.Receptor.PeriodicidadPago) Then
                    dn("PeriodicidadPago") = Recibo.Receptor.PeriodicidadPago
                End If
                If Not String.IsNullOrEmpty(Recibo.Receptor.SalarioBaseCotApor) Then
                    dn("SalarioBaseCotApor") = Recibo.Receptor.SalarioBaseCotApor
                End If
                If Not String.IsNullOrEmpty(Recibo.Receptor.SalarioDiarioIntegrado) Then
                    dn("SalarioDiarioIntegrado") = Recibo.Receptor.SalarioDiarioIntegrado
                End If
                If Not String.IsNullOrEmpty(Recibo.Receptor.CuentaBancaria) Then
                    dn("CuentaBancaria") = Recibo.Receptor.CuentaBancaria
                End If
                If Not String.IsNullOrEmpty(Recibo.Receptor.Banco) Then
                    dn("Banco") = Recibo.Receptor.Banco
                End If
                If Not String.IsNullOrEmpty(Recibo.Receptor.ClaveEntFed) Then
                    dn("ClaveEntFed") = Recibo.Receptor.ClaveEntFed
                End If
                If Not String.IsNullOrEmpty(RFCEmpresa) Then
                    dn("RFCEmpresa") = RFCEmpresa
                End If
                If Not String.IsNullOrEmpty(RazonSocial) Then
                    dn("RazonSocial") = RazonSocial
                End If
                If Not String.IsNullOrEmpty(MetodoDePago) Then
                    dn("MetodoDePago") = MetodoDePago
                End If
                ' Always set to 0, so every new employee row starts with this status regardless of
                ' the receipt.
                dn("EstatusMigracionEspirit") = 0
                ' The payroll issuer part is optional; when it is Nothing, RegistroPatronal is
                ' simply left unset.
                If Recibo.Emisor IsNot Nothing Then
                    If Not String.IsNullOrEmpty(Recibo.Emisor.RegistroPatronal) Then
                        dn("RegistroPatronal") = Recibo.Emisor.RegistroPatronal
                    End If
                End If

                ' The duplicate check runs after the row is built: a match throws the row away and
                ' returns Nothing, so neither save method writes anything for a known employee.
                ' Example: a second receipt for employee number 15 finds the stored employee and
                ' yields Nothing.
                Dim employee As eBOOK.EntityObjects.DefaultBooks.CLS_EmployeeInfo = bal.GetEmployeeByNumEmpleado(Recibo.Receptor.NumEmpleado)
                If employee IsNot Nothing AndAlso employee.Id > 0 Then
                    Return Nothing
                Else
                    ' The row is added to the table only here, so a returned dataset always holds
                    ' exactly one employee row.
                    ds.HeaderTable.Rows.Add(dn)
                    Return ds
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Writes the employee row through Update only when one was built; no Return is reached, so
        ''' the result is 0.
        ''' </summary>
        Public Function SaveTrabajador(XmlPath As String) As Integer
            Dim db As CLS_BookDataset = GetEmployeeFromXML(XmlPath)
            If db IsNot Nothing AndAlso db.HeaderTable IsNot Nothing AndAlso db.HeaderTable.Rows.Count > 0 Then
                db.Update()
            End If
        End Function

        ''' <summary>
        ''' Merges the employee into the caller's dataset, deduplicated by NumEmpleado rather than
        ''' RFC to match the key GetEmployeeFromXML checks against the database. A Nothing or empty
        ''' dataset is replaced by the built one. It returns True whenever it completes.
        ''' </summary>
        Public Function SaveTrabajador(XmlPath As String, ByRef BookDataSet As CLS_BookDataset) As Boolean
            Dim db As CLS_BookDataset = GetEmployeeFromXML(XmlPath)

            If BookDataSet IsNot Nothing AndAlso BookDataSet.HeaderTable IsNot Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                If db IsNot Nothing AndAlso db.HeaderTable IsNot Nothing AndAlso db.HeaderTable.Rows.Count > 0 Then
                    Dim NewRow As DataRow = BookDataSet.HeaderTable.NewRow()

                    For Each col As DataColumn In db.HeaderTable.Columns
                        NewRow(col.ColumnName) = db.HeaderTable.Rows(0).Item(col.ColumnName)
                    Next

                    ' The match runs over rows merged from earlier receipts too, so several
                    ' receipts for one employee in a batch leave one row. Example: receipts for
                    ' employee 7 from two pay periods add only the first.
                    Dim drows As DataRow() = BookDataSet.HeaderTable.Select("NumEmpleado = '" + NewRow("NumEmpleado") + "'")

                    If drows Is Nothing OrElse drows.Count < 1 Then
                        BookDataSet.HeaderTable.Rows.Add(NewRow)
                    End If
                End If
            Else
                ' The replacement may be Nothing when the employee is already stored, and the
                ' caller receives that through the ByRef parameter.
                BookDataSet = db
            End If

            Return True
        End Function

    End Class

    ''' <summary>
    ''' Product book helper for the Clientes origin. It turns each concept line of a voucher into a
    ''' product row keyed by the concept's identification number (Clave) and skips codes already
    ''' stored.
    ''' </summary>
    Public Class eProduct
        Inherits eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL

        'Punto 6.2 - Productos
        Public Const eProduct_Zalrevik As String = "eProduct_Zalrevik_View"
        ''' <summary>
        ''' Lookup key for the product subset; it is created under this code only when none is
        ''' found.
        ''' </summary>
        Public Const SubsetCode As String = "eProduct_Zalrevik_Subset"

        ''' <summary>
        ''' Product view: seven fields at Y 5 to 125 in steps of 20 with TabIndex 1 to 7, all at X =
        ''' 5, with Descripcion widened to 112. Clave and Descripcion are locked and every other
        ''' field is hidden.
        ''' </summary>
        Public Function GetOrCreateeProduct_ZalrevikView() As Integer
            Dim fbal As New CLS_View With {.ConnectionString = ConnectionString}
            Dim bbal As New eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}
            ' Requires the eProduct book to exist, since its template Id is read with no check.
            Dim BookInfo As eBook.EntityObjects.CLS_BookInfo = bbal.GetBook("eProduct")
            Dim DefaultTemplate As New CLS_Template(BookInfo.TemplateId)
            Dim CustomTemplate As New CLS_Template(eProduct_Zalrevik)

            fbal.Description = eProduct_Zalrevik
            fbal.Fields = DefaultTemplate.Fields
            fbal.BookId = BookInfo.Id
            fbal.ParentTemplate = DefaultTemplate.Id

            If CustomTemplate IsNot Nothing AndAlso CustomTemplate.Id > 0 Then
                fbal.Id = CustomTemplate.Id
            End If

            ' RFCProveedor is laid out here, second in the column, while the accounting and
            ' department fields follow the description.
            Dim FieldsToShow As String() = {"Clave", "RFCProveedor", "Descripcion", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}

            For Each Field As CLS_Template_Fields In fbal.Fields
                If FieldsToShow.Contains(Field.FieldName) Then
                    Select Case Field.FieldName
                        Case "Clave"
                            Field.Coord_Y = 5
                            Field.TabIndex = 1
                            Field.Hide = False
                        Case "RFCProveedor"
                            Field.Coord_Y = 25
                            Field.TabIndex = 2
                            Field.Hide = False
                        Case "Descripcion"
                            Field.Coord_Y = 45
                            Field.TabIndex = 3
                            Field.Hide = False
                            Field.Width = 112
                        Case "CveCtaContable"
                            Field.Coord_Y = 65
                            Field.TabIndex = 4
                            Field.Hide = False
                        Case "DescCtaContable"
                            Field.Coord_Y = 85
                            Field.TabIndex = 5
                            Field.Hide = False
                        Case "Departamento"
                            Field.Coord_Y = 105
                            Field.TabIndex = 6
                            Field.Hide = False
                        Case "DescDepartamento"
                            Field.Coord_Y = 125
                            Field.TabIndex = 7
                            Field.Hide = False
                    End Select

                    Field.Coord_X = 5

                    If Field.FieldName = "Clave" OrElse Field.FieldName = "Descripcion" Then
                        Field.Read_Only = True
                    End If
                Else
                    Field.Hide = True
                End If
            Next

            fbal.Id = fbal.Save
            Return fbal.Id

        End Function

        ''' <summary>
        ''' Returns the product subset, creating one titled Productos on first use; it returns
        ''' Nothing when the eProduct book is missing.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Dim bal As New InternalBooks.CLS_SubSet With {.ConnectionString = ConnectionString}
            Dim Subset As CLS_SubsetInfo = bal.GetSubSetConfiguration(SubsetCode)

            If Subset IsNot Nothing Then
                Return Subset
            Else
                Dim BBAL As New eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}
                Dim BookId As Integer = BBAL.GetId("eProduct")

                If BookId > 0 Then
                    Subset = New CLS_SubsetInfo With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode,
                                                 .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True,
                                                 .SourceId = GetOrCreateeProduct_ZalrevikView(), .AllowEditOnGrid = True,
                                                 .SourceType = CLS_SubsetInfo.eSubSetSourceType.IsView, .Title = "Productos"}
                    Subset.Id = bal.Save(Subset)
                    Return Subset
                Else
                    Return Nothing
                End If
            End If
        End Function

        ''' <summary>
        ''' Builds an eProduct dataset with one row per new concept code. Codes are the escaped
        ''' identification numbers, and empty ones are grouped under Sin clasificar. Stored products
        ''' are fetched with one FindByCodes call and compared without regard to case, and a code
        ''' already added from this file is not added again.
        ''' </summary>
        Public Function GetProductFromXML(XmlPath As String) As CLS_BookDataset
            Dim obj As New CLS_ComprobanteInfo

            obj.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

            Select Case True
                Case InStr(1, obj.CFDXML, "version=""3.2") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.2") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim D = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            ' The condition 1 > 2 matches no row, so the dataset starts with the
                            ' eProduct columns only and receives just the new codes.
                            Dim db As New CLS_BookDataset("eProduct", "1 > 2", Nothing, ConnectionString)
                            Dim dn As DataRow
                            Dim codes As New List(Of String)

                            For Each item As cfdv3_2.ComprobanteConcepto In D.Conceptos
                                ' sqlEscape overwrites the concept's own field, so the second loop
                                ' reads the escaped value and both loops derive the same Code for
                                ' each concept.
                                item.noIdentificacion = EVRERA.Funciones.sqlEscape(item.noIdentificacion)
                                Dim Code As String = If(String.IsNullOrEmpty(item.noIdentificacion), "Sin clasificar", item.noIdentificacion)
                                ' codes.Contains is case-sensitive, so A1 and a1 are both sent to
                                ' FindByCodes; the later ToUpper comparison then treats them as
                                ' the same stored product.
                                If Not codes.Contains(Code) Then
                                    codes.Add(Code)
                                End If
                            Next

                            Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL With {.ConnectionString = ConnectionString}
                            ' A single query for all codes replaces one lookup per concept; its
                            ' result is searched in memory for each concept below.
                            Dim ec As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = bal.FindByCodes(codes)

                            For Each item As cfdv3_2.ComprobanteConcepto In D.Conceptos
                                Dim Code As String = If(String.IsNullOrEmpty(item.noIdentificacion), "Sin clasificar", item.noIdentificacion)

                                ' Worked example: concepts A1, a1 and one with no identification,
                                ' with A1 already stored. A1 and a1 both match the stored code
                                ' through ToUpper and are skipped, and the blank one becomes Sin
                                ' clasificar and is added once with its unit, description and unit
                                ' value.
                                If ec.Exists(Function(x) x.Code.ToUpper = Code.ToUpper) Then
                                    'ya existe
                                Else
                                    ' DataTable.Select compares strings without case by default,
                                    ' so codes that differ only in case also collapse into one row
                                    ' in this file.
                                    Dim existe As DataRow() = db.HeaderTable.Select("Clave = '" + Code + "'")

                                    If existe IsNot Nothing AndAlso existe.Count > 0 Then
                                        Continue For
                                    Else
                                        dn = db.HeaderTable.NewRow
                                        dn("Clave") = Code
                                        dn("Medida") = item.unidad
                                        dn("Descripcion") = item.descripcion
                                        dn("ValorUnitario") = item.valorUnitario
                                        db.HeaderTable.Rows.Add(dn)
                                    End If
                                End If
                            Next

                            ' Returned even when every concept was already stored, in which case
                            ' the table has no rows and the save methods skip Update.
                            Return db

                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                Case InStr(1, obj.CFDXML, "version=""3.3") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.3") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim D = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim db As New CLS_BookDataset("eProduct", "1 > 2", Nothing, ConnectionString)
                            Dim dn As DataRow
                            Dim codes As New List(Of String)

                            For Each item As cfdv3_3.ComprobanteConcepto In D.Conceptos
                                ' 3.3 concepts are handled the same way: the identification is
                                ' escaped in place, blanks become Sin clasificar, and all codes go
                                ' to one FindByCodes call.
                                item.NoIdentificacion = EVRERA.Funciones.sqlEscape(item.NoIdentificacion)
                                Dim Code As String = If(String.IsNullOrEmpty(item.NoIdentificacion), "Sin clasificar", item.NoIdentificacion)
                                If Not codes.Contains(Code) Then
                                    codes.Add(Code)
                                End If
                            Next

                            Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL With {.ConnectionString = ConnectionString}
                            Dim ec As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = bal.FindByCodes(codes)

                            For Each item As cfdv3_3.ComprobanteConcepto In D.Conceptos
                                Dim Code As String = If(String.IsNullOrEmpty(item.NoIdentificacion), "Sin clasificar", item.NoIdentificacion)

                                If ec.Exists(Function(x) x.Code.ToUpper = Code.ToUpper) Then
                                    'ya existe
                                Else
                                    Dim existe As DataRow() = db.HeaderTable.Select("Clave = '" + Code + "'")

                                    ' 3.3 adds one more skip: concepts whose ClaveProdServ equals
                                    ' 01010101 produce no row, even when their code is new.
                                    If (existe IsNot Nothing AndAlso existe.Count > 0) OrElse item.ClaveProdServ = "01010101" Then
                                        Continue For
                                    Else
                                        dn = db.HeaderTable.NewRow
                                        dn("Clave") = Code
                                        dn("Medida") = item.Unidad
                                        dn("Descripcion") = item.Descripcion
                                        dn("ValorUnitario") = item.ValorUnitario
                                        db.HeaderTable.Rows.Add(dn)
                                    End If
                                End If
                            Next

                            Return db
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                Case Else
                    'No leer

            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Transaction variant: each concept is looked up with its own FindBy on the caller's
        ''' transaction, using the code as the filter. The result is only tested for being
        ''' non-empty, with no case comparison, and the 3.3 branch has no ClaveProdServ skip.
        ''' </summary>
        Public Function GetProductFromXML(XmlPath As String, Transaction As EVRERA.DataAccess.CLS_SqlCommandWithTransaction) As CLS_BookDataset
            Dim obj As New CLS_ComprobanteInfo

            obj.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

            Select Case True
                Case InStr(1, obj.CFDXML, "version=""3.2") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.2") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim D = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            ' Built with neither a connection string nor the transaction; only the
                            ' lookups use the transaction.
                            Dim db As New CLS_BookDataset("eProduct", "1 > 2")
                            Dim dn As DataRow
                            Dim Code As String = String.Empty

                            For Each item As cfdv3_2.ComprobanteConcepto In D.Conceptos
                                item.noIdentificacion = EVRERA.Funciones.sqlEscape(item.noIdentificacion)
                                ' Code is derived after escaping, so the lookup, the in-file check
                                ' and the stored Clave all see the same text.
                                Code = item.noIdentificacion
                                If String.IsNullOrEmpty(item.noIdentificacion) Then Code = "Sin clasificar"
                                Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL
                                Dim ec As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = Code}, Transaction)

                                If ec IsNot Nothing AndAlso ec.Count > 0 Then
                                    'ya existe
                                Else
                                    Dim existe As DataRow() = db.HeaderTable.Select("Clave = '" + Code + "'")

                                    If existe IsNot Nothing AndAlso existe.Count > 0 Then
                                        Continue For
                                    Else
                                        dn = db.HeaderTable.NewRow
                                        dn("Clave") = Code
                                        dn("Medida") = item.unidad
                                        dn("Descripcion") = item.descripcion
                                        dn("ValorUnitario") = item.valorUnitario
                                        db.HeaderTable.Rows.Add(dn)
                                    End If
                                End If
                            Next

                            ' The dataset is returned even when it is empty; callers check the row
                            ' count before writing.
                            Return db

                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                Case InStr(1, obj.CFDXML, "version=""3.3") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.3") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim D = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim db As New CLS_BookDataset("eProduct", "1 > 2")
                            Dim dn As DataRow
                            Dim Code As String = String.Empty

                            For Each item As cfdv3_3.ComprobanteConcepto In D.Conceptos
                                item.NoIdentificacion = EVRERA.Funciones.sqlEscape(item.NoIdentificacion)
                                Code = item.NoIdentificacion
                                If String.IsNullOrEmpty(item.NoIdentificacion) Then Code = "Sin clasificar"
                                Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL
                                Dim ec As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = Code}, Transaction)

                                If ec IsNot Nothing AndAlso ec.Count > 0 Then
                                    'ya existe
                                Else
                                    Dim existe As DataRow() = db.HeaderTable.Select("Clave = '" + Code + "'")

                                    If existe IsNot Nothing AndAlso existe.Count > 0 Then
                                        Continue For
                                    Else
                                        dn = db.HeaderTable.NewRow
                                        dn("Clave") = Code
                                        dn("Medida") = item.Unidad
                                        dn("Descripcion") = item.Descripcion
                                        dn("ValorUnitario") = item.ValorUnitario
                                        db.HeaderTable.Rows.Add(dn)
                                    End If
                                End If
                            Next

                            Return db
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                Case Else
                    'No leer

            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Writes every new product row through Update when at least one was built; the result is
        ''' 0, as no Return is reached.
        ''' </summary>
        Public Function SaveProduct(XmlPath As String) As Integer
            Dim db As CLS_BookDataset = GetProductFromXML(XmlPath)
            If db IsNot Nothing AndAlso db.HeaderTable IsNot Nothing AndAlso db.HeaderTable.Rows.Count > 0 Then
                db.Update()
            End If
        End Function

        ''' <summary>
        ''' Transaction variant of the save above, passing the caller's transaction to both the
        ''' lookups and Update; the result is 0.
        ''' </summary>
        Public Function SaveProduct(XmlPath As String, Transaction As EVRERA.DataAccess.CLS_SqlCommandWithTransaction) As Integer
            Dim db As CLS_BookDataset = GetProductFromXML(XmlPath, Transaction)
            If db IsNot Nothing AndAlso db.HeaderTable IsNot Nothing AndAlso db.HeaderTable.Rows.Count > 0 Then
                db.Update(Transaction)
            End If
        End Function

        ''' <summary>
        ''' Merges every built row, not just the first, because one voucher can add several
        ''' products. Each row is skipped when the caller's dataset already holds its Clave.
        ''' Example: a dataset with Clave X and a file giving X and Y gains only Y.
        ''' </summary>
        Public Function SaveProduct(XmlPath As String, ByRef BookDataSet As CLS_BookDataset) As Boolean
            Dim db As CLS_BookDataset = GetProductFromXML(XmlPath)

            If BookDataSet IsNot Nothing AndAlso BookDataSet.HeaderTable IsNot Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                If db IsNot Nothing AndAlso db.HeaderTable IsNot Nothing AndAlso db.HeaderTable.Rows.Count > 0 Then
                    For Each SourceRow As DataRow In db.HeaderTable.Rows
                        Dim NewRow As DataRow = BookDataSet.HeaderTable.NewRow()

                        For Each col As DataColumn In db.HeaderTable.Columns
                            ' Values are copied by column name, so the caller's header table must
                            ' contain every eProduct column.
                            NewRow(col.ColumnName) = SourceRow.Item(col.ColumnName)
                        Next

                        Dim drows As DataRow() = BookDataSet.HeaderTable.Select("Clave = '" + NewRow("Clave") + "'")

                        If drows Is Nothing OrElse drows.Count < 1 Then
                            BookDataSet.HeaderTable.Rows.Add(NewRow)
                        End If
                    Next
                End If
            Else
                ' With a Nothing or empty caller dataset the built one replaces it, and that may
                ' be Nothing when the version is unknown or the path is empty.
                BookDataSet = db
            End If

            ' Returns True whenever the merge finishes, whether or not any row was added.
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Supplier-product helper for the Proveedores origin. It works like eProduct, but each row
    ''' also records the issuer's RFC and name, and the database check matches code and supplier RFC
    ''' together, so the same code from two suppliers counts as two products.
    ''' </summary>
    Public Class eProductSupplier
        Inherits eBOOK.BusinessLayer.DefaultBooks.CLS_ProductSupplier

        'Punto 7.2 - Productos Proveedores
        Public Const eProductSupplier_Zalrevik As String = "eProductSupplier_Zalrevik_View"
        ''' <summary>
        ''' Lookup key for the supplier-product subset; a subset is created only when none is stored
        ''' under it.
        ''' </summary>
        Public Const SubsetCode As String = "eProductSupplier_Zalrevik_Subset"

        ''' <summary>
        ''' Eight fields at Y 5 to 145 with TabIndex 1 to 8, all at X = 5. RFCProveedor and
        ''' RazonSocialProveedor get new captions, and those two plus Clave and Descripcion are
        ''' locked.
        ''' </summary>
        Public Function GetOrCreateeProductSupplier_ZalrevikView() As Integer
            Dim fbal As New CLS_View With {.ConnectionString = ConnectionString}
            Dim bbal As New eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}
            Dim BookInfo As eBook.EntityObjects.CLS_BookInfo = bbal.GetBook("eProductSupplier")
            Dim DefaultTemplate As New CLS_Template(BookInfo.TemplateId)
            Dim CustomTemplate As New CLS_Template(eProductSupplier_Zalrevik)

            fbal.Description = eProductSupplier_Zalrevik
            fbal.Fields = DefaultTemplate.Fields
            fbal.BookId = BookInfo.Id
            fbal.ParentTemplate = DefaultTemplate.Id

            If CustomTemplate IsNot Nothing AndAlso CustomTemplate.Id > 0 Then
                fbal.Id = CustomTemplate.Id
            End If

            Dim FieldsToShow As String() = {"Clave", "RFCProveedor", "RazonSocialProveedor", "Descripcion", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}

            For Each Field As CLS_Template_Fields In fbal.Fields
                If FieldsToShow.Contains(Field.FieldName) Then
                    Select Case Field.FieldName
                        Case "Clave"
                            Field.Coord_Y = 5
                            Field.TabIndex = 1
                            Field.Hide = False

                        Case "RFCProveedor"
                            Field.Coord_Y = 25
                            Field.TabIndex = 2
                            ' The caption is replaced only for this view; the field name used in
                            ' data and filters stays RFCProveedor.
                            Field.Description = "RFC Proveedor"
                            Field.Hide = False

                        Case "RazonSocialProveedor"
                            Field.Coord_Y = 45
                            Field.TabIndex = 3
                            Field.Description = "Razon Social Proveedor"
                            Field.Hide = False

                        Case "Descripcion"
                            Field.Coord_Y = 65
                            Field.TabIndex = 4
                            Field.Hide = False

                        Case "CveCtaContable"
                            Field.Coord_Y = 85
                            Field.TabIndex = 5
                            Field.Hide = False

                        Case "DescCtaContable"
                            Field.Coord_Y = 105
                            Field.TabIndex = 6
                            Field.Hide = False

                        Case "Departamento"
                            Field.Coord_Y = 125
                            Field.TabIndex = 7
                            Field.Hide = False

                        Case "DescDepartamento"
                            Field.Coord_Y = 145
                            Field.TabIndex = 8
                            Field.Hide = False
                    End Select

                    Field.Coord_X = 5

                    If Field.FieldName = "Clave" Or Field.FieldName = "Descripcion" Or Field.FieldName = "RFCProveedor" Or Field.FieldName = "RazonSocialProveedor" Then
                        Field.Read_Only = True
                    End If
                Else
                    Field.Hide = True
                End If
            Next

            fbal.Id = fbal.Save
            Return fbal.Id

        End Function

        ''' <summary>
        ''' Returns the supplier-product subset, creating one titled Productos proveedores on first
        ''' use; it returns Nothing without the eProductSupplier book.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Dim bal As New InternalBooks.CLS_SubSet With {.ConnectionString = ConnectionString}
            Dim Subset As CLS_SubsetInfo = bal.GetSubSetConfiguration(SubsetCode)

            If Subset IsNot Nothing Then
                Return Subset
            Else
                Dim BBAL As New eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}
                Dim BookId As Integer = BBAL.GetId("eProductSupplier")

                If BookId > 0 Then
                    Subset = New CLS_SubsetInfo With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode,
                                                 .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True,
                                                 .SourceId = GetOrCreateeProductSupplier_ZalrevikView(), .AllowEditOnGrid = True,
                                                 .SourceType = CLS_SubsetInfo.eSubSetSourceType.IsView, .Title = "Productos proveedores"}
                    Subset.Id = bal.Save(Subset)
                    Return Subset
                Else
                    Return Nothing
                End If
            End If
        End Function

        ''' <summary>
        ''' Builds one row per new concept code for the issuing supplier. Each concept is checked
        ''' with its own FindBy on code plus issuer RFC; within the file only Clave is compared,
        ''' because every concept of one voucher shares the same issuer.
        ''' </summary>
        Public Function GetProductSupplierFromXML(XmlPath As String) As CLS_BookDataset
            Dim obj As New CLS_ComprobanteInfo

            obj.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

            Select Case True
                Case InStr(1, obj.CFDXML, "version=""3.2") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.2") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim D = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            ' The condition 1 > 2 matches no row, so only new supplier products
                            ' fill this dataset.
                            Dim db As New CLS_BookDataset("eProductSupplier", "1 > 2", Nothing, ConnectionString)
                            Dim dn As DataRow
                            Dim Code As String = String.Empty

                            For Each item As cfdv3_2.ComprobanteConcepto In D.Conceptos
                                ' Escaping comes before the blank test, and a blank identification
                                ' is overwritten with Sin clasificar on the concept itself, so
                                ' Code, the lookup and the Select all use the same text.
                                item.noIdentificacion = EVRERA.Funciones.sqlEscape(item.noIdentificacion)
                                If String.IsNullOrEmpty(item.noIdentificacion) Then
                                    item.noIdentificacion = "Sin clasificar"
                                End If
                                Code = item.noIdentificacion
                                Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_ProductSupplier With {.ConnectionString = ConnectionString}
                                ' Matching on both code and supplier RFC means a code stored for
                                ' another supplier does not block this one.
                                Dim ec As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = Code, .RFCProveedor = D.Emisor.rfc})

                                If ec IsNot Nothing AndAlso ec.Count > 0 Then
                                    'ya existe    
                                Else
                                    Dim existe As DataRow() = db.HeaderTable.Select("Clave = '" + item.noIdentificacion + "' ")

                                    If existe IsNot Nothing AndAlso existe.Count > 0 Then
                                        Continue For
                                    Else
                                        dn = db.HeaderTable.NewRow
                                        dn("Clave") = Code
                                        ' In 3.2 the unit, description, RFC and name are escaped
                                        ' as they are stored; the 3.3 branch stores them as read.
                                        dn("Medida") = EVRERA.Funciones.sqlEscape(item.unidad)
                                        dn("Descripcion") = EVRERA.Funciones.sqlEscape(item.descripcion)
                                        dn("ValorUnitario") = item.valorUnitario
                                        dn("RFCProveedor") = EVRERA.Funciones.sqlEscape(D.Emisor.rfc)
                                        dn("RazonSocialProveedor") = EVRERA.Funciones.sqlEscape(D.Emisor.nombre)
                                        db.HeaderTable.Rows.Add(dn)
                                    End If
                                End If
                            Next

                            Return db

                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                Case InStr(1, obj.CFDXML, "version=""3.3") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.3") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim D = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim db As New CLS_BookDataset("eProductSupplier", "1 > 2", Nothing, ConnectionString)
                            Dim dn As DataRow
                            Dim Code As String = String.Empty

                            For Each item As cfdv3_3.ComprobanteConcepto In D.Conceptos
                                item.NoIdentificacion = EVRERA.Funciones.sqlEscape(item.NoIdentificacion)
                                If String.IsNullOrEmpty(item.NoIdentificacion) Then
                                    item.NoIdentificacion = "Sin clasificar"
                                End If
                                Code = item.NoIdentificacion
                                Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_ProductSupplier With {.ConnectionString = ConnectionString}
                                ' Same two-key lookup for 3.3, with the issuer's Rfc property in
                                ' place of the 3.2 lowercase rfc.
                                Dim ec As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = Code, .RFCProveedor = D.Emisor.Rfc})

                                If ec IsNot Nothing AndAlso ec.Count > 0 Then
                                    'ya existe    
                                Else
                                    Dim existe As DataRow() = db.HeaderTable.Select("Clave = '" + item.NoIdentificacion + "' ")

                                    If existe IsNot Nothing AndAlso existe.Count > 0 Then
                                        Continue For
                                    Else
                                        dn = db.HeaderTable.NewRow
                                        dn("Clave") = Code
                                        dn("Medida") = item.Unidad
                                        dn("Descripcion") = item.Descripcion
                                        dn("ValorUnitario") = item.ValorUnitario
                                        dn("RFCProveedor") = D.Emisor.Rfc
                                        dn("RazonSocialProveedor") = D.Emisor.Nombre
                                        db.HeaderTable.Rows.Add(dn)
                                    End If
                                End If
                            Next

                            Return db
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                Case Else
                    'No leer

            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Transaction variant. The lookup object has no connection string and receives the
        ''' transaction, and the dataset is also given the transaction. In this 3.2 branch the
        ''' identification is not escaped before the lookup; escaping is applied in the Select
        ''' filter and in the stored values.
        ''' </summary>
        Public Function GetProductSupplierFromXML(XmlPath As String, Transaction As EVRERA.DataAccess.CLS_SqlCommandWithTransaction) As CLS_BookDataset
            Dim obj As New CLS_ComprobanteInfo

            obj.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

            Select Case True
                Case InStr(1, obj.CFDXML, "version=""3.2") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.2") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim D = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            ' The dataset takes the caller's transaction, as does each lookup in
                            ' the loop.
                            Dim db As New CLS_BookDataset("eProductSupplier", "1 > 2", Transaction)
                            Dim dn As DataRow
                            Dim Code As String = String.Empty

                            For Each item As cfdv3_2.ComprobanteConcepto In D.Conceptos
                                If String.IsNullOrEmpty(item.noIdentificacion) Then
                                    item.noIdentificacion = "Sin clasificar"
                                End If
                                Code = item.noIdentificacion
                                Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_ProductSupplier()
                                Dim ec As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = Code, .RFCProveedor = D.Emisor.rfc}, Transaction)

                                If ec IsNot Nothing AndAlso ec.Count > 0 Then
                                    'ya existe    
                                Else
                                    Dim existe As DataRow() = db.HeaderTable.Select("Clave = '" + EVRERA.Funciones.sqlEscape(item.noIdentificacion) + "' ")

                                    If existe IsNot Nothing AndAlso existe.Count > 0 Then
                                        Continue For
                                    Else
                                        dn = db.HeaderTable.NewRow
                                        ' Clave is stored escaped here, while the lookup above
                                        ' used the unescaped code.
                                        dn("Clave") = EVRERA.Funciones.sqlEscape(Code)
                                        dn("Medida") = EVRERA.Funciones.sqlEscape(item.unidad)
                                        dn("Descripcion") = EVRERA.Funciones.sqlEscape(item.descripcion)
                                        dn("ValorUnitario") = item.valorUnitario
                                        dn("RFCProveedor") = EVRERA.Funciones.sqlEscape(D.Emisor.rfc)
                                        dn("RazonSocialProveedor") = EVRERA.Funciones.sqlEscape(D.Emisor.nombre)
                                        db.HeaderTable.Rows.Add(dn)
                                    End If
                                End If
                            Next

                            Return db

                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                Case InStr(1, obj.CFDXML, "version=""3.3") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.3") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim D = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim db As New CLS_BookDataset("eProductSupplier", "1 > 2", Transaction)
                            Dim dn As DataRow
                            Dim Code As String = String.Empty

                            For Each item As cfdv3_3.ComprobanteConcepto In D.Conceptos
                                If String.IsNullOrEmpty(item.NoIdentificacion) Then
                                    item.NoIdentificacion = "Sin clasificar"
                                End If
                                Code = item.NoIdentificacion
                                Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_ProductSupplier()
                                Dim ec As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = Code, .RFCProveedor = D.Emisor.Rfc}, Transaction)

                                If ec IsNot Nothing AndAlso ec.Count > 0 Then
                                    'ya existe    
                                Else
                                    Dim existe As DataRow() = db.HeaderTable.Select("Clave = '" + item.NoIdentificacion + "' ")

                                    If existe IsNot Nothing AndAlso existe.Count > 0 Then
                                        Continue For
                                    Else
                                        dn = db.HeaderTable.NewRow
                                        dn("Clave") = Code
                                        dn("Medida") = item.Unidad
                                        dn("Descripcion") = item.Descripcion
                                        dn("ValorUnitario") = item.ValorUnitario
                                        dn("RFCProveedor") = D.Emisor.Rfc
                                        dn("RazonSocialProveedor") = D.Emisor.Nombre
                                        db.HeaderTable.Rows.Add(dn)
                                    End If
                                End If
                            Next

                            Return db
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                Case Else
                    'No leer

            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Writes the new supplier-product rows through Update when any exist; the result is 0.
        ''' </summary>
        Public Function SaveProductSupplier(XmlPath As String) As Integer
            Dim db As CLS_BookDataset = GetProductSupplierFromXML(XmlPath)
            If db IsNot Nothing AndAlso db.HeaderTable IsNot Nothing AndAlso db.HeaderTable.Rows.Count > 0 Then
                db.Update()
            End If
        End Function

        ''' <summary>
        ''' Transaction variant: lookups, dataset and Update all use the caller's transaction; the
        ''' result is 0.
        ''' </summary>
        Public Function SaveProductSupplier(XmlPath As String, Transaction As EVRERA.DataAccess.CLS_SqlCommandWithTransaction) As Integer
            Dim db As CLS_BookDataset = GetProductSupplierFromXML(XmlPath, Transaction)
            If db IsNot Nothing AndAlso db.HeaderTable IsNot Nothing AndAlso db.HeaderTable.Rows.Count > 0 Then
                db.Update(Transaction)
            End If
        End Function

        ''' <summary>
        ''' Merges every built row into the caller's dataset, skipping rows whose Clave is already
        ''' present. A Nothing or empty dataset is replaced by the built one. It returns True
        ''' whenever it completes.
        ''' </summary>
        Public Function SaveProductSupplier(XmlPath As String, ByRef BookDataSet As CLS_BookDataset) As Boolean
            Dim db As CLS_BookDataset = GetProductSupplierFromXML(XmlPath)

            If BookDataSet IsNot Nothing AndAlso BookDataSet.HeaderTable IsNot Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                If db IsNot Nothing AndAlso db.HeaderTable IsNot Nothing AndAlso db.HeaderTable.Rows.Count > 0 Then
                    For Each SourceRow As DataRow In db.HeaderTable.Rows
                        Dim NewRow As DataRow = BookDataSet.HeaderTable.NewRow()

                        For Each col As DataColumn In db.HeaderTable.Columns
                            ' Copying by column name requires the caller's table to have every
                            ' eProductSupplier column, including RFCProveedor and
                            ' RazonSocialProveedor.
                            NewRow(col.ColumnName) = SourceRow.Item(col.ColumnName)
                        Next

                        Dim drows As DataRow() = BookDataSet.HeaderTable.Select("Clave = '" + NewRow("Clave") + "'")

                        If drows Is Nothing OrElse drows.Count < 1 Then
                            BookDataSet.HeaderTable.Rows.Add(NewRow)
                        End If
                    Next
                End If
            Else
                BookDataSet = db
            End If

            Return True
        End Function

    End Class

    Public Class eProductTrabajador
        Inherits eBOOK.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL

        'Punto 8.2 - Percepciones Deducciones Trabajadores
        Public Const eProductTrabajador_Zalrevik As String = "eProductTrabajador_Zalrevik_View"
        ''' <summary>
        ''' Lookup key for the payroll-concept subset; it is created under this code only when none
        ''' is found.
        ''' </summary>
        Public Const SubsetCode As String = "eProductTrabajador_Zalrevik_Subset"

        ''' <summary>
        ''' Listed fields take Y values from 5 to 165 in steps of 20 according to their case, all at
        ''' X = 5. Clave, Descripcion, CodigoProducto and DescripcionLarga are locked.
        ''' </summary>
        Public Function GetOrCreateeProductTrabajador_ZalrevikView() As Integer
            Dim fbal As New CLS_View With {.ConnectionString = ConnectionString}
            Dim bbal As New eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}
            Dim BookInfo As eBook.EntityObjects.CLS_BookInfo = bbal.GetBook("eProductTrabajador")
            Dim DefaultTemplate As New CLS_Template(BookInfo.TemplateId)
            Dim CustomTemplate As New CLS_Template(eProductTrabajador_Zalrevik)

            fbal.Description = eProductTrabajador_Zalrevik
            fbal.Fields = DefaultTemplate.Fields
            fbal.BookId = BookInfo.Id
            fbal.ParentTemplate = DefaultTemplate.Id

            If CustomTemplate IsNot Nothing AndAlso CustomTemplate.Id > 0 Then
                fbal.Id = CustomTemplate.Id
            End If

            Dim FieldsToShow As String() = {"Clave", "Descripcion", "DescripcionLarga", "CodigoProducto", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}

            For Each Field As CLS_Template_Fields In fbal.Fields
                If FieldsToShow.Contains(Field.FieldName) Then
                    Select Case Field.FieldName
                        Case "Clave"
                            Field.Coord_Y = 5
                            Field.TabIndex = 1
                            Field.Hide = False

                        Case "Descripcion"
                            Field.Coord_Y = 25
                            Field.TabIndex = 2
                            Field.Hide = False
                            Field.Width = 112

                        Case "RFCProveedor"
                            Field.Coord_Y = 45
                            Field.TabIndex = 3
                            Field.Description = "RFC Trabajador"
                            Field.Hide = False

                        Case "DescripcionLarga"
                            Field.Coord_Y = 65
                            Field.TabIndex = 4
                            ' DescripcionLarga is listed and given a position and caption, but its
                            ' Hide is True, so it stays hidden in the view.
                            Field.Hide = True
                            Field.Width = 112
                            Field.Description = "Trabajador"

                        Case "CodigoProducto"
                            Field.Coord_Y = 85
                            Field.TabIndex = 5
                            Field.Hide = False
                            Field.Width = 112

                        Case "CveCtaContable"
                            Field.Coord_Y = 105
                            Field.TabIndex = 6
                            Field.Hide = False

                        Case "DescCtaContable"
                            Field.Coord_Y = 125
                            Field.TabIndex = 7
                            Field.Hide = False

                        Case "Departamento"
                            Field.Coord_Y = 145
                            Field.TabIndex = 8
                            Field.Hide = False

                        Case "DescDepartamento"
                            Field.Coord_Y = 165
                            Field.TabIndex = 9
                            Field.Hide = False
                    End Select

                    Field.Coord_X = 5

                    If Field.FieldName = "Clave" Or Field.FieldName = "Descripcion" Or Field.FieldName = "CodigoProducto" Or Field.FieldName = "DescripcionLarga" Or Field.FieldName = "RFCProveedor" Then
                        Field.Read_Only = True
                    End If
                Else
                    Field.Hide = True
                End If
            Next

            fbal.Id = fbal.Save
            Return fbal.Id

        End Function

        ''' <summary>
        ''' Returns the payroll-concept subset, creating one titled Percepciones Deducciones
        ''' Trabajadores on first use; it returns Nothing without the book.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Dim bal As New InternalBooks.CLS_SubSet With {.ConnectionString = ConnectionString}
            Dim Subset As CLS_SubsetInfo = bal.GetSubSetConfiguration(SubsetCode)

            If Subset IsNot Nothing Then
                Return Subset
            Else
                Dim BBAL As New eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}
                Dim BookId As Integer = BBAL.GetId("eProductTrabajador")

                If BookId > 0 Then
                    Subset = New CLS_SubsetInfo With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode,
                                                 .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True,
                                                 .SourceId = GetOrCreateeProductTrabajador_ZalrevikView(), .AllowEditOnGrid = True,
                                                 .SourceType = CLS_SubsetInfo.eSubSetSourceType.IsView, .Title = "Percepciones Deducciones Trabajadores"}
                    Subset.Id = bal.Save(Subset)
                    Return Subset
                Else
                    Return Nothing
                End If
            End If
        End Function

        ''' <summary>
        ''' Builds catalog rows for the payroll concepts of one receipt, read through
        ''' CLS_ReciboBAL.GetNominaObject. Both version branches follow the same steps. Perceptions,
        ''' deductions, overtime and incapacities are handled in that order, and each skips codes
        ''' already stored for its kind letter or already added in this file.
        ''' </summary>
        Public Function GetProductTrabajadorFromXML(XmlPath As String) As CLS_BookDataset
            Dim obj As New CLS_ComprobanteInfo

            obj.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

            Select Case True
                Case InStr(1, obj.CFDXML, "version=""3.2") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.2") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim cre As New CLS_ReciboBAL With {.ConnectionString = ConnectionString}
                            ' Loading the typed 3.2 voucher makes a file that cannot be parsed
                            ' fail here, before the payroll object is read, and the Catch rethrows
                            ' it.
                            Dim comprobante As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            ' The payroll entity supplies the four collections walked below; all
                            ' four collections come from this one object.
                            Dim recibo As CFDLib.Entities.NominaEntity = cre.GetNominaObject(XmlPath)
                            ' The condition 1 > 2 matches no row, so the dataset holds only the
                            ' concepts this receipt adds.
                            Dim dnew As New CLS_BookDataset("eProductTrabajador", "1 > 2", Nothing, ConnectionString)

                            ' The perception list is checked for Nothing and for being empty
                            ' before the loop, so a receipt without perceptions adds no P rows.
                            If recibo.PercepcionesEntity IsNot Nothing Then
                                If recibo.PercepcionesEntity.PersepcionEntity IsNot Nothing Then
                                    If recibo.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                                        Dim Clave As String = String.Empty

                                        For Each persepcion As CFDLib.Entities.PercepcionEntity In recibo.PercepcionesEntity.PersepcionEntity
                                            Clave = persepcion.Clave

                                            Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = ConnectionString}
                                            ' Passing P as BarCode limits the check to stored
                                            ' perceptions, so a stored deduction with the same
                                            ' Clave does not block this row.
                                            Dim ec As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = Clave, .BarCode = "P"})

                                            If ec IsNot Nothing AndAlso ec.Count > 0 Then
                                                'ya existe
                                            Else
                                                ' The in-file check compares Clave only; the
                                                ' deduction check below also compares the kind.
                                                Dim existe As DataRow() = dnew.HeaderTable.Select("Clave = '" + Clave + "' ")

                                                If existe IsNot Nothing AndAlso existe.Count > 0 Then
                                                    Continue For
                                                Else
                                                    Dim dn As DataRow = dnew.HeaderTable.NewRow
                                                    dn("Clave") = Clave
                                                    dn("Medida") = "Servicio"
                                                    dn("Descripcion") = persepcion.Concepto
                                                    ' Catalog rows carry no amount: Medida is Servicio
                                                    ' and ValorUnitario is Val(0), which is 0.
                                                    dn("ValorUnitario") = Val(0)
                                                    dn("CodigoProducto") = "P"
                                                    dnew.HeaderTable.Rows.Add(dn)
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            End If

                            If recibo.DeduccionesEntity IsNot Nothing Then
                                If recibo.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                                    Dim Clave As String = String.Empty

                                    For Each deduccion As CFDLib.Entities.DeduccionEntity In recibo.DeduccionesEntity.DeduccionEntity
                                        Clave = deduccion.Clave
                                        Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = ConnectionString}
                                        ' Deductions are checked against stored rows with kind
                                        ' letter D, separately from perceptions.
                                        Dim ec As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = Clave, .BarCode = "D"})

                                        If ec IsNot Nothing AndAlso ec.Count > 0 Then
                                            'ya existe
                                        Else
                                            ' Example: a receipt with perception 001 and deduction
                                            ' 001. The perception adds a P row; this filter also
                                            ' requires CodigoProducto D, finds none and adds a D
                                            ' row, so two rows share Clave 001.
                                            Dim existe As DataRow() = dnew.HeaderTable.Select("Clave = '" + Clave + "' AND CodigoProducto = 'D'")

                                            If existe IsNot Nothing AndAlso existe.Count > 0 Then
                                                Continue For
                                            Else
                                                Dim dn As DataRow = dnew.HeaderTable.NewRow
                                                dn("Clave") = Clave
                                                dn("Medida") = "Servicio"
                                                dn("Descripcion") = deduccion.Concepto
                                                dn("ValorUnitario") = Val(0)
                                                dn("CodigoProducto") = "D"
                                                dnew.HeaderTable.Rows.Add(dn)
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                            If recibo.HorasExtraEntity IsNot Nothing Then
                                If recibo.HorasExtraEntity.Count > 0 Then
                                    Dim TipoHoras As String = String.Empty

                                    For Each horaExtra As CFDLib.Entities.HoraExtraEntity In recibo.HorasExtraEntity
                                        TipoHoras = horaExtra.TipoHoras
                                        Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = ConnectionString}
                                        ' Overtime types use the hours type as the code and H as
                                        ' the kind for the database check.
                                        Dim ec As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = TipoHoras, .BarCode = "H"})

                                        If ec IsNot Nothing AndAlso ec.Count > 0 Then
                                            'ya existe
                                        Else
                                            ' Overtime rows use the hours type as both Clave and
                                            ' Descripcion. This check compares Clave only, so,
                                            ' continuing the example, an hours type 001 would
                                            ' match the P row and be skipped.
                                            Dim existe As DataRow() = dnew.HeaderTable.Select("Clave = '" + TipoHoras + "' ")

                                            If existe IsNot Nothing AndAlso existe.Count > 0 Then
                                                Continue For
                                            Else
                                                Dim dn As DataRow = dnew.HeaderTable.NewRow
                                                dn("Clave") = TipoHoras
                                                dn("Medida") = "Servicio"
                                                dn("Descripcion") = horaExtra.TipoHoras
                                                dn("ValorUnitario") = Val(0)
                                                dn("CodigoProducto") = "H"
                                                dnew.HeaderTable.Rows.Add(dn)
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                            If recibo.IncapacidadEntity IsNot Nothing Then
                                If recibo.IncapacidadEntity.Count > 0 Then
                                    Dim TipoIncapacidad As String = String.Empty

                                    For Each Incapacidad As CFDLib.Entities.IncapacidadEntity In recibo.IncapacidadEntity
                                        TipoIncapacidad = Incapacidad.TipoIncapacidad

                                        Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = ConnectionString}
                                        ' Incapacity types are checked against stored rows of kind
                                        ' I, using the incapacity type as the code.
                                        Dim ec As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = TipoIncapacidad, .BarCode = "I"})

                                        If ec IsNot Nothing AndAlso ec.Count > 0 Then
                                            'ya existe
                                        Else
                                            ' Like the overtime check, this compares Clave only,
                                            ' so a type already added as another kind in this file
                                            ' is skipped.
                                            Dim existe As DataRow() = dnew.HeaderTable.Select("Clave = '" + TipoIncapacidad + "' ")

                                            If existe IsNot Nothing AndAlso existe.Count > 0 Then
                                                Continue For
                                            Else
                                                Dim dn As DataRow = dnew.HeaderTable.NewRow
                                                dn("Clave") = TipoIncapacidad
                                                dn("Medida") = "Servicio"

                                                ' The incapacity type is compared with 1, 2 and 3,
                                                ' which map to Riesgo de trabajo, Enfermedad en
                                                ' general and Maternidad. Any other value leaves
                                                ' Descripcion unset while the row is still added.
                                                Select Case Incapacidad.TipoIncapacidad
                                                    Case 1
                                                        dn("Descripcion") = "Riesgo de trabajo"
                                                    Case 2
                                                        dn("Descripcion") = "Enfermedad en general"
                                                    Case 3
                                                        dn("Descripcion") = "Maternidad"
                                                End Select

                                                dn("ValorUnitario") = Val(0)
                                                dn("CodigoProducto") = "I"
                                                dnew.HeaderTable.Rows.Add(dn)

                                            End If
                                        End If
                                    Next

                                End If
                            End If
                            ' Returned even when no row was added; the save methods check the row
                            ' count before writing or merging.
                            Return dnew
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                ' The 3.3 branch repeats the 3.2 steps; only the typed loader that opens the file
                ' first is different.
                Case InStr(1, obj.CFDXML, "version=""3.3") <> 0 Or InStr(1, obj.CFDXML, "Version=""3.3") <> 0
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim cre As New CLS_ReciboBAL With {.ConnectionString = ConnectionString}
                            ' Loading the typed 3.3 voucher makes a file that cannot be parsed
                            ' fail here, before the payroll entity is read.
                            Dim comprobante As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim recibo As CFDLib.Entities.NominaEntity = cre.GetNominaObject(XmlPath)
                            Dim dnew As New CLS_BookDataset("eProductTrabajador", "1 > 2", Nothing, ConnectionString)

                            If recibo.PercepcionesEntity IsNot Nothing Then
                                If recibo.PercepcionesEntity.PersepcionEntity IsNot Nothing Then
                                    If recibo.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                                        Dim Clave As String = String.Empty

                                        For Each persepcion As CFDLib.Entities.PercepcionEntity In recibo.PercepcionesEntity.PersepcionEntity
                                            Clave = persepcion.Clave

                                            Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = ConnectionString}
                                            Dim ec As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = Clave, .BarCode = "P"})

                                            If ec IsNot Nothing AndAlso ec.Count > 0 Then
                                                'ya existe
                                            Else
                                                Dim existe As DataRow() = dnew.HeaderTable.Select("Clave = '" + Clave + "' ")

                                                If existe IsNot Nothing AndAlso existe.Count > 0 Then
                                                    Continue For
                                                Else
                                                    Dim dn As DataRow = dnew.HeaderTable.NewRow
                                                    dn("Clave") = Clave
                                                    dn("Medida") = "Servicio"
                                                    dn("Descripcion") = persepcion.Concepto
                                                    dn("ValorUnitario") = Val(0)
                                                    dn("CodigoProducto") = "P"
                                                    dnew.HeaderTable.Rows.Add(dn)
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            End If

                            If recibo.DeduccionesEntity IsNot Nothing Then
                                If recibo.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                                    Dim Clave As String = String.Empty

                                    For Each deduccion As CFDLib.Entities.DeduccionEntity In recibo.DeduccionesEntity.DeduccionEntity
                                        Clave = deduccion.Clave
                                        Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = ConnectionString}
                                        Dim ec As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = Clave, .BarCode = "D"})

                                        If ec IsNot Nothing AndAlso ec.Count > 0 Then
                                            'ya existe
                                        Else
                                            ' The deduction check again includes CodigoProducto D,
                                            ' so a perception and a deduction with the same Clave
                                            ' both get rows.
                                            Dim existe As DataRow() = dnew.HeaderTable.Select("Clave = '" + Clave + "' AND CodigoProducto = 'D'")

                                            If existe IsNot Nothing AndAlso existe.Count > 0 Then
                                                Continue For
                                            Else
                                                Dim dn As DataRow = dnew.HeaderTable.NewRow
                                                dn("Clave") = Clave
                                                dn("Medida") = "Servicio"
                                                dn("Descripcion") = deduccion.Concepto
                                                dn("ValorUnitario") = Val(0)
                                                dn("CodigoProducto") = "D"
                                                dnew.HeaderTable.Rows.Add(dn)
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                            If recibo.HorasExtraEntity IsNot Nothing Then
                                If recibo.HorasExtraEntity.Count > 0 Then
                                    Dim TipoHoras As String = String.Empty

                                    For Each horaExtra As CFDLib.Entities.HoraExtraEntity In recibo.HorasExtraEntity
                                        TipoHoras = horaExtra.TipoHoras
                                        Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = ConnectionString}
                                        Dim ec As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = TipoHoras, .BarCode = "H"})

                                        If ec IsNot Nothing AndAlso ec.Count > 0 Then
                                            'ya existe
                                        Else
                                            Dim existe As DataRow() = dnew.HeaderTable.Select("Clave = '" + TipoHoras + "' ")

                                            If existe IsNot Nothing AndAlso existe.Count > 0 Then
                                                Continue For
                                            Else
                                                Dim dn As DataRow = dnew.HeaderTable.NewRow
                                                dn("Clave") = TipoHoras
                                                dn("Medida") = "Servicio"
                                                dn("Descripcion") = horaExtra.TipoHoras
                                                dn("ValorUnitario") = Val(0)
                                                dn("CodigoProducto") = "H"
                                                dnew.HeaderTable.Rows.Add(dn)
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                            If recibo.IncapacidadEntity IsNot Nothing Then
                                If recibo.IncapacidadEntity.Count > 0 Then
                                    Dim TipoIncapacidad As String = String.Empty

                                    For Each Incapacidad As CFDLib.Entities.IncapacidadEntity In recibo.IncapacidadEntity
                                        TipoIncapacidad = Incapacidad.TipoIncapacidad

                                        Dim bal As New eBOOK.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = ConnectionString}
                                        Dim ec As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = bal.FindBy(New eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = TipoIncapacidad, .BarCode = "I"})

                                        If ec IsNot Nothing AndAlso ec.Count > 0 Then
                                            'ya existe
                                        Else
                                            Dim existe As DataRow() = dnew.HeaderTable.Select("Clave = '" + TipoIncapacidad + "' ")

                                            If existe IsNot Nothing AndAlso existe.Count > 0 Then
                                                Continue For
                                            Else
                                                Dim dn As DataRow = dnew.HeaderTable.NewRow
                                                dn("Clave") = TipoIncapacidad
                                                dn("Medida") = "Servicio"

                                                Select Case Incapacidad.TipoIncapacidad
                                                    Case 1
                                                        dn("Descripcion") = "Riesgo de trabajo"
                                                    Case 2
                                                        dn("Descripcion") = "Enfermedad en general"
                                                    Case 3
                                                        dn("Descripcion") = "Maternidad"
                                                End Select

                                                dn("ValorUnitario") = Val(0)
                                                dn("CodigoProducto") = "I"
                                                dnew.HeaderTable.Rows.Add(dn)

                                            End If
                                        End If
                                    Next

                                End If
                            End If
                            ' The dataset may be empty when every concept is already stored or the
                            ' receipt has none of the four kinds.
                            Return dnew
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                Case Else
                    'No leer

            End Select
            ' Reached only when the text names neither version, or when the path is empty.
            Return Nothing
        End Function

        ''' <summary>
        ''' Writes the payroll-concept rows through Update when at least one was built; no Return is
        ''' reached, so the result is 0.
        ''' </summary>
        Public Function SaveProductTrabajador(XmlPath As String) As Integer
            Dim db As CLS_BookDataset = GetProductTrabajadorFromXML(XmlPath)
            If db IsNot Nothing AndAlso db.HeaderTable IsNot Nothing AndAlso db.HeaderTable.Rows.Count > 0 Then
                db.Update()
            End If
        End Function

        ''' <summary>
        ''' Merges into the caller's dataset instead of writing, keyed by Clave and kind
        ''' (CodigoProducto). A Nothing or empty BookDataSet is replaced by the built dataset. Returns True.
        ''' </summary>
        Public Function SaveProductTrabajador(XmlPath As String, ByRef BookDataSet As CLS_BookDataset) As Boolean
            Dim db As CLS_BookDataset = GetProductTrabajadorFromXML(XmlPath)

            If BookDataSet IsNot Nothing AndAlso BookDataSet.HeaderTable IsNot Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                If db IsNot Nothing AndAlso db.HeaderTable IsNot Nothing AndAlso db.HeaderTable.Rows.Count > 0 Then
                    ' Every built row is considered, since one receipt can add concepts of several
                    ' kinds.
                    For Each SourceRow As DataRow In db.HeaderTable.Rows
                        Dim NewRow As DataRow = BookDataSet.HeaderTable.NewRow()

                        For Each col As DataColumn In db.HeaderTable.Columns
                            ' Copying by column name requires the caller's table to have every
                            ' eProductTrabajador column, CodigoProducto included.
                            NewRow(col.ColumnName) = SourceRow.Item(col.ColumnName)
                        Next

                        ' Example: a dataset holding 001 with kind P, merged with a file that
                        ' gives 001 P and 001 D, gains only the 001 D row.
                        Dim drows As DataRow() = BookDataSet.HeaderTable.Select("Clave = '" + NewRow("Clave") + "' AND CodigoProducto = '" + NewRow("CodigoProducto") + "'")

                        If drows Is Nothing OrElse drows.Count < 1 Then
                            BookDataSet.HeaderTable.Rows.Add(NewRow)
                        End If
                    Next
                End If
            Else
                ' The replacement may be Nothing when the version is unknown or the path is empty,
                ' and the caller receives it through the ByRef parameter.
                BookDataSet = db
            End If

            Return True
        End Function

    End Class

End Class
End Namespace
