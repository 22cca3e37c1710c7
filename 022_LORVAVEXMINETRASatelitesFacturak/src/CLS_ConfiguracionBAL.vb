' Loads, saves and describes interface configuration records (CLS_ConfiguracionInfo) by passing
' the work to CLS_ConfiguracionDAL, and builds one configuration per company listed in
' CompanyInfo.xml. The class keeps one DAL instance in m_ConfiguracionDAO. The constructor and
' both Load methods replace it, and BookName reads its prefix from whichever instance is current
' at that moment. GetBookStructure combines BookName, TemplateVersion and the logged-in user with
' a fixed list of editable fields to build a CLS_BookStructure. GetProjectConfigurationList points
' the shared CONFIG.DbSystem at each company's database while it loads, and puts the original
' value back when it finishes.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.PROCNASA.GLOBAL

Public Class CLS_ConfiguracionBAL
    ''' <summary>
    ''' The DAL instance that BookName reads from. It is replaced on construction and on every Load
    ''' call, but Save uses its own local DAL.
    ''' </summary>
    Private m_ConfiguracionDAO As CLS_ConfiguracionDAL
    ''' <summary>
    ''' GetBookStructure writes this value into the template's Version, so every template built here
    ''' reports this exact string.
    ''' </summary>
    Public Const TemplateVersion As String = "4.4.7.4"

    ''' <summary>
    ''' Read through the current DAL each time, so the value can differ after a Load call replaces
    ''' m_ConfiguracionDAO. GetBookStructure uses it as the book name and, through bookInfo.Name, as
    ''' the template description.
    ''' </summary>
    Public Overridable ReadOnly Property BookName As String
        Get
            Return m_ConfiguracionDAO.m_BookNamePrefix
        End Get
    End Property
    ''' <summary>
    ''' The DAL is created here so that BookName works right after construction, before any Load
    ''' call has run.
    ''' </summary>
    Public Sub New()
        m_ConfiguracionDAO = New CLS_ConfiguracionDAL
    End Sub

    ''' <summary>
    ''' Carga la configuraci[on de interfase que se va a trabajar.
    ''' </summary>
    ''' <returns>Objeto de tipo CONFIGURACIONLib.CLS_ConfiguracionInfo.</returns>
    Public Function LoadConfiguracionInterfase() As CLS_ConfiguracionInfo

        ' Every load replaces the held DAL with a new one, so BookName afterwards reads the prefix
        ' from this instance and not from the one the constructor made.
        Me.m_ConfiguracionDAO = New CLS_ConfiguracionDAL
        Return Me.m_ConfiguracionDAO.GetConfiguracionInterfase
    End Function

    ''' <summary>
    ''' Carga la configuraci[on de interfase que se va a trabajar.
    ''' </summary>
    ''' <returns>Objeto de tipo CONFIGURACIONLib.CLS_ConfiguracionInfo.</returns>
    Public Function LoadConfiguracionInterfaseByClave(ClaveConfiguracion As String) As CLS_ConfiguracionInfo

        ' Works the same way as LoadConfiguracionInterfase. The key goes to the DAL unchanged, so
        ' the DAL decides what an empty or Nothing key does.
        Me.m_ConfiguracionDAO = New CLS_ConfiguracionDAL
        Return Me.m_ConfiguracionDAO.GetConfiguracionInterfaseByClave(ClaveConfiguracion)
    End Function

    ''' <summary>
    ''' Guarda un registro de tipo CONFIGURACIONLib.CLS_ConfiguracionInfo.
    ''' </summary>
    ''' <param name="ConfigInfo">Registro a insertar o alterar de tipo CONFIGURACIONLib.CLS_ConfiguracionInfo.</param>
    ''' <returns>ID del registro afectado.</returns>
    Public Function Save(ConfigInfo As CLS_ConfiguracionInfo) As Integer
        ' Chooses insert or update from the record's Id and returns the Id the record ends up
        ' with. Any failure in either path reaches the caller as a new plain Exception that
        ' carries only the prefixed message text.
        Try
            If Not ConfigInfo Is Nothing Then
                ' A local DAL is used here, so saving never changes the m_ConfiguracionDAO
                ' instance that BookName reads.
                Dim o_coDAO As New CLS_ConfiguracionDAL
                ' An Id of 0 marks a new record. For example, with Id 0 the result is whatever
                ' Insert returns, such as 57. With Id 12 the record is updated and 12 is returned.
                If ConfigInfo.Id = 0 Then
                    Return o_coDAO.Insert(ConfigInfo)
                Else
                    ' Any return value from Update is not used. The caller always gets back the Id
                    ' it passed in.
                    o_coDAO.Update(ConfigInfo)
                    Return ConfigInfo.Id
                End If
            Else
                'No me enfio los parametros para guardar
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' The null-input exception thrown above also lands here, so it too gets the
            ' "CLS_ConfiguracionBAL.Save: " prefix, is written to the console and is thrown again.
            Dim msg As String = String.Format("CLS_ConfiguracionBAL.Save: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Function GetCompanyConfigurationList() As List(Of CLS_ConfiguracionInfo)
        Dim mo_result As New List(Of CLS_ConfiguracionInfo)
        Try


            Return mo_result

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' indica la estructura del libro y template que este caso es de 1 registro.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Devuelve un objeto CLS_BookStructure que obliga a conservar la misma estructura en todas las configuraciones de interfase
    ''' en todas las empresas para evitar incompatibilidades al actualizar.</remarks>
    Public Function GetBookStructure(AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure
        ' Builds the fixed one-record book and its template. The AssemblyName argument is passed
        ' unchanged to the CLS_BookStructure. If any step fails, for example a missing gUsuario or
        ' DAL, the error is rethrown with a prefixed message.
        Try
            Dim packageName As String = ""

            ' The book starts as a draft, with both the initial and current folio set to 1.
            Dim bookInfo As New eBook.EntityObjects.CLS_BookInfo
            With bookInfo
                .ActualFolio = 1
                .InitialFolio = 1
                ' Taken from the shared gUsuario when the method is called, so it records whoever
                ' is logged in at that moment.
                .LastUser = gUsuario.Login
                .Name = Me.BookName
                .Description = "Configuracion Interfase"
                .Status = eBook.EntityObjects.CLS_BookInfo.eStatus.Draft
            End With

            ' Fields are added in the order below, and that is their order in the collection.
            ' Every field sits in section "E" at Coord_X 0. Coord_Y grows by 20 per row, with
            ' larger gaps in some places.
            Dim templateFieldCollection As New eBook.BusinessLayer.CLS_Template_Field_Collection
            Dim templateField As New eBook.BusinessLayer.CLS_Template_Fields

            ' InterfaseType, AutoIniciar, Clave and the SavePrePago field near the end are the
            ' fields marked mandatory here. All the others are optional.
            With templateField
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "Tipo Interfaz:"
                .FieldName = "InterfaseType"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 50
                .Letter = "C"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            ' A fresh instance is created after each Add. This keeps the next With block from
            ' writing its settings onto the field that was just added.
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                ' The layout steps down in units of 20: 0, 20, 40. The next fields continue at 60,
                ' 80 and 100.
                .Coord_Y = 20
                .Description = "Iniciar Automaticamente:"
                .FieldName = "AutoIniciar"
                .FieldType = "CLAVE"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 5
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 40
                .Description = "Clave:"
                .FieldName = "Clave"
                .FieldType = "CLAVE"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 60
                .Description = "Dir. Entrada:"
                .FieldName = "DirEntrada"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 15
                ' Free-text fields get Width 450 and CLAVE or short numeric fields get 112. Fields
                ' with no Width set keep the default that CLS_Template_Fields gives them.
                .Width = 450
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 80
                .Description = "Dir. Salida:"
                .FieldName = "DirSalida"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 20
                .Width = 450
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 100
                .Description = "Dir. Temporal:"
                .FieldName = "DirTemporal"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 25
                .Width = 450
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                ' Coord_Y jumps from 100 to 140 here, which leaves an empty row of 20 above the
                ' mail settings.
                .Coord_Y = 140
                .Description = "Envio [Auto]:"
                .FieldName = "CorreoEnvioAuto"
                .FieldType = "CLAVE"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                ' TabIndex 30 is also used later by CorreoEnvioNotaAuto and CorreoEnvioPagosAuto,
                ' so these three fields share a tab position.
                .TabIndex = 30
                .Width = 112
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 160
                .Description = "eMail [Default]:"
                .FieldName = "EmailDefault"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 35
                .Width = 450
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 200
                .Description = "Impresion [Auto FAC]:"
                .FieldName = "ImpresionAuto"
                .FieldType = "CLAVE"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 40
                .Width = 112
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 220
                .Description = "Impresora [FAC]:"
                .FieldName = "Impresora"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 45
                .Width = 450
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 240
                .Description = "No. Copias:"
                .FieldName = "NumCopias"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "A"
                ' CStr turns the default into the text "1", so the field starts with one copy.
                .DefaultValue = CStr(1)
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 50
                .Width = 112
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 280
                .Description = "Impresion [Auto NC]:"
                .FieldName = "ImpresionAutoNC"
                .FieldType = "CLAVE"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 55
                .Width = 112
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 300
                .Description = "Impresora [NC]:"
                .FieldName = "ImpresoraNC"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 60
                .Width = 450
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 320
                .Description = "No. Copias [NC]:"
                .FieldName = "NoCopiasNC"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "B"
                ' Like NumCopias, this numeric field defaults to "1". It is labelled with Letter
                ' "B", while NumCopias uses "A".
                .DefaultValue = CStr(1)
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 65
                .Width = 112
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 360
                .Description = "Mensaje [Cliente]:"
                .FieldName = "MensajeCliente"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 1000
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 70
                .Width = 450
                ' The 1000-character length and MultiLine setting go together with the extra
                ' vertical space kept below this field. The next field starts at 440, 80 units
                ' further down.
                .MultiLine = True
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields


            With templateField
                .Coord_X = 0
                ' Starts at 440 because the multi-line message field above it at 360 takes up the
                ' space between them.
                .Coord_Y = 440
                .Description = "Proceso Importación:"
                .FieldName = "ImportProcess"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                ' ImportProcess and FeedBackProcess carry Letters "D" and "E", after "C" on
                ' InterfaseType and "A" and "B" on the copy counts.
                .Letter = "D"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 75
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 460
                .Description = "Proceso Retroalimentacion:"
                .FieldName = "FeedBackProcess"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "E"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 80
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            'Impresora Auxiliar
            With templateField
                .Coord_X = 0
                .Coord_Y = 480
                .Description = "Impresora Auxiliar:"
                .FieldName = "ImpresoraAux"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 85
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 500
                .Description = "eMail [Admon Error]:"
                .FieldName = "ErrorMailAdmon"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 90
                .Width = 450
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 520
                .Description = "AutoSaveClients :"
                .FieldName = "AutoSaveClients"
                .FieldType = "NUMERO"
                .isMandatory = False
                ' The three AutoSave and AutoPrint fields are numeric, default to "0" and all
                ' share TabIndex 90 with ErrorMailAdmon.
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 90
                .Width = 450
                .DefaultValue = CStr(0)
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 540
                .Description = "AutoSaveProducts :"
                .FieldName = "AutoSaveProducts"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 90
                .Width = 450
                .DefaultValue = CStr(0)
            End With
            templateFieldCollection.Add(templateField)

            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 560
                .Description = "AutoPrintPreInvoice :"
                .FieldName = "AutoPrintPreInvoice"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 90
                .Width = 450
                .DefaultValue = CStr(0)
            End With
            templateFieldCollection.Add(templateField)

            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 580
                .Description = "Encoding :"
                .FieldName = "Encoding"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 95
                .Width = 450
                ' Encoding defaults to "0", the same as the numeric flags above it.
                .DefaultValue = CStr(0)
            End With
            templateFieldCollection.Add(templateField)

            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 600
                .Description = "Envio Nota [Auto]:"
                .FieldName = "CorreoEnvioNotaAuto"
                .FieldType = "CLAVE"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 30
                .Width = 112
            End With
            templateFieldCollection.Add(templateField)

            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 620
                .Description = "No. de intentos:"
                .FieldName = "Attemps"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                ' Attemps reuses Letter "A" and TabIndex 50 from NumCopias, and defaults to "1".
                .Letter = "A"
                .DefaultValue = CStr(1)
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 50
                .Width = 112
            End With
            templateFieldCollection.Add(templateField)

            templateField = New eBook.BusinessLayer.CLS_Template_Fields
            With templateField
                .Coord_X = 0
                ' Coord_Y jumps from 620 to 660, which leaves the 640 slot free for SavePrePago,
                ' the field added last.
                .Coord_Y = 660
                .Description = "Envio [Auto] Pagos:"
                .FieldName = "CorreoEnvioPagosAuto"
                .FieldType = "CLAVE"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 30
                .Width = 112
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            With templateField
                .Coord_X = 0
                .Coord_Y = 680
                .Description = "Impresion [Auto Pagos]:"
                .FieldName = "ImpresionAutoPagos"
                .FieldType = "CLAVE"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 40
                .Width = 112
            End With
            templateFieldCollection.Add(templateField)
            templateField = New eBook.BusinessLayer.CLS_Template_Fields

            ' Mandatory SINO field. Its TabIndex 41 places it right after ImpresionAuto (40) in
            ' tab order even though it is drawn far below it, at Coord_Y 640.
            With templateField
                .Coord_X = 0
                .Coord_Y = 640
                .Description = "Guardar como Prepago:"
                .FieldName = "SavePrePago"
                .FieldType = "SINO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 41
            End With
            templateFieldCollection.Add(templateField)

            ' The template description is the book name, so both follow BookName. The version is
            ' the TemplateVersion constant.
            Dim template As New eBook.BusinessLayer.CLS_Template
            With template
                .Description = bookInfo.Name
                .Fields = templateFieldCollection
                .Version = TemplateVersion
            End With

            ' The third argument is a fixed display title passed as-is, and the structure is
            ' returned without being stored on the instance.
            Return New eBook.BusinessLayer.CLS_BookStructure(AssemblyName, bookInfo, "Configuracion de Interfase [Alphamicros]", template)
        Catch ex As Exception
            ' The message prefix is the same on every failure from this method, and the original
            ' exception is reduced to its message text.
            Dim msg As String = "CLS_eFacturacion.GetConfiguracionBookStructure: " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Builds one configuration per row of CompanyInfo.xml. For each company it loads the stored
    ''' interface configuration while CONFIG.DbSystem names that company's Facturak database, then
    ''' stamps the company's identity onto the result. Because this reads and writes shared global
    ''' state, calls must not run at the same time as other code that depends on DbSystem.
    ''' </summary>
    Public Shared Function GetProjectConfigurationList() As List(Of CLS_ConfiguracionInfo)
        Dim mo_result As New List(Of CLS_ConfiguracionInfo)
        Dim mo_configuracion As CLS_ConfiguracionInfo
        Dim pt_dbGlobal As String = ""

        Try

            ' The original value is saved before the loop, so the Finally block can restore it
            ' however the method exits.
            pt_dbGlobal = Global.LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbSystem

            ' One BAL instance serves every row. Each LoadConfiguracionInterfase call replaces its
            ' DAL, so no DAL is carried over from one company to the next.
            Dim mo_configDAO As New CLS_ConfiguracionBAL
            ' The path is relative to the process's current working directory, so it depends on
            ' where the program was started from.
            Dim filePath As String = System.Environment.CurrentDirectory + "\CompanyInfo.xml"
            If System.IO.File.Exists(filePath) Then
                Dim ds As New DataSet
                ' ReadXml infers the tables from the file's contents, and only the first table is
                ' used.
                ds.ReadXml(filePath)

                ' A file whose first table has no rows passes this check and produces an empty
                ' list without any error.
                If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
                    Dim companyTable As DataTable = ds.Tables(0)
                    Dim rfcEmpresa As String
                    Dim dbFactura As String
                    Dim dbMultiSucursal As String = ""

                    For Each dr As DataRow In companyTable.Rows
                        ' Rfc and FacturakDb are required columns. If either is missing, the error
                        ' escapes the loop and the Finally block still restores DbSystem.
                        rfcEmpresa = dr.Item("Rfc").ToString
                        dbFactura = dr.Item("FacturakDb").ToString
                        ' SucursalDb is optional. If the column is missing, accessing it throws
                        ' and the value becomes "". A DBNull value also becomes "" through
                        ' ToString.
                        Try
                            dbMultiSucursal = dr.Item("SucursalDb").ToString
                        Catch ex As Exception
                            dbMultiSucursal = ""
                        End Try

                        ' The database is switched before the load, so each company's
                        ' configuration is read with DbSystem set to that company's database. For
                        ' example, with two rows DbSystem is set twice and then restored to its
                        ' original value.
                        Global.LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbSystem = dbFactura


                        Try
                            mo_configuracion = mo_configDAO.LoadConfiguracionInterfase
                        Catch ex As Exception
                            ' The RFC in the message shows which company failed, but only this new
                            ' message reaches the caller, and the remaining rows are not
                            ' processed.
                            Throw New Exception(String.Format("No pude cargar la configuracion general de Facturak del RFC {0}.", rfcEmpresa))
                        End Try


                        ' These values overwrite whatever the loaded record held, so each result
                        ' carries the module name from gSystemConfig and the identity from its own
                        ' XML row.
                        mo_configuracion.ModuleName = gSystemConfig.ModuleName
                        mo_configuracion.RfcCompany = dr.Item("Rfc").ToString
                        mo_configuracion.FacturakDatabase = dr.Item("FacturakDb").ToString
                        mo_configuracion.SucursalDatabase = dbMultiSucursal


                        mo_result.Add(mo_configuracion)
                    Next
                Else
                    Throw New Exception("El archivo CompanyInfo.xml no tiene registros.")
                End If
            Else
                Throw New Exception("No se encontro el archivo CompanyInfo.xml")
            End If

            Return mo_result

        Catch ex As Exception
            Throw ex

        Finally
            ' This runs on success and on every thrown exception, so callers always see DbSystem
            ' as it was before the call.
            Global.LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbSystem = pt_dbGlobal
        End Try
    End Function
End Class
