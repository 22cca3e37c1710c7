' Describes and persists the configuration of an invoice-reception interface that is stored as an
' eBook book. GetBookStructure builds, entirely in memory, a book header plus a template of nine
' typed fields and returns them as a CLS_BookStructure. LoadConfiguration and Save read and write
' the configuration record through the one m_InterfaseConfigDAO held by each instance. Save
' chooses insert or update from the record's Id. Failures in Save and GetBookStructure are printed
' to the console and rethrown with a method label prefixed to the message.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.PROCNASA
Imports Ope = LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports EO = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Namespace BusinessLayer.Interfaces
Public Class CLS_InterfaseBetaConfigBAL
    ''' <summary>
    ''' Used as both BookInfo.Name and, through it, Template.Description in GetBookStructure, so the
    ''' header and the template always carry the same name.
    ''' </summary>
    Public Const BookName As String = "InterfaseBetaCfg"
    ''' <summary>
    ''' Created with the instance and shared by LoadConfiguration and Save, so both go through the
    ''' same data-layer object.
    ''' </summary>
    Private m_InterfaseConfigDAO As New Ope.CLS_InterfaseBetaConfigDAO
    ''' <summary>
    ''' Stamped onto the template as Template.Version at the end of GetBookStructure.
    ''' </summary>
    Public Const TemplateVersion As String = "3.6.7.2"

    ''' <summary>
    ''' Returns whatever GetConfiguration yields; there is no Try here, so data-layer exceptions
    ''' reach the caller unwrapped.
    ''' </summary>
    Public Function LoadConfiguration() As EO.CLS_InterfaseBetaConfigInfo
        Return m_InterfaseConfigDAO.GetConfiguration()
    End Function

    ''' <summary>
    ''' Upserts by Id: 0 means a new record and any other value an existing one. The Id is returned
    ''' in both cases, e.g. a new record returns the value Insert produces, while a record with Id 7
    ''' is updated and 7 comes back.
    ''' </summary>
    Public Function Save(ByVal InterfaseConfigInfo As EO.CLS_InterfaseBetaConfigInfo) As Integer
        Try
            If Not InterfaseConfigInfo Is Nothing Then
                If InterfaseConfigInfo.Id = 0 Then
                    Return m_InterfaseConfigDAO.Insert(InterfaseConfigInfo)
                Else
                    m_InterfaseConfigDAO.Update(InterfaseConfigInfo)
                    Return InterfaseConfigInfo.Id
                End If
            Else
                ' A Nothing argument becomes an error instead of a call into the DAO; the Catch
                ' below wraps this message too.
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            Dim Msg = String.Format("CLS_ConfiguracionBAL.Save: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function


    ''' <summary>
    ''' Nothing is saved here; AssemblyName is only handed through to the CLS_BookStructure
    ''' constructor.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure
        Try
            Dim BookInfo As New eBook.EntityObjects.CLS_BookInfo

            ' Folios start at 1 and the book is flagged IsForModule; LastUser reads the global
            ' gUsuario, so it must be set before this runs.
            BookInfo.ActualFolio = 1
            BookInfo.InitialFolio = 1
            BookInfo.LastUser = gUsuario.Login
            BookInfo.Name = BookName
            BookInfo.Description = "Configuracion Interfase Recepcion Facturas"
            BookInfo.Status = 0
            BookInfo.IsForModule = True

            Dim Fields As New eBOOK.BusinessLayer.CLS_Template_Field_Collection

            ' One variable is reused, but each block assigns a fresh instance before filling it,
            ' so every entry in Fields is a distinct object; filling the old instance again would
            ' add the same object several times.
            Dim BaseDocs As eBook.BusinessLayer.CLS_Template_Fields
            BaseDocs = New eBook.BusinessLayer.CLS_Template_Fields
            ' The nine fields sit in one column at Coord_X 0, with Coord_Y stepping by 20 from 0
            ' to 160 and TabIndex rising in the same order (0, 5, 10, 15, 20, 22, 25, 30, 35).
            With BaseDocs
                .Coord_X = 0
                .Coord_Y = 0
                ' Numeric flags take DefaultValue 0 or 1: AutoStart starts at 0 and
                ' CloseWhenFinish at 1, while the other numeric fields and the text fields set no
                ' default.
                .DefaultValue = 0
                .Description = "AutoIniciar"
                .Documentation = "Indica si la interfaz debe iniciarse de manera automática."
                .FieldName = "AutoStart"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0

                Fields.Add(BaseDocs)
            End With

            BaseDocs = New eBook.BusinessLayer.CLS_Template_Fields
            With BaseDocs
                .Coord_X = 0
                .Coord_Y = 20
                .DefaultValue = 1
                .Description = "CerrarAlTerminar"
                .Documentation = "Indica si la interfaz debe cerrarse al terminar el proceso de importación."
                .FieldName = "CloseWhenFinish"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "B"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5

                Fields.Add(BaseDocs)
            End With

            BaseDocs = New eBook.BusinessLayer.CLS_Template_Fields
            With BaseDocs
                .Coord_X = 0
                .Coord_Y = 40
                .Description = "EmailParaResultados"
                .Documentation = "Indica el correo o correos a los cuales se les debe enviar los resultados del proceso de importación."
                .FieldName = "EmailForResults"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10

                Fields.Add(BaseDocs)
            End With

            BaseDocs = New eBook.BusinessLayer.CLS_Template_Fields
            With BaseDocs
                .Coord_X = 0
                .Coord_Y = 60
                .Description = "DirectorioDeEntrada"
                .Documentation = "Indica el directorio de donde la interfaz deberá tomar los archivos XML."
                .FieldName = "ImportPath"
                .FieldType = "TEXTO"
                ' ImportPath and the ProcessedPath field that follows are the only mandatory
                ' fields in this template, both limited to Length 300.
                .isMandatory = True
                .Length = 300
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15

                Fields.Add(BaseDocs)
            End With

            BaseDocs = New eBook.BusinessLayer.CLS_Template_Fields
            With BaseDocs
                .Coord_X = 0
                .Coord_Y = 80
                .Description = "DirectorioDeSalida"
                .Documentation = "indica el directorio donde la interfaz deberá depositar los XML procesados."
                .FieldName = "ProcessedPath"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 300
                .Letter = "E"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20

                Fields.Add(BaseDocs)
            End With

            'Email para Resultados
            BaseDocs = New eBook.BusinessLayer.CLS_Template_Fields
            With BaseDocs
                .Coord_X = 0
                .Coord_Y = 100
                .Description = "EnviarCorreoResultados"
                .Documentation = "Indica si debe enviarse o no un correo con los resultados de la importación."
                .FieldName = "SendResultEmail"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "C"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 22

                Fields.Add(BaseDocs)
            End With

            'Proveedor para Envio de Resultados
            BaseDocs = New eBook.BusinessLayer.CLS_Template_Fields
            With BaseDocs
                .Coord_X = 0
                .Coord_Y = 120
                .Description = "EnviarResultadosAProveedores"
                .Documentation = "Indica si los resultados de las validaciones e importaciones deben enviarse a los proveedores."
                .FieldName = "SendResultsToSuppliers"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "D"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 25

                Fields.Add(BaseDocs)
            End With

            BaseDocs = New eBook.BusinessLayer.CLS_Template_Fields
            With BaseDocs
                .Coord_X = 0
                .Coord_Y = 140
                .Description = "Ordenar Por"
                .Documentation = "Indica como se ordenaran los resultados de las importaciones."
                .FieldName = "OrdenarProcesadosPor"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 30

                Fields.Add(BaseDocs)
            End With

            BaseDocs = New eBook.BusinessLayer.CLS_Template_Fields
            With BaseDocs
                .Coord_X = 0
                .Coord_Y = 160
                .Description = "Adjuntar Acuse de Validación"
                .Documentation = "Indica si debe adjuntarse al correo o no un archivo de resultados de la validación."
                .FieldName = "AttachResultFile"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "F"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 35

                Fields.Add(BaseDocs)
            End With

            ' Description comes from BookInfo.Name, which is BookName, and Version from
            ' TemplateVersion.
            Dim Template As New eBook.BusinessLayer.CLS_Template
            Template.Description = BookInfo.Name
            Template.Fields = Fields
            Template.Version = TemplateVersion

            Return New eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, "Configuracion de Interfase [Recepcion Facturas]", Template)
        Catch ex As Exception
            Dim Msg = String.Format("CLS_InterfaseBetaConfig.GetConfiguracionBookStructure: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

End Class
End Namespace
