''' <summary>
''' Business layer for the interface configuration record: it loads that record through
''' CLS_ConfiguracionDAL, saves it, and describes the eBook book and template whose fields make up
''' the configuration form. Both load methods replace the m_ConfiguracionDAO field on every call,
''' and BookName reads from whichever instance is current. GetProjectConfigurationList reads
''' CompanyInfo.xml and, for each company row, points the global PROCNASA.GLOBAL.CONFIG.DbSystem at
''' that row's database before loading. It restores the original value in Finally. Failures in Save
''' and GetBookStructure are written to the console and rethrown as a new Exception whose message
''' carries a method prefix.
''' </summary>
Public Class CLS_ConfiguracionBAL

    ''' <summary>
    ''' Replaced by each Load call, while Save uses its own local instance; BookName reads
    ''' m_BookNamePrefix from whatever instance is held here at the time.
    ''' </summary>
    Dim m_ConfiguracionDAO As CLS_ConfiguracionDAL
    ''' <summary>
    ''' Copied into the template's Version by GetBookStructure.
    ''' </summary>
    Public Const TemplateVersion As String = "4.4.7.4"

    ''' <summary>
    ''' Used by GetBookStructure as the book name and, through booki.Name, as the template
    ''' description.
    ''' </summary>
    Public Overridable ReadOnly Property BookName As String
        Get
            Return m_ConfiguracionDAO.m_BookNamePrefix
        End Get
    End Property

    ''' <summary>
    ''' Creating the DAL here lets BookName work even before any Load call has run.
    ''' </summary>
    Sub New()
        Me.m_ConfiguracionDAO = New CLS_ConfiguracionDAL()
    End Sub

    ''' <summary>
    ''' A fresh DAL is built on every call, so what it reads follows the global settings in force at
    ''' that moment. GetProjectConfigurationList relies on this after it changes DbSystem.
    ''' </summary>
    Public Function LoadConfiguracionInterfase() As CLS_ConfiguracionInfo
        m_ConfiguracionDAO = New CLS_ConfiguracionDAL
        Return m_ConfiguracionDAO.GetConfiguracionInterfase
    End Function

    ''' <summary>
    ''' Same pattern as LoadConfiguracionInterfase; the key is passed to the DAL unchanged.
    ''' </summary>
    Public Function LoadConfiguracionInterfaseByClave(ClaveConfiguracion As String) As CLS_ConfiguracionInfo
        m_ConfiguracionDAO = New CLS_ConfiguracionDAL
        Return m_ConfiguracionDAO.GetConfiguracionInterfaseByClave(ClaveConfiguracion)
    End Function

    ''' <summary>
    ''' Returns the record's Id in both branches. With Id = 0, the result is whatever Insert
    ''' returns. With any other Id, for example 7, Update runs and 7 comes back unchanged.
    ''' </summary>
    Public Function Save(ConfigInfo As CLS_ConfiguracionInfo) As Integer
        Try
            If ConfigInfo IsNot Nothing Then
                ' A local DAL is used here, so saving does not replace m_ConfiguracionDAO or
                ' change what BookName reads.
                Dim m_DAO As New CLS_ConfiguracionDAL
                If ConfigInfo.Id = 0 Then 'Si es nuevo
                    Return m_DAO.Insert(ConfigInfo)
                Else
                    m_DAO.Update(ConfigInfo)
                    Return ConfigInfo.Id
                End If
            Else
                ' This is caught by the Catch below as well, so the caller sees
                ' "CLS_ConfiguracionBAL.Save: " followed by this text.
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' Only the message is carried forward; the new Exception gets no inner exception.
            Dim Msg As String = String.Format("CLS_ConfiguracionBAL.Save: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' Builds a new list and returns it with nothing added, so every call yields an empty list.
    ''' </summary>
    Public Function GetCompanyConfigurationList() As List(Of CLS_ConfiguracionInfo)
        Dim List As New List(Of CLS_ConfiguracionInfo)
        Try
            Return List
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Fills a book record, a list of form fields and a template, then wraps all three in a
    ''' CLS_BookStructure for the given assembly. Each field block sets X to 0 and places the field
    ''' by its Y value. Y mostly rises in steps of 20, with wider gaps in a few places, such as 360
    ''' to 440 after the multi-line message field.
    ''' </summary>
    Public Function GetBookStructure(AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure

        Try
            ' Both folio values start at 1. LastUser requires PROCNASA.GLOBAL.gUsuario to be
            ' available; any failure here is rewrapped by the Catch at the end.
            Dim booki As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            booki.ActualFolio = 1
            booki.InitialFolio = 1
            booki.LastUser = PROCNASA.GLOBAL.gUsuario.Login
            ' Comes from the DAL's prefix rather than a constant, unlike the book name in
            ' CLS_Configurar_Formulario_BAL.
            booki.Name = BookName
            booki.Description = "Configuracion Interfase"
            booki.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Activo
            Dim Fields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            ' This single variable is reused, but each block assigns a New instance before setting
            ' properties. Each Add therefore receives a distinct object; dropping a New would make
            ' later blocks overwrite a field already in the collection.
            Dim fieldi As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 0
            fieldi.Description = "Tipo Interfaz:"
            fieldi.FieldName = "InterfaseType"
            ' FieldType is a string code; this method uses NUMERO, CLAVE, TEXTO and SINO.
            fieldi.FieldType = "NUMERO"
            fieldi.isMandatory = True
            fieldi.Length = 50
            fieldi.Letter = "C"
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 0
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 20
            fieldi.Description = "Iniciar Automaticamente:"
            fieldi.FieldName = "AutoIniciar"
            fieldi.FieldType = "CLAVE"
            fieldi.isMandatory = True
            fieldi.Length = 50
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 5
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 40
            fieldi.Description = "Clave:"
            fieldi.FieldName = "Clave"
            fieldi.FieldType = "CLAVE"
            fieldi.isMandatory = True
            fieldi.Length = 50
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 10
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 60
            fieldi.Description = "Dir. Entrada:"
            fieldi.FieldName = "DirEntrada"
            fieldi.FieldType = "TEXTO"
            fieldi.isMandatory = False
            fieldi.Length = 250
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 15
            ' Text fields set Width 450, while the CLAVE and copy-count fields below use 112.
            ' Blocks that set no Width keep the class default.
            fieldi.Width = 450
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 80
            fieldi.Description = "Dir. Salida:"
            fieldi.FieldName = "DirSalida"
            fieldi.FieldType = "TEXTO"
            fieldi.isMandatory = False
            fieldi.Length = 250
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 20
            fieldi.Width = 450
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 100
            fieldi.Description = "Dir. Temporal:"
            fieldi.FieldName = "DirTemporal"
            fieldi.FieldType = "TEXTO"
            fieldi.isMandatory = False
            fieldi.Length = 250
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 25
            fieldi.Width = 450
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 140
            fieldi.Description = "Envio [Auto]:"
            fieldi.FieldName = "CorreoEnvioAuto"
            fieldi.FieldType = "CLAVE"
            fieldi.isMandatory = False
            fieldi.Length = 50
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 30
            fieldi.Width = 112
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 160
            fieldi.Description = "eMail [Default]:"
            fieldi.FieldName = "EmailDefault"
            fieldi.FieldType = "TEXTO"
            fieldi.isMandatory = False
            fieldi.Length = 250
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 35
            fieldi.Width = 450
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 200
            fieldi.Description = "Impresion [Auto FAC]:"
            fieldi.FieldName = "ImpresionAuto"
            fieldi.FieldType = "CLAVE"
            fieldi.isMandatory = False
            fieldi.Length = 50
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 40
            fieldi.Width = 112
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 220
            fieldi.Description = "Impresora [FAC]:"
            fieldi.FieldName = "Impresora"
            fieldi.FieldType = "TEXTO"
            fieldi.isMandatory = False
            fieldi.Length = 250
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 45
            fieldi.Width = 450
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 240
            fieldi.Description = "No. Copias:"
            fieldi.FieldName = "NumCopias"
            fieldi.FieldType = "NUMERO"
            fieldi.isMandatory = False
            fieldi.Length = 50
            fieldi.Letter = "A"
            ' Copy counts default to 1; this block and NoCopiasNC are set up the same way.
            fieldi.DefaultValue = 1
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 50
            fieldi.Width = 112
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 280
            fieldi.Description = "Impresion [Auto NC]:"
            fieldi.FieldName = "ImpresionAutoNC"
            fieldi.FieldType = "CLAVE"
            fieldi.isMandatory = False
            fieldi.Length = 50
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 55
            fieldi.Width = 112
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 300
            fieldi.Description = "Impresora [NC]:"
            fieldi.FieldName = "ImpresoraNC"
            fieldi.FieldType = "TEXTO"
            fieldi.isMandatory = False
            fieldi.Length = 250
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 60
            fieldi.Width = 450
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 320
            fieldi.Description = "No. Copias [NC]:"
            fieldi.FieldName = "NoCopiasNC"
            fieldi.FieldType = "NUMERO"
            fieldi.isMandatory = False
            fieldi.Length = 50
            fieldi.Letter = "B"
            fieldi.DefaultValue = 1
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 65
            fieldi.Width = 112
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 360
            fieldi.Description = "Mensaje [Cliente]:"
            fieldi.FieldName = "MensajeCliente"
            fieldi.FieldType = "TEXTO"
            fieldi.isMandatory = False
            ' This is the only field with Length 1000 and MultiLine. The next field starts at Y
            ' 440 instead of 380, leaving room for the taller box.
            fieldi.Length = 1000
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 70
            fieldi.Width = 450
            fieldi.MultiLine = True
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 440
            fieldi.Description = "Proceso Importación:"
            fieldi.FieldName = "ImportProcess"
            fieldi.FieldType = "NUMERO"
            fieldi.isMandatory = False
            fieldi.Length = 50
            fieldi.Letter = "D"
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 75
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 460
            fieldi.Description = "Proceso Retroalimentacion:"
            fieldi.FieldName = "FeedBackProcess"
            fieldi.FieldType = "NUMERO"
            fieldi.isMandatory = False
            fieldi.Length = 50
            fieldi.Letter = "E"
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 80
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 480
            fieldi.Description = "Impresora Auxiliar:"
            fieldi.FieldName = "ImpresoraAux"
            fieldi.FieldType = "TEXTO"
            fieldi.isMandatory = False
            fieldi.Length = 50
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 85
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 500
            fieldi.Description = "eMail [Admon Error]:"
            fieldi.FieldName = "ErrorMailAdmon"
            fieldi.FieldType = "TEXTO"
            fieldi.isMandatory = False
            fieldi.Length = 250
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 90
            fieldi.Width = 450
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 520
            fieldi.Description = "AutoSaveClients :"
            fieldi.FieldName = "AutoSaveClients"
            fieldi.FieldType = "NUMERO"
            fieldi.isMandatory = False
            fieldi.Length = 250
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            ' TabIndex 90 is shared by ErrorMailAdmon and the three Auto fields that follow.
            fieldi.TabIndex = 90
            fieldi.Width = 450
            fieldi.DefaultValue = 0
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 540
            fieldi.Description = "AutoSaveProducts :"
            fieldi.FieldName = "AutoSaveProducts"
            fieldi.FieldType = "NUMERO"
            fieldi.isMandatory = False
            fieldi.Length = 250
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 90
            fieldi.Width = 450
            fieldi.DefaultValue = 0
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 560
            fieldi.Description = "AutoPrintPreInvoice :"
            fieldi.FieldName = "AutoPrintPreInvoice"
            fieldi.FieldType = "NUMERO"
            fieldi.isMandatory = False
            fieldi.Length = 250
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 90
            fieldi.Width = 450
            fieldi.DefaultValue = 0
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 580
            fieldi.Description = "Encoding :"
            fieldi.FieldName = "Encoding"
            fieldi.FieldType = "NUMERO"
            fieldi.isMandatory = False
            fieldi.Length = 250
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            ' Encoding is the only field here with TabIndex 95.
            fieldi.TabIndex = 95
            fieldi.Width = 450
            fieldi.DefaultValue = 0
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 600
            fieldi.Description = "Envio Nota [Auto]:"
            fieldi.FieldName = "CorreoEnvioNotaAuto"
            fieldi.FieldType = "CLAVE"
            fieldi.isMandatory = False
            fieldi.Length = 50
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            ' Reuses TabIndex 30, the same value as CorreoEnvioAuto and CorreoEnvioPagosAuto.
            fieldi.TabIndex = 30
            fieldi.Width = 112
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 620
            fieldi.Description = "No. de intentos:"
            fieldi.FieldName = "Attemps"
            fieldi.FieldType = "NUMERO"
            fieldi.isMandatory = False
            fieldi.Length = 50
            fieldi.Letter = "A"
            ' Same Letter, DefaultValue, TabIndex and Width as NumCopias.
            fieldi.DefaultValue = 1
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 50
            fieldi.Width = 112
            Fields.Add(fieldi)

            'Pagos
            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 660
            fieldi.Description = "Envio [Auto] Pagos:"
            fieldi.FieldName = "CorreoEnvioPagosAuto"
            fieldi.FieldType = "CLAVE"
            fieldi.isMandatory = False
            fieldi.Length = 50
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 30
            fieldi.Width = 112
            Fields.Add(fieldi)

            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 680
            fieldi.Description = "Impresion [Auto Pagos]:"
            fieldi.FieldName = "ImpresionAutoPagos"
            fieldi.FieldType = "CLAVE"
            fieldi.isMandatory = False
            fieldi.Length = 50
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 40
            fieldi.Width = 112
            Fields.Add(fieldi)


            fieldi = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fieldi.Coord_X = 0
            ' By Y value, this field (640) sits between Attemps (620) and CorreoEnvioPagosAuto
            ' (660), even though it is added last. Its TabIndex 41 follows ImpresionAutoPagos at
            ' 40.
            fieldi.Coord_Y = 640
            fieldi.Description = "Guardar como Prepago:"
            fieldi.FieldName = "SavePrePago"
            ' This is the only SINO field in this template; it is also mandatory.
            fieldi.FieldType = "SINO"
            fieldi.isMandatory = True
            fieldi.Length = 50
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"
            fieldi.TabIndex = 41
            Fields.Add(fieldi)

            ' The template shares the book's name as its description and takes its version from
            ' the TemplateVersion constant.
            Dim TemplateI As New CoreFoundation.eBook.BusinessLayer.CLS_Template
            TemplateI.Description = booki.Name
            TemplateI.Fields = Fields
            TemplateI.Version = TemplateVersion

            ' The third argument is the fixed display title for the structure; the book
            ' description set above is a separate value.
            Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, booki, "Configuracion de Interfase [Jalrozo]", TemplateI)

        Catch ex As Exception
            ' The logged prefix reads CLS_eFacturacion.GetConfiguracionBookStructure, so messages
            ' from this method appear under that name.
            Dim Msg As String = "CLS_eFacturacion.GetConfiguracionBookStructure: " & ex.Message
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' Shared method that returns one configuration per row of CompanyInfo.xml. Each entry is
    ''' loaded from that row's database and tagged with the company's RFC, database names and module
    ''' name.
    ''' </summary>
    Public Shared Function GetProjectConfigurationList() As List(Of CLS_ConfiguracionInfo)
        Dim List As New List(Of CLS_ConfiguracionInfo)
        ' Keeps the original global DbSystem so the Finally block can put it back.
        Dim DbSystem As String = ""
        Dim SucursalDb As String = ""
        Try
            ' Captured before the loop changes the global. The Finally block restores it whether
            ' the loop completes or an exception leaves early.
            DbSystem = PROCNASA.GLOBAL.CONFIG.DbSystem
            Dim BalConfig As New CLS_ConfiguracionBAL()
            ' The path is built from the process's current working directory at call time.
            Dim myFacturakFile As String = Environment.CurrentDirectory & "\" & "CompanyInfo.xml"
            If IO.File.Exists(myFacturakFile) Then
                Dim ds As New DataSet
                ds.ReadXml(myFacturakFile)
                ' The check only requires one table, but rows are read from Tables(1), the second
                ' table, so the file must produce at least two.
                If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                    Dim dt As DataTable = ds.Tables(1)
                    For Each row As DataRow In dt.Rows
                        Dim RFC As String = row("Rfc").ToString()
                        Dim FacturakDbName As String = row("FacturakDb").ToString()
                        ' When a row has no SucursalDb column, the lookup throws and the value
                        ' becomes an empty string. Every row sets the variable, so no value
                        ' carries over from the previous row.
                        Try
                            SucursalDb = row("SucursalDb").ToString()
                        Catch ex As Exception
                            SucursalDb = ""
                        End Try
                        ' This must happen before the load below, because
                        ' LoadConfiguracionInterfase builds a new DAL that reads from whatever
                        ' database the global names at that moment.
                        PROCNASA.GLOBAL.CONFIG.DbSystem = FacturakDbName
                        Dim ConfigInfo As CLS_ConfiguracionInfo
                        Try
                            ConfigInfo = BalConfig.LoadConfiguracionInterfase
                        Catch ex As Exception
                            ' The original error message is replaced by one naming the RFC, and
                            ' the whole method then fails, so earlier rows are not returned.
                            Throw New Exception(String.Format("No pude cargar la configuracion general de Facturak del RFC {0}.", RFC))
                        End Try
                        ' Rfc and FacturakDb are read from the row again; they match the local
                        ' variables above.
                        ConfigInfo.ModuleName = gSystemConfig.ModuleName
                        ConfigInfo.RfcCompany = row("Rfc").ToString()
                        ConfigInfo.FacturakDatabase = row("FacturakDb").ToString()
                        ConfigInfo.SucursalDatabase = SucursalDb
                        ' One entry is added per row, in file order; duplicate rows give duplicate
                        ' entries. An empty second table returns an empty list without error.
                        List.Add(ConfigInfo)
                    Next
                Else
                    Throw New Exception("El archivo CompanyInfo.xml no tiene registros.")
                End If
            Else
                Throw New Exception("No se encontro el archivo CompanyInfo.xml")
            End If

            Return List
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs on both success and failure, so the global database setting never stays pointed
            ' at the last company processed.
            PROCNASA.GLOBAL.CONFIG.DbSystem = DbSystem
        End Try
    End Function

End Class
