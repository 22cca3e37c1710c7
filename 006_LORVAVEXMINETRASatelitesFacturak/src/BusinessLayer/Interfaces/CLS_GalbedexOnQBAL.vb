' Turns hotel folio exports into saved pre-invoices (CLS_OperacionInfo) and defines the
' configuration book those imports read. GetFieldCollectionStructure and GetBookStructure describe
' the configuration form, and LoadGeneralConfiguracion reads the saved values back through
' CLS_GalbedexOnQDAO. There are four entry points: GetDataXLS, GetDataXLSHilton and
' GetDataXLSTampico read CSV files, and ImportXML reads XML. Each entry point loads the eProduct
' catalog into dtCatalagoProductos, builds lines through AddInvoiceDetail, AddInvoiceDetailHilton
' or inline code, saves through CLS_OperacionBAL under conditions that differ per entry point, and
' moves the source file to a processed folder (for ImportXML, to the output or error folder). The
' catalog table and the cached configuration in RenvovikOnQConfigInfo are instance state, so the
' catalog must be loaded before SeparaConceptos or the detail builders match against it.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.IO
Imports System.Data
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Namespace BusinessLayer.Interfaces
    Public Class CLS_GalbedexOnQBAL
        ''' <summary>
        ''' Holds the DAO last created by LoadGeneralConfiguracion. GetDocumentId, GetDetailsTable
        ''' and GetClaveMetododePago each declare a local of the same name, so they leave this field
        ''' untouched.
        ''' </summary>
        Private m_ConfigurationGalbedexOnQDAO As CLS_GalbedexOnQDAO
        ''' <summary>
        ''' Holds the product catalog rows (the header table of the eProduct book), refreshed by
        ''' each entry point before lines are built. SeparaConceptos, AddInvoiceDetail with
        ''' TipoBusqueda "0" and AddInvoiceDetailHilton filter it with LIKE on CodigoProducto.
        ''' Calling them before it is loaded fails on a Nothing table.
        ''' </summary>
        Private dtCatalagoProductos As DataTable
        ''' <summary>
        ''' The name under which the configuration book is created. GetBookStructure uses it both as
        ''' the book name and as the template description.
        ''' </summary>
        Public Const BookName As String = "GalbedexOnQCfg"
        ''' <summary>
        ''' Declared without As, so it is typed Object. ImportXML hands it to the series, branch and
        ''' operation BALs, and AddInvoiceDetail hands it to CLS_MAESTRA. SavePrefactura(DataTable)
        ''' uses its own parameter of the same name instead.
        ''' </summary>
        Public Property ConnectionString
        ''' <summary>
        ''' Copies the global system connection string when a global configuration exists and its
        ''' string is not empty. Otherwise ConnectionString stays Nothing, and every BAL that is
        ''' given it receives Nothing.
        ''' </summary>
        Sub New()
            If PROCNASA.GLOBAL.CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                    ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds the field list of the configuration form. Section "E" fields are single values
        ''' laid out in two columns (X 5 and X 300, rows 20 units apart). The three section "D"
        ''' fields describe rows of the detail table, which IsRefoundCashConcept and the Tampico
        ''' import read as exclusions. Each block starts from a new CLS_Template_Fields instance, so
        ''' every entry in the collection has its own settings object.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Try
                Dim oFieldCollection As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
                Dim oField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                ' Coordinates place the control on the form panel. The first column runs Y 5, 25,
                ' 45 and on in steps of 20, and the panel height set in GetBookStructure has to
                ' cover the lowest visible row.
                oField.Coord_X = 5
                oField.Coord_Y = 5
                oField.Description = "Directorio de Entrada :"
                oField.Documentation = "Carpeta de Windows en donde se depositan los archivos de Excel.(Extensión CSV)"
                oField.FieldName = "DirectorioDeEntrada"
                oField.FieldType = "TEXTO"
                oField.isMandatory = True
                oField.Length = 500
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                ' TabIndex grows by 5 per field in section "E", leaving gaps between consecutive
                ' controls.
                oField.TabIndex = 0
                oField.Width = 500
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "Directorio de Salida :"
                ' Among the import methods here, only ImportXML reads DirectorioDeSalida. It moves
                ' the processed XML into a month-and-series folder below it, or into its error
                ' subfolder on failure.
                oField.Documentation = "Carpeta de Windows en donde se guardan los archivos de XML y PDF que hacen válida la factura."
                oField.FieldName = "DirectorioDeSalida"
                oField.FieldType = "TEXTO"
                oField.isMandatory = True
                oField.Length = 500
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 5
                oField.Width = 500
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 45
                ' Defaults to 16. The imports copy the configured value into TasaIva, and the tax
                ' formulas divide it by 100, so it is entered as a percentage rather than a
                ' fraction.
                oField.DefaultValue = "16"
                oField.Description = "Porcentaje IVA :"
                oField.Documentation = "Porcentaje del impuesto IVA que tendrán las facturas."
                oField.FieldName = "IVAPorcentaje"
                oField.FieldType = "NUMERO"
                oField.isMandatory = True
                oField.Length = 50
                oField.Letter = "A"
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 10
                oField.Width = 100
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 65
                ' The 2.5 percent default is copied into ISHPorciento on every pre-invoice the
                ' imports build.
                oField.DefaultValue = "2.5"
                oField.Description = "Porcentaje ISH :"
                oField.Documentation = "Porcentaje del impuesto ISH que tendrán las facturas."
                oField.FieldName = "ISHPorcentaje"
                oField.FieldType = "NUMERO"
                oField.isMandatory = True
                oField.Length = 50
                oField.Letter = "B"
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 15
                oField.Width = 100
                oFieldCollection.Add(oField)

                'Pre-Facturas por Usuario (Si o No)
                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 85
                ' The default is given as the number 1, not as text like the other defaults in
                ' this method.
                oField.DefaultValue = 1
                oField.Description = "Pre-Facturas por Usuario? :"
                oField.Documentation = "Especifica si el Usuario ve solo sus prefacturas o las de Todos."
                oField.FieldName = "PreFactPorUser"
                oField.FieldType = "NUMERO"
                oField.isMandatory = True
                oField.Length = 50
                oField.Letter = "B"
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 20
                oField.Width = 20
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 105
                oField.Description = "Serie"
                oField.Documentation = "Nombre de la serie a procesar en la interfaz OnQ."
                oField.FieldName = "Serie"
                oField.FieldType = "TEXTO"
                oField.isMandatory = True
                oField.Length = 112
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 25
                oField.Width = 112
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 125
                oField.Description = "Tipo de Interfaz"
                oField.DefaultValue = "0"
                oField.Documentation = "0 = Configuración de Renvovik Inn, 1 = Configuración de Galbedex Inn Tampico"
                oField.FieldName = "TipoInterfaz"
                oField.FieldType = "NUMERO"
                oField.isMandatory = True
                oField.Length = 112
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 30
                oField.Width = 112
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 145
                oField.Description = "Facturar mas de 1 Razon Social"
                oField.DefaultValue = "0"
                oField.Documentation = "0 = Usar la informacion de la conexion actual, 1 = Utilizar la configuracion de las conexiones a las bases de datos grabadas en la configuracion avanzada"
                oField.FieldName = "FacturaMasDeUnaRazon"
                oField.FieldType = "NUMERO"
                oField.isMandatory = True
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 35
                ' No Width is set for this field, unlike its neighbours, so the control takes
                ' whatever width CLS_Template_Fields starts with.
                oFieldCollection.Add(oField)

                ' True when InterfaseHilton.EXE is absent from the application's startup folder,
                ' in which case every field from TipoBusqueda onward is hidden. mod_path_ is
                ' applied to StartupPath before the file name is appended, the same way
                ' GetBookStructure and ImportXML build this path.
                Dim bHideByHITcket As Boolean = Not File.Exists(String.Format("{0}InterfaseHilton.EXE", PROCNASA.Funciones.mod_path_(Application.StartupPath)))
                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 165
                oField.Description = "Tipo de Busqueda"
                oField.DefaultValue = "0"
                oField.Documentation = "0 = Buscar por parte de la descripcion 6 caracteres sin Caracteres especiales, 1 = Busca por las descripcion completa"
                ' In AddInvoiceDetail, the value "0" matches the first six allowed characters of
                ' the concept against the in-memory catalog. Any other value queries the catalog
                ' table by the description, with any [XFR or [RTD suffix removed.
                oField.FieldName = "TipoBusqueda"
                oField.FieldType = "NUMERO"
                oField.isMandatory = False
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 40
                oField.Hide = bHideByHITcket
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 185
                oField.Description = "RFC Publico General"
                oField.DefaultValue = ""
                oField.Documentation = "RFC para indicar que documentos se toman para factura Global de Publico General"
                ' ImportXML checks whether this text contains the receiver's RFC, so one value can
                ' hold several RFCs.
                oField.FieldName = "RFCPublicoGral"
                oField.FieldType = "TEXTO"
                oField.isMandatory = False
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 45
                oField.Hide = bHideByHITcket
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 205
                oField.Description = "Serie Publico General"
                oField.DefaultValue = ""
                oField.Documentation = "Serie Para Generar Facturas de Publico General"
                oField.FieldName = "SeriePublicoGral"
                oField.FieldType = "TEXTO"
                oField.isMandatory = False
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 50
                oField.Hide = bHideByHITcket
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 225
                oField.Description = "Serie para CXC"
                oField.DefaultValue = ""
                oField.Documentation = "Serie Para Generar Facturas de CXC"
                ' ImportXML uses SerieCXC instead of Serie when a folio has a DIRECT BILL
                ' transaction and InterfaseHilton.exe exists.
                oField.FieldName = "SerieCXC"
                oField.FieldType = "TEXTO"
                oField.isMandatory = False
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 55
                oField.Hide = bHideByHITcket
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 245
                oField.Description = "Serie para Estacionamiento"
                oField.DefaultValue = ""
                oField.Documentation = "Serie Para Generar Facturas de Estacionamiento"
                oField.FieldName = "SerieBoletos"
                oField.FieldType = "TEXTO"
                oField.isMandatory = False
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 60
                oField.Hide = bHideByHITcket
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 265
                oField.Description = "Serie Consumos AYB"
                oField.DefaultValue = ""
                oField.Documentation = "Serie Para Generar Facturas de Consumos de AYB (Ejemplo mas de una Serie 01-S,10-Q"
                oField.FieldName = "SerieConsumos"
                oField.FieldType = "TEXTO"
                oField.isMandatory = False
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 65
                oField.Hide = bHideByHITcket
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                ' The second column starts here, at X 300, and its rows are again 20 units apart
                ' starting from Y 105.
                oField.Coord_X = 300
                oField.Coord_Y = 105
                oField.Description = "Imrimir Factura"
                oField.DefaultValue = "0"
                oField.Documentation = "0 = Manda a imprimir, 1 = Pregunta si imprime la factura, 2 = no imprime factura"
                oField.FieldName = "ImprimirFactura"
                oField.FieldType = "NUMERO"
                oField.isMandatory = False
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 66
                oField.Hide = bHideByHITcket
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 125
                oField.Description = "Editar Detalle"
                oField.DefaultValue = "1"
                oField.Documentation = "Indica a la edicion de facturas si se edita el detalle"
                oField.FieldName = "EditarDetalle"
                oField.FieldType = "NUMERO"
                oField.isMandatory = False
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 67
                oField.Hide = bHideByHITcket
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 145
                oField.Description = "Agrupar Detalle"
                oField.DefaultValue = "0"
                oField.Documentation = "Indica a la interfase si agrupa el detalle por descripcion"
                ' ImportXML merges lines that share a description only when this value is exactly
                ' 1.
                oField.FieldName = "AgruparDetalle"
                oField.FieldType = "NUMERO"
                oField.isMandatory = False
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 68
                oField.Hide = bHideByHITcket
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 165
                oField.Description = "Hora Factura Global"
                oField.DefaultValue = ""
                oField.Documentation = "Hora para generar Factura Global"
                oField.FieldName = "HoraGeneraFG"
                oField.FieldType = "FECHA"
                oField.HourType = True
                oField.isMandatory = False
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 70
                oField.Hide = bHideByHITcket
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 185
                oField.Description = "Correo Factura Global"
                oField.DefaultValue = ""
                oField.Documentation = "Correo para enviar la Factura Global"
                oField.FieldName = "CorreoFG"
                oField.FieldType = "TEXTO"
                oField.isMandatory = False
                oField.Length = 500
                oField.Width = 300
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 75
                oField.Hide = bHideByHITcket
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 205
                oField.Description = "Entrada INNSIST"
                oField.DefaultValue = ""
                oField.Documentation = "Servidro TCA Para consultar cheques cerrados"
                oField.FieldName = "ServidorTCA"
                oField.FieldType = "TEXTO"
                oField.isMandatory = False
                oField.Length = 500
                oField.Width = 200
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 80
                oField.Hide = bHideByHITcket
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 225
                oField.Description = "Entrada Parking"
                oField.DefaultValue = ""
                oField.Documentation = "Usuario TCA Para consultar cheques cerrados"
                oField.FieldName = "UsuarioTCA"
                oField.FieldType = "TEXTO"
                oField.isMandatory = False
                oField.Length = 500
                oField.Width = 200
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 85
                oField.Hide = bHideByHITcket
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 245
                oField.Description = "Password TCA"
                oField.DefaultValue = ""
                oField.Documentation = "Password TCA Para consultar cheques cerrados"
                oField.FieldName = "PassTCA"
                oField.FieldType = "TEXTO"
                oField.isMandatory = False
                oField.Length = 500
                oField.Width = 200
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 90
                ' PassTCA and dbTCA are hidden whether or not InterfaseHilton.EXE exists, unlike
                ' the fields above, which follow bHideByHITcket.
                oField.Hide = True
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 265
                oField.Description = "Base de Datos TCA"
                oField.DefaultValue = ""
                oField.Documentation = "Base de Datos TCA Para consultar cheques cerrados"
                oField.FieldName = "dbTCA"
                oField.FieldType = "TEXTO"
                oField.isMandatory = False
                oField.Length = 500
                oField.Width = 200
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 95
                oField.Hide = True
                oFieldCollection.Add(oField)


                ' From here on, fields belong to section "D". Their X and Y values repeat ones
                ' used in section "E", and their TabIndex restarts at 35.
                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 145
                oField.Description = "Clave Producto"
                oField.Documentation = "Clave de los conceptos que NO considera la facturación."
                ' IsRefoundCashConcept and the Tampico loop compare this column with each line's
                ' catalog clave. A match keeps the line off the invoice.
                oField.FieldName = "ClaveProducto"
                oField.FieldType = "TEXTO"
                oField.isMandatory = True
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "D"c
                oField.TabIndex = 35
                oField.Width = 300
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 165
                oField.Description = "Descripción"
                oField.Documentation = "Información del producto a desconsiderar."
                oField.FieldName = "Descripcion"
                oField.FieldType = "TEXTO"
                oField.isMandatory = True
                oField.Length = 500
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "D"c
                oField.TabIndex = 40
                oField.Width = 300
                oFieldCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 185
                oField.Description = "Tipo de Cuenta"
                oField.Documentation = "Información del tipo de producto (0 o Null = Cargo Normal, 1 = Cargo con Impuesto Incluido, 2 = Cargo con Impuesto y Propina Incluida)."
                oField.FieldName = "TipoCuenta"
                oField.FieldType = "NUMERO"
                oField.isMandatory = False
                oField.Length = 500
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "D"c
                oField.TabIndex = 45
                oField.Width = 300
                oFieldCollection.Add(oField)

                Return oFieldCollection
            Catch ex As Exception
                ' Any failure is printed to the console and rethrown as a new Exception whose
                ' message starts with the method name. Callers receive only that text.
                Dim sMensaje As String = String.Format("CLS_GalbedexOnQBAL.GetFieldCollection: {0}", ex.Message)
                System.Console.WriteLine(sMensaje)
                Throw New Exception(sMensaje)
            End Try
        End Function

        ''' <summary>
        ''' Assembles the configuration book definition from two parts. The book info starts at
        ''' folio 1, is marked Open and is stamped with the current user's login. The template takes
        ''' its fields from GetFieldCollectionStructure. AssemblyName is passed to CLS_BookStructure
        ''' unchanged.
        ''' </summary>
        Public Shared Function GetBookStructure(AssemblyName As String) As CoreFoundation.eBOOK.BusinessLayer.CLS_BookStructure
            Try
                Dim DocumentDescription As String = String.Format("Book para almacenar la configuración de la interfaz con OnQ de Galbedex")
                Dim oDocumentInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                oDocumentInfo.ActualFolio = 1
                oDocumentInfo.InitialFolio = 1
                ' Requires PROCNASA.GLOBAL.gUsuario to be set. If it is Nothing, this line throws
                ' and the catch rethrows with the method name.
                oDocumentInfo.LastUser = PROCNASA.GLOBAL.gUsuario.Login
                oDocumentInfo.Name = BookName
                oDocumentInfo.Description = "Interfaz Galbedex OnQ"
                oDocumentInfo.Status = CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo.eStatus.Open

                Dim oTemplate As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template
                oTemplate.Description = BookName
                oTemplate.Fields = GetFieldCollectionStructure()
                ' A height of 325 leaves room for the rows shown when InterfaseHilton.EXE exists,
                ' the lowest of which sits at Y 265. A height of 200 suits the shorter form, whose
                ' last visible section "E" row is at Y 145.
                oTemplate.PnlHeight = IIf(File.Exists(String.Format("{0}InterfaseHilton.EXE", PROCNASA.Funciones.mod_path_(Application.StartupPath))), 325, 200)

                Dim oBook As New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, oDocumentInfo, DocumentDescription, oTemplate)
                Return oBook
            Catch ex As Exception
                Dim sMensaje As String = String.Format("CLS_GalbedexOnQBAL.GetBookStructure: {0}", ex.Message)
                System.Console.WriteLine(sMensaje)
                Throw New Exception(sMensaje)
            End Try
        End Function

        ''' <summary>
        ''' Each of these helpers creates a new CLS_GalbedexOnQDAO in a local variable on every
        ''' call, so nothing is kept between calls.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Dim m_ConfigurationGalbedexOnQDAO = New CLS_GalbedexOnQDAO
            Return m_ConfigurationGalbedexOnQDAO.GetDocumentId()
        End Function
        ''' <summary>
        ''' Returns the configuration's detail rows, which act as the exclusion list.
        ''' IsRefoundCashConcept calls this once per candidate line and the Tampico loop calls it
        ''' twice per line, so the table is requested again for every line.
        ''' </summary>
        Public Function GetDetailsTable() As DataTable
            Dim m_ConfigurationGalbedexOnQDAO = New CLS_GalbedexOnQDAO
            Return m_ConfigurationGalbedexOnQDAO.GalbedexOnQConfigurationDetailsTable()
        End Function
        ''' <summary>
        ''' Unlike the two helpers above, this stores the DAO in the m_ConfigurationGalbedexOnQDAO
        ''' field before reading the configuration.
        ''' </summary>
        Public Function LoadGeneralConfiguracion() As CLS_GalbedexOnQInfo
            m_ConfigurationGalbedexOnQDAO = New CLS_GalbedexOnQDAO
            Return m_ConfigurationGalbedexOnQDAO.GalbedexOnQConfiguration()
        End Function

        ''' <summary>
        ''' Configuration cached for this instance. GetDataXLS and SavePrefactura(DataTable) load it
        ''' only while it is still Nothing, so later changes to the book are not seen by the same
        ''' instance. GetDataXLSHilton and GetDataXLSTampico declare a local of the same name and
        ''' read the configuration fresh each time.
        ''' </summary>
        Private RenvovikOnQConfigInfo As CLS_GalbedexOnQInfo
        ''' <summary>
        ''' Imports one CSV export. It reads the file, refreshes the catalog, and saves either one
        ''' pre-invoice on the system connection or, when FacturaMasDeUnaRazonSocial is set, the
        ''' split parts through SavePrefactura(DataSet). It then moves the file into a Procesados
        ''' subfolder of the input folder.
        ''' </summary>
        Public Function GetDataXLS(ByVal fileInfo As FileInfo) As CLS_OperacionInfo

            Dim result As CLS_OperacionInfo = Nothing

            Dim dtArchivoCSV As DataTable = PROCNASA.BusinessLayer.CLS_Excel.GetCSVFileData(fileInfo.FullName)
            Dim oTableCatalog As New CoreFoundation.eBOOK.BusinessLayer.CLS_BookDataset("eProduct")
            ' The catalog must be in place before the branch below, because SeparaConceptos and
            ' AddInvoiceDetail both filter this table.
            dtCatalagoProductos = oTableCatalog.HeaderTable

            ' Loaded before the branch, because FacturaMasDeUnaRazonSocial decides which
            ' SavePrefactura overload runs.
            If RenvovikOnQConfigInfo Is Nothing Then RenvovikOnQConfigInfo = LoadGeneralConfiguracion()

            If RenvovikOnQConfigInfo.FacturaMasDeUnaRazonSocial Then
                Dim ds As DataSet = SeparaConceptos(dtArchivoCSV)
                SavePrefactura(ds, fileInfo.Name)
            Else
                ' The whole file goes to the system connection. The return value is not checked,
                ' so a missing input folder or a file with no usable lines only shows a message,
                ' and the file is still moved below.
                SavePrefactura(dtArchivoCSV, fileInfo.Name, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            End If

            ' DirectorioDeEntrada is trimmed and passed through mod_path_, as in the other entry
            ' points, so "Procesados" is created inside it.
            Dim sDestinationFolder As String = PROCNASA.Funciones.mod_path_(RenvovikOnQConfigInfo.DirectorioDeEntrada.Trim) & "Procesados\"
            If Not Directory.Exists(sDestinationFolder) Then
                Directory.CreateDirectory(sDestinationFolder)
            End If

            ' An older file of the same name in Procesados is deleted first, because File.Move
            ' throws when the destination file already exists.
            Dim newFullFileName As String = Path.Combine(sDestinationFolder, fileInfo.Name)
            If File.Exists(newFullFileName) Then
                File.Delete(newFullFileName)
            End If

            ' Reached only when saving did not throw. An exception from SavePrefactura leaves the
            ' file in the input folder.
            File.Move(fileInfo.FullName, newFullFileName)
            Return result
        End Function
        ''' <summary>
        ''' Splits one CSV table into rows whose concept maps to the HAB catalog clave and
        ''' everything else. Each pending row is classified by its concept, taken from column 55, or
        ''' from column 43 when 55 is empty. A HAB match also pulls in every still-pending row whose
        ''' F43 value equals the row's voucher (column 54 or 42). Rows with any other clave, or with
        ''' no catalog match, go to Otros.
        ''' </summary>
        Public Function SeparaConceptos(ByVal dtArchivoCSV As DataTable) As DataSet
            ' Adds IsProcessed to the caller's own table, which later reaches SavePrefactura as
            ' table 2 with this column. Adding the column a second time to the same table throws a
            ' DuplicateNameException.
            dtArchivoCSV.Columns.Add("IsProcessed", GetType(Boolean))
            ' Clone copies the schema, including the new IsProcessed column, but no rows.
            ' ImportRow later copies the rows together with their values.
            Dim dtResidente As DataTable = dtArchivoCSV.Clone
            dtResidente.TableName = "HAB"
            Dim dtOtraSucursal As DataTable = dtArchivoCSV.Clone
            dtOtraSucursal.TableName = "Otros"
            For Each dr As DataRow In dtArchivoCSV.Rows
                ' A newly added column is DBNull in every row, so a row counts as pending until
                ' this loop or a HAB match sets it to True.
                Dim bLoadData As Boolean = IsDBNull(dr("IsProcessed")) OrElse Not dr("IsProcessed")
                If bLoadData Then
                    Dim vConcepto As String = ""
                    Dim vVauche As Object = ""
                    ' When column 55 has text, both the concept and the voucher come from the
                    ' 55/54 pair; otherwise both come from 43/42. The two values therefore always
                    ' come from the same pair.
                    If Not String.IsNullOrEmpty(dr(55).ToString.Trim) Then
                        vConcepto = dr(55).ToString.Trim
                        vVauche = dr(54).ToString.Trim
                    Else
                        vConcepto = dr(43).ToString.Trim
                        vVauche = dr(42).ToString.Trim
                    End If

                    Dim sConcepto As String = CoreFoundation.eBook.ModFunciones.CaracteresPermitidos(vConcepto)
                    ' Only the first six characters of the cleaned concept are used, as a prefix
                    ' of CodigoProducto, and only the first matching catalog row counts. For
                    ' example, a concept cleaned to ROOMCHARGE looks for codes starting with
                    ' ROOMCH.
                    Dim rows() As DataRow = dtCatalagoProductos.Select(String.Format("CodigoProducto LIKE '{0}%'", PROCNASA.Funciones.sqlEscape(Mid(sConcepto, 1, 6))), "", DataViewRowState.CurrentRows)
                    If Not rows Is Nothing AndAlso rows.Length > 0 Then
                        Dim sClaveCatalago As String = rows(0)("clave").ToString()
                        Dim iTipoCuenta As Int16 = Convert.ToInt16(IIf(IsDBNull(rows(0)("TipoCuenta").ToString), "0", If(String.IsNullOrEmpty(rows(0)("TipoCuenta").ToString), "0", rows(0)("TipoCuenta").ToString)))
                        ' The comparison is exact and case-sensitive, so only a catalog clave of
                        ' exactly HAB sends the row to dtResidente.
                        If sClaveCatalago = "HAB" Then
                            dr("IsProcessed") = True
                            dtResidente.ImportRow(dr)

                            ' Pulls in the other pending rows of the same voucher regardless of
                            ' their own concept. For example, if rows 1, 4 and 7 share voucher V1
                            ' and row 1 matches HAB, rows 4 and 7 join dtResidente and are marked
                            ' True, so the outer loop skips them when it reaches them.
                            Dim rowsDetails() As DataRow = dtArchivoCSV.Select(String.Format("F43 = '{0}' and (IsProcessed is null or IsProcessed = 0)", vVauche), "", DataViewRowState.CurrentRows)
                            If Not rowsDetails Is Nothing AndAlso rowsDetails.Length > 0 Then
                                For Each drChild As DataRow In rowsDetails
                                    drChild("IsProcessed") = True
                                    dtResidente.ImportRow(drChild)
                                Next
                            End If
                        Else
                            dr("IsProcessed") = True
                            dtOtraSucursal.ImportRow(dr)
                        End If
                    Else
                        ' Concepts with no catalog match are handled exactly like non-HAB rows.
                        dr("IsProcessed") = True
                        dtOtraSucursal.ImportRow(dr)
                    End If
                End If
            Next
            ' Table order matters: SavePrefactura(DataSet) reads index 0 as the HAB rows, 1 as
            ' Otros and 2 as the complete file.
            Dim ds As New DataSet("DosRazones")
            ds.Tables.Add(dtResidente)
            ds.Tables.Add(dtOtraSucursal)
            ds.Tables.Add(dtArchivoCSV)
            Return ds
        End Function
        ''' <summary>
        ''' Saves the full file (table 2) on the system connection, HAB rows (table 0) on the first
        ''' configured OnQ connection and the remaining rows (table 1) on the second. Connections
        ''' are those found for ProgramName "Facturak" and ProgramSectionName "OnQ", in the order
        ''' FindBy returns them. A missing or empty DataSet, or fewer than two configured connections, throws.
        ''' </summary>
        Public Function SavePrefactura(ByVal dsArchivoCSV As DataSet, ByVal FileName As String) As Boolean
            Dim Result As Boolean
            If Not dsArchivoCSV Is Nothing AndAlso dsArchivoCSV.Tables.Count > 0 Then

                Dim DatabaseConnection As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection
                Dim ListDatabaseConnectionInfo = DatabaseConnection.FindBy(New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo With {.ProgramName = "Facturak", .ProgramSectionName = "OnQ"})

                ' Only the first two entries of the list are used, in the order FindBy returns
                ' them. More than two entries are accepted, and the rest are not read.
                If Not ListDatabaseConnectionInfo Is Nothing AndAlso ListDatabaseConnectionInfo.Count > 1 Then

                    Dim dtHostalPrincipal As DataTable = dsArchivoCSV.Tables(2)
                    ' Each inner call saves a separate pre-invoice, so one CSV can produce up to
                    ' three saved operations. If a later call throws, nothing here undoes the
                    ' earlier ones.
                    SavePrefactura(dtHostalPrincipal, FileName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                    Dim dtResidente As DataTable = dsArchivoCSV.Tables(0)
                    ' An empty HAB or Otros table still reaches the DataTable overload, which
                    ' shows its "no records" message box for that part and returns.
                    SavePrefactura(dtResidente, FileName, DatabaseConnection.GetConnectionString(ListDatabaseConnectionInfo(0)))
                    Dim dtOtraSucursal As DataTable = dsArchivoCSV.Tables(1)
                    SavePrefactura(dtOtraSucursal, FileName, DatabaseConnection.GetConnectionString(ListDatabaseConnectionInfo(1)))
                Else
                    Throw New Exception("No ha confgurado las conexiones a las bases de datos de las versiones.")
                End If
            Else
                Throw New Exception("No hay datos para realizar la facturación.")
            End If
            Return Result
        End Function
        ''' <summary>
        ''' Builds and saves one pre-invoice from a CSV table on the given connection. Header data
        ''' comes from the first row only: dates in columns 7 and 11, guest text in 5 and 6, control
        ''' and order numbers in 33 and 71. Lines come from every row through AddInvoiceDetail. It
        ''' returns True only when a pre-invoice with at least one line was saved. An empty table, a
        ''' missing input folder or no resulting lines return False without an exception.
        ''' </summary>
        Public Function SavePrefactura(ByVal dtArchivoCSV As DataTable, ByVal FileName As String, ByVal ConnectionString As String) As Boolean
            If Not dtArchivoCSV Is Nothing AndAlso dtArchivoCSV.Rows.Count > 0 Then
                If RenvovikOnQConfigInfo Is Nothing Then RenvovikOnQConfigInfo = LoadGeneralConfiguracion()

                Dim sInputDirectory As String = RenvovikOnQConfigInfo.DirectorioDeEntrada
                ' The global InputDirectory receives the raw configured text, before Trim and
                ' mod_path_ are applied for the existence check.
                gSystemConfig.InputDirectory = sInputDirectory
                sInputDirectory = PROCNASA.Funciones.mod_path_(sInputDirectory.Trim)
                ' Checked even though this method reads no file from the folder. A missing folder
                ' stops the save here with a message box.
                If Not Directory.Exists(sInputDirectory) Then
                    MessageBox.Show("No existe el Directorio de Entrada para los Archivos CSV: " & sInputDirectory)
                    Exit Function
                End If

                Dim oPrefactura As New CLS_OperacionInfo
                ' These payment and currency values are fixed: every CSV pre-invoice is in MXN at
                ' parity 1, paid in a single exhibition, in cash.
                oPrefactura.FechaFactura = Now()
                oPrefactura.FormaPago = "PAGO EN UNA SOLA EXHIBICIÓN"
                oPrefactura.CondicionesPago = "UNA SOLA EXHIBICION"
                oPrefactura.MetodoPago = "EFECTIVO"
                oPrefactura.Moneda = "MXN"
                oPrefactura.Paridad = 1
                Dim FechaInicial As DateTime
                ' The date text is split on "/" before being passed in. comprobarFechaInicial
                ' itself falls back to Today when the parts cannot form a date, and the DBNull
                ' check covers an empty cell.
                If Not IsDBNull(dtArchivoCSV.Rows(0)(7)) Then
                    If IsDate(comprobarFechaInicial(Split(dtArchivoCSV.Rows(0)(7).ToString.Trim, "/"))) = True Then
                        FechaInicial = comprobarFechaInicial(Split(dtArchivoCSV.Rows(0)(7).ToString.Trim, "/"))
                    Else
                        FechaInicial = Today()
                    End If
                Else
                    FechaInicial = Today()
                End If

                Dim FechaFinal As DateTime
                If Not IsDBNull(dtArchivoCSV.Rows(0)(11)) Then
                    If IsDate(comprobarFechaFinal(Split(dtArchivoCSV.Rows(0)(11).ToString.Trim, "/"))) = True Then
                        FechaFinal = comprobarFechaFinal(Split(dtArchivoCSV.Rows(0)(11).ToString.Trim, "/"))
                    Else
                        FechaFinal = Today()
                    End If
                Else
                    FechaFinal = Today()
                End If

                oPrefactura.TasaIva = RenvovikOnQConfigInfo.IVA
                oPrefactura.ISHPorciento = RenvovikOnQConfigInfo.ISH
                ' ExtraNumerico2 holds the configured TipoCuenta value. AddInvoiceDetail uses it
                ' as the additional percentage for type 2 lines.
                oPrefactura.ExtraNumerico2 = RenvovikOnQConfigInfo.TipoCuenta

                ' For example, a stay from the 3rd to the 7th of March gives HOSPEDAJE DEL 3 MARZO
                ' AL 7 MARZO under a Spanish culture. MonthName follows the current culture, so
                ' the month word changes with it.
                oPrefactura.Observaciones1 = String.Format("HOSPEDAJE DEL {0} {1} AL {2} {3}", FechaInicial.Day, UCase(MonthName(FechaInicial.Month)), FechaFinal.Day, UCase(MonthName(FechaFinal.Month)))
                oPrefactura.Observaciones2 = dtArchivoCSV.Rows(0)(5).ToString.Trim
                oPrefactura.Observaciones3 = dtArchivoCSV.Rows(0)(6).ToString.Trim
                oPrefactura.Observaciones4 = dtArchivoCSV.Rows(0)(7).ToString.Trim
                oPrefactura.Observaciones5 = dtArchivoCSV.Rows(0)(11).ToString.Trim
                ' Reading column 71 requires the CSV to have at least 72 columns. A narrower table
                ' throws here, before any line is built.
                oPrefactura.NumeroControl = dtArchivoCSV.Rows(0)(33).ToString.Trim
                oPrefactura.NumeroOrden = dtArchivoCSV.Rows(0)(71).ToString.Trim

                ' For each row, the concept, amount and date come from columns 55, 56 and 53 when
                ' column 55 has text, and otherwise from columns 43, 44 and 41.
                For Each dr As DataRow In dtArchivoCSV.Rows
                    If Not String.IsNullOrEmpty(dr(55).ToString.Trim) Then
                        AddInvoiceDetail(dr(55).ToString.Trim, dr(56).ToString.Trim, dr(53).ToString.Trim, oPrefactura, RenvovikOnQConfigInfo.TipoBusqueda)
                    Else
                        AddInvoiceDetail(dr(43).ToString.Trim, dr(44).ToString.Trim, dr(41).ToString.Trim, oPrefactura, RenvovikOnQConfigInfo.TipoBusqueda)
                    End If
                Next

                If oPrefactura.Detalle.Count > 0 Then
                    ' AddInvoiceDetail keeps taxes out of Subtotal: it adds ISHImporte and
                    ' TotalIva directly, and only net line amounts go into Subtotal. For example,
                    ' one type 1 line of 116 at IVA 16 gives Subtotal 100, TotalIva 16 and
                    ' TotalImporte 116.
                    oPrefactura.TotalImporte = oPrefactura.Subtotal + oPrefactura.ISHImporte + oPrefactura.TotalIva

                    Dim oSerie As New CLS_SerieInfo
                    Dim oSerieBAL As New CLS_SerieBAL With {.ConnectionString = ConnectionString}
                    oSerie = oSerieBAL.GetSeriesBySerie(IIf(Not IsDBNull(RenvovikOnQConfigInfo.Serie.ToString), RenvovikOnQConfigInfo.Serie.ToString, oSerieBAL.GetSerie(1)))

                    Dim osucursal As New CLS_SurcursalInfo
                    Dim osucursalBAL As New CLS_SucursalBAL With {.ConnectionString = ConnectionString}
                    ' Branch 1 is used on every save.
                    osucursal = osucursalBAL.GetSucursal(1)

                    oPrefactura.BookId = oSerie.BookId
                    oPrefactura.Sucursal = osucursal

                    Dim oOperacionBAL As New CLS_OperacionBAL With {.ConnectionString = ConnectionString}
                    ' The series, branch and operation BALs all use the ConnectionString
                    ' parameter, so the same code saves on the system connection or on a
                    ' configured OnQ connection.
                    oOperacionBAL.Save(oSerie, oPrefactura)

                    Return True
                End If
            Else
                'Esto se hace para que no se Habra y no Marque Error
                MessageBox.Show(String.Format("El archivo: {0} no se pudo abrir o no tiene registros", FileName))
            End If
        End Function

#Region "Hiton"
        ''' <summary>
        ''' Imports a CSV with the same column layout as GetDataXLS, but builds lines with
        ''' AddInvoiceDetailHilton, which keeps only positive amounts. The configuration is read
        ''' fresh through a new instance on every call. When FacturaMasDeUnaRazonSocial is set,
        ''' lines are built but nothing is saved, and the file is still moved. The file stays in
        ''' place when the CSV is empty, the input folder is missing or no line results.
        ''' </summary>
        Public Function GetDataXLSHilton(ByVal fileInfo As FileInfo) As CLS_OperacionInfo

            Dim result As CLS_OperacionInfo = Nothing

            Dim dtArchivoCSV As DataTable = PROCNASA.BusinessLayer.CLS_Excel.GetCSVFileData(fileInfo.FullName)
            Dim oTableCatalog As New CoreFoundation.eBOOK.BusinessLayer.CLS_BookDataset("eProduct")
            dtCatalagoProductos = oTableCatalog.HeaderTable

            ' This local of the same name hides the cached field, so this method neither reads nor
            ' fills that cache.
            Dim RenvovikOnQConfigInfo As CLS_GalbedexOnQInfo

            ' Checked before anything touches row 0, which the date and observation code below
            ' reads.
            If dtArchivoCSV Is Nothing OrElse dtArchivoCSV.Rows.Count <= 0 Then
                MessageBox.Show(String.Format("El archivo: {0} no se pudo abrir o no tiene registros", fileInfo.Name))
                Return Nothing
            End If

            Dim oCLS_GalbedexOnQBAL As New CLS_GalbedexOnQBAL
            RenvovikOnQConfigInfo = oCLS_GalbedexOnQBAL.LoadGeneralConfiguracion()

            Dim sInputDirectory As String = RenvovikOnQConfigInfo.DirectorioDeEntrada
            gSystemConfig.InputDirectory = sInputDirectory
            sInputDirectory = PROCNASA.Funciones.mod_path_(sInputDirectory.Trim)
            If Not Directory.Exists(sInputDirectory) Then
                MessageBox.Show("No existe el Directorio de Entrada para los Archivos CSV: " & sInputDirectory)
                Exit Function
            End If

            Dim oPrefactura As New CLS_OperacionInfo
            oPrefactura.FechaFactura = Now()
            oPrefactura.FormaPago = "PAGO EN UNA SOLA EXHIBICIÓN"
            oPrefactura.CondicionesPago = "UNA SOLA EXHIBICION"
            oPrefactura.MetodoPago = "EFECTIVO"
            oPrefactura.Moneda = "MXN"
            oPrefactura.Paridad = 1
            Dim FechaInicial As DateTime
            If Not IsDBNull(dtArchivoCSV.Rows(0)(7)) Then
                If IsDate(comprobarFechaInicial(Split(dtArchivoCSV.Rows(0)(7).ToString.Trim, "/"))) Then
                    FechaInicial = comprobarFechaInicial(Split(dtArchivoCSV.Rows(0)(7).ToString.Trim, "/"))
                Else
                    FechaInicial = Today()
                End If
            Else
                FechaInicial = Today()
            End If

            Dim FechaFinal As DateTime
            If Not IsDBNull(dtArchivoCSV.Rows(0)(11)) Then
                If IsDate(comprobarFechaFinal(Split(dtArchivoCSV.Rows(0)(11).ToString.Trim, "/"))) Then
                    FechaFinal = comprobarFechaFinal(Split(dtArchivoCSV.Rows(0)(11).ToString.Trim, "/"))
                Else
                    FechaFinal = Today()
                End If
            Else
                FechaFinal = Today()
            End If

            oPrefactura.TasaIva = RenvovikOnQConfigInfo.IVA
            oPrefactura.ISHPorciento = RenvovikOnQConfigInfo.ISH
            oPrefactura.ExtraNumerico2 = RenvovikOnQConfigInfo.TipoCuenta

            oPrefactura.Observaciones1 = String.Format("HOSPEDAJE DEL {0} {1} AL {2} {3}", FechaInicial.Day, UCase(MonthName(FechaInicial.Month)), FechaFinal.Day, UCase(MonthName(FechaFinal.Month)))
            oPrefactura.Observaciones2 = dtArchivoCSV.Rows(0)(5).ToString.Trim
            oPrefactura.Observaciones3 = dtArchivoCSV.Rows(0)(6).ToString.Trim
            oPrefactura.Observaciones4 = dtArchivoCSV.Rows(0)(7).ToString.Trim
            oPrefactura.Observaciones5 = dtArchivoCSV.Rows(0)(11).ToString.Trim
            ' This variant sets no NumeroControl, only the order number from column 71.
            oPrefactura.NumeroOrden = dtArchivoCSV.Rows(0)(71).ToString.Trim

            For Each dr As DataRow In dtArchivoCSV.Rows
                If Not String.IsNullOrEmpty(dr(55).ToString.Trim) Then
                    ' Uses the same column choice as GetDataXLS, but AddInvoiceDetailHilton takes
                    ' no TipoBusqueda.
                    AddInvoiceDetailHilton(dr(55).ToString.Trim, dr(56).ToString.Trim, dr(53).ToString.Trim, oPrefactura)
                Else
                    AddInvoiceDetailHilton(dr(43).ToString.Trim, dr(44).ToString.Trim, dr(41).ToString.Trim, oPrefactura)
                End If
            Next

            If oPrefactura.Detalle.Count > 0 Then
                oPrefactura.TotalImporte = oPrefactura.Subtotal + oPrefactura.ISHImporte + oPrefactura.TotalIva

                If Not RenvovikOnQConfigInfo.FacturaMasDeUnaRazonSocial Then
                    Dim oSerie As New CLS_SerieInfo
                    ' These BALs are given no ConnectionString, unlike those in SavePrefactura and
                    ' ImportXML.
                    Dim oSerieBAL As New CLS_SerieBAL
                    oSerie = oSerieBAL.GetSeriesBySerie(IIf(Not IsDBNull(RenvovikOnQConfigInfo.Serie.ToString), RenvovikOnQConfigInfo.Serie.ToString, oSerieBAL.GetSerie(1)))

                    Dim osucursal As New CLS_SurcursalInfo
                    Dim osucursalBAL As New CLS_SucursalBAL
                    osucursal = osucursalBAL.GetSucursal(1)

                    oPrefactura.BookId = oSerie.BookId
                    oPrefactura.Sucursal = osucursal

                    Dim oOperacionBAL As New CLS_OperacionBAL
                    oOperacionBAL.Save(oSerie, oPrefactura)
                End If

                ' sInputDirectory here is the trimmed value after mod_path_, as in GetDataXLS.
                Dim sDestinationFolder As String = sInputDirectory & "Procesados\"
                If Not Directory.Exists(sDestinationFolder) Then
                    Directory.CreateDirectory(sDestinationFolder)
                End If

                Dim newFullFileName As String = Path.Combine(sDestinationFolder, fileInfo.Name)
                If File.Exists(newFullFileName) Then
                    File.Delete(newFullFileName)
                End If

                File.Move(fileInfo.FullName, newFullFileName)
            End If
            Return result
        End Function

        ''' <summary>
        ''' Classifies one charge by its catalog clave. It either adds the amount to Prefactura as a
        ''' tax or extra amount, or adds it as a detail line whose IVA depends on the catalog
        ''' TipoCuenta. sImporte is converted implicitly wherever it is added, so a non-numeric
        ''' amount throws and is rethrown with the method name.
        ''' </summary>
        Private Sub AddInvoiceDetail(ByVal sConcepto As String, ByVal sImporte As String, Fecha As String, ByVal Prefactura As CLS_OperacionInfo, Optional ByVal TipoBusqueda As String = "0")
            Try
                If Not String.IsNullOrEmpty(sImporte.Trim) AndAlso IsNumeric(sImporte.Trim) Then
                    Dim dImporte As Double = sImporte
                End If

                Dim rows() As DataRow
                Dim sConceptoPartial As String

                ' Compared as text. A value whose text is exactly "0" uses the in-memory
                ' six-character match, and any other text takes the database branch.
                If TipoBusqueda = "0" Then
                    sConceptoPartial = CoreFoundation.eBook.ModFunciones.CaracteresPermitidos(sConcepto)
                    sConceptoPartial = PROCNASA.Funciones.sqlEscape(Mid(sConceptoPartial, 1, 6))
                    rows = dtCatalagoProductos.Select(String.Format("CodigoProducto LIKE '{0}%'", sConceptoPartial))
                Else

                    sConceptoPartial = sConcepto
                    ' The [XFR or [RTD marker and everything after it are cut off only when the
                    ' marker is not at the very start (IndexOf > 0). For example, ROOM [XFR 12]
                    ' becomes ROOM.
                    If sConceptoPartial.IndexOf("[XFR") > 0 Then
                        sConceptoPartial = sConceptoPartial.Substring(0, sConceptoPartial.IndexOf("[XFR")).Trim()
                    End If
                    If sConceptoPartial.IndexOf("[RTD") > 0 Then
                        sConceptoPartial = sConceptoPartial.Substring(0, sConceptoPartial.IndexOf("[RTD")).Trim()
                    End If

                    Dim oMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                    ' Runs against the system connection, whatever ConnectionString holds, and the
                    ' table name comes from CLS_MAESTRA. Rows are ordered by codigoproducto, so
                    ' rows(0) is the lowest code with that prefix.
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {1} where codigoproducto like '{0}%' order by codigoproducto", PROCNASA.Funciones.sqlEscape(sConceptoPartial), oMaestra.GetHeaderTableName("eProduct")), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                    rows = dt.Select()
                End If

                If Not rows Is Nothing AndAlso rows.Length > 0 Then
                    Dim sClaveCatalago As String = rows(0)("clave").ToString()
                    ' A DBNull TipoCuenta gives an empty string from ToString, which the inner If
                    ' turns into 0. Any other text must parse as an Int16, or Convert throws.
                    Dim iTipoCuenta As Int16 = Convert.ToInt16(IIf(IsDBNull(rows(0)("TipoCuenta").ToString), "0", If(String.IsNullOrEmpty(rows(0)("TipoCuenta").ToString), "0", rows(0)("TipoCuenta").ToString)))

                    ' Tax and extra claves never become lines. ISH adds to ISHImporte and IVA adds
                    ' nothing. EXE or EXES adds to ExtraNumerico1, and EXE1 or EXES1 adds to
                    ' ExtraNumerico3. TOTAL, the one other clave the last test excludes, is
                    ' ignored.
                    If sClaveCatalago = "ISH" Then
                        Prefactura.ISHImporte += sImporte
                    ElseIf sClaveCatalago = "IVA" Then
                    ElseIf sClaveCatalago = "EXE" Or sClaveCatalago = "EXES" Then
                        Prefactura.ExtraNumerico1 += sImporte
                    ElseIf sClaveCatalago = "EXE1" Or sClaveCatalago = "EXES1" Then
                        Prefactura.ExtraNumerico3 += sImporte
                    ElseIf sClaveCatalago <> "ISH" And sClaveCatalago <> "IVA" And sClaveCatalago <> "EXE" And sClaveCatalago <> "EXES" And sClaveCatalago <> "EXE1" And sClaveCatalago <> "EXES1" And sClaveCatalago <> "TOTAL" Then ' Hay que validar el Clave: EX
                        ' The description comes from the catalog, not from the file, so charges
                        ' that share a code all print the same text. The file's date goes into
                        ' Observaciones.
                        Dim detail As New CLS_OperacionDetalleInfo With {
                            .Cantidad = 1,
                            .Identificacion = rows(0)("clave").ToString,
                            .ValorUnitario = sImporte,
                            .Descripcion = rows(0)("descripcion").ToString,
                            .Observaciones = Fecha,
                            .ExtraNumerico1 = CDec(IIf(IsDBNull(rows(0)("GeneraISH").ToString), "0", If(String.IsNullOrEmpty(rows(0)("GeneraISH").ToString), "0", rows(0)("GeneraISH").ToString)))
                        }

                        ' Loaded once and kept in the module-level global. The CFDI version
                        ' decides whether product and unit keys are filled in.
                        If MOD_General.gGeneralConfig Is Nothing Then MOD_General.gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                        If MOD_General.gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 OrElse MOD_General.gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                            ' Catalog keys are used when present. A DBNull cell falls back to the
                            ' fixed default codes written here.
                            detail.ClaveProdServ = IIf(Not IsDBNull(rows(0)("ClaveProdServ")), rows(0)("ClaveProdServ").ToString.Trim(), "90111801")
                            detail.ClaveUnidad = IIf(Not IsDBNull(rows(0)("ClaveUnidad")), rows(0)("ClaveUnidad").ToString.Trim(), "E48")
                        End If

                        ' Type 0, and any unlisted value, treats the amount as free of IVA. Type 1
                        ' treats it as IVA-inclusive: at TasaIva 16, 116 becomes Importe 100 with
                        ' IvaImporte 16. Type 2 also strips the ExtraNumerico2 percentage: at 16
                        ' and 10, 126 gives Importe 100, with 16 added to TotalIva and 10 to
                        ' ExtraNumerico1. Type 3 treats the amount as net and adds IVA on top: 100
                        ' gives IvaImporte 16.
                        If iTipoCuenta = 0 Then
                            detail.Importe = sImporte
                            detail.IvaPorciento = 0
                            detail.IvaImporte = 0
                        ElseIf iTipoCuenta = 1 Then
                            detail.Importe = sImporte / (1 + (Prefactura.TasaIva / 100))
                            detail.ValorUnitario = detail.Importe
                            detail.IvaPorciento = Prefactura.TasaIva
                            detail.IvaImporte = detail.Importe * (Prefactura.TasaIva / 100)
                            Prefactura.TotalIva += detail.IvaImporte
                        ElseIf iTipoCuenta = 2 Then
                            detail.Importe = sImporte / (1 + (Prefactura.TasaIva / 100) + (Prefactura.ExtraNumerico2 / 100))
                            detail.ValorUnitario = detail.Importe
                            ' Type 2 adds to TotalIva directly rather than through
                            ' detail.IvaImporte. Both hold the same product, so the subtraction
                            ' below removes the same amount if the line is left off.
                            Prefactura.TotalIva += (detail.Importe * (Prefactura.TasaIva / 100))
                            Prefactura.ExtraNumerico1 += (detail.Importe * (Prefactura.ExtraNumerico2 / 100))
                            detail.IvaPorciento = Prefactura.TasaIva
                            detail.IvaImporte = detail.Importe * (Prefactura.TasaIva / 100)
                        ElseIf iTipoCuenta = 3 Then
                            detail.Importe = sImporte
                            detail.ValorUnitario = detail.Importe
                            detail.IvaPorciento = Prefactura.TasaIva
                            detail.IvaImporte = detail.Importe * (Prefactura.TasaIva / 100)
                            Prefactura.TotalIva += detail.IvaImporte
                        Else
                            detail.Importe = sImporte
                            detail.IvaPorciento = 0
                            detail.IvaImporte = 0
                        End If
                        ' The unit name is looked up from the CFDI unit catalog by ClaveUnidad.
                        ' When no name comes back, the line says NO APLICA.
                        Dim oCLS_CFDIClaveUnidadBAL As New Business.CLS_CFDIClaveUnidadBAL
                        Dim sNombre As String = oCLS_CFDIClaveUnidadBAL.GetNombre(detail.ClaveUnidad)
                        detail.Unidades = IIf(Not String.IsNullOrEmpty(sNombre), sNombre, "NO APLICA")

                        ' The exclusion and zero checks run last. For types 1 to 3, TotalIva and
                        ' ExtraNumerico1 have already received this line's share by then; a line
                        ' left off takes its IVA back out of TotalIva.
                        If Not IsRefoundCashConcept(detail.Identificacion) AndAlso detail.Importe <> 0 Then
                            Prefactura.Detalle.Add(detail)
                            Prefactura.Subtotal += detail.Importe
                        Else
                            Prefactura.TotalIva -= detail.IvaImporte
                        End If
                    End If
                Else
                    ' A charge with no catalog match is kept as a line without IVA, using the
                    ' file's description and an empty Identificacion. It still goes through the
                    ' exclusion lookup, which then looks for an empty ClaveProducto.
                    Dim detail As New CLS_OperacionDetalleInfo With {
                        .Cantidad = 1,
                        .Identificacion = "",
                        .ValorUnitario = sImporte,
                        .Descripcion = sConcepto,
                        .Importe = sImporte,
                        .Observaciones = Fecha,
                        .ExtraNumerico1 = 0,
                        .Unidades = "NO APLICA",
                        .IvaPorciento = 0,
                        .IvaImporte = 0
                    }

                    If Not IsRefoundCashConcept(detail.Identificacion) AndAlso detail.Importe <> 0 Then
                        Prefactura.Detalle.Add(detail)
                        Prefactura.Subtotal += sImporte
                    End If
                End If
            Catch ex As Exception
                Dim sMensaje As String = String.Format("CLS_GalbedexOnQBAL.AddInvoiceDetail: {0}", ex.Message)
                System.Console.WriteLine(sMensaje)
                Throw New Exception(sMensaje)
            End Try
        End Sub

        ''' <summary>
        ''' Hilton variant. Only positive numeric amounts are handled, so refunds and blank amounts
        ''' are dropped without a message. The concept is cut at the first [ and at the first comma,
        ''' and up to 20 cleaned characters are matched against the in-memory catalog. Unlike
        ''' AddInvoiceDetail, IVA rows add to TotalIva, EXE1 and EXES1 get no separate handling, and
        ''' lines get no IvaPorciento or IvaImporte.
        ''' </summary>
        Private Sub AddInvoiceDetailHilton(ByVal sConcepto As String, ByVal sImporte As String, Fecha As String, ByVal Prefactura As CLS_OperacionInfo)
            Try
                Dim dImporte As Double = 0
                If Not String.IsNullOrEmpty(sImporte.Trim) AndAlso IsNumeric(sImporte.Trim) Then
                    dImporte = sImporte
                End If
                ' Mid is 1-based and IndexOf is 0-based, so Mid(s, 1, IndexOf) keeps exactly the
                ' characters before the mark. For example, ROOM TAX, CITY [XFR] becomes ROOM TAX,
                ' CITY, and then ROOM TAX after the comma cut. A bracket or comma in the very
                ' first position is left in place.
                If sConcepto.IndexOf("[") > 0 Then
                    sConcepto = Mid(sConcepto, 1, sConcepto.IndexOf("[")).Trim
                End If
                If sConcepto.IndexOf(",") > 0 Then
                    sConcepto = Mid(sConcepto, 1, sConcepto.IndexOf(",")).Trim
                End If

                If dImporte > 0 Then
                    Dim sConceptoPartial As String = CoreFoundation.eBook.ModFunciones.CaracteresPermitidos(sConcepto)

                    ' Here up to 20 characters are matched, against 6 in the other CSV paths, so a
                    ' concept must share a longer prefix with a catalog code to match.
                    Dim rows() As DataRow = dtCatalagoProductos.Select(String.Format("CodigoProducto LIKE '{0}%'", PROCNASA.Funciones.sqlEscape(Mid(sConceptoPartial, 1, 20))))
                    If Not rows Is Nothing AndAlso rows.Length > 0 Then
                        Dim sClaveCatalago As String = rows(0)("clave").ToString()
                        Dim iTipoCuenta As Int16 = Convert.ToInt16(IIf(IsDBNull(rows(0)("TipoCuenta").ToString), "0", If(String.IsNullOrEmpty(rows(0)("TipoCuenta").ToString), "0", rows(0)("TipoCuenta").ToString)))

                        If sClaveCatalago = "ISH" Then
                            Prefactura.ISHImporte += sImporte
                        ElseIf sClaveCatalago = "IVA" Then
                            Prefactura.TotalIva += sImporte
                        ElseIf sClaveCatalago = "EXE" Or sClaveCatalago = "EXES" Then
                            Prefactura.ExtraNumerico1 += sImporte
                        ElseIf sClaveCatalago <> "ISH" And sClaveCatalago <> "IVA" And sClaveCatalago <> "EXE" And sClaveCatalago <> "EXES" And sClaveCatalago <> "TOTAL" Then
                            ' Units come from the catalog's Medida column, falling back to No
                            ' Aplica.
                            Dim detail As New CLS_OperacionDetalleInfo With {
                                .Cantidad = 1,
                                .Identificacion = rows(0)("clave").ToString,
                                .ValorUnitario = sImporte,
                                .Descripcion = rows(0)("descripcion").ToString,
                                .Observaciones = Fecha,
                                .ExtraNumerico1 = CDec(rows(0)("GeneraISH").ToString),
                                .Unidades = IIf(Not String.IsNullOrEmpty(rows(0)("Medida").ToString.Trim()), rows(0)("Medida").ToString.Trim(), "No Aplica")
                            }

                            ' Types 0 to 2 follow the same arithmetic as AddInvoiceDetail: at 16
                            ' percent, a type 1 amount of 116 becomes 100, with 16 added to
                            ' TotalIva. Type 3 and any other value keep the amount unchanged, with
                            ' no IVA.
                            If iTipoCuenta = 0 Then
                                detail.Importe = sImporte
                            ElseIf iTipoCuenta = 1 Then
                                detail.Importe = sImporte / (1 + (Prefactura.TasaIva / 100))
                                detail.ValorUnitario = detail.Importe
                                Prefactura.TotalIva += (detail.Importe * (Prefactura.TasaIva / 100))
                            ElseIf iTipoCuenta = 2 Then
                                detail.Importe = sImporte / (1 + (Prefactura.TasaIva / 100) + (Prefactura.ExtraNumerico2 / 100))
                                detail.ValorUnitario = detail.Importe
                                Prefactura.TotalIva += (detail.Importe * (Prefactura.TasaIva / 100))
                                Prefactura.ExtraNumerico1 += (detail.Importe * (Prefactura.ExtraNumerico2 / 100))
                            Else
                                detail.Importe = sImporte
                            End If
                            ' There is no zero test here. Amounts that reach this point are
                            ' positive, and dividing them keeps them positive.
                            If Not IsRefoundCashConcept(detail.Identificacion) Then
                                Prefactura.Detalle.Add(detail)
                                Prefactura.Subtotal += detail.Importe
                            End If
                        End If
                    Else
                        Dim detail As New CLS_OperacionDetalleInfo With {
                            .Cantidad = 1,
                            .Identificacion = "",
                            .ValorUnitario = sImporte,
                            .Descripcion = sConcepto,
                            .Importe = sImporte,
                            .Observaciones = Fecha,
                            .ExtraNumerico1 = 0,
                            .Unidades = "No Aplica"
                        }
                        If Not IsRefoundCashConcept(detail.Identificacion) Then
                            Prefactura.Detalle.Add(detail)
                            Prefactura.Subtotal += sImporte
                        End If
                    End If
                End If

            Catch ex As Exception
                Dim sMensaje As String = String.Format("CLS_GalbedexOnQBAL.AddInvoiceDetail: {0}", ex.Message)
                System.Console.WriteLine(sMensaje)
                Throw New Exception(sMensaje)
            End Try
        End Sub

        ''' <summary>
        ''' Returns True when the configuration's detail table has a row whose ClaveProducto equals
        ''' the given clave exactly, with the clave escaped for the filter. An empty or missing
        ''' table, or no match, returns False because the function reaches its end without a Return.
        ''' The table is fetched again on every call.
        ''' </summary>
        Private Function IsRefoundCashConcept(ByVal ClaveProducto As String) As Boolean
            Try
                Dim dt As DataTable = GetDetailsTable()
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim rows() As DataRow = dt.Select(String.Format("ClaveProducto = '{0}'", PROCNASA.Funciones.sqlEscape(ClaveProducto)), "", DataViewRowState.CurrentRows)
                    If Not rows Is Nothing AndAlso rows.Length > 0 Then
                        Return True
                    End If
                End If
            Catch ex As Exception
                Dim sMensaje As String = String.Format("CLS_GalbedexOnQBAL.IsRefoundCashConcept: {0}", ex.Message)
                System.Console.WriteLine(sMensaje)
                Throw New Exception(sMensaje)
            End Try
        End Function
#End Region

#Region "Tampico"
        ''' <summary>
        ''' Imports a CSV with a different column layout. Dates are in columns 5 and 9, guest text
        ''' in 0 and 2, and concept and amount in 36 and 37. Lines are built inline rather than
        ''' through AddInvoiceDetail. The pre-invoice is saved and the file moved only when at least
        ''' one line results; an empty file shows a message instead.
        ''' </summary>
        Public Function GetDataXLSTampico(ByVal fileInfo As FileInfo) As CLS_OperacionInfo

            Dim result As CLS_OperacionInfo = Nothing

            Dim dtArchivoCSV As DataTable = PROCNASA.BusinessLayer.CLS_Excel.GetCSVFileData(fileInfo.FullName)
            Dim oTableCatalog As New CoreFoundation.eBOOK.BusinessLayer.CLS_BookDataset("eProduct")
            dtCatalagoProductos = oTableCatalog.HeaderTable

            Dim RenvovikOnQConfigInfo As CLS_GalbedexOnQInfo

            If Not dtArchivoCSV Is Nothing AndAlso dtArchivoCSV.Rows.Count > 0 Then
                Dim oCLS_GalbedexOnQBAL As New CLS_GalbedexOnQBAL
                RenvovikOnQConfigInfo = oCLS_GalbedexOnQBAL.LoadGeneralConfiguracion()

                ' Reads the configuration book a second time, through another new instance, only
                ' to get the input folder.
                Dim sInputDirectory As String = New CLS_GalbedexOnQBAL().LoadGeneralConfiguracion().DirectorioDeEntrada
                gSystemConfig.InputDirectory = sInputDirectory
                sInputDirectory = PROCNASA.Funciones.mod_path_(sInputDirectory.Trim)
                If Not Directory.Exists(sInputDirectory) Then
                    MessageBox.Show("No existe el Directorio de Entrada para los Archivos CSV: " & sInputDirectory)
                    Exit Function
                End If

                Dim oPrefactura As New CLS_OperacionInfo
                oPrefactura.FechaFactura = Now()
                oPrefactura.FormaPago = "PAGO EN UNA SOLA EXHIBICIÓN"
                oPrefactura.CondicionesPago = "UNA SOLA EXHIBICION"
                oPrefactura.MetodoPago = "EFECTIVO"
                oPrefactura.Moneda = "MXN"
                oPrefactura.Paridad = 1
                Dim FechaInicial As DateTime
                If Not IsDBNull(dtArchivoCSV.Rows(0)(5)) Then
                    If IsDate(comprobarFechaInicial(Split(dtArchivoCSV.Rows(0)(5).ToString.Trim, "/"))) Then
                        FechaInicial = comprobarFechaInicial(Split(dtArchivoCSV.Rows(0)(5).ToString.Trim, "/"))
                    Else
                        FechaInicial = Today()
                    End If
                Else
                    FechaInicial = Today()
                End If

                Dim FechaFinal As DateTime
                If Not IsDBNull(dtArchivoCSV.Rows(0)(9)) Then
                    If IsDate(comprobarFechaFinal(Split(dtArchivoCSV.Rows(0)(9).ToString.Trim, "/"))) Then
                        FechaFinal = comprobarFechaFinal(Split(dtArchivoCSV.Rows(0)(9).ToString.Trim, "/"))
                    Else
                        FechaFinal = Today()
                    End If
                Else
                    FechaFinal = Today()
                End If

                oPrefactura.TasaIva = RenvovikOnQConfigInfo.IVA
                oPrefactura.ISHPorciento = RenvovikOnQConfigInfo.ISH
                oPrefactura.ExtraNumerico2 = RenvovikOnQConfigInfo.TipoCuenta

                oPrefactura.Observaciones1 = "HOSPEDAJE DEL " & FechaInicial.Day & " " & UCase(MonthName(FechaInicial.Month)) & " AL " & FechaFinal.Day & " " & UCase(MonthName(FechaFinal.Month))
                oPrefactura.Observaciones2 = dtArchivoCSV.Rows(0)(0).ToString.Trim
                oPrefactura.Observaciones3 = dtArchivoCSV.Rows(0)(2).ToString.Trim
                oPrefactura.Observaciones4 = dtArchivoCSV.Rows(0)(5).ToString.Trim
                oPrefactura.Observaciones5 = dtArchivoCSV.Rows(0)(9).ToString.Trim
                ' Column 38 decides where the order number is: column 39 when it says FACTURA,
                ' column 41 for anything else.
                If dtArchivoCSV.Rows(0)(38).ToString.Trim = "FACTURA" Then
                    oPrefactura.NumeroOrden = dtArchivoCSV.Rows(0)(39).ToString.Trim
                Else
                    oPrefactura.NumeroOrden = dtArchivoCSV.Rows(0)(41).ToString.Trim
                End If

                Dim bAddData As Boolean = True
                For Each dr As DataRow In dtArchivoCSV.Rows
                    ' Rows with an empty concept in column 36 are skipped. Rows whose amount in
                    ' column 37 is blank, non-numeric, zero or negative are skipped as well.
                    If Not String.IsNullOrEmpty(dr(36).ToString.Trim) Then
                        Dim dImporte As Double = 0
                        If Not String.IsNullOrEmpty(dr(37).ToString.Trim) AndAlso IsNumeric(dr(37).ToString.Trim) Then
                            dImporte = dr(37)
                        End If
                        If dImporte > 0 Then
                            Dim sConceptoPartial As String = CoreFoundation.eBook.ModFunciones.CaracteresPermitidos(dr(36).ToString.Trim)

                            ' The first six cleaned characters are used as a CodigoProducto
                            ' prefix, escaped the same way as in the other paths.
                            Dim rows() As DataRow = dtCatalagoProductos.Select("CodigoProducto LIKE '" & PROCNASA.Funciones.sqlEscape(Mid(sConceptoPartial, 1, 6)) & "%'")
                            If Not rows Is Nothing AndAlso rows.Length > 0 Then
                                Dim sClaveCatalago As String = rows(0)("clave").ToString()
                                Dim iTipoCuenta As Int16 = Convert.ToInt16(IIf(IsDBNull(rows(0)("TipoCuenta").ToString), "0", If(String.IsNullOrEmpty(rows(0)("TipoCuenta").ToString), "0", rows(0)("TipoCuenta").ToString)))

                                If sClaveCatalago = "ISH" Then
                                    ' ISH, IVA, EXE and EXES add the raw CSV amount to their
                                    ' totals, the same way AddInvoiceDetailHilton does, and TOTAL
                                    ' is ignored.
                                    oPrefactura.ISHImporte += dr(37)
                                ElseIf sClaveCatalago = "IVA" Then
                                    oPrefactura.TotalIva += dr(37)
                                ElseIf sClaveCatalago = "EXE" Or sClaveCatalago = "EXES" Then
                                    oPrefactura.ExtraNumerico1 += dr(37)
                                ElseIf sClaveCatalago <> "ISH" And sClaveCatalago <> "IVA" And sClaveCatalago <> "EXE" And sClaveCatalago <> "EXES" And sClaveCatalago <> "TOTAL" Then ' Hay que validar el Clave: EX
                                    Dim detail As New CLS_OperacionDetalleInfo With {
                                        .Cantidad = 1,
                                        .Identificacion = rows(0)("clave").ToString,
                                        .ValorUnitario = dr(37),
                                        .Descripcion = rows(0)("descripcion").ToString,
                                        .ExtraNumerico1 = CDec(rows(0)("GeneraISH").ToString),
                                        .Unidades = "No Aplica"
                                    }
                                    ' Here type 1 subtracts IVA from the gross amount rather than
                                    ' dividing by it: at 16 percent, 116 gives Importe 116 - 18.56
                                    ' = 97.44 and adds 18.56 to TotalIva. Type 2 subtracts both
                                    ' percentages but adds only the extra part to ExtraNumerico1,
                                    ' and adds nothing to TotalIva. ValorUnitario keeps the gross
                                    ' amount for every type.
                                    If iTipoCuenta = 0 Then
                                        detail.Importe = dr(37)
                                    ElseIf iTipoCuenta = 1 Then
                                        detail.Importe = dr(37) - (Convert.ToDouble(dr(37)) * (oPrefactura.TasaIva / 100))
                                        oPrefactura.TotalIva += Convert.ToDouble(dr(37)) * (oPrefactura.TasaIva / 100)
                                    ElseIf iTipoCuenta = 2 Then
                                        detail.Importe = dr(37) - (Convert.ToDouble(dr(37)) * (oPrefactura.TasaIva / 100)) - (Convert.ToDouble(dr(37)) * (oPrefactura.ExtraNumerico2 / 100))
                                        oPrefactura.ExtraNumerico1 += Convert.ToDouble(dr(37)) * (oPrefactura.ExtraNumerico2 / 100)
                                    Else
                                        detail.Importe = dr(37)
                                    End If

                                    ' The counter reaches the row count only after every exclusion
                                    ' row has been compared and none had the same ClaveProducto.
                                    ' Only then, or when the table has no rows, is the line added.
                                    Dim i As Integer = 0
                                    For Each rowCuentas As DataRow In oCLS_GalbedexOnQBAL.GetDetailsTable().Rows
                                        If rowCuentas("ClaveProducto") <> detail.Identificacion And detail.Cantidad > 0 Then
                                            i = i + 1
                                            If rowCuentas.Table.Rows.Count = i Then
                                                oPrefactura.Detalle.Add(detail)
                                                oPrefactura.Subtotal += dr(37)
                                            End If
                                        End If
                                    Next
                                    ' GetDetailsTable is requested a second time for this line, to
                                    ' handle an empty exclusion table, where the loop above never
                                    ' runs.
                                    If oCLS_GalbedexOnQBAL.GetDetailsTable().Rows.Count = 0 Then
                                        oPrefactura.Detalle.Add(detail)
                                        oPrefactura.Subtotal += dr(37)
                                    End If
                                    i = 0
                                End If
                            Else
                                ' An unmatched concept becomes a line without IVA, using the
                                ' file's text and an empty Identificacion, and it passes through
                                ' the same counter check.
                                Dim detail As New CLS_OperacionDetalleInfo With {
                                    .Cantidad = 1,
                                    .Identificacion = "",
                                    .ValorUnitario = dr(37),
                                    .Descripcion = dr(36).ToString.Trim,
                                    .Importe = dr(37),
                                    .ExtraNumerico1 = 0,
                                    .Unidades = "No Aplica"
                                }
                                Dim i As Integer = 0
                                For Each rowCuentas As DataRow In oCLS_GalbedexOnQBAL.GetDetailsTable().Rows
                                    If rowCuentas("ClaveProducto") <> detail.Identificacion And detail.Cantidad > 0 Then
                                        i = i + 1
                                        If rowCuentas.Table.Rows.Count = i Then
                                            oPrefactura.Detalle.Add(detail)
                                            oPrefactura.Subtotal += dr(37)
                                        End If
                                    End If
                                Next
                                If oCLS_GalbedexOnQBAL.GetDetailsTable().Rows.Count = 0 Then
                                    oPrefactura.Detalle.Add(detail)
                                    oPrefactura.Subtotal += dr(37)
                                End If
                                i = 0
                            End If
                        End If
                    End If
                Next

                If bAddData AndAlso oPrefactura.Detalle.Count > 0 Then
                    oPrefactura.TotalImporte = oPrefactura.Subtotal + oPrefactura.ISHImporte + oPrefactura.TotalIva

                    Dim oSerie As New CLS_SerieInfo
                    Dim oSerieBAL As New CLS_SerieBAL
                    ' The configuration is read twice more here to get the Serie, and these BALs
                    ' are given no ConnectionString.
                    oSerie = oSerieBAL.GetSeriesBySerie(IIf(Not IsDBNull(oCLS_GalbedexOnQBAL.LoadGeneralConfiguracion().Serie.ToString), oCLS_GalbedexOnQBAL.LoadGeneralConfiguracion().Serie.ToString, oSerieBAL.GetSerie(1)))

                    Dim osucursal As New CLS_SurcursalInfo
                    Dim osucursalBAL As New CLS_SucursalBAL
                    osucursal = osucursalBAL.GetSucursal(1)

                    oPrefactura.BookId = oSerie.BookId
                    oPrefactura.Sucursal = osucursal

                    Dim oOperacionBAL As New CLS_OperacionBAL
                    oOperacionBAL.Save(oSerie, oPrefactura)

                    ' sInputDirectory is already trimmed and passed through mod_path_, so
                    ' Procesados is created inside the input folder.
                    Dim sDestinationFolder As String = sInputDirectory & "Procesados\"
                    If Not Directory.Exists(sDestinationFolder) Then
                        Directory.CreateDirectory(sDestinationFolder)
                    End If

                    Dim newFullFileName As String = Path.Combine(sDestinationFolder, fileInfo.Name)
                    If File.Exists(newFullFileName) Then
                        File.Delete(newFullFileName)
                    End If

                    File.Move(fileInfo.FullName, newFullFileName)
                End If
            Else
                'Esto se hace para que no se Habra y no Marque Error
                MessageBox.Show("El archivo: " & fileInfo.Name & " no se pudo abrir o no tiene registros")
            End If

            Return result
        End Function

        ''' <summary>
        ''' Rebuilds a date string from the parts of a text split on "/". When the third part is
        ''' longer than four characters, such as a year followed by a time, the first two parts keep
        ''' their order; otherwise they are swapped. Single-digit parts get a leading zero, and only
        ''' the first four characters of the third part are kept. CDate then parses the result with
        ''' the current culture. For example, 3/5/2024 becomes 05/03/2024, while 3/5/2024 10:00
        ''' becomes 03/05/2024.
        ''' </summary>
        Public Function comprobarFechaInicial(ByVal FechaInicialArray As Array) As Date
            Dim FechaInicial As String = ""
            Try
                If FechaInicialArray(2).ToString().Length > 4 Then
                    If FechaInicialArray(0).ToString().Length < 2 Then
                        FechaInicial += "0" & FechaInicialArray(0).ToString() & "/"
                    Else
                        FechaInicial += FechaInicialArray(0).ToString() & "/"
                    End If

                    If FechaInicialArray(1).ToString().Length < 2 Then
                        FechaInicial += "0" & FechaInicialArray(1).ToString() & "/"
                    Else
                        FechaInicial += FechaInicialArray(1).ToString() & "/"
                    End If

                    FechaInicial &= Mid(FechaInicialArray(2).ToString(), 1, 4)
                Else

                    If FechaInicialArray(1).ToString().Length < 2 Then
                        FechaInicial += "0" & FechaInicialArray(1).ToString() & "/"
                    Else
                        FechaInicial += FechaInicialArray(1).ToString() & "/"
                    End If

                    If FechaInicialArray(0).ToString().Length < 2 Then
                        FechaInicial += "0" & FechaInicialArray(0).ToString() & "/"
                    Else
                        FechaInicial += FechaInicialArray(0).ToString() & "/"
                    End If

                    FechaInicial += Mid(FechaInicialArray(2).ToString(), 1, 4)
                End If

                Return CDate(FechaInicial)
            Catch ex As Exception
                ' Fewer than three parts, or text that CDate cannot parse, land in this catch and
                ' yield Today, so callers always receive a date.
                Return Today
            End Try
        End Function

        ''' <summary>
        ''' Applies the same rebuilding rules as comprobarFechaInicial to the departure date, with
        ''' the same fallback to Today.
        ''' </summary>
        Public Function comprobarFechaFinal(ByVal FechaFinalArray As Array) As Date
            Dim FechaFinal As String = ""
            Try
                If FechaFinalArray(2).ToString().Length > 4 Then
                    If FechaFinalArray(0).ToString().Length < 2 Then
                        FechaFinal += "0" & FechaFinalArray(0).ToString() & "/"
                    Else
                        FechaFinal += FechaFinalArray(0).ToString() & "/"
                    End If

                    If FechaFinalArray(1).ToString().Length < 2 Then
                        FechaFinal += "0" & FechaFinalArray(1).ToString() & "/"
                    Else
                        FechaFinal += FechaFinalArray(1).ToString() & "/"
                    End If

                    FechaFinal &= Mid(FechaFinalArray(2).ToString(), 1, 4)
                Else

                    If FechaFinalArray(1).ToString().Length < 2 Then
                        FechaFinal += "0" & FechaFinalArray(1).ToString() & "/"
                    Else
                        FechaFinal += FechaFinalArray(1).ToString() & "/"
                    End If

                    If FechaFinalArray(0).ToString().Length < 2 Then
                        FechaFinal += "0" & FechaFinalArray(0).ToString() & "/"
                    Else
                        FechaFinal += FechaFinalArray(0).ToString() & "/"
                    End If

                    FechaFinal &= Mid(FechaFinalArray(2).ToString, 1, 4)
                End If

                Return CDate(FechaFinal)
            Catch ex As Exception
                Return Today
            End Try
        End Function
#End Region

#Region "Metodos para leer archivo XML"

        ''' <summary>
        ''' Imports one XML folio. EFACTURA_HEADER supplies the receiver, the stay and the reference
        ''' numbers, and TRANS supplies charges and payments. Charges cancelled by a matching
        ''' opposite entry are skipped, and the rest go through AddInvoiceDetail; PAYMNT entries
        ''' decide the payment code. On any error the file is moved to the error folder, the error
        ''' is logged and the function returns False. It is declared without As, so it returns an
        ''' Object holding True or False.
        ''' </summary>
        Public Function ImportXML(ByVal fileInfo As FileInfo, ByVal RenvovikOnQConfigInfo As CLS_GalbedexOnQInfo)
            Try
                Dim dtDataEncabezado As DataTable = Nothing
                Dim dtDataTransacciones As DataTable = Nothing
                Dim sVauchersCuentas As Boolean = False
                ' The parameter hides the field of the same name, so a configuration loaded here
                ' is used for this call only and is not cached.
                If RenvovikOnQConfigInfo Is Nothing Then RenvovikOnQConfigInfo = LoadGeneralConfiguracion()

                Dim oTableCatalog As New CoreFoundation.eBOOK.BusinessLayer.CLS_BookDataset("eProduct")
                dtCatalagoProductos = oTableCatalog.HeaderTable

                ' A zero-length file skips parsing and leaves both tables Nothing. The first
                ' header access below then throws, and the catch moves the file to the error
                ' folder.
                If Not fileInfo Is Nothing AndAlso fileInfo.Length > 0 Then

                    Dim newFullFileName As New FileInfo(fileInfo.FullName)
                    Dim ds As New DataSet()
                    ' DTDs are ignored and no resolver is set, so the reader fetches no external
                    ' resources. InferTypedSchema lets values such as amounts come back typed
                    ' rather than as plain text.
                    Dim xmlSettings As New System.Xml.XmlReaderSettings With {.DtdProcessing = System.Xml.DtdProcessing.Ignore, .XmlResolver = Nothing}
                    Using xmlReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(newFullFileName.FullName, xmlSettings)
                        ds.ReadXml(xmlReader, XmlReadMode.InferTypedSchema)
                    End Using

                    If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
                        ' A missing header table leaves dtDataEncabezado as Nothing, and the first
                        ' header access throws into the catch. Only a missing TRANS table gets its
                        ' own message.
                        dtDataEncabezado = ds.Tables("EFACTURA_HEADER")
                        dtDataTransacciones = ds.Tables("TRANS")

                        If dtDataTransacciones Is Nothing Then
                            Throw New Exception("El archivo especificado no contiene detalle de transacciones (Tabla TRANS)")
                        End If
                    End If
                End If

                ' The file name, split on underscores, must have at least seven parts. Part 5
                ' prefixes the control number and fills Observaciones10, and part 6, up to its
                ' first dot, fills Observaciones9. For example, A_B_C_D_E_123_456.xml gives 123
                ' and 456.
                Dim nombreX As String() = fileInfo.Name.Split("_")
                Dim oPrefactura As New CLS_OperacionInfo

                oPrefactura.FechaFactura = Now()
                oPrefactura.FormaPago = "PAGO EN UNA SOLA EXHIBICIÓN"
                oPrefactura.CondicionesPago = "UNA SOLA EXHIBICION"
                ' A provisional value. MetodoPago is rebuilt from the PAYMNT entries below and
                ' falls back to 99 when none qualifies.
                oPrefactura.MetodoPago = "99"
                If dtDataEncabezado.Columns.Contains("Currency_Code") Then oPrefactura.Moneda = dtDataEncabezado.Rows(0)("Currency_Code").ToString.Trim()
                oPrefactura.Paridad = 1
                'Datos del Cliente
                If dtDataEncabezado.Columns.Contains("rfc") Then oPrefactura.Receptor.Rfc = dtDataEncabezado.Rows(0)("rfc").ToString.Trim()
                oPrefactura.Observaciones9 = nombreX(6).Split(".")(0)
                If dtDataEncabezado.Columns.Contains("guest_email") Then oPrefactura.Receptor.Email = dtDataEncabezado.Rows(0)("guest_email").ToString.Trim()
                ' Receiver data is filled from the first client whose RFC matches. With no match,
                ' only NombreComercial is set, to a notice, and everything else stays as the
                ' header left it.
                If oPrefactura.Receptor.Rfc.Trim <> "" Then
                    'Buscamos el Cliente para Cargar los Datos
                    Dim oClientMaster As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                    Dim oClientInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo()
                    oClientInfo.RFC = oPrefactura.Receptor.Rfc
                    Dim ListaClientes = oClientMaster.FindBy(oClientInfo)
                    If Not IsNothing(ListaClientes) AndAlso ListaClientes.Count > 0 Then
                        oPrefactura.Receptor.RazonSocial = ListaClientes(0).RazonSocial
                        oPrefactura.Receptor.NombreComercial = ListaClientes(0).NombreComercial
                        oPrefactura.Receptor.DomicilioFical.Calle = ListaClientes(0).Calle
                        oPrefactura.Receptor.DomicilioFical.Colonia = ListaClientes(0).Colonia
                        oPrefactura.Receptor.DomicilioFical.noExterior = ListaClientes(0).NoExterior
                        oPrefactura.Receptor.DomicilioFical.Municipio = ListaClientes(0).Municipio
                        oPrefactura.Receptor.DomicilioFical.Estado = ListaClientes(0).Estado
                        oPrefactura.Receptor.DomicilioFical.Pais = ListaClientes(0).Pais
                        oPrefactura.Receptor.DomicilioFical.CodigoPostal = ListaClientes(0).CodigoPostal
                        oPrefactura.Receptor.ClaveCliente = ListaClientes(0).ClaveCliente
                    Else
                        oPrefactura.Receptor.NombreComercial = "No existe cliente."
                    End If
                End If
                Dim FechaInicial As DateTime
                If dtDataEncabezado.Columns.Contains("arrival_date") Then
                    If Not IsDBNull(dtDataEncabezado(0)("arrival_date")) Then
                        If IsDate(comprobarFechaInicial(Split(dtDataEncabezado(0)("arrival_date").ToString.Trim, "/"))) Then
                            FechaInicial = comprobarFechaInicial(Split(dtDataEncabezado(0)("arrival_date").ToString.Trim, "/"))
                        Else
                            FechaInicial = Today()
                        End If
                    Else
                        FechaInicial = Today()
                    End If
                Else
                    FechaInicial = Today()
                End If

                Dim FechaFinal As DateTime
                If dtDataEncabezado.Columns.Contains("departure_date") Then
                    If Not IsDBNull(dtDataEncabezado(0)("departure_date")) Then
                        If IsDate(comprobarFechaFinal(Split(dtDataEncabezado(0)("departure_date").ToString.Trim, "/"))) Then
                            FechaFinal = comprobarFechaFinal(Split(dtDataEncabezado(0)("departure_date").ToString.Trim, "/"))
                        Else
                            FechaFinal = Today()
                        End If
                    Else
                        FechaFinal = Today()
                    End If
                Else
                    FechaFinal = Today()
                End If

                oPrefactura.TasaIva = RenvovikOnQConfigInfo.IVA
                oPrefactura.ISHPorciento = RenvovikOnQConfigInfo.ISH
                oPrefactura.ExtraNumerico2 = RenvovikOnQConfigInfo.TipoCuenta

                ' Compared as a number here, while AddInvoiceDetail receives the same value and
                ' compares it as the text "0".
                If RenvovikOnQConfigInfo.TipoBusqueda = 0 Then
                    oPrefactura.Observaciones1 = String.Format("HOSPEDAJE DEL {0} {1} AL {2} {3}", FechaInicial.Day, UCase(MonthName(FechaInicial.Month)), FechaFinal.Day, UCase(MonthName(FechaFinal.Month)))
                Else
                    oPrefactura.Observaciones1 = ""
                End If


                Dim sNombreHuesped As String = ""
                Dim sApellidoPaterno As String = ""

                If dtDataEncabezado.Columns.Contains("guest_lastname") Then sApellidoPaterno = dtDataEncabezado.Rows(0)("guest_lastname").ToString.Trim
                If dtDataEncabezado.Columns.Contains("guest_firstname") Then sNombreHuesped = dtDataEncabezado.Rows(0)("guest_firstname").ToString.Trim

                oPrefactura.Observaciones2 = String.Format("{0} {1}", sApellidoPaterno, sNombreHuesped)
                If dtDataEncabezado.Columns.Contains("room_id") Then oPrefactura.Observaciones3 = dtDataEncabezado.Rows(0)("room_id").ToString.Trim
                ' Without an arrival_date column, today's date is written as MMddyyyy digits, for
                ' example 03152024 for 15 March 2024, when the culture's date separator is /.
                oPrefactura.Observaciones4 = If(dtDataEncabezado.Columns.Contains("arrival_date"), dtDataEncabezado.Rows(0)("arrival_date").ToString.Trim, Today.ToString("MM/dd/yyyy").Replace("/", ""))
                oPrefactura.Observaciones5 = If(dtDataEncabezado.Columns.Contains("departure_date"), dtDataEncabezado.Rows(0)("departure_date").ToString.Trim, Today.ToString("MM/dd/yyyy").Replace("/", ""))
                ' The control number and the order number are the same text: file part 5, then
                ' confirmation_num, a literal 0 and room_id. For example, part 123, confirmation
                ' 98765 and room 204 give 123987650204.
                If dtDataEncabezado.Columns.Contains("confirmation_num") Then oPrefactura.NumeroControl = nombreX(5).ToString() & dtDataEncabezado.Rows(0)("confirmation_num").ToString.Trim() & "0" & dtDataEncabezado.Rows(0)("room_id").ToString.Trim()
                If dtDataEncabezado.Columns.Contains("confirmation_num") Then oPrefactura.NumeroOrden = nombreX(5).ToString() & dtDataEncabezado.Rows(0)("confirmation_num").ToString.Trim() & "0" & dtDataEncabezado.Rows(0)("room_id").ToString.Trim()

                ' For house accounts without confirmation_num, the number is file part 5, then
                ' house_acct, then the current time as yyyyMMddHHmmss, for example 123 followed by
                ' H77 and 20240315143005. The house account also replaces Observaciones3.
                If dtDataEncabezado.Columns.Contains("confirmation_num") = False And dtDataEncabezado.Columns.Contains("house_acct") Then
                    oPrefactura.NumeroControl = nombreX(5).ToString() & dtDataEncabezado.Rows(0)("house_acct").ToString.Trim() & DateTime.Now.Year.ToString("0000") & DateTime.Now.Month.ToString("00") & DateTime.Now.Day.ToString("00") & DateTime.Now.Hour.ToString("00") & DateTime.Now.Minute.ToString("00") & DateTime.Now.Second.ToString("00")
                    oPrefactura.NumeroOrden = oPrefactura.NumeroControl
                    oPrefactura.Observaciones3 = dtDataEncabezado.Rows(0)("house_acct").ToString.Trim
                End If


                oPrefactura.Observaciones10 = nombreX(5).ToString()

                For Each dr As DataRow In dtDataTransacciones.Rows
                    ' Looks for a later entry (a higher entry_id) with the same trans_id and
                    ' accounting_id_desc and the negative form of this row's amount: for +500 it
                    ' seeks -500, and for -500 it seeks another -500. Finding any such entry marks
                    ' this row as reversed.
                    Dim sFilter As String = String.Format("trans_id = {0}  and accounting_id_desc = '{1}' and ledger_entry_amount={2} AND entry_id>{3}",
                                                          dr("trans_id").ToString.Trim(),
                                                          PROCNASA.Funciones.sqlEscape(dr("accounting_id_desc").ToString.Trim()),
                                                          If(dr("ledger_entry_amount") < 0, dr("ledger_entry_amount").ToString.Trim(), (dr("ledger_entry_amount") * -1).ToString.Trim()),
                                                          dr("entry_id").ToString.Trim())
                    Dim vRows As DataRow() = dtDataTransacciones.Select(sFilter)
                    ' A reversal (a negative row whose opposite amount an earlier entry carries) is
                    ' skipped too, as its charge was.
                    Dim sFilterReverso As String = String.Format("trans_id = {0}  and accounting_id_desc = '{1}' and ledger_entry_amount={2} AND entry_id<{3}",
                                                          dr("trans_id").ToString.Trim(),
                                                          PROCNASA.Funciones.sqlEscape(dr("accounting_id_desc").ToString.Trim()),
                                                          (dr("ledger_entry_amount") * -1).ToString.Trim(),
                                                          dr("entry_id").ToString.Trim())
                    ' For example, suppose entry 1 is +500 and entry 2 is -500 on the same
                    ' transaction and account. Entry 1 is skipped because of the later -500, and
                    ' entry 2 because of the earlier +500, so neither reaches the invoice. PAYMNT
                    ' rows never become lines.
                    If (vRows Is Nothing OrElse vRows.Length <= 0) AndAlso Not (dr("ledger_entry_amount") < 0 AndAlso dtDataTransacciones.Select(sFilterReverso).Length > 0) Then

                        If Not (dr("entry_type").ToString.Trim.ToUpper = "PAYMNT") Then
                            AddInvoiceDetail(dr("trans_desc").ToString.Trim, dr("ledger_entry_amount").ToString.Trim, dr("bus_date").ToString.Trim, oPrefactura, RenvovikOnQConfigInfo.TipoBusqueda)
                        End If

                    End If

                    ' Checked for every row, reversed or not. A single DIRECT BILL entry switches
                    ' the series to SerieCXC and, below, sets the CFDI method to PPD.
                    If dr("trans_desc").ToString.Trim = "DIRECT BILL" Then sVauchersCuentas = True

                    'Si es Clave de Tarjeta de Credito llenar Numero de Cuenta
                    If (dr("trans_desc").ToString.Trim.ToUpper = "CREDIT CARD") Then
                        ' NumCtaPago keeps this value. The MetodoPago set on the next line is
                        ' replaced when the payment pass rebuilds it below.
                        oPrefactura.NumCtaPago = String.Format("{0:0000}", dr("credit_card_id"))
                        oPrefactura.MetodoPago = "04"
                    End If
                Next

                oPrefactura.MetodoPago = ""
                Dim sFilterPayMnt As String = "entry_type = 'PAYMNT'"
                Dim drPayMnt() As DataRow = dtDataTransacciones.Select(sFilterPayMnt)
                For Each dr As DataRow In drPayMnt
                    ' For each PAYMNT entry, looks for an entry with the opposite amount on the
                    ' same transaction and account. The first payment without such a counterpart
                    ' supplies its code from GetClaveMetododePago and ends the loop, so at most
                    ' one code is used.
                    Dim sFilter As String = String.Format("trans_id = {0}  and accounting_id_desc = '{1}' and ledger_entry_amount=-{2}",
                                                  dr("trans_id").ToString.Trim(),
                                                  PROCNASA.Funciones.sqlEscape(dr("accounting_id_desc").ToString.Trim()),
                                                  dr("ledger_entry_amount").ToString.Trim())
                    Dim vRows As DataRow() = dtDataTransacciones.Select(sFilter)
                    If vRows Is Nothing OrElse vRows.Length <= 0 Then
                        oPrefactura.MetodoPago = oPrefactura.MetodoPago & If(oPrefactura.MetodoPago = "", "", ",")
                        oPrefactura.MetodoPago = oPrefactura.MetodoPago & GetClaveMetododePago(dr("trans_desc").ToString.Trim)
                        Exit For
                    End If
                Next
                ' When every payment had a counterpart, or there were no payments, the code falls
                ' back to 99.
                If oPrefactura.MetodoPago = String.Empty Then oPrefactura.MetodoPago = "99"

                If oPrefactura.Detalle.Count > 0 Then

                    ' Lines with the same Descripcion are merged into the first of them, which is
                    ' changed in place: Importe and IvaImporte are summed, and ValorUnitario is
                    ' set to the new Importe. For example, HABITACION lines of 100 and 150 become
                    ' one line of 250. Subtotal and TotalIva stay as accumulated, since the sums
                    ' do not change.
                    If RenvovikOnQConfigInfo.AgruparDetalle = 1 Then
                        Dim detallesAgrupado As New List(Of CLS_OperacionDetalleInfo)
                        For Each detalle As CLS_OperacionDetalleInfo In oPrefactura.Detalle
                            Dim agrupando As Boolean = False
                            ' idx is declared outside the loop, so it still points at the matching
                            ' line after Exit For.
                            Dim idx As Integer
                            For idx = 0 To detallesAgrupado.Count - 1
                                If detalle.Descripcion = detallesAgrupado(idx).Descripcion Then
                                    agrupando = True
                                    Exit For
                                End If
                            Next
                            If agrupando Then
                                detallesAgrupado(idx).Importe = detallesAgrupado(idx).Importe + detalle.Importe
                                detallesAgrupado(idx).IvaImporte = detallesAgrupado(idx).IvaImporte + detalle.IvaImporte
                                detallesAgrupado(idx).ValorUnitario = detallesAgrupado(idx).Importe
                            Else
                                detallesAgrupado.Add(detalle)
                            End If
                        Next
                        oPrefactura.Detalle.Clear()
                        For Each detalle As CLS_OperacionDetalleInfo In detallesAgrupado
                            oPrefactura.Detalle.Add(detalle)
                        Next
                    End If
                    oPrefactura.TotalImporte = oPrefactura.Subtotal + oPrefactura.ISHImporte + oPrefactura.TotalIva
                    Dim oSerie As New CLS_SerieInfo
                    Dim oSerieBAL As New CLS_SerieBAL With {.ConnectionString = ConnectionString}
                    ' The executable is looked for next to Application.StartupPath, as in the
                    ' configuration screen.
                    If File.Exists(String.Format("{0}InterfaseHilton.exe", PROCNASA.Funciones.mod_path_(Application.StartupPath))) Then
                        ' When the Hilton executable is present, DIRECT BILL folios use SerieCXC
                        ' and all others use Serie.
                        If sVauchersCuentas Then
                            oSerie = oSerieBAL.GetSeriesBySerie(IIf(Not IsDBNull(RenvovikOnQConfigInfo.SerieCXC.ToString), RenvovikOnQConfigInfo.SerieCXC.ToString, IIf(Not IsDBNull(RenvovikOnQConfigInfo.Serie.ToString), RenvovikOnQConfigInfo.Serie.ToString, oSerieBAL.GetSerie(1))))
                        Else
                            oSerie = oSerieBAL.GetSeriesBySerie(IIf(Not IsDBNull(RenvovikOnQConfigInfo.Serie.ToString), RenvovikOnQConfigInfo.Serie.ToString, oSerieBAL.GetSerie(1)))
                        End If
                    Else
                        oSerie = oSerieBAL.GetSeriesBySerie(RenvovikOnQConfigInfo.Serie.ToString)
                    End If
                    oPrefactura.Serie = oSerie

                    Dim osucursal As New CLS_SurcursalInfo
                    Dim osucursalBAL As New CLS_SucursalBAL With {.ConnectionString = ConnectionString}
                    osucursal = osucursalBAL.GetSucursal(1)
                    oPrefactura.BookId = oSerie.BookId
                    oPrefactura.Sucursal = osucursal

                    'Consultar si es serie de Publico general
                    If File.Exists(String.Format("{0}InterfaseHilton.exe", PROCNASA.Funciones.mod_path_(Application.StartupPath))) Then
                        ' The general-public series applies only when there is no DIRECT BILL and
                        ' the configured RFCPublicoGral text contains the receiver's RFC, ignoring
                        ' case. An empty RFC is contained in any text, so it also takes this path.
                        If sVauchersCuentas = False And RenvovikOnQConfigInfo.RFCPublicoGral.ToString.ToUpper.Contains(oPrefactura.Receptor.Rfc.ToString.ToUpper()) Then
                            oSerie = oSerieBAL.GetSeriesBySerie(IIf(Not IsDBNull(RenvovikOnQConfigInfo.SeriePublicoGral.ToString), RenvovikOnQConfigInfo.SeriePublicoGral.ToString, IIf(Not IsDBNull(RenvovikOnQConfigInfo.Serie.ToString), RenvovikOnQConfigInfo.Serie.ToString, oSerieBAL.GetSerie(1))))
                            oPrefactura.Serie = oSerie
                            'Revisar cual es el libro aperturado hoy
                            Dim bookid As Integer = MOD_Funciones.GetBookIdConcentrador("Hilton_FGRecepcion", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                            ' A non-positive id leaves the book id that came from the chosen
                            ' series.
                            If bookid > 0 Then
                                oPrefactura.BookId = bookid
                                oSerie.BookId = bookid
                            End If
                        End If
                    End If

                    Dim oOperacionBAL As New CLS_OperacionBAL With {.ConnectionString = ConnectionString}
                    ' For CFDI 3.3 and 4.0, FormaPago receives the payment code built above, and
                    ' MetodoPago becomes PPD for DIRECT BILL folios or PUE otherwise.
                    ' gGeneralConfig must already be loaded, which AddInvoiceDetail does when it
                    ' builds a catalog line.
                    If MOD_General.gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 OrElse MOD_General.gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        'La Forma de Pago son los Importes que fueron pagados: 99 = Otros (Por Definir)
                        'El Metodo de Pago son las formas o medios en que pagaron: EFECTIVO, TARJETA DE CREDITO, TARJETA DE DEBITO, VISA, MASTERCAR, AMEX, ETC) Tipo de Catalogo -> catMetodoPago
                        Dim sFormaPago As String = oPrefactura.FormaPago
                        Dim sMetodoPago As String = oPrefactura.MetodoPago
                        oPrefactura.FormaPago = sMetodoPago

                        If sVauchersCuentas Then
                            oPrefactura.MetodoPago = "PPD"
                        Else
                            oPrefactura.MetodoPago = "PUE"
                        End If
                    End If
                    ' The usage code is the same for every imported XML invoice.
                    oPrefactura.UsoCFDI = "G03" 'Gastos en general
                    oOperacionBAL.Save(oSerie, oPrefactura)
                End If

                'Guardar el archivo que se Proceso
                Dim newArchivoPDF As String = ""
                ' The destination folder is DirectorioDeSalida, then an underscore followed by
                ' year and month, then the series name. For example, for series A in March 2024
                ' the file goes to the _202403\A\ folder under the output folder.
                newArchivoPDF = String.Format("{0}{1}\{2}", PROCNASA.Funciones.mod_path_(RenvovikOnQConfigInfo.DirectorioDeSalida), Format(Now(), "_yyyyMM"), oPrefactura.Serie.Serie & "\")
                If Not Directory.Exists(newArchivoPDF) Then
                    Directory.CreateDirectory(newArchivoPDF)
                End If
                Dim newFullFileNamePDF As String = Path.Combine(newArchivoPDF, fileInfo.Name)
                ' Any file of the same name is deleted first, because File.Move throws when the
                ' destination already exists.
                If File.Exists(newFullFileNamePDF) Then
                    File.Delete(newFullFileNamePDF)
                End If
                File.Move(fileInfo.FullName, String.Format("{0}{1}", PROCNASA.Funciones.mod_path_(newArchivoPDF), fileInfo.Name))

                Return True
            Catch ex As Exception

                Dim Mensaje = (String.Format("ErrorImportacion: {0}: {1}", fileInfo.Name, ex.Message))
                ' The caught exception is replaced by a CoreException that carries both the
                ' original message and the message that includes the file name. This new exception
                ' is not rethrown.
                ex = New CoreException(ex.Message, Mensaje)

                'Pasar el  Archivo al error
                'Mover Factura al Error
                CoreException.CoreException_MoverArchivosImportacion_AError(fileInfo.Name, String.Format("{0}\error", PROCNASA.Funciones.mod_path_(RenvovikOnQConfigInfo.DirectorioDeSalida)))
                ' Error handling runs in this order: move the file into the error folder under
                ' DirectorioDeSalida, record a bitácora entry for the current user, write to the
                ' Application event log under the source InterfazXMLOnQ, and return False instead
                ' of throwing.
                Dim m_BitacoraBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                m_BitacoraBAL.PushBitacora(PROCNASA.GLOBAL.gUsuario.ID, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.ErrorImportacion, Mensaje)
                PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(Mensaje, "InterfazXMLOnQ", EventLogEntryType.Error, "Application")
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Maps a payment description from TRANS to its payment code, using a new DAO on each call.
        ''' ImportXML calls it for at most one PAYMNT entry per file.
        ''' </summary>
        Public Function GetClaveMetododePago(ByVal DescMetodoPago As String) As String
            Dim m_ConfigurationGalbedexOnQDAO = New CLS_GalbedexOnQDAO
            Return m_ConfigurationGalbedexOnQDAO.GetClaveMetododePago(DescMetodoPago)
        End Function

#End Region

    End Class

End Namespace
