' Manages the Facturak general configuration record: saving it, describing how its eBook is laid
' out, seeding it the first time, and applying module-specific values when it is loaded. Save
' inserts or updates through the data-access object in m_GeneralConfigDAO, reloads the shared
' gGeneralConfig from storage, and then hands the chosen PAC providers to related modules through
' SaveClientPacConfig. SaveClientPacConfig reads that refreshed global, so the reload has to come
' first. GetBookStructure builds the definition of the book named by BookName, and
' VerifyZalrevikSetup queries that same book; when it holds no rows, it seeds defaults through
' LoadGeneralConfiguracion and Save. LoadGeneralConfiguracion overrides the inherited loader, so
' in the CARTA_PORTE module values from a separate table replace the base ones.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports CFDlib
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business

Namespace BusinessLayer
''' <summary>
''' Extends the core Facturak configuration business class. VerifyZalrevikSetup reaches the
''' LoadGeneralConfiguracion override through Me, so a seeded configuration already carries the
''' module overrides when it is saved.
''' </summary>
Public Class CLS_GeneralConfigBAL
    Inherits CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL

    ''' <summary>
    ''' Public, so other code can refer to the configuration book by the same name. GetBookStructure
    ''' copies it into the book info, and through that into the template Description.
    ''' </summary>
    Public Const BookName As String = "eFact_GralConfig"
    ''' <summary>
    ''' One DAO per instance, created with the object. Save, getTransactionInit,
    ''' UpdateConfigIdIntegradorColumn, the carta porte override and SendFoliosToCentral all reuse
    ''' it. ResetSerialFacturak is the one method that builds its own.
    ''' </summary>
    Private m_GeneralConfigDAO As CLS_GeneralConfigDAO = New CLS_GeneralConfigDAO
    ''' <summary>
    ''' Version string stamped onto the template that GetBookStructure builds. That is the only
    ''' place it is read here, so adding or changing fields does not change the version the template
    ''' reports unless this constant is edited too.
    ''' </summary>
    Public Const TemplateVersion As String = "4.6.0.8"

    ''' <summary>
    ''' Returns whatever the DAO's getTransaction yields. No return type is declared, so callers
    ''' receive it as Object and must convert it themselves.
    ''' </summary>
    Public Function getTransactionInit()
        Return m_GeneralConfigDAO.getTransaction
    End Function

    ''' <summary>
    ''' Persists the configuration and returns its id. An Id of 0 marks a new record, and the DAO
    ''' Insert supplies the id; any other Id is updated in place and echoed back. For example, Id 0
    ''' with Insert returning 7 gives 7, while Id 7 calls Update and returns 7.
    ''' </summary>
    Public Function Save(GeneralConfigInfo As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo) As Integer
        Try
            If GeneralConfigInfo IsNot Nothing Then
                Dim ConfigId As Integer
                ' Zero is the only value treated as new. Any other value, negative ones included,
                ' goes to Update.
                If (GeneralConfigInfo.Id = 0) Then
                    ConfigId = m_GeneralConfigDAO.Insert(GeneralConfigInfo)
                Else
                    ' Update's result is not used. The id returned is the one the caller's object
                    ' already carried.
                    Call m_GeneralConfigDAO.Update(GeneralConfigInfo)
                    ConfigId = GeneralConfigInfo.Id
                End If
                ' Replaces the shared configuration with what the DAO returns after the write, not
                ' with the passed object. This has to run before SaveClientPacConfig, which takes
                ' the provider choices from gGeneralConfig, not from GeneralConfigInfo.
                gGeneralConfig = m_GeneralConfigDAO.GetGeneralConfiguracion()
                ' Runs after the record is already written. An error in its unguarded stamping
                ' update therefore makes Save throw even though the insert or update has
                ' completed.
                SaveClientPacConfig()
                Return ConfigId
            Else
                ' Thrown inside the Try, so it is caught below. The caller sees this text after
                ' the CLS_ConfiguracionBAL.Save prefix.
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' Every failure is written to the console and rethrown as a plain Exception with this
            ' prefix. Only the message text carries over, not the original exception type.
            Dim msg As String = String.Format("CLS_ConfiguracionBAL.Save: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
    ''' <summary>
    ''' Builds the eBook definition for the configuration book: a book header, an ordered field list
    ''' and a template wrapping them, combined into a CLS_BookStructure for the given AssemblyName.
    ''' Nothing is read from the stored configuration. The values not written literally below are
    ''' the current user's login, the working directory used in two path defaults, the help id for
    ''' RegimenFiscal, and the starting values of a new CLS_GeneralConfigInfo.
    ''' </summary>
    Public Function GetBookStructure(AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Try
            ' The IdIntegrador and four Konesh defaults further down read from this freshly
            ' constructed object. They are whatever CLS_GeneralConfigInfo holds right after
            ' construction, not the saved settings.
            Dim ActualGeneralConfig As New CLS_GeneralConfigInfo
            If ActualGeneralConfig Is Nothing Then
                ActualGeneralConfig = New CLS_GeneralConfigInfo
            End If
            Dim refGeneralBookInfo As New CLS_BookInfo
            ' Both folio counters of the new book start at 1.
            refGeneralBookInfo.ActualFolio = 1
            refGeneralBookInfo.InitialFolio = 1
            ' Needs the global user to be set. If gUsuario is Nothing this line throws, and the
            ' Catch at the end rewraps the error with the GetConfiguracionBookStructure prefix.
            refGeneralBookInfo.LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login
            ' BookName ties this definition to the book that VerifyZalrevikSetup queries. Changing
            ' the constant points both at a different book.
            refGeneralBookInfo.Name = BookName
            refGeneralBookInfo.Description = "FACTURAK Configuracion General "
            refGeneralBookInfo.Status = CLS_BookInfo.eStatus.Habilitado

            ' Fields are appended in the order written below, and that is the order of the
            ' collection handed to the template. TabIndex and Coord_Y are set by hand on each
            ' field rather than derived from position, so a new field needs both chosen
            ' explicitly.
            Dim eft_configFields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            ' One variable is reused for every field. Each block assigns a New instance before
            ' setting properties, which keeps fields already added from being changed; adding
            ' without a new instance would add the same object twice.
            Dim eft_configField As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 0
            eft_configField.Description = "Mostrar Fecha al Generar CFDs"
            eft_configField.FieldName = "FhaGenerarCFD"
            ' FieldType takes one of four strings in this method: NUMERO, TEXTO, SINO, or CLAVE,
            ' which only CuentaPagoDefault uses.
            eft_configField.FieldType = "NUMERO"
            ' The first three fields are mandatory. Further down only SeriePAGDefault and
            ' TipoPagoClientes are, making five mandatory fields in all.
            eft_configField.isMandatory = True
            eft_configField.Length = 50
            eft_configField.Letter = "A"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 0
            eft_configField.DefaultValue = 1
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 20
            eft_configField.Description = "Activar Modo Agencias"
            ' AgenciasAuto assigns no DefaultValue, so it keeps whatever CLS_Template_Fields
            ' starts with.
            eft_configField.FieldName = "AgenciasAuto"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = True
            eft_configField.Length = 50
            eft_configField.Letter = "B"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 5
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 40
            eft_configField.Description = "Version CFD"
            eft_configField.FieldName = "CFDVersion"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = True
            eft_configField.Length = 50
            eft_configField.Letter = "C"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 10
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 60
            eft_configField.Description = "PSECFDI"
            ' PSECFDI and the PSECFDIconsultas field below hold the provider choices that
            ' SaveClientPacConfig pushes out: PSECFDI for stamping and receipts, PSECFDIconsultas
            ' for the cancellation module's queries. GetPacCode maps the same enum to its code
            ' strings.
            eft_configField.FieldName = "PSECFDI"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = "D"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 15
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 60
            eft_configField.Description = "PSECFDI Consultas"
            eft_configField.FieldName = "PSECFDIconsultas"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = "O"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 16
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 80
            eft_configField.Description = "CFDI En Produccion"
            ' VerifyZalrevikSetup seeds this as False. In the CARTA_PORTE module, the EnProduccion
            ' column of the carta porte table replaces the stored value on load.
            eft_configField.FieldName = "CFDIEnProduccion"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = "E"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 20
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 100
            eft_configField.Description = "Usuario"
            eft_configField.FieldName = "UserName"
            eft_configField.FieldType = "TEXTO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 20
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 120
            eft_configField.Description = "Password"
            eft_configField.FieldName = "Password"
            eft_configField.FieldType = "TEXTO"
            eft_configField.isMandatory = False
            ' isPassword is set on this field and on five others: IdIntegrador and the four Konesh
            ' fields.
            eft_configField.isPassword = True
            eft_configField.Length = 50
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 25
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 140
            ' Computed each time the structure is built, from the process's current directory at
            ' that moment. With C:\App as the current directory it becomes C:\App\Importacion\,
            ' and ImportInputDirectory further down gets the same value.
            eft_configField.DefaultValue = Path.Combine(Environment.CurrentDirectory, "Importacion\")
            eft_configField.Description = "Directorio archivos importados"
            eft_configField.FieldName = "ImportedDirectory"
            eft_configField.FieldType = "TEXTO"
            eft_configField.isMandatory = False
            eft_configField.Length = 500
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 30
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 160
            eft_configField.DefaultValue = "30"
            eft_configField.Description = "Dias de antiguedad"
            eft_configField.FieldName = "OldDaysAllowedForImport"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = "F"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 35
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 180
            eft_configField.DefaultValue = "0"
            eft_configField.Description = "Permitir importar no autorizadas"
            eft_configField.FieldName = "AllowImportUnauthorized"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = "G"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 40
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 200
            eft_configField.DefaultValue = "0"
            eft_configField.Description = "Importar proveedores"
            eft_configField.FieldName = "ImportCFDIdentity"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = "H"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 45
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 220
            eft_configField.DefaultValue = "1"
            eft_configField.Description = "Enviar CFDI a Minetra"
            eft_configField.FieldName = "SendCFDIToMinetra"
            eft_configField.FieldType = "NUMERO"
            ' Hide is set True on six fields: this one, ImportProcessPrefacturas,
            ' IdZalrevikProject, IsAutomaticSending2Zalrevik, ImportProcessSortBy and
            ' IdSINFProject. CuentaPagoDefault sets it False explicitly, and the rest leave it
            ' unset.
            eft_configField.Hide = True
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = "I"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 50
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 240
            eft_configField.DefaultValue = "0"
            eft_configField.Description = "Proceso de Importación de Prefacturas"
            eft_configField.FieldName = "ImportProcessPrefacturas"
            eft_configField.FieldType = "NUMERO"
            eft_configField.Hide = True
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = "J"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 50
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 260
            eft_configField.DefaultValue = Path.Combine(Environment.CurrentDirectory, "Importacion\")
            eft_configField.Description = "Directorio de entrada:"
            eft_configField.FieldName = "ImportInputDirectory"
            eft_configField.FieldType = "TEXTO"
            eft_configField.isMandatory = False
            eft_configField.Length = 500
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 55
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 280
            eft_configField.DefaultValue = "0"
            eft_configField.Description = "Validar por WebService:"
            eft_configField.FieldName = "ValidateforWebService"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 500
            eft_configField.Letter = "K"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 60
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 300
            ' Defaults to 2. In the CARTA_PORTE module the NoDecimalesCFD column of the carta
            ' porte table replaces the stored value on load, converted with CInt.
            eft_configField.DefaultValue = "2"
            eft_configField.Description = "Número de decimales en CFD:"
            eft_configField.FieldName = "NoDecimalesCFD"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 500
            eft_configField.Letter = "L"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 65
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            ' The help id comes from calling CLS_CFDIRegimenFiscalBAL.GetOrCreateHelpRegimenFiscal
            ' every time the structure is built. If that call throws, the whole build fails
            ' through the Catch. In the CARTA_PORTE module the stored RegimenFiscal is replaced on
            ' load by the trimmed carta porte value.
            eft_configField.HelpId = CLS_CFDIRegimenFiscalBAL.GetOrCreateHelpRegimenFiscal
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 320
            eft_configField.Description = "Régimen Fiscal:"
            eft_configField.FieldName = "RegimenFiscal"
            eft_configField.FieldType = "TEXTO"
            eft_configField.isMandatory = False
            eft_configField.Length = 500
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 70
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 340
            eft_configField.Description = "Id Integrador"
            eft_configField.FieldName = "IdIntegrador"
            eft_configField.FieldType = "TEXTO"
            ' Default taken from the object created at the top of this method, so it reflects a
            ' new CLS_GeneralConfigInfo rather than the integrator id already saved.
            eft_configField.DefaultValue = ActualGeneralConfig.IdIntegrador
            eft_configField.isMandatory = False
            eft_configField.isPassword = True
            eft_configField.Length = 500
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 75
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 360
            eft_configField.Description = "Konesh Cuenta"
            eft_configField.FieldName = "Konesh_cuenta"
            eft_configField.FieldType = "TEXTO"
            eft_configField.DefaultValue = ActualGeneralConfig.Konesh_cuenta
            eft_configField.isMandatory = False
            eft_configField.isPassword = True
            eft_configField.Length = 50
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 80
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 380
            eft_configField.Description = "Konesh Token"
            eft_configField.FieldName = "Konesh_token"
            eft_configField.FieldType = "TEXTO"
            eft_configField.DefaultValue = ActualGeneralConfig.Konesh_token
            eft_configField.isMandatory = False
            eft_configField.isPassword = True
            eft_configField.Length = 50
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 85
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 400
            eft_configField.Description = "Konesh Usuario"
            eft_configField.FieldName = "Konesh_usuario"
            eft_configField.FieldType = "TEXTO"
            eft_configField.DefaultValue = ActualGeneralConfig.Konesh_usuario
            eft_configField.isMandatory = False
            eft_configField.isPassword = True
            eft_configField.Length = 50
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 90
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 420
            eft_configField.Description = "Konesh Contraseña"
            eft_configField.FieldName = "Konesh_password"
            eft_configField.FieldType = "TEXTO"
            eft_configField.DefaultValue = ActualGeneralConfig.Konesh_password
            eft_configField.isMandatory = False
            eft_configField.isPassword = True
            eft_configField.Length = 50
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 95
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 440
            eft_configField.DefaultValue = "0"
            eft_configField.Description = "Validar XML por WebService:"
            eft_configField.FieldName = "ValidateXMLforWebService"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 500
            eft_configField.Letter = "L"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 60
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 460
            eft_configField.DefaultValue = "0"
            eft_configField.Description = "Omitir Paridad [XML]:"
            eft_configField.FieldName = "HideExchangeRateXML"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 500
            eft_configField.Letter = "M"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 65
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 480
            eft_configField.DefaultValue = "0"
            eft_configField.Description = "CxCContabilizaAutomatica:"
            eft_configField.FieldName = "CxCContabilizaAutomatica"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 500
            eft_configField.Letter = "N"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 70
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 520
            eft_configField.DefaultValue = "0"
            eft_configField.Description = "IdVistaFacturasFijas:"
            eft_configField.FieldName = "IdVistaFacturasFijas"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 500
            eft_configField.Letter = "Ñ"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 70
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 540
            eft_configField.DefaultValue = "0"
            eft_configField.Description = "IdZalrevikProject"
            eft_configField.FieldName = "IdZalrevikProject"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 500
            eft_configField.Letter = "O"
            eft_configField.Hide = True
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 70
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 560
            eft_configField.Description = "Activar módulo Digitalizar [Facturak]"
            eft_configField.FieldName = "IsDigitalizadorFacturak"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = "Q"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 0
            eft_configField.DefaultValue = 0
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 580
            eft_configField.Description = "Activar módulo Digitalizar [ValidaNET]"
            eft_configField.FieldName = "IsDigitalizadorValidaNET"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = "R"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 0
            eft_configField.DefaultValue = 0
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 600
            eft_configField.Description = "Activar el envío automatico a Zalrevik"
            eft_configField.FieldName = "IsAutomaticSending2Zalrevik"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = "S"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 0
            ' Marked Hide, yet VerifyZalrevikSetup sets this option True in the configuration it
            ' seeds for a new install.
            eft_configField.Hide = True
            eft_configField.DefaultValue = 0
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 620
            eft_configField.Description = "Indica metodo de organizacion"
            eft_configField.FieldName = "ImportProcessSortBy"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = "T"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 0
            eft_configField.Hide = True
            eft_configField.DefaultValue = 0
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 640
            eft_configField.DefaultValue = "0"
            eft_configField.Description = "SavePDFInDB:"
            eft_configField.FieldName = "SavePDFInDB"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 500
            eft_configField.Letter = "U"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 70
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 680
            eft_configField.Description = "Formato para el nombre de archivos exportados"
            eft_configField.FieldName = "FormatOutputName"
            eft_configField.FieldType = "TEXTO"
            eft_configField.isMandatory = False
            eft_configField.Length = 100
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 72
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 660
            eft_configField.Description = "FieldsOperation:"
            eft_configField.FieldName = "FieldsOperation"
            eft_configField.FieldType = "TEXTO"
            eft_configField.isMandatory = False
            eft_configField.Length = 1000
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 70
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 680
            eft_configField.DefaultValue = "0"
            eft_configField.Description = "PDF Requerido en Validacion:"
            eft_configField.FieldName = "IsPDFRequired"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 500
            eft_configField.Letter = "V"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 60
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 700
            eft_configField.Description = "IsAutoSendAcuse"
            eft_configField.FieldName = "IsAutoSendAcuse"
            ' Among the SINO fields, only SendingZalrevikOC and SendFoliosToCentral assign a
            ' DefaultValue, an empty string in both. The others leave it at the class's starting
            ' value.
            eft_configField.FieldType = "SINO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = "W"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 65
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 720
            eft_configField.Description = "Se Envia al Generar"
            eft_configField.FieldName = "SeEnviaAlGenerar"
            eft_configField.FieldType = "SINO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 70
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 740
            eft_configField.Description = "Se Imprime al Generar"
            eft_configField.FieldName = "SeImprimeAlGenerar"
            eft_configField.FieldType = "SINO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 75
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 760
            eft_configField.Description = "Cierre Diario Activado"
            eft_configField.FieldName = "CierreDiarioActivo"
            eft_configField.FieldType = "SINO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 80
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 780
            eft_configField.Description = "Proyecto Datos Históricos"
            eft_configField.FieldName = "IdProjectHistorial"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = "P"
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 85
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 800
            eft_configField.Description = "¿Conservar nombre xml original importado?"
            eft_configField.FieldName = "ConservaNombreOriginal"
            eft_configField.FieldType = "SINO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 90
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 820
            eft_configField.Description = "¿Se envía CC?"
            eft_configField.FieldName = "SeEnviaCC"
            eft_configField.FieldType = "SINO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 95
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 840
            eft_configField.Description = "Validacion interna"
            eft_configField.FieldName = "ValInterna"
            eft_configField.FieldType = "TEXTO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 100
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 860
            eft_configField.Description = "Validar Solo En el SAT"
            eft_configField.FieldName = "ValidarSoloEnSAT"
            eft_configField.FieldType = "SINO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 105
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 880
            eft_configField.DefaultValue = "0"
            eft_configField.Description = "IdSINFProject"
            eft_configField.FieldName = "IdSINFProject"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 500
            eft_configField.Hide = True
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 110
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 900
            eft_configField.DefaultValue = ""
            eft_configField.Description = "CuentaPagoDefault"
            eft_configField.FieldName = "CuentaPagoDefault"
            ' The only CLAVE field. Its default is an empty string, and it is one of the few
            ' fields that set Hide explicitly, to False.
            eft_configField.FieldType = "CLAVE"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Hide = False
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 115
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 920
            eft_configField.Description = "Importar Listanegra"
            eft_configField.FieldName = "ValListas"
            eft_configField.FieldType = "TEXTO"
            eft_configField.isMandatory = False
            eft_configField.Length = 100
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 116
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 920
            eft_configField.Description = "Proceso de retroalimentación"
            eft_configField.FieldName = "FeedBackProcess"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 0
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 116
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 940
            eft_configField.DefaultValue = ""
            eft_configField.Description = "Serie NC Anticipos:"
            eft_configField.FieldName = "SerieNCAnticipo"
            eft_configField.FieldType = "TEXTO"
            eft_configField.isMandatory = False
            eft_configField.Length = 500
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 55
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 960
            eft_configField.Description = "¿Anexar siempre nodo Impuesto?"
            eft_configField.FieldName = "AppendTaxAlways"
            eft_configField.FieldType = "SINO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 124
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 980
            eft_configField.Description = "Crear PDF genérico"
            eft_configField.FieldName = "GenericPDF"
            eft_configField.FieldType = "SINO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 134
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 1000
            eft_configField.Description = "idCxCProcesoDeContabilizacion"
            eft_configField.FieldName = "idCxCProcesoDeContabilizacion"
            eft_configField.FieldType = "NUMERO"
            eft_configField.isMandatory = False
            eft_configField.Length = 50
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 134
            eft_configField.DefaultValue = 0
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 1020
            eft_configField.DefaultValue = ""
            eft_configField.Description = "Serie PAG Default:"
            eft_configField.FieldName = "SeriePAGDefault"
            eft_configField.FieldType = "TEXTO"
            eft_configField.isMandatory = True
            eft_configField.Length = 500
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 135
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 1040
            eft_configField.DefaultValue = ""
            eft_configField.Description = "Tipo Pago Clientes Default:"
            eft_configField.FieldName = "TipoPagoClientes"
            eft_configField.FieldType = "NUMERO"
            ' This field and SeriePAGDefault are the only mandatory fields after the first three.
            ' Both start from an empty-string default, so neither has a value until one is
            ' entered.
            eft_configField.isMandatory = True
            eft_configField.Length = 500
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 136
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 1060
            eft_configField.DefaultValue = ""
            eft_configField.Description = "Correos CC Pago:"
            eft_configField.FieldName = "CorreosPago"
            eft_configField.FieldType = "TEXTO"
            eft_configField.isMandatory = False
            eft_configField.Length = 500
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 137
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 1080
            eft_configField.DefaultValue = ""
            eft_configField.Description = "Cuentas Propina:"
            eft_configField.FieldName = "CuentasPropinas"
            eft_configField.FieldType = "TEXTO"
            eft_configField.isMandatory = False
            eft_configField.Length = 500
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 138
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 2000
            eft_configField.DefaultValue = ""
            eft_configField.Description = "Envio zalrevik OC:"
            eft_configField.FieldName = "SendingZalrevikOC"
            eft_configField.FieldType = "SINO"
            eft_configField.isMandatory = False
            eft_configField.Length = 500
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 148
            eft_configFields.Add(eft_configField)

            eft_configField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eft_configField.Coord_X = 0
            eft_configField.Coord_Y = 1100
            eft_configField.DefaultValue = ""
            eft_configField.Description = "Enviar inf. folios cons."
            eft_configField.FieldName = "SendFoliosToCentral"
            eft_configField.FieldType = "SINO"
            eft_configField.isMandatory = False
            ' No Length is assigned here, so this field keeps the CLS_Template_Fields default. The
            ' SendFoliosToCentral method at the end of the class is a separate DAO call and does
            ' not read this field.
            eft_configField.Letter = ""
            eft_configField.Read_Only = False
            eft_configField.SectionType = "E"
            eft_configField.TabIndex = 139
            eft_configFields.Add(eft_configField)

            ' The template reuses the book name as its Description, and carries the field
            ' collection and TemplateVersion.
            Dim eft_configTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template
            eft_configTemplate.Description = refGeneralBookInfo.Name
            eft_configTemplate.Fields = eft_configFields
            eft_configTemplate.Version = TemplateVersion

            ' AssemblyName passes through unchanged from the caller. The third argument is a fixed
            ' caption string.
            Dim eft_configBookStructure As New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, refGeneralBookInfo, "Configuracion de Interfase [Alphamicros]", eft_configTemplate)

            Return eft_configBookStructure

        Catch ex As Exception
            ' Any failure here, from the user lookup, the help id call or a constructor, is logged
            ' and rethrown with this prefix. On success the method always returns a new structure
            ' and never Nothing.
            Dim msg As String = String.Format("CLS_eFacturacion.GetConfiguracionBookStructure: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Delegates to a DAO created just for this call instead of the shared m_GeneralConfigDAO. All
    ''' of the reset's effect happens inside that DAO.
    ''' </summary>
    Public Sub ResetSerialFacturak()
        Dim generalConfigDAO As New CLS_GeneralConfigDAO
        generalConfigDAO.ResetSerialFacturak()
    End Sub

    ''' <summary>
    ''' Seeds a first configuration when the configuration book has no documents. Once any row with
    ''' NUM_DOC above zero exists the method does nothing, so repeated calls leave existing settings
    ''' as they are.
    ''' </summary>
    Public Sub VerifyZalrevikSetup()
        Try
            ' Loads the book's header rows filtered by NUM_DOC>0. Only whether any row comes back
            ' matters here, not what the rows contain.
            Dim generalConfigBalance As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(BookName, "NUM_DOC>0")
            ' A Nothing dataset, a missing HeaderTable and zero rows all count as not set up.
            ' OrElse short-circuits, so HeaderTable and Rows are only touched once the previous
            ' test has passed.
            If generalConfigBalance Is Nothing OrElse
                generalConfigBalance.HeaderTable Is Nothing OrElse generalConfigBalance.HeaderTable.Rows.Count <= 0 Then
                ' Goes through this class's override. In the CARTA_PORTE module the carta porte
                ' values, including PSECFDI and EnProduccion, are applied first, and the lines
                ' below then overwrite PSECFDI and CFDIEnProduccion anyway.
                Dim configInfo As CLS_GeneralConfigInfo = Me.LoadGeneralConfiguracion()
                ' The seed defaults are test mode, INVOICE_ONE for both stamping and queries, and
                ' automatic sending to Zalrevik switched on. Save then pushes these providers to
                ' the related modules.
                configInfo.CFDIEnProduccion = False
                configInfo.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                configInfo.PSECFDIconsultas = CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                configInfo.IsAutomaticSending2Zalrevik = True
                ' Save picks Insert or Update from the Id the loaded object carries, then
                ' refreshes gGeneralConfig and the PAC settings. An error there arrives here
                ' already carrying Save's prefix.
                Call Me.Save(configInfo)
            End If
        Catch ex As Exception
            ' Adds a second prefix, so a failure inside Save reads as "VerifyZalrevikSetup:
            ' CLS_ConfiguracionBAL.Save: " followed by the original message.
            Throw New Exception(String.Format("VerifyZalrevikSetup: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Returns the DAO's result unchanged. This class adds no handling of its own.
    ''' </summary>
    Public Function UpdateConfigIdIntegradorColumn() As Boolean
        Return m_GeneralConfigDAO.UpdateConfigIdIntegradorColumn()
    End Function

    ''' <summary>
    ''' Shared mapping from the provider enum to the code strings used for it. Most members map to
    ''' their name in upper case split at word breaks, for example InvoiceOne to INVOICE_ONE, but
    ''' one member maps to a code that does not follow its name, so codes must be read from this
    ''' table. A member not listed, or a number that is not a member, falls to Case Else and yields
    ''' an empty string.
    ''' </summary>
    Public Shared Function GetPacCode(ByVal psecfdi As CLS_GeneralConfigInfo.ePSECFDI) As String
        Try
            Select Case psecfdi
                Case CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                    Return "COMERCIO_DIGITAL"
                Case CLS_GeneralConfigInfo.ePSECFDI.ECODEX
                    Return "ECODEX"
                Case CLS_GeneralConfigInfo.ePSECFDI.EDICOM
                    Return "EDICOM"
                Case CLS_GeneralConfigInfo.ePSECFDI.FACTURA_INTELIGENTE
                    Return "FACTURA_INTELIGENTE"
                Case CLS_GeneralConfigInfo.ePSECFDI.FactureHoy
                    Return "FACTURE_HOY"
                Case CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                    Return "INVOICE_ONE"
                Case CLS_GeneralConfigInfo.ePSECFDI.KONESH
                    Return "KONESH"
                Case CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                    Return "SOLUCION_FACTIBLE"
                Case CLS_GeneralConfigInfo.ePSECFDI.Sw_Smarter
                    Return "WSSMARTER"
                Case Else
                    Return String.Empty
            End Select
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Pushes the provider choices held in gGeneralConfig to the PAC client settings, and assumes
    ''' Save has just refreshed that global. The stamping entry is always written, and an error
    ''' there propagates to Save. The two optional modules are updated only when their books exist,
    ''' each in its own Try, so a failure in one neither stops the other nor reaches the caller.
    ''' </summary>
    Private Sub SaveClientPacConfig()
        ' Two-argument call for the stamping service using PSECFDI. Unlike the calls below, it
        ' names no module.
        CLS_PAC_BAL.SaveClientPacConfig("TIMBRADO", gGeneralConfig.PSECFDI)
        ' One CLS_Book instance answers both existence checks below.
        Dim booksBalance As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
        Try
            If booksBalance.ChkifBookExists("eRecibos") Then
                ' The receipts module stamps with the same provider as invoices, PSECFDI.
                CLS_PAC_BAL.SaveClientPacConfig("ReciboNET", "TIMBRADO", gGeneralConfig.PSECFDI)
            End If
        Catch
        End Try
        Try
            If booksBalance.ChkifBookExists("eFactCancelacion") Then
                ' The cancellation module is configured for queries and takes PSECFDIconsultas. A
                ' query provider different from the stamping one therefore only reaches this
                ' module.
                CLS_PAC_BAL.SaveClientPacConfig("CancelaNET", "CONSULTA", gGeneralConfig.PSECFDIconsultas)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Base loading runs first, then OverridesConfig changes the result in place. Because
    ''' OverridesConfig swallows its errors, this method still returns a configuration when an
    ''' override fails part-way.
    ''' </summary>
    Public Overrides Function LoadGeneralConfiguracion() As CLS_GeneralConfigInfo
        Dim config_info As CLS_GeneralConfigInfo = MyBase.LoadGeneralConfiguracion
        Call OverridesConfig(config_info)
        Return config_info
    End Function

    ''' <summary>
    ''' Dispatches on the InterfaseModule value. Only CARTA_PORTE has overrides, so for any other
    ''' module config_info comes back untouched.
    ''' </summary>
    Private Sub OverridesConfig(ByRef config_info As CLS_GeneralConfigInfo)
        Try
            Select Case InterfaseModule
                Case CLS_ConfiguracionInfo.eInterfaseModule.CARTA_PORTE
                    Call OverridesFromCartaPorteConfig(config_info)
            End Select
        Catch ex As Exception
            ' Errors are written to the console and not rethrown. Overrides applied before the
            ' failure stay in place: if RegimenFiscal was set and the PSECFDI conversion then
            ' threw, the object keeps the new RegimenFiscal and the base PSECFDI.
            Console.WriteLine(String.Format("CLS_GeneralConfigBAL.OverridesConfig: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Copies up to five settings from the carta porte configuration table onto config_info. Each
    ''' column whose value is DBNull is skipped, so the base value for that setting survives.
    ''' </summary>
    Private Sub OverridesFromCartaPorteConfig(ByRef config_info As CLS_GeneralConfigInfo)
        Try
            Dim tbl As DataTable = m_GeneralConfigDAO.GetCartaPorteConfigTable()
            ' A Nothing or empty table leaves every value as the base class loaded it.
            If tbl IsNot Nothing AndAlso tbl.Rows.Count > 0 Then
                ' Only the first row is read; any further rows are ignored.
                Dim r As DataRow = tbl.Rows(0)
                ' Reading a column the table does not have throws an ArgumentException, which
                ' stops the remaining overrides and is reported through OverridesConfig.
                If Not IsDBNull(r.Item("RegimenFiscal")) Then
                    ' Trimmed, so a stored " 601 " becomes "601".
                    config_info.RegimenFiscal = r.Item("RegimenFiscal").ToString.Trim
                End If
                If Not IsDBNull(r.Item("EnProduccion")) Then
                    ' CType to Boolean turns a numeric 0 into False and any non-zero number into
                    ' True.
                    config_info.CFDIEnProduccion = CType(r.Item("EnProduccion"), Boolean)
                End If
                If Not IsDBNull(r.Item("MostrarFhaGenerarCFD")) Then
                    config_info.MostrarFhaGenerarCFD = CType(r.Item("MostrarFhaGenerarCFD"), Boolean)
                End If
                If Not IsDBNull(r.Item("NoDecimalesCFD")) Then
                    ' CInt rounds a fractional value to the nearest even integer, so 2.5 becomes 2
                    ' and 3.5 becomes 4.
                    config_info.NoDecimalesCFD = CInt(r.Item("NoDecimalesCFD"))
                End If
                If Not IsDBNull(r.Item("PSECFDI")) Then
                    ' The stored number becomes the enum value directly, with no check that it
                    ' names a member. An undefined number would later make GetPacCode return an
                    ' empty string.
                    config_info.PSECFDI = CType(r.Item("PSECFDI"), CLS_GeneralConfigInfo.ePSECFDI)
                End If
            End If
        Catch ex As Exception
            ' Rethrown with this prefix, but OverridesConfig catches it and only writes it to the
            ' console.
            Throw New Exception(String.Format("OverridesFromCartaPorteConfig: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Returns the DAO's result unchanged, using the shared m_GeneralConfigDAO.
    ''' </summary>
    Public Function SendFoliosToCentral() As Boolean
        Return m_GeneralConfigDAO.SendFoliosToCentral()
    End Function

End Class
End Namespace
