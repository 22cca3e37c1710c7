' Declares the configuration template for the folio interface and converts exported folio data
' into saved pre-invoice operations. Each entry point (the three CSV readers and ImportXML) loads
' the "eProduct" catalog into dtCatalagoProductos and reads the configuration. It then builds one
' CLS_OperacionInfo header and hands each source row's concept, amount and date to a detail
' builder; GetDataXLSTampico does this inline. The builder matches the concept against the catalog
' and splits taxes by the product's TipoCuenta. When detail lines exist, the entry point picks a
' series and branch 1 and saves through CLS_OperacionBAL. The catalog table and the cached
' configuration are shared instance state, so the detail builders can run only after an entry
' point has loaded them; comprobarFechaInicial and comprobarFechaFinal normalize dates, and the
' configuration detail table serves as an exclusion list of product claves.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports System.IO
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Namespace BusinessLayer.Interfaces
    ''' <summary>
    ''' Business layer for the folio interface. It defines the configuration book, turns exported
    ''' CSV or XML folios into pre-invoices, saves them and moves each source file. The
    ''' configuration is cached in RenvovikOnQConfigInfo on first use, so book changes are seen only
    ''' by a new instance.
    ''' </summary>
    Public Class CLS_GalbedexOnQBAL

        ''' <summary>
        ''' Replaced by a fresh DAO each time LoadGeneralConfiguracion runs; the configuration
        ''' object that DAO returns is kept, when at all, in RenvovikOnQConfigInfo by the callers.
        ''' </summary>
        Dim m_ConfigurationGalbedexOnQDAO As CLS_GalbedexOnQDAO
        ''' <summary>
        ''' Header table of the "eProduct" book. GetDataXLS, GetDataXLSHilton, GetDataXLSTampico and
        ''' ImportXML reload it on every call before reading rows. SeparaConceptos, AddInvoiceDetail
        ''' (search type "0"), AddInvoiceDetailHilton and the Tampico loop match concepts against it
        ''' with CodigoProducto LIKE prefix filters. On an instance where no entry point has run it
        ''' is Nothing, and those Select calls fail.
        ''' </summary>
        Dim dtCatalagoProductos As DataTable
        ''' <summary>
        ''' Used in GetBookStructure both as the book's Name and as the template Description, so the
        ''' two always carry the same text.
        ''' </summary>
        Public Const BookName As String = "GalbedexOnQCfg"
        ''' <summary>
        ''' Configuration cache filled lazily by GetDataXLS and SavePrefactura(DataTable).
        ''' GetDataXLSHilton and GetDataXLSTampico declare locals with the same name, and ImportXML
        ''' takes a parameter with it. Those methods therefore work on their own copy and never fill
        ''' or refresh this field.
        ''' </summary>
        Dim RenvovikOnQConfigInfo As CLS_GalbedexOnQInfo
        ''' <summary>
        ''' Declared without a type, so it is an Object. ImportXML hands it to the series, branch
        ''' and operation objects, and AddInvoiceDetail hands it to CLS_MAESTRA.
        ''' SavePrefactura(DataTable) has a parameter of the same name that hides it.
        ''' </summary>
        Public Property ConnectionString
        ''' <summary>
        ''' Copies the system connection string only when the global configuration exists and the
        ''' string is not empty; otherwise ConnectionString stays Nothing, and so do the values
        ''' ImportXML and AddInvoiceDetail pass on from it.
        ''' </summary>
        Sub New()
            If Not [GLOBAL].CONFIG Is Nothing Then
                If Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                    ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
                End If
            End If
        End Sub
        ''' <summary>
        ''' Builds the template fields in a fixed order. The header fields (SectionType "E") sit in
        ''' two columns at X 5 and X 300, with Y stepping by 20 and TabIndex increasing. Three
        ''' detail fields (SectionType "D") follow; they describe the rows of the table returned by
        ''' GetDetailsTable. Any exception is written to the console and rethrown as a new Exception
        ''' whose message is the prefix "CLS_GalbedexOnQBAL.GetFieldCollection:" plus the original
        ''' message.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
            Try
                Dim FieldCollection As New CLS_Template_Field_Collection()
                Dim Field As New CLS_Template_Fields()

                With Field
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Directorio de Entrada :"
                    .Documentation = "Carpeta de Windows en donde se depositan los archivos de Excel.(Extensión CSV)"
                    ' The CSV readers check that the configured DirectorioDeEntrada exists before
                    ' building anything, and they move handled files into its "Procesados"
                    ' subfolder.
                    .FieldName = "DirectorioDeEntrada"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    .Width = 500
                End With
                FieldCollection.Add(Field)

                ' Field is given a new instance before each block; adding the same instance again
                ' would put one object into the collection twice and later edits would change both
                ' entries.
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Directorio de Salida :"
                    .Documentation = "Carpeta de Windows en donde se guardan los archivos de XML y PDF que hacen válida la factura."
                    ' ImportXML moves each imported file below the configured DirectorioDeSalida,
                    ' into a month folder named with an underscore and yyyyMM and then a folder
                    ' named after the chosen series; failed imports go to its "error" subfolder.
                    .FieldName = "DirectorioDeSalida"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 5
                    .Width = 500
                End With
                FieldCollection.Add(Field)

                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 45
                    ' The configured IVA is copied to Prefactura.TasaIva and used as a percentage
                    ' divided by 100; with the default 16, a tax-included amount of 116 splits
                    ' into 100 net and 16 VAT in AddInvoiceDetail.
                    .DefaultValue = "16"
                    .Description = "Porcentaje IVA :"
                    .Documentation = "Porcentaje del impuesto IVA que tendrán las facturas."
                    .FieldName = "IVAPorcentaje"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "A"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 10
                    .Width = 100
                End With
                FieldCollection.Add(Field)

                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 65
                    ' Copied to ISHPorciento on each pre-invoice; the ISH amount itself is
                    ' accumulated only from source rows whose catalog clave is "ISH", not computed
                    ' from this rate here.
                    .DefaultValue = "2.5"
                    .Description = "Porcentaje ISH :"
                    .Documentation = "Porcentaje del impuesto ISH que tendrán las facturas."
                    .FieldName = "ISHPorcentaje"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "B"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 15
                    .Width = 100
                End With
                FieldCollection.Add(Field)

                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 85
                    .DefaultValue = "1"
                    .Description = "Pre-Facturas por Usuario? :"
                    .Documentation = "Especifica si el Usuario ve solo sus prefacturas o las de Todos."
                    .FieldName = "PreFactPorUser"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "B"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                    .Width = 20
                End With
                FieldCollection.Add(Field)
                Field = New CLS_Template_Fields()

                ' Every entry point passes the configured Serie text to GetSeriesBySerie when no
                ' more specific series applies.
                With Field
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "Serie"
                    .Documentation = "Nombre de la serie a procesar en la interfaz OnQ."
                    .FieldName = "Serie"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 112
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 25
                    .Width = 112
                End With
                FieldCollection.Add(Field)
                Field = New CLS_Template_Fields()

                With Field
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Tipo de Interfaz"
                    .DefaultValue = "0"
                    .Documentation = "0 = Configuración de Renvovik Inn, 1 = Configuración de Galbedex Inn Tampico"
                    .FieldName = "TipoInterfaz"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 112
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 30
                    .Width = 112
                End With
                FieldCollection.Add(Field)
                Field = New CLS_Template_Fields()

                ' When the configured flag is set, GetDataXLS splits the file with SeparaConceptos
                ' and saves to three connections, while GetDataXLSHilton builds the pre-invoice
                ' but does not save it.
                With Field
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "Facturar mas de 1 Razon Social"
                    .DefaultValue = "0"
                    .Documentation = "0 = Usar la informacion de la conexion actual, 1 = Utilizar la configuracion de las conexiones a las bases de datos grabadas en la configuracion avanzada"
                    .FieldName = "FacturaMasDeUnaRazon"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 35
                End With
                FieldCollection.Add(Field)
                ' Computed once and applied to every field from TipoBusqueda through UsuarioTCA.
                ' Those fields are shown only when the interface executable sits in the
                ' application's startup folder. GetBookStructure repeats the same check to choose
                ' the panel height, and ImportXML repeats it to decide how the series is chosen.
                Dim Hide As Boolean = Not File.Exists(String.Format("{0}InterfaseHilton.EXE", Funciones.mod_path_(Application.StartupPath)))
                Field = New CLS_Template_Fields()

                With Field
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = "Tipo de Busqueda"
                    .DefaultValue = "0"
                    .Documentation = "0 = Buscar por parte de la descripcion 6 caracteres sin Caracteres especiales, 1 = Busca por las descripcion completa"
                    ' AddInvoiceDetail compares this setting with the string "0". With "0" it
                    ' matches the first six allowed characters of a concept against the in-memory
                    ' catalog; with any other value it queries the product table by the whole
                    ' concept text. ImportXML writes the stay text into Observaciones1 only when
                    ' this value is 0.
                    .FieldName = "TipoBusqueda"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 40
                    .Hide = Hide
                End With
                FieldCollection.Add(Field)

                Field = New CLS_Template_Fields()

                With Field
                    .Coord_X = 5
                    .Coord_Y = 185
                    ' ImportXML tests whether this text contains the receiver's RFC, ignoring
                    ' case, so one setting can hold several RFCs; an empty receiver RFC is
                    ' contained in any string and matches as well.
                    .Description = "RFC Publico General"
                    .DefaultValue = ""
                    .Documentation = "RFC para indicar que documentos se toman para factura Global de Publico General"
                    .FieldName = "RFCPublicoGral"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 45
                    .Hide = Hide
                End With
                FieldCollection.Add(Field)

                Field = New CLS_Template_Fields()

                With Field
                    .Coord_X = 5
                    .Coord_Y = 205
                    .Description = "Serie Publico General"
                    .DefaultValue = ""
                    .Documentation = "Serie Para Generar Facturas de Publico General"
                    ' ImportXML uses this series instead of Serie for documents matched by
                    ' RFCPublicoGral when no DIRECT BILL transaction was seen.
                    .FieldName = "SeriePublicoGral"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 50
                    .Hide = Hide
                End With
                FieldCollection.Add(Field)

                Field = New CLS_Template_Fields()

                With Field
                    .Coord_X = 5
                    .Coord_Y = 225
                    .Description = "Serie para CXC"
                    .DefaultValue = ""
                    .Documentation = "Serie Para Generar Facturas de CXC"
                    ' ImportXML prefers this series when any transaction is described as DIRECT
                    ' BILL and the interface executable is present, falling back to Serie.
                    .FieldName = "SerieCXC"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 55
                    .Hide = Hide
                End With
                FieldCollection.Add(Field)

                Field = New CLS_Template_Fields()

                With Field
                    .Coord_X = 5
                    .Coord_Y = 245
                    .Description = "Serie para Estacionamiento"
                    .DefaultValue = ""
                    .Documentation = "Serie Para Generar Facturas de Estacionamiento"
                    .FieldName = "SerieBoletos"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 60
                    .Hide = Hide
                End With
                FieldCollection.Add(Field)

                Field = New CLS_Template_Fields()

                With Field
                    .Coord_X = 5
                    .Coord_Y = 265
                    .Description = "Serie Consumos AYB"
                    .DefaultValue = ""
                    .Documentation = "Serie Para Generar Facturas de Consumos de AYB (Ejemplo mas de una Serie 01-S,10-Q"
                    .FieldName = "SerieConsumos"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 65
                    .Hide = Hide
                End With
                FieldCollection.Add(Field)
                Field = New CLS_Template_Fields()

                With Field
                    .Coord_X = 300
                    .Coord_Y = 105
                    .Description = "Imrimir Factura"
                    .DefaultValue = "0"
                    .Documentation = "0 = Manda a imprimir, 1 = Pregunta si imprime la factura, 2 = no imprime factura"
                    .FieldName = "ImprimirFactura"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 66
                    .Hide = Hide
                End With
                FieldCollection.Add(Field)
                Field = New CLS_Template_Fields()

                With Field
                    .Coord_X = 300
                    .Coord_Y = 125
                    .Description = "Editar Detalle"
                    .DefaultValue = "1"
                    .Documentation = "Indica a la edicion de facturas si se edita el detalle"
                    .FieldName = "EditarDetalle"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 67
                    .Hide = Hide
                End With
                FieldCollection.Add(Field)

                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 300
                    .Coord_Y = 145
                    .Description = "Agrupar Detalle"
                    .DefaultValue = "0"
                    .Documentation = "Indica a la interfase si agrupa el detalle por descripcion"
                    ' ImportXML merges detail lines with equal descriptions only when this setting
                    ' equals 1.
                    .FieldName = "AgruparDetalle"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 68
                    .Hide = Hide
                End With
                FieldCollection.Add(Field)
                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 300
                    .Coord_Y = 165
                    .Description = "Hora Factura Global"
                    .DefaultValue = ""
                    .Documentation = "Hora para generar Factura Global"
                    .FieldName = "HoraGeneraFG"
                    .FieldType = "FECHA"
                    .HourType = True
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 70
                    .Hide = Hide
                End With
                FieldCollection.Add(Field)

                Field = New CLS_Template_Fields()
                With Field
                    .Coord_X = 300
                    .Coord_Y = 185
                    .Description = "Correo Factura Global"
                    .DefaultValue = ""
                    .Documentation = "Correo para enviar la Factura Global"
                    .FieldName = "CorreoFG"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 500
                    .Width = 300
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 75
                    .Hide = Hide
                End With
                FieldCollection.Add(Field)
                Field = New CLS_Template_Fields()

                With Field
                    .Coord_X = 300
                    .Coord_Y = 205
                    .Description = "Entrada INNSIST"
                    .DefaultValue = ""
                    .Documentation = "Servidro TCA Para consultar cheques cerrados"
                    .FieldName = "ServidorTCA"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 500
                    .Width = 200
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 80
                    .Hide = Hide
                End With
                FieldCollection.Add(Field)
                Field = New CLS_Template_Fields()

                With Field
                    .Coord_X = 300
                    .Coord_Y = 225
                    .Description = "Entrada Parking"
                    .DefaultValue = ""
                    .Documentation = "Usuario TCA Para consultar cheques cerrados"
                    .FieldName = "UsuarioTCA"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 500
                    .Width = 200
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 85
                    .Hide = Hide
                End With
                FieldCollection.Add(Field)
                Field = New CLS_Template_Fields()

                With Field
                    .Coord_X = 300
                    .Coord_Y = 245
                    .Description = "Password TCA"
                    .DefaultValue = ""
                    .Documentation = "Password TCA Para consultar cheques cerrados"
                    .FieldName = "PassTCA"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 500
                    .Width = 200
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 90
                    ' Hidden regardless of the executable check, as is dbTCA below.
                    .Hide = True
                End With
                FieldCollection.Add(Field)
                Field = New CLS_Template_Fields()

                With Field
                    .Coord_X = 300
                    .Coord_Y = 265
                    .Description = "Base de Datos TCA"
                    .DefaultValue = ""
                    .Documentation = "Base de Datos TCA Para consultar cheques cerrados"
                    .FieldName = "dbTCA"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 500
                    .Width = 200
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 95
                    .Hide = True
                End With
                FieldCollection.Add(Field)

                ' Detail-section fields start here, and their Y positions and tab indexes repeat
                ' values used in the header section. IsRefoundCashConcept and GetDataXLSTampico
                ' filter lines against the ClaveProducto column of the table returned by
                ' GetDetailsTable.
                Field = New CLS_Template_Fields()
                'ClaveProducto
                With Field
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "Clave Producto"
                    .Documentation = "Clave de los conceptos que NO considera la facturación."
                    .FieldName = "ClaveProducto"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 35
                    .Width = 300
                End With
                FieldCollection.Add(Field)

                Field = New CLS_Template_Fields()

                With Field
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = "Descripción"
                    .Documentation = "Información del producto a desconsiderar."
                    .FieldName = "Descripcion"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 40
                    .Width = 300
                End With
                FieldCollection.Add(Field)

                Field = New CLS_Template_Fields()

                With Field
                    .Coord_X = 5
                    .Coord_Y = 185
                    .Description = "Tipo de Cuenta"
                    .Documentation = "Información del tipo de producto (0 o Null = Cargo Normal, 1 = Cargo con Impuesto Incluido, 2 = Cargo con Impuesto y Propina Incluida)."
                    ' The detail builders read TipoCuenta from the product catalog row. Values 1
                    ' and 2 drive the tax-included splits; AddInvoiceDetail also handles 3, which
                    ' treats the amount as net and adds VAT on top.
                    .FieldName = "TipoCuenta"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 45
                    .Width = 300
                End With
                FieldCollection.Add(Field)

                Return FieldCollection

            Catch ex As Exception
                Dim exceptionMessage As String
                exceptionMessage = String.Format("CLS_GalbedexOnQBAL.GetFieldCollection: {0}", ex.Message)
                Console.WriteLine(exceptionMessage)
                Throw New Exception(exceptionMessage)
            End Try
        End Function

        ''' <summary>
        ''' Assembles the book definition: a book starting at folio 1 with status 0 and the
        ''' logged-in user's login as LastUser, plus the template from GetFieldCollectionStructure.
        ''' [GLOBAL].gUsuario must be set before the call. Any failure is logged to the console and
        ''' rethrown with a "CLS_GalbedexOnQBAL.GetBookStructure:" prefix.
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim BookDescription As String
                BookDescription = "Book para almacenar la configuración de la interfaz con OnQ de Galbedex"

                Dim BookInfo As New eBook.EntityObjects.CLS_BookInfo
                With BookInfo
                    .ActualFolio = 1
                    .InitialFolio = 1
                    .LastUser = [GLOBAL].gUsuario.Login
                    .Name = BookName
                    .Description = "Interfaz Galbedex OnQ"
                    .Status = 0
                End With

                Dim Template As New eBook.BusinessLayer.CLS_Template
                With Template
                    .Description = BookName
                    .Fields = GetFieldCollectionStructure()
                    ' The taller panel of 325 is chosen when the interface executable exists,
                    ' which is the same condition under which the optional fields at Y 165 and
                    ' below are shown; otherwise 200 covers the remaining fields.
                    .PnlHeight = IIf(File.Exists(String.Format("{0}InterfaseHilton.EXE", Funciones.mod_path_(Application.StartupPath))), 325, 200)
                End With
                Return New CLS_BookStructure(AssemblyName, BookInfo, BookDescription, Template)
            Catch ex As Exception
                Dim exceptionMessage As String
                exceptionMessage = String.Format("CLS_GalbedexOnQBAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(exceptionMessage)
                Throw New Exception(exceptionMessage)
            End Try
        End Function

        ''' <summary>
        ''' Each call creates its own DAO and returns that DAO's document id unchanged.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Dim GalbedexOnQDAO As New CLS_GalbedexOnQDAO()
            Return GalbedexOnQDAO.GetDocumentId()
        End Function

        ''' <summary>
        ''' Reads the configuration detail table through a new DAO on every call.
        ''' IsRefoundCashConcept calls this once per candidate line, and GetDataXLSTampico calls it
        ''' at each loop start and again after each loop, so each of these is a separate read.
        ''' </summary>
        Public Function GetDetailsTable() As DataTable
            Dim GalbedexOnQDAO As New CLS_GalbedexOnQDAO()
            Return GalbedexOnQDAO.GalbedexOnQConfigurationDetailsTable()
        End Function

        ''' <summary>
        ''' Returns a freshly read configuration every time without caching it. GetDataXLS and
        ''' SavePrefactura keep the result in RenvovikOnQConfigInfo, while the other readers call
        ''' this on new instances.
        ''' </summary>
        Public Function LoadGeneralConfiguracion() As CLS_GalbedexOnQInfo
            m_ConfigurationGalbedexOnQDAO = New CLS_GalbedexOnQDAO()
            Return m_ConfigurationGalbedexOnQDAO.GalbedexOnQConfiguration()
        End Function

        ''' <summary>
        ''' Reads one CSV file, saves its pre-invoice data and then moves the file into "Procesados"
        ''' under the configured input folder. It returns Nothing in every path; the outcome shows
        ''' only through message boxes, exceptions and the file move.
        ''' </summary>
        Public Function GetDataXLS(ByVal fileInfo As FileInfo) As CLS_OperacionInfo
            Dim Prefactura As CLS_OperacionInfo = Nothing
            Dim dtArchivoCSV As DataTable = CLS_Excel.GetCSVFileData(fileInfo.FullName)
            Dim BookDataset As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProduct")
            ' The catalog must be loaded before SeparaConceptos or SavePrefactura run, because
            ' both match concepts against dtCatalagoProductos.
            dtCatalagoProductos = BookDataset.HeaderTable
            ' Loaded once per instance; a later file handled by the same instance reuses this
            ' configuration without rereading it.
            If RenvovikOnQConfigInfo Is Nothing Then RenvovikOnQConfigInfo = LoadGeneralConfiguracion()
            If RenvovikOnQConfigInfo.FacturaMasDeUnaRazonSocial Then
                ' With the multi-company flag, SeparaConceptos splits the rows and the DataSet
                ' overload saves them to the system connection and two configured connections.
                ' Without the flag, the whole table goes to the system connection.
                Dim dsArchivos As DataSet = SeparaConceptos(dtArchivoCSV)
                SavePrefactura(dsArchivos, fileInfo.Name)
            Else
                SavePrefactura(dtArchivoCSV, fileInfo.Name, [GLOBAL].CONFIG.SystemConnectionString)
            End If
            ' DirectorioDeEntrada is trimmed and passed through mod_path_, as in the other entry
            ' points, so "Procesados" is created inside it.
            Dim DirectorioSalida As String = Funciones.mod_path_(RenvovikOnQConfigInfo.DirectorioDeEntrada.Trim) & "Procesados\"
            ' File.Move throws when the destination exists, so any earlier copy with the same name
            ' in "Procesados" is deleted first. The move runs once SavePrefactura returns,
            ' whatever its result; an exception while saving leaves the file where it was.
            If Not Directory.Exists(DirectorioSalida) Then Directory.CreateDirectory(DirectorioSalida)
            Dim FileNameDestiny As String = Path.Combine(DirectorioSalida, fileInfo.Name)
            If File.Exists(FileNameDestiny) Then File.Delete(FileNameDestiny)
            File.Move(fileInfo.FullName, FileNameDestiny)

            Return Prefactura
        End Function

        ''' <summary>
        ''' Splits CSV rows into a "HAB" table and an "Otros" table by the catalog clave of each
        ''' row's concept. The returned DataSet holds HAB at 0, Otros at 1 and the original table at
        ''' 2, the order SavePrefactura(DataSet) depends on. The input table is changed in place: it
        ''' gains an IsProcessed column, and every row ends up marked True. A second call with the
        ''' same table fails because Columns.Add rejects the existing name, and the table must not
        ''' already belong to another DataSet.
        ''' </summary>
        Public Function SeparaConceptos(ByVal dtArchivoCSV As DataTable) As DataSet
            Dim dtArchivoCSVHAB As DataTable
            Dim dtArchivoCSVOtros As DataTable
            Dim dsArchivoCSVFinal As DataSet

            dtArchivoCSV.Columns.Add("IsProcessed", GetType(Boolean))

            ' Cloning after the column is added gives both output tables the IsProcessed column
            ' too; Clone copies only the schema, and ImportRow later copies each row's values.
            dtArchivoCSVHAB = dtArchivoCSV.Clone()
            dtArchivoCSVHAB.TableName = "HAB"

            dtArchivoCSVOtros = dtArchivoCSV.Clone()
            dtArchivoCSVOtros.TableName = "Otros"

            For Each rDr As DataRow In dtArchivoCSV.Rows
                ' Rows already pulled into HAB as siblings of an earlier HAB row are skipped here.
                If IsDBNull(rDr("IsProcessed")) OrElse Not rDr("IsProcessed") Then
                    Dim sConcepto As String = ""
                    Dim nIdentificador As Object = ""
                    'Se busca primero un reembolso
                    If Not String.IsNullOrEmpty(rDr(55).ToString.Trim) Then
                        ' Columns 55 and 54 (reimbursement concept and identifier) take precedence
                        ' when 55 holds text; otherwise columns 43 and 42 are used.
                        sConcepto = rDr(55).ToString.Trim
                        nIdentificador = rDr(54).ToString.Trim
                    Else
                        sConcepto = rDr(43).ToString.Trim
                        nIdentificador = rDr(42).ToString.Trim
                    End If
                    Dim sConceptoLimpio As String = CoreFoundation.eBook.ModFunciones.CaracteresPermitidos(sConcepto)
                    ' Only the first six permitted characters of the concept are matched as a
                    ' CodigoProducto prefix, and the first matching catalog row decides. An empty
                    ' concept gives the pattern '%', which matches every catalog row.
                    Dim drProducts() As DataRow = dtCatalagoProductos.Select(String.Format("CodigoProducto LIKE '{0}%'", Funciones.sqlEscape(Mid(sConceptoLimpio, 1, 6))), "", DataViewRowState.CurrentRows)
                    If Not drProducts Is Nothing AndAlso drProducts.Length > 0 Then
                        Dim clave As String = drProducts(0)("clave").ToString
                        Dim TipoCuenta As Integer = Convert.ToInt16(IIf(IsDBNull(drProducts(0)("TipoCuenta").ToString), "0", If(String.IsNullOrEmpty(drProducts(0)("TipoCuenta").ToString), "0", drProducts(0)("TipoCuenta").ToString)))
                        ' A HAB row pulls in every not-yet-processed row whose F43 column equals
                        ' its identifier. Order matters. With row A (concept matching HAB,
                        ' identifier 123) and row B (F43 = 123, another concept), B joins HAB if A
                        ' comes first. If B comes first, it is placed in Otros and marked, so A's
                        ' sibling query no longer finds it.
                        If clave = "HAB" Then
                            rDr("IsProcessed") = True
                            dtArchivoCSVHAB.ImportRow(rDr)
                            Dim drHermanos() As DataRow = dtArchivoCSV.Select(String.Format("F43 = '{0}' and (IsProcessed is null or IsProcessed = 0)", CStr(nIdentificador).Replace("'", "''")), "", DataViewRowState.CurrentRows)
                            If Not drHermanos Is Nothing AndAlso drHermanos.Length > 0 Then
                                For Each drA As DataRow In drHermanos
                                    drA("IsProcessed") = True
                                    dtArchivoCSVHAB.ImportRow(drA)
                                Next
                            End If
                        Else
                            rDr("IsProcessed") = True
                            dtArchivoCSVOtros.ImportRow(rDr)
                        End If
                    Else
                        ' A concept with no catalog match also goes to Otros, so each row is
                        ' imported into exactly one of the two split tables.
                        rDr("IsProcessed") = True
                        dtArchivoCSVOtros.ImportRow(rDr)
                    End If
                End If
            Next
            ' Adding dtArchivoCSV last puts the full, now fully marked table at index 2, which
            ' SavePrefactura(DataSet) sends to the system connection.
            dsArchivoCSVFinal = New DataSet("DosRazones")
            dsArchivoCSVFinal.Tables.Add(dtArchivoCSVHAB)
            dsArchivoCSVFinal.Tables.Add(dtArchivoCSVOtros)
            dsArchivoCSVFinal.Tables.Add(dtArchivoCSV)
            Return dsArchivoCSVFinal
        End Function

        ''' <summary>
        ''' Saves the split tables to three connections: table 2 to the system connection, table 0
        ''' to the first configured connection and table 1 to the second. It needs at least two
        ''' connection entries for Facturak/OnQ; with fewer it throws before saving anything.
        ''' </summary>
        Public Function SavePrefactura(ByVal dsArchivoCSV As DataSet, ByVal FileName As String) As Boolean
            If Not dsArchivoCSV Is Nothing AndAlso dsArchivoCSV.Tables.Count > 0 Then
                Dim DB As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection
                Dim Lista As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo)
                Lista = DB.FindBy(New eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo With {.ProgramName = "Facturak", .ProgramSectionName = "OnQ"})
                If Not Lista Is Nothing AndAlso Lista.Count > 1 Then
                    ' Table 2 still holds every row of the file, including rows also written to
                    ' the split tables, so the system connection receives a pre-invoice covering
                    ' the whole file.
                    Dim dtOtros As DataTable = dsArchivoCSV.Tables(2)
                    SavePrefactura(dtOtros, FileName, [GLOBAL].CONFIG.SystemConnectionString)
                    Dim dtRenvovikInn As DataTable = dsArchivoCSV.Tables(0)
                    ' Lista(0) receives the HAB table and Lista(1) the Otros table, so the order
                    ' in which FindBy returns the connection entries decides which database gets
                    ' which part; entries after the second are not used.
                    SavePrefactura(dtRenvovikInn, FileName, DB.GetConnectionString(Lista(0)))
                    Dim dtHilltonTampico As DataTable = dsArchivoCSV.Tables(1)
                    SavePrefactura(dtHilltonTampico, FileName, DB.GetConnectionString(Lista(1)))
                Else
                    Throw New Exception("No ha confgurado las conexiones a las bases de datos de las versiones.")
                End If
            Else
                Throw New Exception("No hay datos para realizar la facturación.")
            End If
        End Function

        ''' <summary>
        ''' Builds one pre-invoice from all rows of the table and saves it through the given
        ''' connection string. Header data comes from the first row (columns 5, 6, 7, 11, 33 and
        ''' 71), and each row adds one detail through AddInvoiceDetail with the configured search
        ''' type. It returns True only when at least one detail line was built and Save ran. An
        ''' empty table or a missing input folder shows a message box and returns False.
        ''' </summary>
        Public Function SavePrefactura(ByVal dtArchivoCSV As DataTable, ByVal FileName As String, ByVal ConnectionString As String) As Boolean
            If Not dtArchivoCSV Is Nothing AndAlso dtArchivoCSV.Rows.Count > 0 Then
                ' The configuration is loaded here only when GetDataXLS or an earlier call has not
                ' cached it, so this overload also works when called directly.
                If RenvovikOnQConfigInfo Is Nothing Then RenvovikOnQConfigInfo = LoadGeneralConfiguracion()

                Dim InPutDirectorio As String = RenvovikOnQConfigInfo.DirectorioDeEntrada
                ' The raw configured value, untrimmed, is published to the global system
                ' configuration before the local copy is trimmed and passed through mod_path_ for
                ' the existence check.
                MOD_General.gSystemConfig.InputDirectory = InPutDirectorio
                InPutDirectorio = Funciones.mod_path_(InPutDirectorio.Trim)

                If Not Directory.Exists(InPutDirectorio) Then
                    MessageBox.Show("No existe el Directorio de Entrada para los Archivos CSV: " & InPutDirectorio)
                    Exit Function
                End If

                Dim Prefactura As New CLS_OperacionInfo()

                'Se establecen valores por default
                Prefactura.FechaFactura = Now
                Prefactura.FormaPago = "PAGO EN UNA SOLA EXHIBICIÓN"
                Prefactura.CondicionesPago = "UNA SOLA EXHIBICION"
                Prefactura.MetodoPago = "EFECTIVO"
                Prefactura.Moneda = "MXN"
                Prefactura.Paridad = 1

                Dim nFechaInicial As DateTime
                Dim nFechaFinal As DateTime
                If Not IsDBNull(dtArchivoCSV.Rows(0)(7)) Then
                    ' Column 7 of the first row is split on "/" and rebuilt by
                    ' comprobarFechaInicial. Text that cannot be read as a date becomes Today
                    ' inside that function's catch, and a DBNull cell becomes Today here.
                    If IsDate(comprobarFechaInicial(Split(dtArchivoCSV.Rows(0)(7).ToString.Trim, "/"))) Then
                        nFechaInicial = comprobarFechaInicial(Split(dtArchivoCSV.Rows(0)(7).ToString.Trim, "/"))
                    Else
                        nFechaInicial = Today
                    End If
                Else
                    nFechaInicial = Today
                End If
                ' The end date is handled the same way from column 11.
                If Not IsDBNull(dtArchivoCSV.Rows(0)(11)) Then
                    If IsDate(comprobarFechaFinal(Split(dtArchivoCSV.Rows(0)(11).ToString.Trim, "/"))) Then
                        nFechaFinal = comprobarFechaFinal(Split(dtArchivoCSV.Rows(0)(11).ToString.Trim, "/"))
                    Else
                        nFechaFinal = Today
                    End If
                Else
                    nFechaFinal = Today
                End If
                Prefactura.TasaIva = RenvovikOnQConfigInfo.IVA
                Prefactura.ISHPorciento = RenvovikOnQConfigInfo.ISH
                ' ExtraNumerico2 carries the configured TipoCuenta value as a percentage.
                ' AddInvoiceDetail divides it by 100 for TipoCuenta 2 products, so 10 takes a 10%
                ' share out of an amount that includes tax and that share.
                Prefactura.ExtraNumerico2 = RenvovikOnQConfigInfo.TipoCuenta
                ' Month names come from MonthName in the current culture and are upper-cased.
                ' Under a Spanish culture, days 5 and 8 of March give "HOSPEDAJE DEL 5 MARZO AL 8
                ' MARZO".
                Prefactura.Observaciones1 = ("HOSPEDAJE DEL " & nFechaInicial.Day & " " & UCase(MonthName(nFechaInicial.Month, 0)) & " AL " & nFechaFinal.Day & " " & UCase(MonthName(nFechaFinal.Month, 0)))
                Prefactura.Observaciones2 = dtArchivoCSV.Rows(0)(5).ToString.Trim()
                Prefactura.Observaciones3 = dtArchivoCSV.Rows(0)(6).ToString.Trim()
                Prefactura.Observaciones4 = dtArchivoCSV.Rows(0)(7).ToString.Trim()
                Prefactura.Observaciones5 = dtArchivoCSV.Rows(0)(11).ToString.Trim()
                ' Column 33 becomes the control number and column 71 the order number, both as
                ' trimmed text taken from the first row only.
                Prefactura.NumeroControl = dtArchivoCSV.Rows(0)(33).ToString.Trim()
                Prefactura.NumeroOrden = dtArchivoCSV.Rows(0)(71).ToString.Trim()

                For Each rDr As DataRow In dtArchivoCSV.Rows
                    ' Each row contributes concept, amount and date from the reimbursement columns
                    ' 55, 56 and 53 when 55 holds text, otherwise from columns 43, 44 and 41. This
                    ' is the same choice SeparaConceptos makes.
                    If Not String.IsNullOrEmpty(rDr(55).ToString.Trim) Then
                        AddInvoiceDetail(rDr(55).ToString.Trim, rDr(56).ToString.Trim, rDr(53).ToString.Trim, Prefactura, RenvovikOnQConfigInfo.TipoBusqueda)
                    Else
                        AddInvoiceDetail(rDr(43).ToString.Trim, rDr(44).ToString.Trim, rDr(41).ToString.Trim, Prefactura, RenvovikOnQConfigInfo.TipoBusqueda)
                    End If
                Next
                ' Rows that produced no detail line, such as tax-only or excluded concepts, can
                ' leave the list empty; then nothing is saved and the function returns False.
                If Prefactura.Detalle.Count > 0 Then
                    ' Example: Subtotal 1000, ISHImporte 25 and TotalIva 160 give a TotalImporte
                    ' of 1185.
                    Prefactura.TotalImporte = Prefactura.Subtotal + Prefactura.ISHImporte + Prefactura.TotalIva
                    Dim ValorSerie As New CLS_SerieInfo
                    'OBTENER LA SERIE SEGÚN LA CONFIGURACION GRABADA EN EL BOOK
                    Dim SerieBAL As New CLS_SerieBAL() With {.ConnectionString = ConnectionString}
                    ' The series is looked up through the target connection, so in the
                    ' multi-company path each database resolves the configured Serie name in its
                    ' own tables.
                    ValorSerie = SerieBAL.GetSeriesBySerie(IIf(Not IsDBNull(RenvovikOnQConfigInfo.Serie.ToString()), RenvovikOnQConfigInfo.Serie.ToString(), SerieBAL.GetSerie(1)))

                    Dim branch As New CLS_SurcursalInfo
                    Dim sucBal As New CLS_SucursalBAL With {.ConnectionString = ConnectionString}
                    ' Branch 1 is used for every CSV pre-invoice; the BookId comes from the series
                    ' found above.
                    branch = sucBal.GetSucursal(1)

                    Prefactura.BookId = ValorSerie.BookId
                    Prefactura.Sucursal = branch
                    Dim dtPrefacturas As New CLS_OperacionBAL With {.ConnectionString = ConnectionString}
                    dtPrefacturas.Save(ValorSerie, Prefactura)
                    SavePrefactura = True
                End If
            Else
                ' Reached for a Nothing or empty table, which includes an empty split table in the
                ' multi-company path; that part then shows this message and saves nothing.
                MessageBox.Show(String.Format("El archivo: {0} no se pudo abrir o no tiene registros", FileName))
                Exit Function
            End If
        End Function

        ''' <summary>
        ''' Variant of GetDataXLS for the same column layout that builds details through
        ''' AddInvoiceDetailHilton. It saves without setting ConnectionString on the series, branch
        ''' and operation objects. It reads the configuration through a new instance on each call
        ''' and moves the file into "Procesados" only when at least one detail line was built. It
        ''' returns Nothing in every path and leaves NumeroControl unset.
        ''' </summary>
        Public Function GetDataXLSHilton(ByVal fileInfo As FileInfo) As CLS_OperacionInfo
            Dim Prefactura As CLS_OperacionInfo = Nothing
            Dim dtArchivoCSV As DataTable = CLS_Excel.GetCSVFileData(fileInfo.FullName)
            Dim BookDataset As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProduct")
            dtCatalagoProductos = BookDataset.HeaderTable

            If Not dtArchivoCSV Is Nothing AndAlso dtArchivoCSV.Rows.Count > 0 Then
                'Se cargan los valores generales de configuracion
                Dim GalbedexOnQbal As New CLS_GalbedexOnQBAL
                ' This local hides the class field, so the cache is neither read nor filled here.
                Dim RenvovikOnQConfigInfo As CLS_GalbedexOnQInfo = GalbedexOnQbal.LoadGeneralConfiguracion()
                Dim InPutDirectorio As String = RenvovikOnQConfigInfo.DirectorioDeEntrada
                MOD_General.gSystemConfig.InputDirectory = InPutDirectorio
                InPutDirectorio = Funciones.mod_path_(InPutDirectorio.Trim)

                If Not Directory.Exists(InPutDirectorio) Then
                    MessageBox.Show("No existe el Directorio de Entrada para los Archivos CSV: " & InPutDirectorio)
                    Exit Function
                End If

                Dim nPrefactura As New CLS_OperacionInfo()

                'Se establecen valores por default

                nPrefactura.FechaFactura = Now
                nPrefactura.FormaPago = "PAGO EN UNA SOLA EXHIBICIÓN"
                nPrefactura.CondicionesPago = "UNA SOLA EXHIBICION"
                nPrefactura.MetodoPago = "EFECTIVO"
                nPrefactura.Moneda = "MXN"
                nPrefactura.Paridad = 1

                Dim nFechaInicial As DateTime
                Dim nFechaFinal As DateTime
                If Not IsDBNull(dtArchivoCSV.Rows(0)(7)) Then
                    If IsDate(comprobarFechaInicial(Split(dtArchivoCSV.Rows(0)(7).ToString.Trim, "/"))) Then
                        nFechaInicial = comprobarFechaInicial(Split(dtArchivoCSV.Rows(0)(7).ToString.Trim, "/"))
                    Else
                        nFechaInicial = Today
                    End If
                Else
                    nFechaInicial = Today
                End If
                If Not IsDBNull(dtArchivoCSV.Rows(0)(11)) Then
                    If IsDate(comprobarFechaFinal(Split(dtArchivoCSV.Rows(0)(11).ToString.Trim, "/"))) Then
                        nFechaFinal = comprobarFechaFinal(Split(dtArchivoCSV.Rows(0)(11).ToString.Trim, "/"))
                    Else
                        nFechaFinal = Today
                    End If
                Else
                    nFechaFinal = Today
                End If

                nPrefactura.TasaIva = RenvovikOnQConfigInfo.IVA
                nPrefactura.ISHPorciento = RenvovikOnQConfigInfo.ISH
                nPrefactura.ExtraNumerico2 = RenvovikOnQConfigInfo.TipoCuenta

                nPrefactura.Observaciones1 = ("HOSPEDAJE DEL " & nFechaInicial.Day & " " & UCase(MonthName(nFechaInicial.Month, 0)) & " AL " & nFechaFinal.Day & " " & UCase(MonthName(nFechaFinal.Month, 0)))
                nPrefactura.Observaciones2 = dtArchivoCSV.Rows(0)(5).ToString.Trim()
                nPrefactura.Observaciones3 = dtArchivoCSV.Rows(0)(6).ToString.Trim()
                nPrefactura.Observaciones4 = dtArchivoCSV.Rows(0)(7).ToString.Trim()
                nPrefactura.Observaciones5 = dtArchivoCSV.Rows(0)(11).ToString.Trim()

                nPrefactura.NumeroOrden = dtArchivoCSV.Rows(0)(71).ToString.Trim()

                ' Each row is passed to AddInvoiceDetailHilton with the same column choice as in
                ' SavePrefactura; that builder drops non-positive amounts before any lookup.
                For Each rDr As DataRow In dtArchivoCSV.Rows
                    If Not String.IsNullOrEmpty(rDr(55).ToString.Trim) Then
                        AddInvoiceDetailHilton(rDr(55).ToString.Trim, rDr(56).ToString.Trim, rDr(53).ToString.Trim, nPrefactura)
                    Else
                        AddInvoiceDetailHilton(rDr(43).ToString.Trim, rDr(44).ToString.Trim, rDr(41).ToString.Trim, nPrefactura)
                    End If
                Next
                If nPrefactura.Detalle.Count > 0 Then
                    nPrefactura.TotalImporte = nPrefactura.Subtotal + nPrefactura.ISHImporte + nPrefactura.TotalIva

                    ' With the multi-company flag set nothing is saved here, yet the file is still
                    ' moved below.
                    If Not RenvovikOnQConfigInfo.FacturaMasDeUnaRazonSocial Then
                        Dim ValorSerie As New CLS_SerieInfo
                        Dim serieBAL As New CLS_SerieBAL
                        ValorSerie = serieBAL.GetSeriesBySerie(IIf(Not IsDBNull(RenvovikOnQConfigInfo.Serie.ToString()), RenvovikOnQConfigInfo.Serie.ToString(), serieBAL.GetSerie(1)))

                        Dim branch As New CLS_SurcursalInfo
                        Dim branchBAL As New CLS_SucursalBAL
                        branch = branchBAL.GetSucursal(1)

                        nPrefactura.BookId = ValorSerie.BookId
                        nPrefactura.Sucursal = branch
                        Dim nOperBAL As New CLS_OperacionBAL
                        nOperBAL.Save(ValorSerie, nPrefactura)
                    End If

                    Dim DirectorioSalida As String = InPutDirectorio & "Procesados\"
                    If Not Directory.Exists(DirectorioSalida) Then Directory.CreateDirectory(DirectorioSalida)
                    Dim FileNameDestiny As String = Path.Combine(DirectorioSalida, fileInfo.Name)
                    If File.Exists(FileNameDestiny) Then File.Delete(FileNameDestiny)
                    File.Move(fileInfo.FullName, FileNameDestiny)
                End If
            Else
                MessageBox.Show(String.Format("El archivo: {0} no se pudo abrir o no tiene registros", fileInfo.Name))
                Exit Function
            End If
            Return Prefactura
        End Function

        ''' <summary>
        ''' Turns one source line (concept, amount text, date text) into a change on the
        ''' pre-invoice. Tax claves add to header totals, other catalog matches become detail lines
        ''' with VAT split by the product's TipoCuenta, and unmatched concepts become untaxed lines
        ''' described by the raw concept. Most branches use sImporte through implicit conversion, so
        ''' non-numeric amount text throws and is rethrown with a
        ''' "CLS_GalbedexOnQBAL.AddInvoiceDetail:" prefix, which aborts the caller's file.
        ''' </summary>
        Private Sub AddInvoiceDetail(ByVal sConcepto As String, ByVal sImporte As String, ByVal Fecha As String, ByVal Prefactura As CLS_OperacionInfo, Optional ByVal TipoBusqueda As String = "0")
            Try
                Dim nImporte As Double = 0
                If Not String.IsNullOrEmpty(sImporte.Trim) AndAlso IsNumeric(sImporte.Trim) Then
                    nImporte = CDbl(sImporte)
                End If
                Dim sConceptoLimpio As String
                Dim drProducts() As DataRow
                ' Example for search type "0": a cleaned concept "LAVANDERIA" becomes the pattern
                ' LAVAND%, so any product code starting with those six characters can match and
                ' the first catalog row found wins.
                If TipoBusqueda = "0" Then
                    sConceptoLimpio = CoreFoundation.eBook.ModFunciones.CaracteresPermitidos(sConcepto)
                    sConceptoLimpio = Funciones.sqlEscape(Mid(sConceptoLimpio, 1, 6))
                    drProducts = dtCatalagoProductos.Select(String.Format("CodigoProducto LIKE '{0}%'", sConceptoLimpio))
                Else
                    sConceptoLimpio = sConcepto
                    ' The text from "[XFR" or "[RTD" onward is cut off only when the marker is
                    ' found after position 0; "ROOM 101 [XFR 5]" is searched as "ROOM 101".
                    If sConceptoLimpio.IndexOf("[XFR") > 0 Then sConceptoLimpio = sConceptoLimpio.Substring(0, sConceptoLimpio.IndexOf("[XFR")).Trim
                    If sConceptoLimpio.IndexOf("[RTD") > 0 Then sConceptoLimpio = sConceptoLimpio.Substring(0, sConceptoLimpio.IndexOf("[RTD")).Trim
                    Dim eDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                    eDAO.ConnectionString = ConnectionString
                    Dim sql As String

                    ' The product table name comes from CLS_MAESTRA under this instance's
                    ' ConnectionString, but the query runs on the system connection. Rows are
                    ' ordered by codigoproducto, so the first row is the lowest matching code.
                    sql = String.Format("select * from {1} where codigoproducto like '{0}%' order by codigoproducto", sConceptoLimpio.Replace("'", "''"), eDAO.GetHeaderTableName("eProduct"))
                    Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.SystemConnectionString)
                    drProducts = dt.Select()
                End If
                If Not drProducts Is Nothing AndAlso drProducts.Length > 0 Then
                    Dim clave As String = drProducts(0)("clave").ToString
                    Dim TipoCuenta As Integer = CInt(IIf(IsDBNull(drProducts(0)("TipoCuenta").ToString), "0", IIf(String.IsNullOrEmpty(drProducts(0)("TipoCuenta").ToString), "0", drProducts(0)("TipoCuenta").ToString)))
                    ' ISH adds the raw amount to ISHImporte and produces no line. IVA amounts are
                    ' dropped, so TotalIva grows only through the TipoCuenta splits below. TOTAL
                    ' fails every branch and is also ignored.
                    If clave = "ISH" Then
                        Prefactura.ISHImporte += sImporte
                    ElseIf clave = "IVA" Then
                        Exit Sub
                    ElseIf clave = "EXE" Or clave = "EXES" Then
                        ' EXE/EXES amounts accumulate in ExtraNumerico1 and EXE1/EXES1 in
                        ' ExtraNumerico3, each without creating a line.
                        Prefactura.ExtraNumerico1 += CDec(sImporte)
                    ElseIf clave = "EXE1" Or clave = "EXES1" Then
                        Prefactura.ExtraNumerico3 += CDec(sImporte)
                    ElseIf clave <> "ISH" And clave <> "IVA" And clave <> "EXE" And clave <> "EXES" And clave <> "TOTAL" Then
                        Dim Detalle As New CLS_OperacionDetalleInfo()
                        Detalle.Cantidad = 1
                        Detalle.Identificacion = drProducts(0)("clave").ToString
                        Detalle.ValorUnitario = sImporte
                        Detalle.Descripcion = drProducts(0)("descripcion").ToString
                        Detalle.Observaciones = Fecha
                        ' The catalog's GeneraISH value is stored per line in ExtraNumerico1, with
                        ' "0" when the cell text is empty.
                        Detalle.ExtraNumerico1 = IIf(IsDBNull(drProducts(0)("GeneraISH").ToString), "0", IIf(String.IsNullOrEmpty(drProducts(0)("GeneraISH").ToString), "0", drProducts(0)("GeneraISH").ToString))
                        ' gGeneralConfig is loaded lazily on the first catalog-matched line;
                        ' ImportXML reads its CFDVersion later and depends on this load having
                        ' happened.
                        If IsNothing(gGeneralConfig) Then gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                        If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                            ' For CFDI 3.3 and 4.0 the catalog's ClaveProdServ and ClaveUnidad are
                            ' used, with fixed fallback codes when the cells are DBNull. For other
                            ' versions ClaveUnidad is not set here before the unit-name lookup
                            ' below.
                            Detalle.ClaveProdServ = IIf(Not IsDBNull(drProducts(0)("ClaveProdServ")), drProducts(0)("ClaveProdServ").ToString.Trim, "90111801")
                            Detalle.ClaveUnidad = IIf(Not IsDBNull(drProducts(0)("ClaveUnidad")), drProducts(0)("ClaveUnidad").ToString.Trim, "E48")
                        End If
                        ' TipoCuenta 0, and any value outside 1 to 3 in the final Else, keep the
                        ' full amount as net with no VAT.
                        If TipoCuenta = 0 Then
                            Detalle.Importe = sImporte
                            Detalle.IvaPorciento = 0
                            Detalle.IvaImporte = 0.0
                        ElseIf TipoCuenta = 1 Then
                            ' TipoCuenta 1: the amount includes VAT. With TasaIva 16, 116 gives
                            ' Importe 116 / 1.16 = 100 and IvaImporte 16, and the unit value is
                            ' replaced by the net amount.
                            Detalle.Importe = sImporte / (1 + (Prefactura.TasaIva / 100))
                            Detalle.ValorUnitario = Detalle.Importe
                            Detalle.IvaPorciento = Prefactura.TasaIva
                            Detalle.IvaImporte = Detalle.Importe * (Prefactura.TasaIva / 100)
                            Prefactura.TotalIva += Detalle.IvaImporte
                        ElseIf TipoCuenta = 2 Then
                            ' TipoCuenta 2: the amount includes VAT and the ExtraNumerico2
                            ' percentage. With 16 and 10, 126 / 1.26 = 100 net; 16 goes to
                            ' TotalIva and 10 to ExtraNumerico1.
                            Detalle.Importe = sImporte / (1 + (Prefactura.TasaIva / 100) + (Prefactura.ExtraNumerico2 / 100))
                            Detalle.ValorUnitario = Detalle.Importe
                            Prefactura.TotalIva += Detalle.Importe * (Prefactura.TasaIva / 100)
                            Prefactura.ExtraNumerico1 += Detalle.Importe * (Prefactura.ExtraNumerico2 / 100)
                            Detalle.IvaPorciento = Prefactura.TasaIva
                            Detalle.IvaImporte = Detalle.Importe * (Prefactura.TasaIva / 100)
                        ElseIf TipoCuenta = 3 Then
                            ' TipoCuenta 3: the amount is already net and VAT is added on top, so
                            ' a line of 100 adds 16 to TotalIva.
                            Detalle.Importe = sImporte
                            Detalle.ValorUnitario = Detalle.Importe
                            Detalle.IvaPorciento = Prefactura.TasaIva
                            Detalle.IvaImporte = Detalle.Importe * (Prefactura.TasaIva / 100)
                            Prefactura.TotalIva += Detalle.IvaImporte
                        Else
                            Detalle.Importe = sImporte
                            Detalle.IvaPorciento = 0
                            Detalle.IvaImporte = 0.0
                        End If

                        Dim nBALClaveUnidad As New BusinessLayer.CLS_CFDIClaveUnidadBAL()
                        Dim Unidades As String = nBALClaveUnidad.GetNombre(Detalle.ClaveUnidad)
                        ' A unit name found for ClaveUnidad is used; otherwise the line shows "NO
                        ' APLICA".
                        Detalle.Unidades = IIf(Not String.IsNullOrEmpty(Unidades), Unidades, "NO APLICA")

                        ' Only positive net amounts become lines, and claves listed in the
                        ' configuration detail table are left out; a line left off takes its VAT
                        ' back out of TotalIva. The ISH and EXE branches above accumulate amounts
                        ' without a sign check.
                        If Not IsRefoundCashConcept(Detalle.Identificacion) AndAlso Detalle.Importe > 0 Then
                            Prefactura.Detalle.Add(Detalle)
                            Prefactura.Subtotal += Detalle.Importe
                        Else
                            Prefactura.TotalIva -= Detalle.IvaImporte
                        End If
                    End If

                Else
                    ' With no catalog match the concept text itself describes the line, no VAT
                    ' applies and Identificacion stays empty. IsRefoundCashConcept excludes such a
                    ' line only when the detail table lists an empty ClaveProducto.
                    Dim Detalle As New CLS_OperacionDetalleInfo()
                    Detalle.Cantidad = 1
                    Detalle.Identificacion = ""
                    Detalle.ValorUnitario = sImporte
                    Detalle.Descripcion = sConcepto
                    Detalle.Importe = sImporte
                    Detalle.Observaciones = Fecha
                    Detalle.ExtraNumerico1 = 0
                    Detalle.Unidades = "NO APLICA"

                    Detalle.IvaPorciento = 0
                    Detalle.IvaImporte = 0.0
                    If Not IsRefoundCashConcept(Detalle.Identificacion) AndAlso Detalle.Importe > 0 Then
                        Prefactura.Detalle.Add(Detalle)
                        Prefactura.Subtotal += sImporte
                    End If
                End If
            Catch ex As Exception
                Dim exceptionMessage As String
                exceptionMessage = String.Format("CLS_GalbedexOnQBAL.AddInvoiceDetail: {0}", ex.Message)
                Console.WriteLine(exceptionMessage)
                Throw New Exception(exceptionMessage)
            End Try
        End Sub

        ''' <summary>
        ''' Detail builder used by GetDataXLSHilton. It cuts the concept at the first "[" and then
        ''' at the first ",", each only when found after position 0, and matches the first twenty
        ''' allowed characters as a catalog prefix. Unlike AddInvoiceDetail, IVA rows add to
        ''' TotalIva, the unit name comes from the catalog's Medida column, and lines carry no
        ''' per-line VAT fields. Errors use the same "CLS_GalbedexOnQBAL.AddInvoiceDetail:" prefix,
        ''' so logs do not tell the two builders apart.
        ''' </summary>
        Private Sub AddInvoiceDetailHilton(ByVal sConcepto As String, ByVal sImporte As String, ByVal Fecha As String, ByVal Prefactura As CLS_OperacionInfo)
            Try
                Dim nImporte As Double = 0
                If Not String.IsNullOrEmpty(sImporte.Trim) AndAlso IsNumeric(sImporte.Trim) Then
                    nImporte = CDbl(sImporte)
                End If
                ' Example: "RESTAURANT, LUNCH [CHK 12]" becomes "RESTAURANT, LUNCH" and then
                ' "RESTAURANT".
                If sConcepto.IndexOf("[") > 0 Then
                    sConcepto = Mid(sConcepto, 1, sConcepto.IndexOf("[")).Trim
                End If
                If sConcepto.IndexOf(",") > 0 Then
                    sConcepto = Mid(sConcepto, 1, sConcepto.IndexOf(",")).Trim
                End If

                ' Zero, negative and non-numeric amounts leave nImporte at 0 and add nothing, not
                ' even to ISH or IVA.
                If nImporte > 0 Then
                    Dim sConceptoLimpio As String = CoreFoundation.eBook.ModFunciones.CaracteresPermitidos(sConcepto)
                    Dim drProducts() As DataRow = dtCatalagoProductos.Select(String.Format("CodigoProducto LIKE '{0}%'", Funciones.sqlEscape(Mid(sConceptoLimpio, 1, 20))))
                    If Not drProducts Is Nothing AndAlso drProducts.Length > 0 Then
                        Dim clave As String = drProducts(0)("clave").ToString
                        Dim TipoCuenta As Integer = Convert.ToInt16(IIf(IsDBNull(drProducts(0)("TipoCuenta").ToString), "0", If(String.IsNullOrEmpty(drProducts(0)("TipoCuenta").ToString), "0", drProducts(0)("TipoCuenta").ToString)))
                        If clave = "ISH" Then
                            Prefactura.ISHImporte += sImporte
                        ElseIf clave = "IVA" Then
                            Prefactura.TotalIva += sImporte
                        ElseIf clave = "EXE" Or clave = "EXES" Then
                            Prefactura.ExtraNumerico1 += sImporte
                        ElseIf clave <> "ISH" And clave <> "IVA" And clave <> "EXE" And clave <> "EXES" And clave <> "TOTAL" Then
                            Dim Detalle As New CLS_OperacionDetalleInfo()
                            Detalle.Cantidad = 1
                            Detalle.Identificacion = drProducts(0)("clave").ToString
                            Detalle.ValorUnitario = sImporte
                            Detalle.Descripcion = drProducts(0)("descripcion").ToString
                            Detalle.Observaciones = Fecha
                            Detalle.ExtraNumerico1 = drProducts(0)("GeneraISH").ToString
                            Detalle.Unidades = IIf(Not String.IsNullOrEmpty(drProducts(0)("Medida").ToString.Trim), drProducts(0)("Medida").ToString.Trim, "No Aplica")
                            ' The TipoCuenta 1 and 2 splits follow AddInvoiceDetail (116 at 16%
                            ' gives 100 net plus 16 to TotalIva); any other value, 3 included,
                            ' keeps the full amount as net.
                            If TipoCuenta = 0 Then
                                Detalle.Importe = sImporte
                            ElseIf TipoCuenta = 1 Then
                                Detalle.Importe = sImporte / (1 + (Prefactura.TasaIva / 100))
                                Detalle.ValorUnitario = Detalle.Importe
                                Prefactura.TotalIva += (Detalle.Importe * (Prefactura.TasaIva / 100))
                            ElseIf TipoCuenta = 2 Then
                                Detalle.Importe = sImporte / (1 + (Prefactura.TasaIva / 100) + (Prefactura.ExtraNumerico2 / 100))
                                Detalle.ValorUnitario = Detalle.Importe
                                Prefactura.TotalIva += Detalle.Importe * (Prefactura.TasaIva / 100)
                                Prefactura.ExtraNumerico1 += Detalle.Importe * (Prefactura.ExtraNumerico2 / 100)
                            Else
                                Detalle.Importe = sImporte
                            End If

                            If Not IsRefoundCashConcept(Detalle.Identificacion) Then
                                Prefactura.Detalle.Add(Detalle)
                                Prefactura.Subtotal += Detalle.Importe
                            End If

                        End If
                    Else
                        Dim Detalle As New CLS_OperacionDetalleInfo()
                        Detalle.Cantidad = 1
                        Detalle.Identificacion = ""
                        Detalle.ValorUnitario = sImporte
                        Detalle.Descripcion = sConcepto
                        Detalle.Importe = sImporte
                        Detalle.Observaciones = Fecha
                        Detalle.ExtraNumerico1 = 0
                        Detalle.Unidades = "No Aplica"

                        If Not IsRefoundCashConcept(Detalle.Identificacion) Then
                            Prefactura.Detalle.Add(Detalle)
                            Prefactura.Subtotal += sImporte
                        End If
                    End If
                End If
            Catch ex As Exception
                Dim exceptionMessage As String
                exceptionMessage = String.Format("CLS_GalbedexOnQBAL.AddInvoiceDetail: {0}", ex.Message)
                Console.WriteLine(exceptionMessage)
                Throw New Exception(exceptionMessage)
            End Try
        End Sub

        ''' <summary>
        ''' Returns True when the configuration detail table has a row whose ClaveProducto equals
        ''' the given clave exactly; an empty or missing table excludes nothing. The table is reread
        ''' through GetDetailsTable on every call.
        ''' </summary>
        Private Function IsRefoundCashConcept(ByVal ClaveProducto As String) As Boolean
            Try
                Dim DetailTable As DataTable = GetDetailsTable()
                If Not DetailTable Is Nothing AndAlso DetailTable.Rows.Count > 0 Then
                    Dim FiteredArray() As DataRow = DetailTable.Select(String.Format("ClaveProducto = '{0}'", Funciones.sqlEscape(ClaveProducto)), "", DataViewRowState.CurrentRows)
                    If Not FiteredArray Is Nothing AndAlso FiteredArray.Length > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Catch ex As Exception
                Dim exceptionMessage As String
                exceptionMessage = String.Format("CLS_GalbedexOnQBAL.IsRefoundCashConcept: {0}", ex.Message)
                Console.WriteLine(exceptionMessage)
                Throw New Exception(exceptionMessage)
            End Try
        End Function

        ''' <summary>
        ''' Reads a CSV file with a different column layout: dates in columns 5 and 9, header text
        ''' in 0 and 2, concept and amount in 36 and 37, and document type in 38. Detail lines are
        ''' built inline, with their own tax formulas and exclusion loop, instead of through
        ''' AddInvoiceDetail. The pre-invoice is saved with the configured series and branch 1,
        ''' without setting ConnectionString on the BAL objects. It returns Nothing in every path.
        ''' </summary>
        Public Function GetDataXLSTampico(ByVal fileInfo As FileInfo) As CLS_OperacionInfo
            Dim Prefactura As CLS_OperacionInfo = Nothing
            Dim dtArchivoCSV As DataTable = CLS_Excel.GetCSVFileData(fileInfo.FullName)
            Dim BookDataset As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProduct")
            dtCatalagoProductos = BookDataset.HeaderTable
            If Not dtArchivoCSV Is Nothing AndAlso dtArchivoCSV.Rows.Count > 0 Then
                'Se cargan los valores generales de configuracion
                Dim GalbedexOnQbal As New CLS_GalbedexOnQBAL
                ' Two separate instances load the configuration. The local RenvovikOnQConfigInfo
                ' supplies the tax rates, while tmp supplies the input folder, the detail table
                ' and, further down, the series through two more reads.
                Dim RenvovikOnQConfigInfo As CLS_GalbedexOnQInfo = GalbedexOnQbal.LoadGeneralConfiguracion()
                Dim tmp As New CLS_GalbedexOnQBAL
                Dim InPutDirectorio As String = tmp.LoadGeneralConfiguracion().DirectorioDeEntrada
                MOD_General.gSystemConfig.InputDirectory = InPutDirectorio
                InPutDirectorio = Funciones.mod_path_(InPutDirectorio.Trim)

                If Not Directory.Exists(InPutDirectorio) Then
                    MessageBox.Show("No existe el Directorio de Entrada para los Archivos CSV: " & InPutDirectorio)
                    Exit Function
                End If

                Dim nPrefactura As New CLS_OperacionInfo()

                'Se establecen valores por default

                nPrefactura.FechaFactura = Now
                nPrefactura.FormaPago = "PAGO EN UNA SOLA EXHIBICIÓN"
                nPrefactura.CondicionesPago = "UNA SOLA EXHIBICION"
                nPrefactura.MetodoPago = "EFECTIVO"
                nPrefactura.Moneda = "MXN"
                nPrefactura.Paridad = 1

                Dim nFechaInicial As DateTime
                Dim nFechaFinal As DateTime
                If Not IsDBNull(dtArchivoCSV.Rows(0)(5)) Then
                    If IsDate(comprobarFechaInicial(Split(dtArchivoCSV.Rows(0)(5).ToString.Trim, "/"))) Then
                        nFechaInicial = comprobarFechaInicial(Split(dtArchivoCSV.Rows(0)(5).ToString.Trim, "/"))
                    Else
                        nFechaInicial = Today
                    End If
                Else
                    nFechaInicial = Today
                End If
                If Not IsDBNull(dtArchivoCSV.Rows(0)(9)) Then
                    If IsDate(comprobarFechaFinal(Split(dtArchivoCSV.Rows(0)(9).ToString.Trim, "/"))) Then
                        nFechaFinal = comprobarFechaFinal(Split(dtArchivoCSV.Rows(0)(9).ToString.Trim, "/"))
                    Else
                        nFechaFinal = Today
                    End If
                Else
                    nFechaFinal = Today
                End If

                nPrefactura.TasaIva = RenvovikOnQConfigInfo.IVA
                nPrefactura.ISHPorciento = RenvovikOnQConfigInfo.ISH
                nPrefactura.ExtraNumerico2 = RenvovikOnQConfigInfo.TipoCuenta
                nPrefactura.Observaciones1 = ("HOSPEDAJE DEL " & nFechaInicial.Day & " " & UCase(MonthName(nFechaInicial.Month, 0)) & " AL " & nFechaFinal.Day & " " & UCase(MonthName(nFechaFinal.Month, 0)))
                nPrefactura.Observaciones2 = dtArchivoCSV.Rows(0)(0).ToString.Trim()
                nPrefactura.Observaciones3 = dtArchivoCSV.Rows(0)(2).ToString.Trim()
                nPrefactura.Observaciones4 = dtArchivoCSV.Rows(0)(5).ToString.Trim()
                nPrefactura.Observaciones5 = dtArchivoCSV.Rows(0)(9).ToString.Trim()
                ' When column 38 of the first row is "FACTURA", the order number comes from column
                ' 39; otherwise it comes from column 41.
                Dim sTipoFactura As String = dtArchivoCSV.Rows(0)(38).ToString.Trim()
                If sTipoFactura = "FACTURA" Then
                    nPrefactura.NumeroOrden = dtArchivoCSV.Rows(0)(39).ToString.Trim()
                Else
                    nPrefactura.NumeroOrden = dtArchivoCSV.Rows(0)(41).ToString.Trim()
                End If

                Dim IsRelationation As Boolean = True
                For Each rDr As DataRow In dtArchivoCSV.Rows
                    ' Rows with an empty concept in column 36, or with a non-positive or
                    ' non-numeric amount in column 37, add nothing.
                    If Not String.IsNullOrEmpty(rDr(36).ToString.Trim) Then
                        Dim nImporte As Double = 0

                        If Not String.IsNullOrEmpty(rDr(37).ToString.Trim) AndAlso IsNumeric(rDr(37).ToString.Trim) Then
                            nImporte = CDbl(rDr(37))
                        End If
                        If nImporte > 0 Then
                            Dim sConceptoLimpio As String = CoreFoundation.eBook.ModFunciones.CaracteresPermitidos(rDr(36).ToString.Trim)
                            ' Same six-character prefix match as search type "0" in
                            ' AddInvoiceDetail, against the catalog loaded at the top of this
                            ' method.
                            Dim drProducts() As DataRow = dtCatalagoProductos.Select("CodigoProducto LIKE '" & Funciones.sqlEscape(Mid(sConceptoLimpio, 1, 6)) & "%'")
                            If Not drProducts Is Nothing AndAlso drProducts.Length > 0 Then
                                Dim clave As String = drProducts(0)("clave").ToString
                                Dim TipoCuenta As Integer = Convert.ToInt16(IIf(IsDBNull(drProducts(0)("TipoCuenta").ToString), "0", If(String.IsNullOrEmpty(drProducts(0)("TipoCuenta").ToString), "0", drProducts(0)("TipoCuenta").ToString)))
                                ' Tax claves go straight into header totals from the raw cell
                                ' value, and here IVA rows do add to TotalIva.
                                If clave = "ISH" Then
                                    nPrefactura.ISHImporte += rDr(37)
                                ElseIf clave = "IVA" Then
                                    nPrefactura.TotalIva += rDr(37)
                                ElseIf clave = "EXE" Or clave = "EXES" Then
                                    nPrefactura.ExtraNumerico1 += rDr(37)
                                ElseIf clave <> "ISH" And clave <> "IVA" And clave <> "EXE" And clave <> "EXES" And clave <> "TOTAL" Then
                                    Dim Detalle As New CLS_OperacionDetalleInfo()
                                    Detalle.Cantidad = 1
                                    Detalle.Identificacion = drProducts(0)("clave").ToString
                                    Detalle.ValorUnitario = rDr(37)
                                    Detalle.Descripcion = drProducts(0)("descripcion").ToString
                                    Detalle.ExtraNumerico1 = drProducts(0)("GeneraISH").ToString
                                    Detalle.Unidades = "No Aplica"
                                    If TipoCuenta = 0 Then
                                        Detalle.Importe = rDr(37)
                                    ElseIf TipoCuenta = 1 Then
                                        ' TipoCuenta 1 here subtracts the rate from the gross
                                        ' amount instead of dividing by 1 plus the rate. 116 at
                                        ' 16% gives 116 - 18.56 = 97.44 net and adds 18.56 to
                                        ' TotalIva, where AddInvoiceDetail gives 100 and 16.
                                        Detalle.Importe = rDr(37) - (rDr(37) * (nPrefactura.TasaIva / 100))
                                        nPrefactura.TotalIva += (rDr(37) * (nPrefactura.TasaIva / 100))
                                    ElseIf TipoCuenta = 2 Then
                                        ' TipoCuenta 2 subtracts both percentages of the gross
                                        ' amount: 100 at 16% and 10% gives 74 net and adds 10 to
                                        ' ExtraNumerico1, while the 16 is not added to TotalIva in
                                        ' this branch.
                                        Detalle.Importe = rDr(37) - (rDr(37) * (nPrefactura.TasaIva / 100)) - (rDr(37) * (nPrefactura.ExtraNumerico2 / 100))
                                        nPrefactura.ExtraNumerico1 += (rDr(37) * (nPrefactura.ExtraNumerico2 / 100))
                                    Else
                                        Detalle.Importe = rDr(37)
                                    End If
                                    ' A line is added only when no row of the configuration detail
                                    ' table has its clave. The counter reaches the table's row
                                    ' count only if every row differs. When that table has no
                                    ' rows, the line is added after the loop.
                                    Dim RelacionationIndex As Integer = 0
                                    For Each rDrsub As DataRow In tmp.GetDetailsTable().Rows
                                        If rDrsub("ClaveProducto") <> Detalle.Identificacion And Detalle.Cantidad > 0 Then
                                            RelacionationIndex += 1

                                            If rDrsub.Table.Rows.Count = RelacionationIndex Then
                                                nPrefactura.Detalle.Add(Detalle)
                                                ' Subtotal grows by the raw cell amount rather than
                                                ' by Detalle.Importe, so for TipoCuenta 1 and 2 the
                                                ' header subtotal carries the gross value while the
                                                ' line carries the reduced net.
                                                nPrefactura.Subtotal += rDr(37)
                                            End If
                                        End If
                                    Next
                                    If tmp.GetDetailsTable().Rows.Count = 0 Then
                                        nPrefactura.Detalle.Add(Detalle)
                                        nPrefactura.Subtotal += rDr(37)
                                    End If
                                    RelacionationIndex = 0
                                End If

                            Else
                                ' Unmatched concepts become untaxed lines described by the raw
                                ' text, with an empty clave, and go through the same exclusion
                                ' counter as matched ones.
                                Dim Detalle As New CLS_OperacionDetalleInfo()
                                Detalle.Cantidad = 1
                                Detalle.Identificacion = ""
                                Detalle.ValorUnitario = rDr(37)
                                Detalle.Descripcion = rDr(36).ToString.Trim
                                Detalle.Importe = rDr(37)
                                Detalle.ExtraNumerico1 = 0
                                Detalle.Unidades = "No Aplica"
                                Dim RelacionationIndex As Integer = 0
                                For Each rDrsub As DataRow In tmp.GetDetailsTable().Rows
                                    If rDrsub("ClaveProducto") <> Detalle.Identificacion And Detalle.Cantidad > 0 Then
                                        RelacionationIndex += 1
                                        If rDrsub.Table.Rows.Count = RelacionationIndex Then
                                            nPrefactura.Detalle.Add(Detalle)
                                            nPrefactura.Subtotal += rDr(37)
                                        End If
                                    End If
                                Next
                                If tmp.GetDetailsTable().Rows.Count = 0 Then
                                    nPrefactura.Detalle.Add(Detalle)
                                    nPrefactura.Subtotal += rDr(37)
                                End If
                                RelacionationIndex = 0
                            End If

                        End If
                    End If
                Next
                ' The save and the move run only when at least one detail line was added;
                ' otherwise the file stays in the input folder.
                If IsRelationation AndAlso nPrefactura.Detalle.Count > 0 Then
                    nPrefactura.TotalImporte = nPrefactura.Subtotal + nPrefactura.ISHImporte + nPrefactura.TotalIva
                    Dim ValorSerie As New CLS_SerieInfo
                    Dim serieBAL As New CLS_SerieBAL
                    ' The series name comes from two more configuration reads through tmp; when
                    ' the series is empty, GetSerie(1) supplies the fallback inside the IIf.
                    ValorSerie = serieBAL.GetSeriesBySerie(IIf(Not IsDBNull(tmp.LoadGeneralConfiguracion().Serie.ToString()), tmp.LoadGeneralConfiguracion().Serie.ToString(), serieBAL.GetSerie(1)))

                    Dim branch As New CLS_SurcursalInfo
                    Dim branchBAL As New CLS_SucursalBAL
                    branch = branchBAL.GetSucursal(1)

                    nPrefactura.BookId = ValorSerie.BookId
                    nPrefactura.Sucursal = branch
                    Dim nOperaBAL As New CLS_OperacionBAL
                    nOperaBAL.Save(ValorSerie, nPrefactura)

                    Dim DirectorioSalida As String = InPutDirectorio & "Procesados\"
                    If Not Directory.Exists(DirectorioSalida) Then Directory.CreateDirectory(DirectorioSalida)
                    Dim FileNameDestiny As String = Path.Combine(DirectorioSalida, fileInfo.Name)
                    If File.Exists(FileNameDestiny) Then File.Delete(FileNameDestiny)
                    File.Move(fileInfo.FullName, FileNameDestiny)

                End If
            Else
                MessageBox.Show("El archivo: " & fileInfo.Name & " no se pudo abrir o no tiene registros")
                Exit Function
            End If
            Return Prefactura
        End Function

        ''' <summary>
        ''' Rebuilds a date from the parts of a "/"-split string. Day and month parts are padded to
        ''' two digits, and the first four characters of the third part become the year. When the
        ''' third part is longer than four characters, as when a time follows the year, the first
        ''' two parts keep their order; otherwise they are swapped. Thus {"4","7","yyyy hh:mm"} and
        ''' {"7","4","yyyy"} both give "04/07/yyyy".
        ''' </summary>
        Public Function comprobarFechaInicial(ByVal FechaInicialArray As Array) As Date
            Dim sFechaFinal As String = ""
            Try
                If FechaInicialArray(2).ToString.Length > 4 Then
                    If FechaInicialArray(0).ToString.Length < 2 Then
                        sFechaFinal &= "0" & FechaInicialArray(0).ToString & "/"
                    Else
                        sFechaFinal &= FechaInicialArray(0).ToString & "/"
                    End If
                    If FechaInicialArray(1).ToString.Length < 2 Then
                        sFechaFinal &= "0" & FechaInicialArray(1).ToString & "/"
                    Else
                        sFechaFinal &= FechaInicialArray(1).ToString & "/"
                    End If
                    sFechaFinal &= Mid(FechaInicialArray(2).ToString, 1, 4)
                Else
                    If FechaInicialArray(1).ToString.Length < 2 Then
                        sFechaFinal &= "0" & FechaInicialArray(1).ToString & "/"
                    Else
                        sFechaFinal &= FechaInicialArray(1).ToString & "/"
                    End If
                    If FechaInicialArray(0).ToString.Length < 2 Then
                        sFechaFinal &= "0" & FechaInicialArray(0).ToString & "/"
                    Else
                        sFechaFinal &= FechaInicialArray(0).ToString & "/"
                    End If
                    sFechaFinal &= Mid(FechaInicialArray(2).ToString, 1, 4)
                End If
                ' The string converts to Date under the current culture on return. Fewer than
                ' three parts, or text that does not convert, fall into the catch and yield Today.
                Return sFechaFinal
            Catch ex As Exception
                Return Today
            End Try
        End Function

        ''' <summary>
        ''' Same algorithm as comprobarFechaInicial, applied to end dates; the two must change
        ''' together for start and end dates to keep being read alike.
        ''' </summary>
        Public Function comprobarFechaFinal(ByVal FechaFinalArray As Array) As Date
            Dim sFechaFinal As String = ""
            Try
                If FechaFinalArray(2).ToString.Length > 4 Then
                    If FechaFinalArray(0).ToString.Length < 2 Then
                        sFechaFinal &= "0" & FechaFinalArray(0).ToString & "/"
                    Else
                        sFechaFinal &= FechaFinalArray(0).ToString & "/"
                    End If
                    If FechaFinalArray(1).ToString.Length < 2 Then
                        sFechaFinal &= "0" & FechaFinalArray(1).ToString & "/"
                    Else
                        sFechaFinal &= FechaFinalArray(1).ToString & "/"
                    End If
                    sFechaFinal &= Mid(FechaFinalArray(2).ToString, 1, 4)
                Else
                    If FechaFinalArray(1).ToString.Length < 2 Then
                        sFechaFinal &= "0" & FechaFinalArray(1).ToString & "/"
                    Else
                        sFechaFinal &= FechaFinalArray(1).ToString & "/"
                    End If
                    If FechaFinalArray(0).ToString.Length < 2 Then
                        sFechaFinal &= "0" & FechaFinalArray(0).ToString & "/"
                    Else
                        sFechaFinal &= FechaFinalArray(0).ToString & "/"
                    End If
                    sFechaFinal &= Mid(FechaFinalArray(2).ToString, 1, 4)
                End If
                Return sFechaFinal
            Catch ex As Exception
                Return Today
            End Try
        End Function

        ''' <summary>
        ''' Imports one XML folio file. It reads the header (EFACTURA_HEADER) and transactions
        ''' (TRANS), fills receiver, stay and reference data, and turns non-payment transactions
        ''' into details through AddInvoiceDetail. It then derives the payment method, chooses a
        ''' series, saves, and moves the file under DirectorioDeSalida. It returns True after the
        ''' move, or False when anything throws, once the file has gone to the error folder and been
        ''' logged. With no declared return type, callers receive the Boolean as Object.
        ''' </summary>
        Public Function ImportXML(ByVal fileInfo As FileInfo, ByVal RenvovikOnQConfigInfo As CLS_GalbedexOnQInfo)
            Try
                Dim dtArchivoXMLResumen As DataTable = Nothing
                Dim dtArchivoXMLDetalle As DataTable = Nothing

                Dim Pagotarjeta As Boolean = False

                ' A Nothing argument is replaced by a fresh configuration read; the class field is
                ' not involved.
                If RenvovikOnQConfigInfo Is Nothing Then RenvovikOnQConfigInfo = LoadGeneralConfiguracion()

                Dim BookDataset As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProduct")
                dtCatalagoProductos = BookDataset.HeaderTable

                ' An empty file leaves both tables Nothing; the first header access below then
                ' throws and the catch treats the file as failed.
                If Not fileInfo Is Nothing AndAlso fileInfo.Length > 0 Then
                    Dim xmlFile As New FileInfo(fileInfo.FullName)
                    Dim dsArchivoXML As New DataSet()
                    ' InferTypedSchema infers column types from the values, so numeric fields such
                    ' as ledger_entry_amount can be compared and negated directly in the loops
                    ' below.
                    dsArchivoXML.ReadXml(xmlFile.FullName, XmlReadMode.InferTypedSchema)
                    If Not dsArchivoXML Is Nothing AndAlso dsArchivoXML.Tables.Count > 0 Then
                        dtArchivoXMLResumen = dsArchivoXML.Tables("EFACTURA_HEADER")
                        dtArchivoXMLDetalle = dsArchivoXML.Tables("TRANS")
                        If dtArchivoXMLDetalle Is Nothing Then
                            Throw New Exception("El archivo especificado no contiene detalle de transacciones (Tabla TRANS)")
                        End If
                    End If

                End If

                ' The file name is split on underscores, and parts 5 and 6 are used, so it needs
                ' at least seven parts. For A_B_C_D_E_123_456.xml, part 5 ("123") starts the
                ' control and order numbers and fills Observaciones10, and part 6 up to its first
                ' dot ("456") fills Observaciones9.
                Dim datos() As String = fileInfo.Name.Split("_")
                Dim Prefactura As New CLS_OperacionInfo()

                Prefactura.FechaFactura = Now
                Prefactura.FormaPago = "PAGO EN UNA SOLA EXHIBICIÓN"
                Prefactura.CondicionesPago = "UNA SOLA EXHIBICION"
                'Por ahora el mapeo de los metodos de pago se hara con el DBF que viene de OnQ
                Prefactura.MetodoPago = "99"
                ' Header values are read from row 0 only, and most are guarded by
                ' Columns.Contains, so a missing column keeps the default already set.
                If dtArchivoXMLResumen.Columns.Contains("Currency_Code") Then Prefactura.Moneda = dtArchivoXMLResumen.Rows(0)("Currency_Code").ToString.Trim
                Prefactura.Paridad = 1
                'RFC
                If dtArchivoXMLResumen.Columns.Contains("rfc") Then Prefactura.Receptor.Rfc = dtArchivoXMLResumen.Rows(0)("rfc").ToString.Trim
                Prefactura.Observaciones9 = datos(6).Split(".")(0)

                'Obtenemos el correo
                If dtArchivoXMLResumen.Columns.Contains("guest_email") Then Prefactura.Receptor.Email = dtArchivoXMLResumen.Rows(0)("guest_email").ToString.Trim

                'Llenamos los datos del cliente
                If Prefactura.Receptor.Rfc.Trim <> "" Then
                    ' The header RFC is looked up among clients; the first match supplies names,
                    ' fiscal address and client key, and with no match only NombreComercial is
                    ' filled, with a marker text.
                    Dim CustomerBAL As New Client
                    Dim CustomerInfo As New eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo()
                    CustomerInfo.RFC = Prefactura.Receptor.Rfc
                    Dim CustomerList As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo)
                    CustomerList = CustomerBAL.FindBy(CustomerInfo)
                    If Not IsNothing(CustomerList) AndAlso CustomerList.Count > 0 Then
                        Prefactura.Receptor.RazonSocial = CustomerList(0).RazonSocial
                        Prefactura.Receptor.NombreComercial = CustomerList(0).NombreComercial
                        Prefactura.Receptor.DomicilioFical.Calle = CustomerList(0).Calle
                        Prefactura.Receptor.DomicilioFical.Colonia = CustomerList(0).Colonia
                        Prefactura.Receptor.DomicilioFical.noExterior = CustomerList(0).NoExterior
                        Prefactura.Receptor.DomicilioFical.Municipio = CustomerList(0).Municipio
                        Prefactura.Receptor.DomicilioFical.Estado = CustomerList(0).Estado
                        Prefactura.Receptor.DomicilioFical.Pais = CustomerList(0).Pais
                        Prefactura.Receptor.DomicilioFical.CodigoPostal = CustomerList(0).CodigoPostal
                        Prefactura.Receptor.ClaveCliente = CustomerList(0).ClaveCliente
                    Else
                        Prefactura.Receptor.NombreComercial = "No existe cliente."
                    End If
                End If

                Dim dtfechainicial As DateTime
                Dim dtFechafinal As DateTime

                ' Start and end dates follow the CSV readers' rules and become Today when the
                ' column is missing, DBNull or unreadable.
                If dtArchivoXMLResumen.Columns.Contains("arrival_date") Then
                    If Not IsDBNull(dtArchivoXMLResumen.Rows(0)("arrival_date")) Then
                        If IsDate(comprobarFechaInicial(Split(dtArchivoXMLResumen.Rows(0)("arrival_date").ToString.Trim, "/"))) Then
                            dtfechainicial = comprobarFechaInicial(Split(dtArchivoXMLResumen.Rows(0)("arrival_date").ToString.Trim, "/"))
                        Else
                            dtfechainicial = Today
                        End If
                    Else
                        dtfechainicial = Today
                    End If
                Else
                    dtfechainicial = Today
                End If
                If dtArchivoXMLResumen.Columns.Contains("departure_date") Then
                    If Not IsDBNull(dtArchivoXMLResumen.Rows(0)("departure_date")) Then
                        If IsDate(comprobarFechaFinal(Split(dtArchivoXMLResumen.Rows(0)("departure_date").ToString.Trim, "/"))) Then
                            dtFechafinal = comprobarFechaFinal(Split(dtArchivoXMLResumen.Rows(0)("departure_date").ToString.Trim, "/"))
                        Else
                            dtFechafinal = Today
                        End If
                    Else
                        dtFechafinal = Today
                    End If
                Else
                    dtFechafinal = Today
                End If
                Prefactura.TasaIva = RenvovikOnQConfigInfo.IVA
                Prefactura.ISHPorciento = RenvovikOnQConfigInfo.ISH
                Prefactura.ExtraNumerico2 = RenvovikOnQConfigInfo.TipoCuenta
                If RenvovikOnQConfigInfo.TipoBusqueda = 0 Then
                    Prefactura.Observaciones1 = String.Format("HOSPEDAJE DEL {0} {1} AL {2} {3}", dtfechainicial.Day, UCase(MonthName(dtfechainicial.Month, 0)), dtFechafinal.Day, UCase(MonthName(dtFechafinal.Month, 0)))
                Else
                    Prefactura.Observaciones1 = ""
                End If
                'Obtenemos el Huesped
                Dim sName As String = ""
                Dim sSecondLastName As String = ""

                If dtArchivoXMLResumen.Columns.Contains("guest_lastname") Then sSecondLastName = dtArchivoXMLResumen.Rows(0)("guest_lastname").ToString.Trim
                If dtArchivoXMLResumen.Columns.Contains("guest_firstname") Then sName = dtArchivoXMLResumen.Rows(0)("guest_firstname").ToString.Trim
                ' Observaciones2 holds the last name, one space, then the first name; with both
                ' columns missing it is a single space.
                Prefactura.Observaciones2 = String.Format("{0} {1}", sSecondLastName, sName)

                If dtArchivoXMLResumen.Columns.Contains("room_id") Then Prefactura.Observaciones3 = dtArchivoXMLResumen.Rows(0)("room_id").ToString.Trim

                ' Without the column the fallback is Today as MMddyyyy with the separators
                ' removed, while a present column value is kept exactly as written.
                Prefactura.Observaciones4 = If(dtArchivoXMLResumen.Columns.Contains("arrival_date"), dtArchivoXMLResumen.Rows(0)("arrival_date").ToString.Trim(), Today.ToString("MM/dd/yyyy").Replace("/", ""))
                Prefactura.Observaciones5 = If(dtArchivoXMLResumen.Columns.Contains("departure_date"), dtArchivoXMLResumen.Rows(0)("departure_date").ToString.Trim(), Today.ToString("MM/dd/yyyy").Replace("/", ""))
                If dtArchivoXMLResumen.Columns.Contains("confirmation_num") Then
                    ' The reference is file-name part 5, then confirmation_num, a literal "0",
                    ' then room_id: "123", "98765" and "204" give "123987650204". room_id must
                    ' exist whenever confirmation_num does, or the access throws and the file is
                    ' treated as failed.
                    Prefactura.NumeroControl = datos(5).ToString & dtArchivoXMLResumen.Rows(0)("confirmation_num").ToString.Trim & "0" & dtArchivoXMLResumen.Rows(0)("room_id").ToString.Trim
                End If

                If dtArchivoXMLResumen.Columns.Contains("confirmation_num") Then
                    Prefactura.NumeroOrden = datos(5).ToString & dtArchivoXMLResumen.Rows(0)("confirmation_num").ToString.Trim & "0" & dtArchivoXMLResumen.Rows(0)("room_id").ToString.Trim
                End If
                'Caso para inn o checador
                If Not (dtArchivoXMLResumen.Columns.Contains("confirmation_num")) And (dtArchivoXMLResumen.Columns.Contains("house_acct")) Then
                    ' Files without confirmation_num but with house_acct get part 5, the house
                    ' account and the current time as yyyyMMddHHmmss, so the number depends on
                    ' when the import runs; the house account also replaces Observaciones3.
                    Prefactura.NumeroControl = datos(5).ToString & dtArchivoXMLResumen.Rows(0)("house_acct").ToString.Trim & Now.Year.ToString("0000") & Now.Month.ToString("00") & Now.Day.ToString("00") & Now.Hour.ToString("00") & Now.Minute.ToString("00") & Now.Second.ToString("00")
                    Prefactura.NumeroOrden = Prefactura.NumeroControl
                    Prefactura.Observaciones3 = dtArchivoXMLResumen.Rows(0)("house_acct").ToString.Trim
                End If
                Prefactura.Observaciones10 = datos(5).ToString

                'Iteramos sobre las transacciones
                For Each dtTransRow As DataRow In dtArchivoXMLDetalle.Rows
                    ' Reversal filter. An entry is skipped when a later entry_id with the same
                    ' trans_id and accounting_id_desc carries minus its absolute amount. For a
                    ' charge of 50 at entry 1 and -50 at entry 2, the charge is skipped. The -50
                    ' is skipped too, since an earlier entry carries its opposite amount.
                    Dim sFiltro As String = String.Format("trans_id = {0}  and accounting_id_desc = '{1}' and ledger_entry_amount={2} AND entry_id>{3}",
                                                          dtTransRow("trans_id").ToString.Trim, dtTransRow("accounting_id_desc").ToString.Trim.Replace("'", "''"),
                                                           If(dtTransRow("ledger_entry_amount") < 0, dtTransRow("ledger_entry_amount").ToString.Trim, (dtTransRow("ledger_entry_amount") * -1).ToString.Trim),
                                                          dtTransRow("entry_id").ToString.Trim)
                    Dim Duplicados() As DataRow = dtArchivoXMLDetalle.Select(sFiltro)
                    Dim sFiltroReverso As String = String.Format("trans_id = {0}  and accounting_id_desc = '{1}' and ledger_entry_amount={2} AND entry_id<{3}",
                                                          dtTransRow("trans_id").ToString.Trim, dtTransRow("accounting_id_desc").ToString.Trim.Replace("'", "''"),
                                                          (dtTransRow("ledger_entry_amount") * -1).ToString.Trim, dtTransRow("entry_id").ToString.Trim)
                    If Not Duplicados Is Nothing AndAlso Duplicados.Length > 0 Then
                    ElseIf dtTransRow("ledger_entry_amount") < 0 AndAlso dtArchivoXMLDetalle.Select(sFiltroReverso).Length > 0 Then
                    Else
                        ' Transactions that pass the reversal filter become details unless their
                        ' entry_type is PAYMNT; payments are read separately after this loop, and
                        ' bus_date becomes each line's observation.
                        If Not dtTransRow("entry_type").ToString.Trim.ToUpper = "PAYMNT" Then
                            AddInvoiceDetail(dtTransRow("trans_desc").ToString.Trim, dtTransRow("ledger_entry_amount").ToString.Trim, dtTransRow("bus_date").ToString.Trim, Prefactura, RenvovikOnQConfigInfo.TipoBusqueda)
                        End If
                    End If

                    'Evaluamos si es nota de credito
                    If dtTransRow("trans_desc").ToString.Trim = "DIRECT BILL" Then
                        ' The DIRECT BILL flag is set from any transaction, including ones the
                        ' reversal filter skipped; it later selects SerieCXC and, under CFDI 3.3
                        ' or 4.0, the PPD method.
                        Pagotarjeta = True
                    End If

                    If dtTransRow("trans_desc").ToString.ToUpper.Trim = "CREDIT CARD" Then
                        ' The card id is formatted with at least four digits, so 12 becomes
                        ' "0012". MetodoPago is cleared right after this loop, so of this step
                        ' only NumCtaPago remains.
                        Prefactura.NumCtaPago = String.Format("{0:0000}", dtTransRow("credit_card_id"))
                        Prefactura.MetodoPago = "04"
                    End If
                Next

                Prefactura.MetodoPago = ""
                'Es mas de un metodo de pago
                For Each dtTransRow As DataRow In dtArchivoXMLDetalle.Select("entry_type = 'PAYMNT'")
                    ' A payment is skipped when an entry with the same trans_id and accounting
                    ' description carries its negated amount. The first payment without such a
                    ' counterpart is mapped to a method code through GetClaveMetododePago, and the
                    ' loop stops, so only one method is recorded.
                    Dim sFiltro As String = String.Format("trans_id = {0}  and accounting_id_desc = '{1}' and ledger_entry_amount=-{2}",
                                                      dtTransRow("trans_id").ToString.Trim, dtTransRow("accounting_id_desc").ToString.Trim.Replace("'", "''"), dtTransRow("ledger_entry_amount").ToString.Trim)
                    Dim Duplicados() As DataRow = dtArchivoXMLDetalle.Select(sFiltro)
                    If Not Duplicados Is Nothing AndAlso Duplicados.Length > 0 Then
                    Else
                        Prefactura.MetodoPago = String.Format("{0}{1}", If(Prefactura.MetodoPago = "", "", ","), GetClaveMetododePago(dtTransRow("trans_desc").ToString.Trim))
                        Exit For
                    End If
                Next

                ' When every payment had a counterpart, or there were none, the method falls back
                ' to "99".
                If Prefactura.MetodoPago = String.Empty Then Prefactura.MetodoPago = "99"

                If Prefactura.Detalle.Count > 0 Then
                    ' Merging keeps the first line object for each description and adds later
                    ' amounts and VAT into it; Cantidad stays 1 and ValorUnitario is set to the
                    ' merged amount. Two "ROOM" lines of 100 and 50 become one line of 150.
                    ' Subtotal and TotalIva are left as they are, since merging does not change
                    ' their sums.
                    If RenvovikOnQConfigInfo.AgruparDetalle = 1 Then
                        Dim nDetalle As New List(Of CLS_OperacionDetalleInfo)
                        For Each itemSubDet As CLS_OperacionDetalleInfo In Prefactura.Detalle
                            Dim Existe As Boolean = False
                            Dim pos As Integer
                            For pos = 0 To nDetalle.Count - 1
                                If itemSubDet.Descripcion = nDetalle(pos).Descripcion Then
                                    Existe = True
                                    Exit For
                                End If
                            Next
                            If Existe Then
                                nDetalle(pos).Importe += itemSubDet.Importe
                                nDetalle(pos).IvaImporte += itemSubDet.IvaImporte
                                nDetalle(pos).ValorUnitario = nDetalle(pos).Importe
                            Else
                                nDetalle.Add(itemSubDet)
                            End If
                        Next
                        Prefactura.Detalle.Clear()
                        For Each itemDet As CLS_OperacionDetalleInfo In nDetalle
                            Prefactura.Detalle.Add(itemDet)
                        Next
                    End If
                    Prefactura.TotalImporte = Prefactura.Subtotal + Prefactura.ISHImporte + Prefactura.TotalIva

                    Dim ValorSerie As New CLS_SerieInfo
                    Dim SerieBAL As New CLS_SerieBAL
                    SerieBAL.ConnectionString = ConnectionString
                    ' The executable is looked for under Application.StartupPath, as in the field
                    ' setup.
                    If File.Exists(String.Format("{0}InterfaseHilton.exe", Funciones.mod_path_(Application.StartupPath))) Then
                        ' When the interface executable is present, DIRECT BILL documents use
                        ' SerieCXC and the rest use Serie; without the executable, Serie is used
                        ' directly.
                        If Pagotarjeta Then
                            ValorSerie = SerieBAL.GetSeriesBySerie(IIf(Not IsDBNull(RenvovikOnQConfigInfo.SerieCXC.ToString()), RenvovikOnQConfigInfo.SerieCXC.ToString(), IIf(Not IsDBNull(RenvovikOnQConfigInfo.Serie.ToString()), RenvovikOnQConfigInfo.Serie.ToString(), SerieBAL.GetSerie(1))))
                        Else
                            ValorSerie = SerieBAL.GetSeriesBySerie(IIf(Not IsDBNull(RenvovikOnQConfigInfo.Serie.ToString()), RenvovikOnQConfigInfo.Serie.ToString(), SerieBAL.GetSerie(1)))
                        End If
                    Else
                        ValorSerie = SerieBAL.GetSeriesBySerie(RenvovikOnQConfigInfo.Serie.ToString)
                    End If
                    Prefactura.Serie = ValorSerie
                    Dim branch As New CLS_SurcursalInfo
                    Dim sucBal As New CLS_SucursalBAL
                    sucBal.ConnectionString = ConnectionString
                    branch = sucBal.GetSucursal(1)

                    Prefactura.BookId = ValorSerie.BookId
                    Prefactura.Sucursal = branch

                    If File.Exists(String.Format("{0}InterfaseHilton.exe", Funciones.mod_path_(Application.StartupPath))) Then
                        ' Public-general override: for documents without DIRECT BILL whose
                        ' receiver RFC is contained in RFCPublicoGral, SeriePublicoGral is used.
                        ' When the concentrator book named in the call has an id above 0, that id
                        ' replaces the BookId on both the pre-invoice and the series object. Since
                        ' an empty RFC is contained in any text, documents without an RFC take
                        ' this path too.
                        If Not Pagotarjeta And RenvovikOnQConfigInfo.RFCPublicoGral.ToString.ToUpper.Contains(Prefactura.Receptor.Rfc.ToString.ToUpper()) Then
                            ValorSerie = SerieBAL.GetSeriesBySerie(IIf(Not IsDBNull(RenvovikOnQConfigInfo.SeriePublicoGral.ToString()), RenvovikOnQConfigInfo.SeriePublicoGral.ToString(), IIf(Not IsDBNull(RenvovikOnQConfigInfo.Serie.ToString()), RenvovikOnQConfigInfo.Serie.ToString(), SerieBAL.GetSerie(1))))
                            Prefactura.Serie = ValorSerie
                            Dim BookId As Integer = GetBookIdConcentrador("Hilton_FGRecepcion", [GLOBAL].CONFIG.SystemConnectionString)
                            If BookId > 0 Then
                                Prefactura.BookId = BookId
                                ValorSerie.BookId = BookId
                            End If
                        End If
                    End If
                    Dim operBAL As New CLS_OperacionBAL()
                    operBAL.ConnectionString = ConnectionString

                    ' Under CFDI 3.3 or 4.0 the payment code gathered above moves to FormaPago,
                    ' and MetodoPago becomes PPD for DIRECT BILL documents and PUE otherwise.
                    ' gGeneralConfig is only loaded by AddInvoiceDetail for catalog-matched lines,
                    ' so it must already be set when no such line was built.
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        Dim claveFormaPago As String = Prefactura.FormaPago
                        Dim claveMetododepago As String = Prefactura.MetodoPago
                        Prefactura.FormaPago = claveMetododepago
                        If Pagotarjeta = True Then
                            Prefactura.MetodoPago = "PPD"
                        Else
                            Prefactura.MetodoPago = "PUE"
                        End If
                    End If
                    ' UsoCFDI gets the same fixed value for every XML import.
                    Prefactura.UsoCFDI = "G03"

                    operBAL.Save(ValorSerie, Prefactura)

                End If
                Dim nDir = ""
                ' The destination is DirectorioDeSalida plus a month folder "_yyyyMM" and a folder
                ' named after the series, created when missing. An existing file with the same
                ' name is deleted first because File.Move does not overwrite.
                nDir = String.Format("{0}{1}\{2}", Funciones.mod_path_(RenvovikOnQConfigInfo.DirectorioDeSalida), Format(Now, "_yyyyMM"), Prefactura.Serie.Serie & "\")
                If Not Directory.Exists(nDir) Then Directory.CreateDirectory(nDir)
                Dim FileNameDestiny As String = Path.Combine(nDir, fileInfo.Name)
                If File.Exists(FileNameDestiny) Then File.Delete(FileNameDestiny)
                File.Move(fileInfo.FullName, String.Format("{0}{1}", Funciones.mod_path_(nDir), fileInfo.Name))
                Return True
            Catch ex As Exception
                ' On failure the source file is moved to the "error" folder under
                ' DirectorioDeSalida, and the message with the file name is recorded in the
                ' bitácora under the current user's id before False is returned.
                Dim sMsgUsuario As String = String.Format("ErrorImportacion: {0}: {1}", fileInfo.Name, ex.Message)
                ex = New CoreException(ex.Message, sMsgUsuario)
                ' Errors are also written to the Windows event log with entry type Error.
                CoreException.CoreException_MoverArchivosImportacion_AError(fileInfo.Name, String.Format("{0}\error", Funciones.mod_path_(RenvovikOnQConfigInfo.DirectorioDeSalida)))
                Dim bitbal As New CLS_Bitacora
                'Insertarmos en bitácora
                bitbal.PushBitacora([GLOBAL].gUsuario.ID, CLS_BitacoraInfo.eType.ERROR, sMsgUsuario)
                'Insertamos en log de eventos
                CLS_EventLog.WriteToEventLog(sMsgUsuario, "InterfazXMLOnQ", EventLogEntryType.Error, "Application")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Maps a payment description from the transaction file to a method code through a new DAO;
        ''' ImportXML calls it once, for the first payment without a reversal.
        ''' </summary>
        Public Function GetClaveMetododePago(ByVal DescMetodoPago As String) As String
            Dim dao As New CLS_GalbedexOnQDAO
            Return dao.GetClaveMetododePago(DescMetodoPago)
        End Function
    End Class
End Namespace
