' Defines the "BitacoraMultiempresa" log book and manages its records, reports and display subset.
' GetBookStructure wraps the book info and the field template from GetTemplateFields into one
' structure. Save, GetEntityObject and UpdateStatuImport pass work to a data-access object that is
' created in the constructor and shared through ConnectionString.
' GetOrCreateSubsetGenericBitacoraMultiempresa returns a stored subset if one exists. Otherwise,
' if the book is already registered, it builds the header and detail reports, links them by
' NUM_DOC and saves the new subset. The report methods create their own objects and do not use the
' shared data-access object.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Zalrevik.Multiempresa
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.Zalrevik.Multiempresa
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace Business
Public Class CLS_BitacoraMultiempresa_BAL
#Region "Const"
    ''' <summary>
    ''' The same name serves as the book name, the template description and the alias suffix. It is
    ''' also the key used to look up the book's header table and its book id, so renaming it breaks
    ''' those lookups.
    ''' </summary>
    Public Const BookName As String = "BitacoraMultiempresa"
    Public Const TemplateVersion As String = "1.0.0.2"
#End Region

#Region "Var"
    ''' <summary>
    ''' Created in New, so ConnectionString can be read or set at any time after construction. Save,
    ''' GetEntityObject and UpdateStatuImport all use this one instance.
    ''' </summary>
    Private BitacoraMultiempresaDAL As CLS_BitacoraMultimepresa_DAL
#End Region

#Region "Propiedades"
    ''' <summary>
    ''' Pass-through property that keeps no copy of the value. It reads and writes the data-access
    ''' object's connection string directly.
    ''' </summary>
    Property ConnectionString As String
        Get
            Return BitacoraMultiempresaDAL.ConnectionString
        End Get
        Set(ByVal value As String)
            BitacoraMultiempresaDAL.ConnectionString = value
        End Set
    End Property
#End Region

#Region "Constructores"
    Public Sub New()
        BitacoraMultiempresaDAL = New CLS_BitacoraMultimepresa_DAL
    End Sub
#End Region

#Region "Funciones para el Libro"
    ''' <summary>
    ''' The alias is built as "Book: " plus BookName, giving "Book: BitacoraMultiempresa". Any
    ''' failure is rethrown as a new exception whose message is prefixed with the method name. The
    ''' original exception is not attached as the inner exception.
    ''' </summary>
    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Try

            Dim AliasBook As String = $"Book: {BookName}"

            Dim newBook As New CLS_BookInfo
            With newBook
                .Name = BookName
                .Description = "Bitacora de Multiempresas Zalrevik"
                .Status = CLS_BookInfo.eStatus.Active
            End With

            Dim NewTemplate As CLS_Template

            NewTemplate = New CLS_Template

            With NewTemplate
                .Version = TemplateVersion
                .Description = BookName
                .Fields = GetTemplateFields()
            End With

            Return New CLS_BookStructure(AssemblyName, newBook, AliasBook, NewTemplate)

        Catch ex As Exception
            Throw New Exception($"GetBookStructure: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Shared, so it needs no instance or connection. It returns eight header fields (SectionType
    ''' "E") followed by seven detail fields ("D"), in the order they are added. TabIndex rises by 4
    ''' from 0 to 56 across both sections. Coord_Y mostly rises by 26 from 5, and every field uses X
    ''' 5 and width 112.
    ''' </summary>
    Public Shared Function GetTemplateFields() As CLS_Template_Field_Collection
        Try
            Dim Fields As New CLS_Template_Field_Collection

            '------------------------------------------------------------
            '---------------------- SECTION ENCABEZADO ------------------
            '------------------------------------------------------------

            Dim Field As New CLS_Template_Fields

            ' Each field starts from a new instance, so no property set for the previous field
            ' carries over to this one.
            Field = New CLS_Template_Fields

            With Field
                .Description = "Fecha Ejecucion"
                .SectionType = "E"c
                .FieldType = "FECHA"
                .ActualizaChecka = True
                .Length = 50
                .isMandatory = True
                .TabIndex = 0
                .FieldName = "FechaEjecucion"
                .Coord_X = 5
                .Coord_Y = 5
                .Width = 112
            End With

            Fields.Add(Field)

            Field = New CLS_Template_Fields

            With Field
                .Description = "Fecha Terminacion"
                .SectionType = "E"c
                .FieldType = "FECHA"
                .ActualizaChecka = True
                .Length = 50
                .isMandatory = True
                .TabIndex = 4
                .FieldName = "FechaTerminacion"
                .Coord_X = 5
                .Coord_Y = 31
                .Width = 112
            End With

            Fields.Add(Field)

            Field = New CLS_Template_Fields

            With Field
                .Description = "Fecha Inicio"
                .SectionType = "E"c
                .FieldType = "FECHA"
                .ActualizaChecka = True
                .Length = 50
                .isMandatory = True
                .TabIndex = 8
                .FieldName = "FechaInicio"
                .Coord_X = 5
                .Coord_Y = 57
                .Width = 112
            End With

            Fields.Add(Field)

            Field = New CLS_Template_Fields

            With Field
                .Description = "Fecha Fin"
                .SectionType = "E"c
                .FieldType = "FECHA"
                .ActualizaChecka = True
                .Length = 50
                .isMandatory = True
                .TabIndex = 12
                .FieldName = "FechaFin"
                .Coord_X = 5
                .Coord_Y = 83
                .Width = 112
            End With

            Fields.Add(Field)

            Field = New CLS_Template_Fields

            With Field
                .Description = "RFC"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .ActualizaChecka = True
                .Length = 15
                .isMandatory = False
                .TabIndex = 16
                .FieldName = "RFC"
                .Coord_X = 5
                .Coord_Y = 109
                .Width = 112
            End With

            Fields.Add(Field)

            Field = New CLS_Template_Fields

            With Field
                .Description = "NumBuscados"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .ActualizaChecka = True
                .Length = 15
                .isMandatory = False
                .TabIndex = 20
                .FieldName = "NumBuscados"
                .Coord_X = 5
                ' Placed at 161 instead of 135, the slot that 26-pixel spacing after RFC at 109
                ' would give, which leaves one row empty in the layout.
                .Coord_Y = 161
                .Width = 112
            End With

            Fields.Add(Field)

            Field = New CLS_Template_Fields

            With Field
                .Description = "NumError"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .ActualizaChecka = True
                .Length = 15
                .isMandatory = False
                .TabIndex = 24
                .FieldName = "NumError"
                .Coord_X = 5
                .Coord_Y = 187
                .Width = 112
            End With

            Fields.Add(Field)

            Field = New CLS_Template_Fields

            With Field
                .Description = "NumImportados"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .ActualizaChecka = True
                .Length = 15
                .isMandatory = False
                .TabIndex = 28
                .FieldName = "NumImportados"
                .Coord_X = 5
                .Coord_Y = 213
                .Width = 112
            End With

            Fields.Add(Field)

            '------------------------------------------------------------
            '---------------------- SECTION DETALLE ---------------------
            '------------------------------------------------------------

            Field = New CLS_Template_Fields

            ' Detail fields continue the tab order from 32, so tabbing runs straight from the last
            ' header field into the detail section.
            With Field
                .Description = "Fecha Creación"
                .SectionType = "D"c
                .FieldType = "FECHA"
                .ActualizaChecka = True
                .Length = 50
                .isMandatory = False
                .TabIndex = 32
                .FieldName = "FechaCreacion"
                .Coord_X = 5
                .Coord_Y = 239
                .Width = 112
            End With

            Fields.Add(Field)

            Field = New CLS_Template_Fields

            With Field
                .Description = "RealizadoPor"
                .SectionType = "D"c
                .FieldType = "TEXTO"
                .ActualizaChecka = True
                .Length = 50
                .isMandatory = False
                .TabIndex = 36
                .FieldName = "RealizadoPor"
                .Coord_X = 5
                .Coord_Y = 265
                .Width = 112
            End With

            Fields.Add(Field)

            Field = New CLS_Template_Fields

            With Field
                .Description = "UUID"
                .SectionType = "D"c
                .FieldType = "TEXTO"
                .ActualizaChecka = True
                .Length = 50
                .isMandatory = False
                .TabIndex = 40
                .FieldName = "UUID"
                .Coord_X = 5
                .Coord_Y = 291
                .Width = 112
            End With

            Fields.Add(Field)

            Field = New CLS_Template_Fields

            With Field
                .Description = "Archivo"
                .SectionType = "D"c
                .isMandatory = True
                .FieldType = "TEXTO"
                .ActualizaChecka = True
                .TabIndex = 44
                ' Archivo and Mensaje allow 800 characters, the largest length in the template.
                .Length = 800
                .FieldName = "Archivo"
                .Coord_X = 5
                .Coord_Y = 317
                .Width = 112
            End With

            Fields.Add(Field)

            Field = New CLS_Template_Fields

            With Field
                .Description = "RFCEmpresa"
                .SectionType = "D"c
                .isMandatory = True
                .FieldType = "TEXTO"
                .ActualizaChecka = True
                .TabIndex = 48
                ' RFCEmpresa allows 13 characters, while the header RFC field allows 15.
                .Length = 13
                .FieldName = "RFCEmpresa"
                .Coord_X = 5
                .Coord_Y = 343
                .Width = 112
            End With

            Fields.Add(Field)

            Field = New CLS_Template_Fields

            With Field
                .Description = "Estatus"
                .SectionType = "D"c
                .isMandatory = True
                .FieldType = "TEXTO"
                .ActualizaChecka = True
                .TabIndex = 52
                .Length = 50
                ' The stored field name is "Status" even though the description reads "Estatus".
                ' Code that looks the column up by name must use "Status".
                .FieldName = "Status"
                .Coord_X = 5
                .Coord_Y = 369
                .Width = 112
            End With

            Fields.Add(Field)

            Field = New CLS_Template_Fields

            With Field
                .Description = "Mensaje"
                .SectionType = "D"c
                .isMandatory = True
                .FieldType = "TEXTO"
                .ActualizaChecka = True
                .TabIndex = 56
                .Length = 800
                .FieldName = "Mensaje"
                .Coord_X = 5
                ' This field sits 25 below Status (369 to 394), not 26 like the others.
                .Coord_Y = 394
                .Width = 112
            End With

            Fields.Add(Field)

            Return Fields

        Catch ex As Exception
            Throw New Exception($"GetTemplateFields: {ex.Message}")
        End Try
    End Function
#End Region

#Region "Actualizar Campo Estruct importar"
    ''' <summary>
    ''' ParamArray lets callers pass file names one by one or as an array. With no arguments, the
    ''' data layer receives an empty array.
    ''' </summary>
    Function UpdateStatuImport(ByVal ParamArray FileNames As String())
        BitacoraMultiempresaDAL.UpdateStatuImport(FileNames)
    End Function
#End Region

#Region "Inserta Encabezado"
    ''' <summary>
    ''' Records with an Id above zero are updated; zero or negative Ids are inserted. For example,
    ''' Id 7 goes to Update and Id 0 goes to Insert. Whatever the data layer returns is passed back
    ''' unchanged.
    ''' </summary>
    Public Function Save(BitacoraMultiempresaInfo As CLS_BitacoraMultiempresa_Info) As Integer
        Dim BitacoraMultiempresaId As Integer
        Try

            If BitacoraMultiempresaInfo.Id > 0 Then
                BitacoraMultiempresaId = BitacoraMultiempresaDAL.Update(BitacoraMultiempresaInfo)
            Else
                BitacoraMultiempresaId = BitacoraMultiempresaDAL.Insert(BitacoraMultiempresaInfo)
            End If

            Return BitacoraMultiempresaId

        Catch ex As Exception
            Throw New Exception($"Save: {ex.Message}")
        End Try
    End Function

#End Region

#Region "GET Encabezado"


    ''' <summary>
    ''' Returns the header data table exactly as the data layer builds it. Errors are rethrown with
    ''' the method name prefixed to the message.
    ''' </summary>
    Public Function GetEntityObject() As DataTable
        Try
            Return BitacoraMultiempresaDAL.GetEntityObjectEnc()
        Catch ex As Exception
            Throw New Exception($"GetEntityObject: {ex.Message}")
        End Try
    End Function


#End Region

#Region "Generar Reportes"

    ''' <summary>
    ''' Builds the header report's SQL by placing the book's real header table name into the shared
    ''' query template. It then reuses the stored report with this name, or starts a new one, and
    ''' overwrites its name, description, type and SQL. The report is saved together with two
    ''' mandatory date filters.
    ''' </summary>
    Public Function GetOrCreateReporteBitacoraEnc() As Integer

        Dim ReportId As Integer = 0

        Dim maestra As CLS_MAESTRA = New CLS_MAESTRA
        Dim NamTableBitacora As String = maestra.GetHeaderTableName(BookName)

        Dim SQLStatement As String = CLS_BitacoraMultimepresa_DAL.GetQueryBitacoraByExecute
        ' Replace substitutes every "<Bitacora>" occurrence. If the template lacks the
        ' placeholder, the SQL is used unchanged.
        SQLStatement = SQLStatement.Replace("<Bitacora>", NamTableBitacora)

        Dim BalReport As New CLS_ReportBAL

        Dim ReportInfo As CLS_ReportInfo = BalReport.GetReport(ReporteBitacora)

        ' A missing report and one with a non-positive Id are both treated as not found, so a
        ' blank report object is filled in.
        If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then
            ReportInfo = New CLS_ReportInfo
        End If

        With ReportInfo
            .Name = ReporteBitacora
            .Description = "Bitacora de comprobantes importados desde Zalrevik"
            .ReportType = CLS_ReportInfo.eReportType.Reporte
            .SQLStatement = SQLStatement
        End With

        Dim Lista As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)

        Dim Filterfecha As New CLS_ReportQuestionInfo
        With Filterfecha
            ' Filter names are uppercase here but mixed case in the detail report. Each name has
            ' to match the parameter names used in its own report's SQL.
            .FilterName = "@FECHAINICIO"
            .FilterPrompt = "Fecha Inicio"
            .FieldType = "FECHA"
            .CompareOperator = "="
            .Obligatorio = True
        End With
        Lista.Add(Filterfecha)

        Dim Filterfecha2 As New CLS_ReportQuestionInfo
        With Filterfecha2
            .FilterName = "@FECHAFIN"
            .FilterPrompt = "Fecha Fin"
            .FieldType = "FECHA"
            .CompareOperator = "="
            .Obligatorio = True
        End With
        Lista.Add(Filterfecha2)

        ' The report and its filters are saved only when ActualizarPorChk is true. For a newly
        ' created report, the value that flag has on a fresh CLS_ReportInfo decides whether
        ' anything is saved.
        If ReportInfo.ActualizarPorChk Then
            ReportId = BalReport.Save(ReportInfo, Lista)
        End If

        ' A positive Id on the report object takes precedence over Save's return value. For
        ' example, an existing report with Id 12 returns 12. A new report that was not saved
        ' returns 0.
        If ReportInfo.Id > 0 Then
            ReportId = ReportInfo.Id
        Else
            ReportId = ReportId
        End If

        Return ReportId

    End Function


    ''' <summary>
    ''' Follows the same lookup, overwrite and conditional-save steps as the header report. The
    ''' detail query is used as returned, with no table-name substitution.
    ''' </summary>
    Public Function GetOrCreateReporteBitacoraDet() As Integer

        Dim ReportId As Integer = 0

        ' This local variable shadows the class field, so the detail query comes from a new
        ' data-access object and not the instance shared through ConnectionString.
        Dim BitacoraMultiempresaDAL As New CLS_BitacoraMultimepresa_DAL : Dim SQLStatement As String = BitacoraMultiempresaDAL.GetQueryBitacoraByExecuteDet


        Dim BalReport As New CLS_ReportBAL

        Dim ReportInfo As CLS_ReportInfo = BalReport.GetReport(ReporteBitacoraDet)

        If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then
            ReportInfo = New CLS_ReportInfo
        End If

        With ReportInfo
            .Name = ReporteBitacoraDet
            .Description = "Bitacora de comprobantes importados desde Zalrevik"
            .ReportType = CLS_ReportInfo.eReportType.Reporte
            .SQLStatement = SQLStatement
        End With

        Dim Lista As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)

        Dim Filterfecha As New CLS_ReportQuestionInfo
        With Filterfecha
            .FilterName = "@FechaInicio"
            .FilterPrompt = "Fecha Inicio"
            .FieldType = "Fecha"
            .CompareOperator = "="
            .Obligatorio = True
        End With
        Lista.Add(Filterfecha)

        Dim Filterfecha2 As New CLS_ReportQuestionInfo
        With Filterfecha2
            .FilterName = "@FechaFin"
            .FilterPrompt = "Fecha Fin"
            .FieldType = "FECHA"
            .CompareOperator = "="
            .Obligatorio = True
        End With
        Lista.Add(Filterfecha2)

        If ReportInfo.ActualizarPorChk Then
            ReportId = BalReport.Save(ReportInfo, Lista)
        End If

        If ReportInfo.Id > 0 Then
            ReportId = ReportInfo.Id
        Else
            ReportId = ReportId
        End If

        Return ReportId

    End Function

    ''' <summary>
    ''' Returns the stored subset configuration when one exists under SubSetName, without touching
    ''' its reports. Otherwise it creates a subset only if the book is already registered. If the
    ''' book is not registered, it returns Nothing and saves nothing.
    ''' </summary>
    Public Function GetOrCreateSubsetGenericBitacoraMultiempresa() As CLS_SubsetInfo

        Dim SubSetInfo As CLS_SubsetInfo = Nothing

        Dim SubSetBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        Dim SubSetConfigurations As CLS_SubsetInfo = SubSetBAL.GetSubSetConfiguration(SubSetName)

        If SubSetConfigurations IsNot Nothing Then
            SubSetInfo = SubSetConfigurations
        Else
            Dim NewSubSetInfo As CLS_SubsetInfo = Nothing

            Dim NewBook As New CLS_Book

            Dim BookInfo As CLS_BookInfo
            BookInfo = NewBook.GetBook(BookName)

            ' Only the book id decides whether the subset is created. An id of zero or less means
            ' the book is not registered.
            Dim BookId As Integer = NewBook.GetId(BookName)

            If BookId > 0 Then
                NewSubSetInfo = New CLS_SubsetInfo

                With NewSubSetInfo
                    .AllowEdit = True
                    .AllowNew = False
                    .ReadOnly = True
                    .Code = SubSetName
                    .DisplayEmailButton = False
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    ' Both reports are created or refreshed only here, when a new subset is built.
                    ' An existing subset keeps whatever report ids it already has.
                    .SourceId = GetOrCreateReporteBitacoraEnc()
                    .SourceType = CLS_SubsetInfo.eSubSetSourceType.Reportes
                    .SourceDetail = True
                    .SourceIdDetail = GetOrCreateReporteBitacoraDet()
                    .SourceTypeDetail = CLS_SubsetInfo.eSubSetSourceType.Reportes
                    ' NUM_DOC links each header row to its detail rows, so both report queries
                    ' must return a column with that name.
                    .RelationShipFieldEnc = "NUM_DOC"
                    .RelationShipFieldDet = "NUM_DOC"
                    .Title = "Bitacora Multiempresa"
                End With

                ' The id returned by Save is written back, so the caller receives a subset object
                ' that carries its stored id.
                NewSubSetInfo.Id = SubSetBAL.Save(NewSubSetInfo)

                SubSetInfo = NewSubSetInfo

            End If

        End If

        Return SubSetInfo

    End Function

#End Region

#Region "Constantes"
    ''' <summary>
    ''' These names are the lookup keys passed to GetReport. Changing one means the stored report is
    ''' no longer found, and a new one is built under the new name.
    ''' </summary>
    Public Const ReporteBitacora As String = "HistorialImportacionZalrevik"
    Public Const ReporteBitacoraDet As String = "HistorialImportacionZalrevikDet"
    ''' <summary>
    ''' Used both as the lookup key for the stored configuration and as the Code of a newly created
    ''' subset. Lookup and creation therefore stay tied to the same value.
    ''' </summary>
    Public Const SubSetName As String = "SubSet-BitacoraMultiempresa"

#End Region

End Class

End Namespace
