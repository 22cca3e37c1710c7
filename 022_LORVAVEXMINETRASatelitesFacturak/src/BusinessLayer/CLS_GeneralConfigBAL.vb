' Defines the general-configuration settings book for this module and persists its configuration
' record. GetBookStructure describes the book's form fields in memory. Save inserts or updates a
' CLS_GeneralConfigInfo through the DAO, reloads the process-wide MOD_General.gGeneralConfig, and
' then copies its PAC choices into the PAC client configuration; the global must be refreshed
' before SaveClientPacConfig reads it. VerifyZalrevikSetup acts only when the book has no document
' numbered above zero: it loads the configuration through the overridden LoadGeneralConfiguracion,
' which applies module-specific overrides, then sets first-run values and saves them through the
' same Save path. The DAO created in the constructor serves most members, while
' ResetSerialFacturak and GetCtaBajaAldevia reach the data layer on their own.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.PROCNASA.[GLOBAL]

Namespace BusinessLayer
    ''' <summary>
    ''' Extends the core CLS_GeneralConfigBAL of the same name. It overrides
    ''' LoadGeneralConfiguracion so every load made through this class gets interface-specific
    ''' overrides, and it overloads GetBookStructure with this module's field list.
    ''' </summary>
    Public Class CLS_GeneralConfigBAL : Inherits CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL

#Region "Declaraciones"
        ''' <summary>
        ''' Key of the settings book. It is used both as the template description in
        ''' GetBookStructure and as the dataset name in VerifyZalrevikSetup, so the two must stay
        ''' the same.
        ''' </summary>
        Public Const BookName As String = "eFact_GralConfig"
        ''' <summary>
        ''' Created once per instance in the constructor and reused by Save, getTransactionInit,
        ''' UpdateConfigIdIntegradorColumn, SendFoliosToCentral and the carta porte override, so
        ''' these calls share one DAO object.
        ''' </summary>
        Dim m_GeneralConfigDAO As DataLayer.CLS_GeneralConfigDAO
        ''' <summary>
        ''' 4.0.0.12-> Se agrega el campo oculto "FeedBackProcess", se modifica el tabIndex del campo "ValInterna" para agregarlo
        ''' y se actualiza la descripción del campo "PasswordCuentaFI"
        ''' 4.0.0.11-> Se agrega campo oculto "ValListas"
        ''' 4.0.0.10-> Se agrega campo "Serie PAG Default:"
        ''' 4.0.0.5-> Se agrega IdVistaFacturasFijas
        ''' 4.0.0.4-> Se agrega campo ConservaNombreOriginal 
        ''' 4.0.0.2-> Se agrega campo IdProjectHistorial
        ''' 4.0.0.1-> Se agrega para proceso de digitalización el campo IsDigitalizadorFacturak, tambien se agrega el campo IsDigitalizadorValidaNET que se agrega a la base y tabla, se agrega campo IsAutomaticSending2Zalrevik tanto a la base como a la tabla(debe de estar deshabilitado para TODOS) 
        ''' </summary>
        Public Const TemplateVersion As String = "4.6.0.8"

#End Region



#Region "Constructor"
        ''' <summary>
        ''' Each BAL instance gets its own DAO, so two instances do not share whatever transaction
        ''' or connection state that DAO holds.
        ''' </summary>
        Public Sub New()
            m_GeneralConfigDAO = New DataLayer.CLS_GeneralConfigDAO

        End Sub

#End Region

#Region "Metodos"
        ''' <summary>
        ''' Passes through the DAO's transaction object typed as Object, so callers must cast it to
        ''' the concrete transaction type they expect.
        ''' </summary>
        Public Function getTransactionInit() As Object
            Return m_GeneralConfigDAO.getTransaction
        End Function

        ''' <summary>
        ''' Guardar o Actualiza un Configuracion_Info
        ''' </summary>
        ''' <param name="GeneralConfigInfo">El objeto de la Configuracion_Info que sera guardado o actualizado en la Base de Datos.</param>
        ''' <returns>Numero de la Template del Objeto(Clave)</returns>
        Public Function Save(GeneralConfigInfo As CLS_GeneralConfigInfo) As Integer
            ' Every failure, including the null-argument check below, is caught by the handler at
            ' the end and rethrown as a new Exception that carries only the message text, prefixed
            ' once.
            Try
                If GeneralConfigInfo Is Nothing Then
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                Else
                    Dim id As Integer
                    ' Id 0 marks a record never stored. Insert supplies the new key, while an
                    ' update keeps the key the caller passed. For example, Id 0 with Insert
                    ' returning 5 makes Save return 5, and Id 5 calls Update and returns 5.
                    If GeneralConfigInfo.Id = 0 Then
                        id = m_GeneralConfigDAO.Insert(GeneralConfigInfo)
                    Else
                        m_GeneralConfigDAO.Update(GeneralConfigInfo)
                        id = GeneralConfigInfo.Id
                    End If
                    ' Reloads the global copy from storage right after the write so later code
                    ' sees the stored values. This must run before SaveClientPacConfig, which
                    ' reads the PAC selections from this global. The call goes to the DAO directly
                    ' and bypasses this class's LoadGeneralConfiguracion override, so
                    ' OverridesConfig is not applied to the value placed here.
                    MOD_General.gGeneralConfig = m_GeneralConfigDAO.GetGeneralConfiguracion()
                    Me.SaveClientPacConfig()
                    Return id
                End If
            Catch ex As Exception
                ' The prefix names CLS_ConfiguracionBAL.Save rather than this class, which matters
                ' when searching logs. The message is printed to the console and then rethrown.
                Dim msgError As String = String.Format("CLS_ConfiguracionBAL.Save: {0}", ex.Message)
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try
        End Function


        ''' <summary>
        ''' Devuelve la Estructura del Book
        ''' </summary>
        ''' <param name="AssemblyName">Nombre del Assembly que sera usado para la Definicion del Book y el Mapeo de los BusinessLayer y DataLayers.</param>
        ''' <returns>Structure</returns>
        Public Overloads Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            ' Builds the whole structure in memory. The only outside call is
            ' GetOrCreateHelpRegimenFiscal, so a failure there aborts the build and surfaces
            ' through the Catch at the end with its own prefix.
            Try
                Dim Template As CLS_Template
                Dim Fields As CLS_Template_Field_Collection
                Dim Field As CLS_Template_Fields
                ' A freshly constructed info object, not the stored configuration. The
                ' DefaultValue of IdIntegrador and the four Konesh fields is therefore whatever
                ' CLS_GeneralConfigInfo initializes those properties to.
                Dim General As CLS_GeneralConfigInfo = New CLS_GeneralConfigInfo
                If General Is Nothing Then
                    General = New CLS_GeneralConfigInfo
                End If

                Dim tableOR As String = ""
                'Construccion de la Informacion del Book [BookInfo]
                Dim bInfo As New CLS_BookInfo
                ' Folio counters start at 1 and the name is BookName, the same key
                ' VerifyZalrevikSetup passes to CLS_BookDataset. LastUser reads the global
                ' gUsuario, so a user must be set before this runs or the property access fails
                ' and is rethrown by the Catch.
                With bInfo
                    .ActualFolio = 1
                    .InitialFolio = 1
                    .LastUser = gUsuario.Login
                    .Name = BookName
                    .Description = "FACTURAK Configuracion General "
                    .Status = CLS_BookInfo.eStatus.ACTIVO

                End With


                ' Each block below follows one pattern: create a new CLS_Template_Fields, fill it
                ' inside With, then Add it. Creating a new instance per block matters; reusing the
                ' variable without New would mutate an object already in the collection and add it
                ' twice.
                Fields = New CLS_Template_Field_Collection()

                ' Fields are laid out in one column at Coord_X 0, with Coord_Y mostly stepping by
                ' 20 per field. FieldType uses the values NUMERO, TEXTO, SINO and CLAVE, and every
                ' field here uses SectionType E.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Mostrar Fecha al Generar CFDs"
                    .FieldName = "FhaGenerarCFD"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "A"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    ' Some defaults are assigned as Integer and others as strings such as "30";
                    ' either form becomes the property's declared type through Visual Basic
                    ' conversion.
                    .DefaultValue = 1

                End With
                Fields.Add(Field)


                ' Mandatory with no DefaultValue, so a new book starts without a value here.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 20
                    .Description = "Activar Modo Agencias"
                    .FieldName = "AgenciasAuto"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "B"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 5
                End With
                Fields.Add(Field)

                ' Also mandatory without a default, like AgenciasAuto above.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 40
                    .Description = "Version CFD"
                    .FieldName = "CFDVersion"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "C"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 10
                End With
                Fields.Add(Field)


                ' Holds the PAC used for stamping, as an ePSECFDI value stored as a number.
                ' SaveClientPacConfig pushes it to the TIMBRADO client configuration, and
                ' GetPacCode maps it to its text code.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 60
                    .Description = "PSECFDI"
                    .FieldName = "PSECFDI"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "D"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 15
                End With
                Fields.Add(Field)

                ' The PAC used for queries, kept separate from the stamping PAC.
                ' SaveClientPacConfig sends it to the cancellation module's CONSULTA configuration
                ' when that book exists.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 60
                    .Description = "PSECFDI Consultas"
                    .FieldName = "PSECFDIconsultas"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "O"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 16
                End With
                Fields.Add(Field)

                ' VerifyZalrevikSetup forces this to False on first run, and the carta porte
                ' override replaces it from the EnProduccion column on every load in that module.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 80
                    .Description = "CFDI En Produccion"
                    .FieldName = "CFDIEnProduccion"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "E"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                End With
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 100
                    .Description = "Usuario"
                    .FieldName = "UserName"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                End With
                Fields.Add(Field)

                ' isPassword is set so the form masks the value. The same flag appears on
                ' IdIntegrador and the Konesh fields below.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 120
                    .Description = "Password"
                    .FieldName = "Password"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .isPassword = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 25
                End With
                Fields.Add(Field)

                ' The default is computed each time the structure is built, from the process's
                ' current directory rather than the executable's folder. For example, a current
                ' directory of C:\App yields C:\App\Importacion\ with a trailing separator.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 140
                    .DefaultValue = IO.Path.Combine(System.Environment.CurrentDirectory, "Importacion\")
                    .Description = "Directorio archivos importados"
                    .FieldName = "ImportedDirectory"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 30
                End With
                Fields.Add(Field)

                ' Default "30" is the number of days of age set for imported documents.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 160
                    .DefaultValue = "30"
                    .Description = "Dias de antiguedad"
                    .FieldName = "OldDaysAllowedForImport"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "F"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 35
                End With
                Fields.Add(Field)

                ' Flags typed NUMERO here use "0" and "1" as off and on defaults.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 180
                    .DefaultValue = "0"
                    .Description = "Permitir importar no autorizadas"
                    .FieldName = "AllowImportUnauthorized"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "G"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 40
                End With
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 200
                    .DefaultValue = "0"
                    .Description = "Importar proveedores"
                    .FieldName = "ImportCFDIdentity"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "H"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 45
                End With
                Fields.Add(Field)

                ' Hidden from the form, and unlike most flags it defaults to "1", so it starts on
                ' without the user seeing it.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 220
                    .DefaultValue = "1"
                    .Description = "Enviar CFDI a Minetra"
                    .FieldName = "SendCFDIToMinetra"
                    .FieldType = "NUMERO"
                    .Hide = True
                    .isMandatory = False
                    .Length = 50
                    .Letter = "I"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 50
                End With
                Fields.Add(Field)

                ' Hidden, defaulting to "0", so it stays off unless set outside the form.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 240
                    .DefaultValue = "0"
                    .Description = "Proceso de Importación de Prefacturas"
                    .FieldName = "ImportProcessPrefacturas"
                    .FieldType = "NUMERO"
                    .Hide = True
                    .isMandatory = False
                    .Length = 50
                    .Letter = "J"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 50
                End With
                Fields.Add(Field)

                ' Uses the same computed default as ImportedDirectory, so both folders start out
                ' identical until one is edited.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 260
                    .DefaultValue = IO.Path.Combine(System.Environment.CurrentDirectory, "Importacion\")
                    .Description = "Directorio de entrada:"
                    .FieldName = "ImportInputDirectory"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 55
                End With
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 280
                    .DefaultValue = "0"
                    .Description = "Validar por WebService:"
                    .FieldName = "ValidateforWebService"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = "K"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 60
                End With
                Fields.Add(Field)

                ' Default "2" decimals. In the carta porte module, the NoDecimalesCFD column of
                ' the carta porte table replaces the stored value on load.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 300
                    .DefaultValue = "2"
                    .Description = "Número de decimales en CFD:"
                    .FieldName = "NoDecimalesCFD"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = "L"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 65
                End With
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    ' The help id is fetched, or created, every time the structure is built. The
                    ' regimen value itself is also replaced, trimmed, from the carta porte table
                    ' when that module is active.
                    .HelpId = BusinessLayer.CLS_CFDIRegimenFiscalBAL.GetOrCreateHelpRegimenFiscal()
                    .Coord_X = 0
                    .Coord_Y = 320
                    .Description = "Régimen Fiscal:"
                    .FieldName = "RegimenFiscal"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 70
                End With
                Fields.Add(Field)

                ' Masked like a password, with its default taken from the fresh info object rather
                ' than from storage. UpdateConfigIdIntegradorColumn is the DAO hook for this
                ' column.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 340
                    .Description = "Id Integrador"
                    .FieldName = "IdIntegrador"
                    .FieldType = "TEXTO"
                    .DefaultValue = General.IdIntegrador
                    .isMandatory = False
                    .isPassword = True
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 75
                End With
                Fields.Add(Field)

                ' The four Konesh fields share one shape: masked text of length 50 whose defaults
                ' come from the fresh info object.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 360
                    .Description = "Konesh Cuenta"
                    .FieldName = "Konesh_cuenta"
                    .FieldType = "TEXTO"
                    .DefaultValue = General.Konesh_cuenta
                    .isMandatory = False
                    .isPassword = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 80
                End With
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 380
                    .Description = "Konesh Token"
                    .FieldName = "Konesh_token"
                    .FieldType = "TEXTO"
                    .DefaultValue = General.Konesh_token
                    .isMandatory = False
                    .isPassword = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 85
                End With
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 400
                    .Description = "Konesh Usuario"
                    .FieldName = "Konesh_usuario"
                    .FieldType = "TEXTO"
                    .DefaultValue = General.Konesh_usuario
                    .isMandatory = False
                    .isPassword = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 90
                End With
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 420
                    .Description = "Konesh Contraseña"
                    .FieldName = "Konesh_password"
                    .FieldType = "TEXTO"
                    .DefaultValue = General.Konesh_password
                    .isMandatory = False
                    .isPassword = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 95
                End With
                Fields.Add(Field)


                ' A second web-service validation switch, applied to XML, separate from
                ' ValidateforWebService above; both default to "0".
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 440
                    .DefaultValue = "0"
                    .Description = "Validar XML por WebService:"
                    .FieldName = "ValidateXMLforWebService"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = "L"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 60
                End With
                Fields.Add(Field)

                ' Defaults to "0", so the exchange rate is kept in the XML unless this is switched
                ' on.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 460
                    .DefaultValue = "0"
                    .Description = "Omitir Paridad [XML]:"
                    .FieldName = "HideExchangeRateXML"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = "M"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 65
                End With
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 480
                    .DefaultValue = "0"
                    .Description = "CxCContabilizaAutomatica:"
                    .FieldName = "CxCContabilizaAutomatica"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = "N"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 70
                End With
                Fields.Add(Field)

                ' The column letters here follow the Spanish alphabet, so Ñ comes after N.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 520
                    .DefaultValue = "0"
                    .Description = "IdVistaFacturasFijas:"
                    .FieldName = "IdVistaFacturasFijas"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = "Ñ"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 70
                End With
                Fields.Add(Field)

                ' Hidden and defaulting to "0", so the project id is never entered through this
                ' form.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 540
                    .DefaultValue = "0"
                    .Description = "IdZalrevikProject"
                    .FieldName = "IdZalrevikProject"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = "O"
                    .Hide = True
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 70
                End With
                Fields.Add(Field)

                ' Both digitizer switches default to 0, so neither module starts active.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 560
                    .Description = "Activar módulo Digitalizar [Facturak]"
                    .FieldName = "IsDigitalizadorFacturak"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "Q"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    .DefaultValue = 0
                End With
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 580
                    .Description = "Activar módulo Digitalizar [ValidaNET]"
                    .FieldName = "IsDigitalizadorValidaNET"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "R"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    .DefaultValue = 0
                End With
                Fields.Add(Field)

                ' Hidden with default 0 on the form, but VerifyZalrevikSetup sets
                ' IsAutomaticSending2Zalrevik to True on first initialization, so a freshly set-up
                ' book stores it on.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 600
                    .Description = "Activar el envío automatico a Zalrevik"
                    .FieldName = "IsAutomaticSending2Zalrevik"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "S"
                    .Read_Only = False
                    .SectionType = "E"
                    'Este campo por ahora se oculta, hastaque se implemente el proceso
                    .TabIndex = 0
                    .Hide = True
                    .DefaultValue = 0
                End With
                Fields.Add(Field)

                ' Hidden like the field above it and defaulting to 0.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 620
                    .Description = "Indica metodo de organizacion"
                    .FieldName = "ImportProcessSortBy"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "T"
                    .Read_Only = False
                    .SectionType = "E"
                    'Este campo por ahora se oculta, hastaque se implemente el proceso
                    .TabIndex = 0
                    .Hide = True
                    .DefaultValue = 0
                End With
                Fields.Add(Field)

                ' Defaults to "0", so PDFs are not stored in the database unless enabled.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 640
                    .DefaultValue = "0"
                    .Description = "SavePDFInDB:"
                    .FieldName = "SavePDFInDB"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = "U"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 70
                End With
                Fields.Add(Field)

                ' Text of up to 100 characters holding the naming format for exported files. No
                ' default is set.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 680
                    .Description = "Formato para el nombre de archivos exportados"
                    .FieldName = "FormatOutputName"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 72
                End With
                Fields.Add(Field)

                ' At length 1000, the longest text field in the template.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 660
                    .Description = "FieldsOperation:"
                    .FieldName = "FieldsOperation"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 1000
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 70
                End With
                Fields.Add(Field)

                ' Defaults to "0", so validation does not demand a PDF unless switched on.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 680
                    .DefaultValue = "0"
                    .Description = "PDF Requerido en Validacion:"
                    .FieldName = "IsPDFRequired"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = "V"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 60
                End With
                Fields.Add(Field)

                ' SINO fields such as this one set no DefaultValue, so their starting value comes
                ' from the field or form defaults.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 700
                    .Description = "IsAutoSendAcuse"
                    .FieldName = "IsAutoSendAcuse"
                    .FieldType = "SINO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "W"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 65
                End With
                Fields.Add(Field)


                ' Together with SeImprimeAlGenerar below, these yes/no switches take effect when a
                ' document is generated.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 720
                    .Description = "Se Envia al Generar"
                    .FieldName = "SeEnviaAlGenerar"
                    .FieldType = "SINO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 70
                End With
                Fields.Add(Field)
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 740
                    .Description = "Se Imprime al Generar"
                    .FieldName = "SeImprimeAlGenerar"
                    .FieldType = "SINO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 75
                End With
                Fields.Add(Field)
                ' Yes/no switch for the daily close, with no default set.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 760
                    .Description = "Cierre Diario Activado"
                    .FieldName = "CierreDiarioActivo"
                    .FieldType = "SINO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 80
                End With
                Fields.Add(Field)

                ' Numeric id of the project holding historical data, with column letter P.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 780
                    .Description = "Proyecto Datos Históricos"
                    .FieldName = "IdProjectHistorial"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "P"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 85
                End With
                Fields.Add(Field)

                ' Yes/no choice on whether an imported XML keeps its original file name.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 800
                    .Description = "¿Conservar nombre xml original importado?"
                    .FieldName = "ConservaNombreOriginal"
                    .FieldType = "SINO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 90
                End With
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 820
                    .Description = "¿Se envía CC?"
                    .FieldName = "SeEnviaCC"
                    .FieldType = "SINO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 95
                End With
                Fields.Add(Field)

                ' A free text value of up to 50 characters, despite the yes/no-sounding
                ' description.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 840
                    .Description = "Validacion interna"
                    .FieldName = "ValInterna"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 100
                End With
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 860
                    .Description = "Validar Solo En el SAT"
                    .FieldName = "ValidarSoloEnSAT"
                    .FieldType = "SINO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 105
                End With
                Fields.Add(Field)

                ' Hidden numeric project id defaulting to "0", like IdZalrevikProject.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 880
                    .DefaultValue = "0"
                    .Description = "IdSINFProject"
                    .FieldName = "IdSINFProject"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 500
                    .Hide = True
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 110
                End With
                Fields.Add(Field)

                ' The only field typed CLAVE. It sets no Letter and is explicitly visible.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 900
                    .DefaultValue = ""
                    .Description = "CuentaPagoDefault"
                    .FieldName = "CuentaPagoDefault"
                    .FieldType = "CLAVE"
                    .isMandatory = False
                    .Length = 50
                    .Hide = False
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 115
                End With
                Fields.Add(Field)

                ' Text of up to 100 characters.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 920
                    .Description = "Importar Listanegra"
                    .FieldName = "ValListas"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 116
                End With
                Fields.Add(Field)

                ' Length is set to 0 on this numeric field.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 920
                    .Description = "Proceso de retroalimentación"
                    .FieldName = "FeedBackProcess"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 0
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 116
                End With
                Fields.Add(Field)

                ' Series used for credit notes on advances, empty by default.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 940
                    .DefaultValue = ""
                    .Description = "Serie NC Anticipos:"
                    .FieldName = "SerieNCAnticipo"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 55
                End With
                Fields.Add(Field)

                ' Yes/no switch on whether the tax node is always appended.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 960
                    .Description = "¿Anexar siempre nodo Impuesto?"
                    .FieldName = "AppendTaxAlways"
                    .FieldType = "SINO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 124
                End With
                Fields.Add(Field)

                ' Yes/no switch for generating a generic PDF.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 980
                    .Description = "Crear PDF genérico"
                    .FieldName = "GenericPDF"
                    .FieldType = "SINO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 134
                End With
                Fields.Add(Field)
                ' Numeric process id with default 0 when nothing is configured.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 1000
                    .Description = "idCxCProcesoDeContabilizacion"
                    .FieldName = "idCxCProcesoDeContabilizacion"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 134
                    .DefaultValue = 0
                End With
                Fields.Add(Field)

                ' Marked mandatory yet given an empty default, so the series has to be supplied
                ' before the value is meaningful.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 1020
                    .DefaultValue = ""
                    .Description = "Serie PAG Default:"
                    .FieldName = "SeriePAGDefault"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 135
                End With
                Fields.Add(Field)

                ' A numeric field marked mandatory whose default is an empty string rather than a
                ' number.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 1040
                    .DefaultValue = ""
                    .Description = "Tipo Pago Clientes Default:"
                    .FieldName = "TipoPagoClientes"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 136
                End With
                Fields.Add(Field)

                ' Copy addresses for payment mail, as free text of up to 500 characters.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 1060
                    .DefaultValue = ""
                    .Description = "Correos CC Pago:"
                    .FieldName = "CorreosPago"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 137
                End With
                Fields.Add(Field)

                ' Account list for tips, as free text.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 1080
                    .DefaultValue = ""
                    .Description = "Cuentas Propina:"
                    .FieldName = "CuentasPropinas"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 138
                End With
                Fields.Add(Field)

                ' Placed at Coord_Y 2000, below every other field in the layout.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 2000
                    .DefaultValue = ""
                    .Description = "Envio zalrevik OC:"
                    .FieldName = "SendingZalrevikOC"
                    .FieldType = "SINO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 148
                End With
                Fields.Add(Field)

                ' The only field that sets no Length, so it keeps the CLS_Template_Fields default.
                ' The SendFoliosToCentral method of this class reads the stored value through the
                ' DAO.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 1100
                    .DefaultValue = ""
                    .Description = "Enviar inf. folios cons."
                    .FieldName = "SendFoliosToCentral"
                    .FieldType = "SINO"
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 139
                End With
                Fields.Add(Field)

                'Construccion del Template
                Template = New CLS_Template
                ' The template description is the book name, so the layout is tied to the same
                ' BookName key. Its version is stamped from TemplateVersion.
                With Template
                    .Description = bInfo.Name
                    .Fields = Fields
                    .Version = TemplateVersion

                End With


                ' The book name and the template description are both BookName, which ties the
                ' form layout to the same book that VerifyZalrevikSetup queries.
                Return New CLS_BookStructure(AssemblyName, bInfo, "Configuracion de Interfase [Jalrozo]", Template)
            Catch ex As Exception
                ' The prefix names GetConfiguracionBookStructure in CLS_eFacturacion, not this
                ' method, which matters when matching console output to code.
                Dim msgError As String = String.Format("CLS_eFacturacion.GetConfiguracionBookStructure: {0}", ex.Message)
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try
        End Function

        ''' <summary>
        ''' No Try block here, so DAO failures reach the caller without the prefixed wrapping used
        ''' by Save.
        ''' </summary>
        Public Sub ResetSerialFacturak()
            Dim DAO As DataLayer.CLS_GeneralConfigDAO

            'Necesito hacer esto ya que si existe la posibilidad de que el ID del objeto tenga
            'actualizado la estructura del template y la informacion sea invalida.
            DAO = New DataLayer.CLS_GeneralConfigDAO
            DAO.ResetSerialFacturak()
        End Sub

        ''' <summary>
        ''' Initializes the configuration only once. Any document with NUM_DOC above zero means the
        ''' book is already set up, and the method returns without writing.
        ''' </summary>
        Public Sub VerifyZalrevikSetup()
            Try
                Dim BookData As CLS_BookDataset
                Dim GeneralConfig As CLS_GeneralConfigInfo

                ' Cargamos la información que se requiere para revisar que ya esté activado zalrevik y el Pac correspondiente
                BookData = New CLS_BookDataset(BookName, "NUM_DOC>0")
                ' If the dataset or its header table is Nothing, the check falls through and
                ' initialization runs, the same as for an empty table. For example, 0 rows means
                ' initialize and 1 row means exit.
                If BookData IsNot Nothing AndAlso BookData.HeaderTable IsNot Nothing Then
                    If BookData.HeaderTable.Rows.Count > 0 Then ' Ya está inicializado
                        Exit Sub
                    End If
                End If

                ' Si llegamos acá es porque aún no se inicializa el libro, se cargan configuraciones y se guardan posteriormente
                GeneralConfig = LoadGeneralConfiguracion()

                ' First-run defaults: not in production, Solucion Factible for both stamping and
                ' queries, and automatic sending to Zalrevik on.
                With GeneralConfig
                    .CFDIEnProduccion = False
                    .PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                    .PSECFDIconsultas = CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                    .IsAutomaticSending2Zalrevik = True
                End With

                ' Save chooses insert or update from the loaded Id and also refreshes the global
                ' configuration and the PAC client settings. In the carta porte module, the
                ' RegimenFiscal, MostrarFhaGenerarCFD and NoDecimalesCFD values applied during
                ' loading are saved as well, while CFDIEnProduccion and PSECFDI are replaced by
                ' the values set just above.
                Save(GeneralConfig)

            Catch ex As Exception
                ' Messages nest their prefixes. A failure inside Save reads, for example,
                ' "VerifyZalrevikSetup: CLS_ConfiguracionBAL.Save: <cause>".
                Throw New Exception(String.Format("VerifyZalrevikSetup: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Thin pass-through to the DAO; the Boolean result is the DAO's own report.
        ''' </summary>
        Public Function UpdateConfigIdIntegradorColumn() As Boolean
            Return m_GeneralConfigDAO.UpdateConfigIdIntegradorColumn()
        End Function

        ''' <summary>
        ''' Shared, so it needs no instance or DAO. Several codes differ from their enum member
        ''' names by added underscores or letter case, so the mapping cannot be replaced by ToString
        ''' on the enum.
        ''' </summary>
        Public Shared Function GetPacCode(psecfdi As CLS_GeneralConfigInfo.ePSECFDI) As String
            Dim pacCode As String

            Try
                Select Case psecfdi
                    Case CLS_GeneralConfigInfo.ePSECFDI.COMERCIODIGITAL
                        pacCode = "COMERCIO_DIGITAL"
                    Case CLS_GeneralConfigInfo.ePSECFDI.ECODEX
                        pacCode = "ECODEX"
                    Case CLS_GeneralConfigInfo.ePSECFDI.EDICOM
                        pacCode = "EDICOM"
                    Case CLS_GeneralConfigInfo.ePSECFDI.FACTURA_INTELIGENTE
                        pacCode = "FACTURA_INTELIGENTE"
                    Case CLS_GeneralConfigInfo.ePSECFDI.FACTUREHOY
                        pacCode = "FACTURE_HOY"
                    Case CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                        pacCode = "INVOICE_ONE"
                    Case CLS_GeneralConfigInfo.ePSECFDI.KONESH
                        pacCode = "KONESH"
                    Case CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                        pacCode = "SOLUCION_FACTIBLE"
                    ' Any value without a case, including future enum members, yields
                    ' String.Empty, so callers must treat an empty code as not mapped.
                    Case Else
                        pacCode = String.Empty
                End Select
            Catch ex As Exception
                pacCode = String.Empty
            End Try

            Return pacCode
        End Function

        Private Sub SaveClientPacConfig()
            ' The stamping entry is written unconditionally and outside any Try, so its failure
            ' propagates into Save's handler. It reads the global, which Save has just reloaded.
            CLS_PAC_BAL.SaveClientPacConfig("TIMBRADO", MOD_General.gGeneralConfig.PSECFDI)

            ' Si existe Recibos lo actualizamos ahí mismo.
            Dim BookBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Try
                ' The receipts book gets the same stamping PAC through the three-argument overload
                ' under ReciboNET. A failing existence check or write is swallowed, and the
                ' cancellation step still runs.
                If BookBAL.ChkifBookExists("eRecibos") Then
                    CLS_PAC_BAL.SaveClientPacConfig("ReciboNET", "TIMBRADO", MOD_General.gGeneralConfig.PSECFDI)
                End If
            Catch
                ' No hay Recibos
            End Try

            Try
                ' The cancellation module is fed the query PAC (PSECFDIconsultas) under CONSULTA
                ' rather than the stamping one. Errors here are also swallowed silently.
                If BookBAL.ChkifBookExists("eFactCancelacion") Then
                    CLS_PAC_BAL.SaveClientPacConfig("CancelaNET", "CONSULTA", MOD_General.gGeneralConfig.PSECFDIconsultas)
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Every load made through this class, including the one in VerifyZalrevikSetup, gets the
        ''' base values first and then the interface overrides applied to the same object.
        ''' </summary>
        Public Overrides Function LoadGeneralConfiguracion() As CLS_GeneralConfigInfo
            Dim config_info = MyBase.LoadGeneralConfiguracion()
            OverridesConfig(config_info)
            Return config_info
        End Function

#Region "Configuraciones por la interfaz"
        ''' <summary>
        ''' The object is changed in place, so ByRef is not needed for the changes to reach the
        ''' caller. Only the CARTA_PORTE module has overrides; every other module returns the base
        ''' values unchanged.
        ''' </summary>
        Private Sub OverridesConfig(ByRef config_info As CLS_GeneralConfigInfo)
            Try
                Select Case MOD_General.InterfaseModule
                    Case CLS_ConfiguracionInfo.eInterfaseModule.CARTA_PORTE
                        OverridesFromCartaPorteConfig(config_info)
                End Select

            Catch ex As Exception
                ' Errors are only written to the console and not rethrown, so a load still
                ' succeeds. Any fields set before the failure keep their overridden values.
                Console.WriteLine(String.Format("CLS_GeneralConfigBAL.OverridesConfig: {0}", ex.Message))
            End Try
        End Sub

        Private Sub OverridesFromCartaPorteConfig(ByRef config_info As CLS_GeneralConfigInfo)
            Try
                ' Only the first row is read. Each column must exist, or Item throws, and a DBNull
                ' column leaves the base value in place.
                Dim cfg_tbl As DataTable = m_GeneralConfigDAO.GetCartaPorteConfigTable()
                If cfg_tbl IsNot Nothing AndAlso cfg_tbl.Rows.Count > 0 Then
                    With cfg_tbl.Rows(0)
                        If Not IsDBNull(.Item("RegimenFiscal")) Then config_info.RegimenFiscal = .Item("RegimenFiscal").ToString.Trim
                        ' Values are assigned from Object through Visual Basic conversion, so a
                        ' non-Boolean or non-numeric cell fails here and the error is rethrown
                        ' with the prefix below.
                        If Not IsDBNull(.Item("EnProduccion")) Then config_info.CFDIEnProduccion = .Item("EnProduccion")
                        If Not IsDBNull(.Item("MostrarFhaGenerarCFD")) Then config_info.MostrarFhaGenerarCFD = .Item("MostrarFhaGenerarCFD")
                        If Not IsDBNull(.Item("NoDecimalesCFD")) Then config_info.NoDecimalesCFD = .Item("NoDecimalesCFD")
                        If Not IsDBNull(.Item("PSECFDI")) Then config_info.PSECFDI = .Item("PSECFDI")
                    End With
                End If
            Catch ex As Exception
                ' This prefixed exception is caught by OverridesConfig and only printed, so it
                ' never reaches LoadGeneralConfiguracion's caller.
                Throw New Exception(String.Format("OverridesFromCartaPorteConfig: {0}", ex.Message))
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' Pass-through that reads the SendFoliosToCentral setting through the DAO.
        ''' </summary>
        Public Function SendFoliosToCentral() As Boolean
            Return m_GeneralConfigDAO.SendFoliosToCentral
        End Function

        ''' <summary>
        ''' Cuenta contable de baja para las facturas de costo extra (Aldevia): el campo CuentaBaja
        ''' del documento 1 del libro ConfigCOPAContabiliz, el mismo que guarda CuentaFctPendCb.
        ''' "" cuando no está configurada.
        ''' </summary>
        Public Function GetCtaBajaAldevia() As String
            ' Uses this object's ConnectionString when one is set and otherwise falls back to the
            ' system connection string, so the lookup also works without an explicit connection.
            Dim Conn As String = If(String.IsNullOrEmpty(ConnectionString), CONFIG.SystemConnectionString, ConnectionString)
            Dim Maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Conn}
            Dim Tabla As String = Maestra.GetHeaderTableName("ConfigCOPAContabiliz")
            ' The book's header table name is resolved at run time. When the book is not
            ' registered, no query is run and an empty string is returned.
            If String.IsNullOrEmpty(Tabla) Then Return ""
            Dim Dt As DataTable = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("select top 1 * from {0} where NUM_DOC = 1;", Tabla), Conn)
            ' Also returns an empty string when document 1 is missing or the table has no
            ' CuentaBaja column.
            If Dt Is Nothing OrElse Dt.Rows.Count = 0 OrElse Not Dt.Columns.Contains("CuentaBaja") Then Return ""
            ' A DBNull value turns into an empty string through ToString, and surrounding spaces
            ' are trimmed.
            Return Dt.Rows(0)("CuentaBaja").ToString().Trim()
        End Function

#End Region
    End Class
End Namespace
