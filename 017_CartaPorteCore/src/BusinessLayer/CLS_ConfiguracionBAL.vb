' Handles the interface configuration at the business layer. It loads and saves that configuration
' through a data-access object, describes the form used to edit it as a book template, and gathers
' one configuration per company listed in an XML file. The load methods create a fresh
' CLS_ConfiguracionDAL and return its result unchanged, while Save chooses between insert and
' update from the record's Id. GetBookStructure builds a fixed list of template fields, wraps them
' in a template stamped with BookName and TemplateVersion, and hands that template to a book
' structure. GetProjectConfigurationList reads CompanyInfo.xml from the startup folder and points
' the global CONFIG.DbSystem at each company's database in turn. It loads that database's
' configuration and then puts the original setting back.
Imports CartaPorteCore.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports CLS_ConfiguracionDAL = CartaPorteCore.DataLayer.CLS_ConfiguracionDAL

Namespace BusinessLayer
    Public Class CLS_ConfiguracionBAL
        ''' <summary>
        ''' BookName becomes the book's Name and also, through ConfigBookInfo.Name, the template's
        ''' Description in GetBookStructure, so changing it renames both at once.
        ''' </summary>
        Public Const BookName As String = "Cp_ConfigInterfase"
        ''' <summary>
        ''' Holds the data-access object from the most recent LoadConfiguracionInterfase or
        ''' LoadConfiguracionInterfaseByClave call. Each load replaces it with a new instance, and
        ''' Save uses its own local object instead.
        ''' </summary>
        Private m_ConfiguracionDAO As CLS_ConfiguracionDAL
        ''' <summary>
        ''' GetBookStructure writes this into the template's Version, and it is the only version
        ''' value the template carries.
        ''' </summary>
        Public Const TemplateVersion As String = "4.4.7.4"
        ''' <summary>
        ''' Nothing is set up here, so m_ConfiguracionDAO stays Nothing until the first load call.
        ''' </summary>
        Public Sub New()
        End Sub

