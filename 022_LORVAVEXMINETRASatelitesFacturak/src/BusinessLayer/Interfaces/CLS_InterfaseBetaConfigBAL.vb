' Manages the single configuration record for the invoice-reception interface and describes the
' eBook that stores it. LoadConfiguration and Save go through one CLS_InterfaseBetaConfigDAO
' created per instance, and Save picks insert or update from the record's Id. GetBookStructure
' builds a book header and a template of nine fields laid out in one column, and returns them
' together with the caller's assembly name as a CLS_BookStructure. Errors are printed to the
' console and rethrown with a prefixed message.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.PROCNASA.[GLOBAL]

Namespace BusinessLayer.Interfaces
Public Class CLS_InterfaseBetaConfigBAL

    ''' <summary>
    ''' This is used as both the book Name and the template Description, so it ties the stored
    ''' configuration to its book.
    ''' </summary>
    Public Const BookName As String = "InterfaseBetaCfg"
    ''' <summary>
    ''' The DAO is created in the constructor, and every data call on this instance goes through it.
    ''' </summary>
    Dim m_InterfaseConfigDAO As CLS_InterfaseBetaConfigDAO
    ''' <summary>
    ''' This is assigned to the template's Version in GetBookStructure.
    ''' </summary>
    Public Const TemplateVersion As String = "3.6.7.2"

    Public Sub New()
        m_InterfaseConfigDAO = New CLS_InterfaseBetaConfigDAO
    End Sub
    ''' <summary>
    ''' This returns whatever the DAO yields, with no error wrapping, unlike Save.
    ''' </summary>
    Public Function LoadConfiguration() As CLS_InterfaseBetaConfigInfo
        Return m_InterfaseConfigDAO.GetConfiguration()
    End Function
    ''' <summary>
    ''' An Id of 0 marks a new record: Insert's return value is passed back, while an update returns
    ''' the existing Id. A Nothing argument throws, and the catch wraps that too, so the caller
    ''' receives a message prefixed with "CLS_ConfiguracionBAL.Save".
    ''' </summary>
    Public Function Save(ByVal InterfaseConfigInfo As CLS_InterfaseBetaConfigInfo) As Integer

        Try
            If InterfaseConfigInfo IsNot Nothing Then
                If InterfaseConfigInfo.Id = 0 Then
                    'insert
                    Return m_InterfaseConfigDAO.Insert(InterfaseConfigInfo)
                Else
                    'update
                    m_InterfaseConfigDAO.Update(InterfaseConfigInfo)
                    Return InterfaseConfigInfo.Id
                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If


        Catch ex As System.Exception
            Dim strMessage = $"CLS_ConfiguracionBAL.Save: {ex.Message}"

            Console.WriteLine(strMessage)
            Throw New System.Exception(strMessage)
        End Try

    End Function
    ''' <summary>
    ''' AssemblyName is passed straight through to CLS_BookStructure and is not checked here.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Try
            Dim nTemplate As CoreFoundation.eBook.BusinessLayer.CLS_Template
            Dim strBookFunctionalityDescription As String = "Book de configuración de la interfase beta (configuracion de importación de facturas recibidas)"
            Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo

            With BookInfo
                ' Both folios start at 1.
                .ActualFolio = 1
                .InitialFolio = 1
                ' LastUser is read from the global gUsuario, so a user must be logged in before
                ' this is called, or the access fails and is wrapped below.
                .LastUser = gUsuario.Login
                .Name = BookName
                .Description = "Configuracion Interfase Recepcion Facturas"
                .Status = eBook.EntityObjects.CLS_BookInfo.eStatus.Activo
                ' Among the books built in these files, only this one sets IsForModule.
                .IsForModule = True
            End With

            Dim NFields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim NField As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

            ' All fields share Coord_X 0, and Coord_Y rises by 20 per field (0, 20 … 160), giving
            ' a single column. TabIndex runs 0, 5, 10, 15, 20, 22, 25, 30, 35, which fixes the tab
            ' order.
            NField = New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Fields()
            With NField
                .Coord_X = 0
                .Coord_Y = 0
                ' The numeric flag fields use numbers as default values: AutoStart starts at 0 and
                ' CloseWhenFinish at 1.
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
            End With
            NFields.Add(NField)

            NField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            With NField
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
            End With
            NFields.Add(NField)

            NField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            With NField
                .Coord_X = 0
                .Coord_Y = 40
                ' No DefaultValue is set here, and Length 500 leaves room for several addresses.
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
            End With
            NFields.Add(NField)


            NField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            With NField
                .Coord_X = 0
                .Coord_Y = 60
                .Description = "DirectorioDeEntrada"
                .Documentation = "Indica el directorio de donde la interfaz deberá tomar los archivos XML."
                .FieldName = "ImportPath"
                .FieldType = "TEXTO"
                ' ImportPath and ProcessedPath are the only mandatory fields in this template.
                .isMandatory = True
                .Length = 300
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
            End With
            NFields.Add(NField)

            NField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            With NField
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
            End With
            NFields.Add(NField)

            NField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            With NField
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
                ' TabIndex 22 places this field between ProcessedPath (20) and
                ' SendResultsToSuppliers (25) in the tab order.
                .TabIndex = 22
            End With
            NFields.Add(NField)

            NField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            With NField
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
            End With
            NFields.Add(NField)

            NField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            With NField
                .Coord_X = 0
                .Coord_Y = 140
                .Description = "Ordenar Por"
                .Documentation = "Indica como se ordenaran los resultados de las importaciones."
                .FieldName = "OrdenarProcesadosPor"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                ' Like EmailForResults and ImportPath, this field has an empty Letter, while the
                ' flag fields carry A to F.
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 30
            End With
            NFields.Add(NField)

            NField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            With NField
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
            End With
            NFields.Add(NField)


            ' The template takes its Description from the book name and its Version from
            ' TemplateVersion, and it owns the field collection built above.
            nTemplate = New CoreFoundation.eBook.BusinessLayer.CLS_Template
            With nTemplate
                .Description = BookInfo.Name
                .Fields = NFields
                .Version = TemplateVersion
            End With

            ' The third argument is a literal display text; the local description string declared
            ' above is not passed.
            Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, "Configuracion de Interfase [Recepcion Facturas]", nTemplate)
        Catch ex As System.Exception
            ' The prefix here names GetConfiguracionBookStructure, so log searches should use that
            ' text.
            Dim strMessage As String = $"CLS_InterfaseBetaConfig.GetConfiguracionBookStructure: {ex.Message}"

            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function
End Class
End Namespace