#Region "LISTS METHODS"
        ''' <summary>
        ''' Returns whatever GetConfiguracionInterfase yields, with no checks or wrapping, so any
        ''' exception from the data layer reaches the caller unchanged. GetProjectConfigurationList
        ''' calls this once per company after switching CONFIG.DbSystem.
        ''' </summary>
        Public Function LoadConfiguracionInterfase() As EntityObjects.CLS_ConfiguracionInfo
            'Cargamos el objeto
            m_ConfiguracionDAO = New CLS_ConfiguracionDAL
            Return m_ConfiguracionDAO.GetConfiguracionInterfase()
        End Function

        ''' <summary>
        ''' Follows the same pattern as LoadConfiguracionInterfase and passes ClaveConfiguracion to
        ''' the data layer untouched; no trimming or empty-string check happens here.
        ''' </summary>
        Public Function LoadConfiguracionInterfaseByClave(ClaveConfiguracion As String) As EntityObjects.CLS_ConfiguracionInfo
            'Cargamos el objeto
            m_ConfiguracionDAO = New CLS_ConfiguracionDAL
            Return m_ConfiguracionDAO.GetConfiguracionInterfaseByClave(ClaveConfiguracion)
        End Function
        ''' <summary>
        ''' Returns the record's Id in both cases: the value Insert returns for a new record, or the
        ''' Id the record already had after Update.
        ''' </summary>
        Public Function Save(ByVal ConfigInfo As EntityObjects.CLS_ConfiguracionInfo) As Integer
            Try
                ' A Nothing argument is rejected inside the Try, so its message also gets the
                ' "CLS_ConfiguracionBAL.Save: " prefix from the Catch below.
                If Not ConfigInfo Is Nothing Then

                    Dim ConfigDAO As New CLS_ConfiguracionDAL
                    ' Id 0 marks a record that has not been stored yet. For example, Id 0 calls
                    ' Insert and returns its result, while Id 7 calls Update and returns 7 without
                    ' reading anything back.
                    If ConfigInfo.Id = 0 Then
                        Return ConfigDAO.Insert(ConfigInfo)
                    Else
                        ConfigDAO.Update(ConfigInfo)
                        Return ConfigInfo.Id
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                ' Every failure, whether from the data layer or from the Nothing check, is printed
                ' to the console and rethrown as a plain Exception whose message starts with the
                ' method name. Callers therefore see a new Exception, not the original exception
                ' type.
                Dim Msg As String = String.Format("CLS_ConfiguracionBAL.Save: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        Public Function GetCompanyConfigurationList() As List(Of EntityObjects.CLS_ConfiguracionInfo)
            Dim ConfiguracionList As New List(Of EntityObjects.CLS_ConfiguracionInfo)
            Try
                Return ConfiguracionList
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region "eBook"
        ''' <summary>
        ''' Builds the editor description in three parts: book metadata, an ordered collection of 28
        ''' field definitions, and a template that binds them. AssemblyName passes straight through
        ''' to the CLS_BookStructure constructor, and any failure while building is printed and
        ''' rethrown with a prefixed message.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try
                Dim msg As String = ""
                ' Both folio counters start at 1, and LastUser is read from the global logged-in
                ' user. That global must therefore be available before this runs, or the property
                ' access fails inside the Try and is rethrown.
                Dim ConfigBookInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                With ConfigBookInfo
                    .ActualFolio = 1
                    .InitialFolio = 1
                    .LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
                    .Name = BookName
                    .Description = "Configuracion Interfase"
                    .Status = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.ConValores
                End With
                'Se inicia la captura del template
                Dim Template_Fields As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
                ' The campo variable is reused, but it is reassigned to a new instance before
                ' every block after the first. That way no block edits a field object that has
                ' already been added to the collection.
                Dim campo As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                'Tab [1 Parametros]
                With campo
                    ' Every field uses Coord_X 0, SectionType "E" and Read_Only False, and the
                    ' fields stack vertically in steps of 20 Coord_Y units. The first three
                    ' fields, InterfaseType, AutoIniciar and Clave, are the only mandatory ones in
                    ' the first tab, and none of them sets a Width.
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Tipo Interfaz:"
                    .FieldName = "InterfaseType"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "C"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                End With
                ' Fields enter the collection in the order of these Add calls. Further down, that
                ' order no longer matches ascending Coord_Y or ascending TabIndex.
                Template_Fields.Add(campo)
                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 20
                    .Description = "Iniciar Automaticamente:"
                    .FieldName = "AutoIniciar"
                    .FieldType = "CLAVE"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 5
                End With
                Template_Fields.Add(campo)
                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 40
                    .Description = "Clave:"
                    .FieldName = "Clave"
                    .FieldType = "CLAVE"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 10
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 60
                    .Description = "Dir. Entrada:"
                    ' DirEntrada, DirSalida and DirTemporal share one shape: optional TEXTO,
                    ' Length 250, Width 450, placed 20 Y units apart.
                    .FieldName = "DirEntrada"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 250
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 15
                    .Width = 450
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 80
                    .Description = "Dir. Salida:"
                    .FieldName = "DirSalida"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 250
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                    .Width = 450
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 100
                    .Description = "Dir. Temporal:"
                    .FieldName = "DirTemporal"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 250
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 25
                    .Width = 450
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    ' Coord_Y jumps here from 100 to 140, leaving the 120 row empty.
                    .Coord_Y = 140
                    .Description = "Envio [Auto]:"
                    .FieldName = "CorreoEnvioAuto"
                    .FieldType = "CLAVE"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 30
                    ' CLAVE fields after the first three get Width 112, narrower than the 450 used
                    ' by the long TEXTO fields.
                    .Width = 112
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 160
                    .Description = "eMail [Default]:"
                    .FieldName = "EmailDefault"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 250
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 35
                    .Width = 450
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    ' Another skipped row: EmailDefault sits at 160 and this field at 200.
                    .Coord_Y = 200
                    .Description = "Impresion [Auto FAC]:"
                    .FieldName = "ImpresionAuto"
                    .FieldType = "CLAVE"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 40
                    .Width = 112
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 220
                    .Description = "Impresora [FAC]:"
                    .FieldName = "Impresora"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 250
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 45
                    .Width = 450
                End With
                Template_Fields.Add(campo)
                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 240
                    .Description = "No. Copias:"
                    .FieldName = "NumCopias"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "A"
                    ' NumCopias starts at DefaultValue 1, as NoCopiasNC and Attemps also do.
                    ' AutoSaveClients, AutoSaveProducts, AutoPrintPreInvoice and Encoding default
                    ' to 0 instead.
                    .DefaultValue = 1
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 50
                    .Width = 112
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    ' ImpresionAutoNC, ImpresoraNC and NoCopiasNC repeat the ImpresionAuto,
                    ' Impresora and NumCopias trio with the same types, lengths, widths and
                    ' defaults. Only the labels, positions, tab indexes and the Letter of the
                    ' copies field differ.
                    .Coord_Y = 280
                    .Description = "Impresion [Auto NC]:"
                    .FieldName = "ImpresionAutoNC"
                    .FieldType = "CLAVE"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 55
                    .Width = 112
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 300
                    .Description = "Impresora [NC]:"
                    .FieldName = "ImpresoraNC"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 250
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 60
                    .Width = 450
                End With
                Template_Fields.Add(campo)
                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 320
                    .Description = "No. Copias [NC]:"
                    .FieldName = "NoCopiasNC"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "B"
                    .DefaultValue = 1
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 65
                    .Width = 112
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 360
                    .Description = "Mensaje [Cliente]:"
                    .FieldName = "MensajeCliente"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    ' MensajeCliente is the only multiline field and has the largest Length, 1000.
                    ' The next field starts at Coord_Y 440, 80 units lower instead of the usual
                    ' 20.
                    .Length = 1000
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 70
                    .Width = 450
                    .MultiLine = True

                End With
                Template_Fields.Add(campo)
                'Tab[2 Proceso]
                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    ' The second-tab fields continue the Y numbering from 440 instead of
                    ' restarting at 0. ImportProcess, FeedBackProcess and ImpresoraAux set no
                    ' Width.
                    .Coord_Y = 440
                    .Description = "Proceso Importación:"
                    .FieldName = "ImportProcess"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "D"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 75
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 460
                    .Description = "Proceso Retroalimentacion:"
                    .FieldName = "FeedBackProcess"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "E"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 80
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 480
                    .Description = "Impresora Auxiliar:"
                    ' ImpresoraAux is a printer text field like Impresora and ImpresoraNC, but it
                    ' uses Length 50 and no Width, where those two use 250 and 450.
                    .FieldName = "ImpresoraAux"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 85
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 500
                    .Description = "eMail [Admon Error]:"
                    .FieldName = "ErrorMailAdmon"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 250
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 90
                    .Width = 450
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 520
                    .Description = "AutoSaveClients :"
                    .FieldName = "AutoSaveClients"
                    ' AutoSaveClients, AutoSaveProducts and AutoPrintPreInvoice are NUMERO fields
                    ' with Length 250, Width 450 and DefaultValue 0. Encoding further down has the
                    ' same shape under TabIndex 95.
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 250
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 90
                    .Width = 450
                    .DefaultValue = 0
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 540
                    .Description = "AutoSaveProducts :"
                    .FieldName = "AutoSaveProducts"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 250
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 90
                    .Width = 450
                    .DefaultValue = 0
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 560
                    .Description = "AutoPrintPreInvoice :"
                    .FieldName = "AutoPrintPreInvoice"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 250
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 90
                    .Width = 450
                    .DefaultValue = 0
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 580
                    .Description = "Encoding :"
                    .FieldName = "Encoding"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 250
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 95
                    .Width = 450
                    .DefaultValue = 0
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 600
                    .Description = "Envio Nota [Auto]:"
                    ' CorreoEnvioNotaAuto copies CorreoEnvioAuto's settings (CLAVE, Length 50,
                    ' Width 112) and places them at Coord_Y 600.
                    .FieldName = "CorreoEnvioNotaAuto"
                    .FieldType = "CLAVE"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 30
                    .Width = 112
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    .Coord_Y = 620
                    .Description = "No. de intentos:"
                    ' Attemps reuses NumCopias's settings: NUMERO, Length 50, Width 112 and
                    ' DefaultValue 1.
                    .FieldName = "Attemps"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "A"
                    .DefaultValue = 1
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 50
                    .Width = 112
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    ' TabIndex 30 is the same value CorreoEnvioAuto uses.
                    .Coord_Y = 660
                    .Description = "Envio [Auto] Pagos:"
                    .FieldName = "CorreoEnvioPagosAuto"
                    .FieldType = "CLAVE"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 30
                    .Width = 112
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    ' TabIndex 40 is the same value ImpresionAuto uses.
                    .Coord_Y = 680
                    .Description = "Impresion [Auto Pagos]:"
                    .FieldName = "ImpresionAutoPagos"
                    .FieldType = "CLAVE"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 40
                    .Width = 112
                End With
                Template_Fields.Add(campo)

                campo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With campo
                    .Coord_X = 0
                    ' SavePrePago is the only SINO field and the fourth mandatory one. Its Coord_Y
                    ' of 640 places it between Attemps at 620 and CorreoEnvioPagosAuto at 660,
                    ' even though it is added last.
                    .Coord_Y = 640
                    .Description = "Guardar como Prepago:"
                    .FieldName = "SavePrePago"
                    .FieldType = "SINO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    ' TabIndex 41 sorts next to ImpresionAuto's 40, although the field is placed
                    ' far below it, at Coord_Y 640.
                    .TabIndex = 41
                End With
                Template_Fields.Add(campo)

                'Creamos la plantilla
                Dim template As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template
                ' The template's Description is the book's Name, which is BookName, and its Fields
                ' are the whole collection built above.
                With template
                    .Description = ConfigBookInfo.Name
                    .Fields = Template_Fields
                    .Version = TemplateVersion
                End With
                ' The third constructor argument is a fixed caption, so only AssemblyName varies
                ' from one call to the next.
                Return New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, ConfigBookInfo, "Configuracion de Interfase [Alphamicros]", template)


            Catch ex As Exception
                ' As in Save, failures are printed and rethrown as a plain Exception that carries
                ' only the prefixed message text.
                Dim msg As String = "CLS_eFacturacion.GetConfiguracionBookStructure: " & ex.Message
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

#End Region
        ''' <summary>
        ''' Shared, so it can be called without an instance; it creates its own CLS_ConfiguracionBAL
        ''' to load each company. It returns one configuration per row of the first table in
        ''' CompanyInfo.xml, in file order. For example, a file with rows for two RFCs yields a
        ''' two-item list, and each item is loaded while CONFIG.DbSystem names that row's database.
        ''' If the first table has no rows, the loop runs zero times and an empty list is returned
        ''' without error.
        ''' </summary>
        Public Shared Function GetProjectConfigurationList() As List(Of EntityObjects.CLS_ConfiguracionInfo)
            Dim ConfiguracionList As New List(Of EntityObjects.CLS_ConfiguracionInfo)
            ' db keeps the CONFIG.DbSystem value in force on entry, so the Finally can put it
            ' back.
            Dim db As String = ""
            Dim SucursalDb As String = ""
            Try
                db = CONFIG.DbSystem
                Dim m_ConfiguracionBAL As New CLS_ConfiguracionBAL
                Dim info As EntityObjects.CLS_ConfiguracionInfo
                ' The file is looked up beside the running executable, with the path built by
                ' plain concatenation with a backslash.
                Dim Ruta As String = Application.StartupPath & "\CompanyInfo.xml"
                If System.IO.File.Exists(Ruta) Then
                    Dim dtsCompanyInfo As New DataSet
                    dtsCompanyInfo.ReadXml(Ruta)
                    ' Only a file that yields no table at all takes the "no records" branch; a
                    ' table with zero rows passes this check.
                    If Not dtsCompanyInfo Is Nothing AndAlso dtsCompanyInfo.Tables.Count > 0 Then
                        Dim dttCompanyInfo As DataTable = dtsCompanyInfo.Tables(0)
                        For Each dtrCompanyInfo As DataRow In dttCompanyInfo.Rows
                            ' A missing Rfc or FacturakDb column is not caught here, so it aborts
                            ' the whole call; SucursalDb is the only optional column.
                            Dim Rfc As String = dtrCompanyInfo("Rfc").ToString
                            Dim DatabaseConfig As String = dtrCompanyInfo("FacturakDb").ToString
                            ' DataRow's string indexer throws when the column does not exist. A
                            ' file without a SucursalDb column therefore gives an empty SucursalDb
                            ' for every row instead of failing.
                            Try
                                SucursalDb = dtrCompanyInfo("SucursalDb").ToString
                            Catch ex As Exception
                                SucursalDb = ""
                            End Try
                            ' This global switch is what makes each LoadConfiguracionInterfase
                            ' call below differ between rows. The setting stays changed until the
                            ' next row or the Finally.
                            CONFIG.DbSystem = DatabaseConfig
                            Try
                                ' Any load failure is replaced by a message naming the row's Rfc,
                                ' and the remaining rows are not processed.
                                info = m_ConfiguracionBAL.LoadConfiguracionInterfase()
                            Catch
                                Throw New Exception(String.Format("No pude cargar la configuracion general de Facturak del RFC {0}.", Rfc))
                            End Try
                            ' ModuleName comes from the global system configuration and is the
                            ' same for every row. RfcCompany and FacturakDatabase are read from
                            ' the row again and equal Rfc and DatabaseConfig above.
                            info.ModuleName = gSystemConfig.ModuleName
                            info.RfcCompany = dtrCompanyInfo("Rfc").ToString
                            info.FacturakDatabase = dtrCompanyInfo("FacturakDb").ToString
                            info.SucursalDatabase = SucursalDb
                            ' Each loaded object is added as returned, once its four extra
                            ' properties are filled in.
                            ConfiguracionList.Add(info)
                        Next
                    Else
                        Throw New Exception("El archivo CompanyInfo.xml no tiene registros.")
                    End If
                Else
                    Throw New Exception("No se encontro el archivo CompanyInfo.xml")
                End If

                Return ConfiguracionList
            Catch ex As Exception
                ' Errors propagate to the caller, and no partial list is returned.
                Throw ex
            Finally
                ' Runs on success and on every exception path, so CONFIG.DbSystem ends as it was
                ' on entry even if a row fails midway.
                CONFIG.DbSystem = db
            End Try
        End Function
    End Class
End Namespace
