' Sets up and serves an eBook book that logs multi-company imports: it describes the book and its
' fixed template fields, saves log records and reads log headers through a data-layer object, and
' registers two SQL reports plus a subset that joins them. Save, UpdateStatuImport,
' GetEntityObject and the ConnectionString property all go through the one data-layer instance
' held in a field, so the connection string must be assigned before those calls.
' GetOrCreateSubsetGenericBitacoraMultiempresa is the entry point for the subset: it needs the
' book to be registered already, and it then creates or updates the header and detail reports
' before saving the subset.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Zalrevik.Multiempresa.CLS_BitacoraMultimepresa_DAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.Zalrevik.Multiempresa
Namespace Business
    ''' <summary>
    ''' Holds no state of its own besides the data-layer field, so each instance carries its own
    ''' connection string.
    ''' </summary>
    Public Class CLS_BitacoraMultiempresa_BAL

#Region "Constantes"
        ''' <summary>
        ''' Key used to find the book, its header table and its id; renaming it points every lookup
        ''' at a different book.
        ''' </summary>
        Public Const BookName As String = "BitacoraMultiempresa"
        ''' <summary>
        ''' Stamped on the template built by GetBookStructure.
        ''' </summary>
        Public Const TemplateVersion As String = "1.0.0.2"
        ''' <summary>
        ''' Created with the instance and shared by the record operations and the ConnectionString
        ''' property; the report and subset methods do not take their connection from it.
        ''' </summary>
        Private BitacoraMultiempresaDAL As New DataLayer.Zalrevik.Multiempresa.CLS_BitacoraMultimepresa_DAL
        ''' <summary>
        ''' Report names double as lookup keys for ReportBAL.GetReport, so changing one makes the
        ''' next call create a new report instead of updating the existing one.
        ''' </summary>
        Public Const ReporteBitacora As String = "HistorialImportacionZalrevik"
        Public Const ReporteBitacoraDet As String = "HistorialImportacionZalrevikDet"

#End Region

#Region "Properties "

        ''' <summary>
        ''' Passes straight through to the data-layer field; reading it returns whatever that object
        ''' currently holds.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return Me.BitacoraMultiempresaDAL.ConnectionString
            End Get
            Set(ByVal ValueConnectionString As String)
                Me.BitacoraMultiempresaDAL.ConnectionString = ValueConnectionString
            End Set
        End Property

#End Region

#Region "Metodos Generacion estructura libro"

        ''' <summary>
        ''' Builds the book description from three parts: book info, a template carrying the field
        ''' list, and a display name; AssemblyName is handed to the structure unchanged.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As BusinessLayer.CLS_BookStructure
            Try
                ' The local shadows the BookName constant, which is why the constant is qualified
                ' with the class name below; the display name becomes "Book: BitacoraMultiempresa"
                ' while the info's Name stays bare.
                Dim BookName As String = String.Format("Book: {0}", CLS_BitacoraMultiempresa_BAL.BookName)
                Dim _BookInfo As New EntityObjects.CLS_BookInfo
                _BookInfo.Name = CLS_BitacoraMultiempresa_BAL.BookName
                _BookInfo.Description = "Bitacora de Multiempresas Zalrevik"
                _BookInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Activo

                Dim _Template As New BusinessLayer.CLS_Template
                _Template.Version = CLS_BitacoraMultiempresa_BAL.TemplateVersion
                _Template.Description = CLS_BitacoraMultiempresa_BAL.BookName
                ' A new field collection is built on each call, so callers never share field
                ' objects.
                _Template.Fields = GetTemplateFields()

                Dim _BookStructure As New BusinessLayer.CLS_BookStructure(AssemblyName, _BookInfo, BookName, _Template)

                Return _BookStructure
            Catch ex As Exception
                ' Only the message survives, prefixed with the method name; the original exception
                ' type and stack are dropped.
                Throw New Exception(String.Format("GetBookStructure: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Obtiene los encabezados de la plantilla
        ''' </summary> 
        Public Shared Function GetTemplateFields() As BusinessLayer.CLS_Template_Field_Collection
            ' Shared, so it can be called without an instance. It returns 15 fields: the first
            ' eight use section type 'E' and the last seven use 'D'. TabIndex rises by 4 per field
            ' (0, 4, … 56) and the fields stack vertically at X 5 with width 112.
            Try
                Dim _TemplateCollections As New BusinessLayer.CLS_Template_Field_Collection
                Dim _Template_Fields As New BusinessLayer.CLS_Template_Fields()
                _Template_Fields = New BusinessLayer.CLS_Template_Fields()
                _Template_Fields.Description = "Fecha Ejecucion"
                ' All eight 'E' fields come first in the collection; the 'D' section starts at
                ' FechaCreacion.
                _Template_Fields.SectionType = "E"c
                ' Field types are the framework's string codes "FECHA", "TEXTO" and "NUMERO"; they
                ' must be spelled exactly as the framework expects.
                _Template_Fields.FieldType = "FECHA"
                _Template_Fields.ActualizaChecka = True
                ' Date fields are given a length of 50, the same as most text fields.
                _Template_Fields.Length = 50
                _Template_Fields.isMandatory = True
                _Template_Fields.TabIndex = 0
                _Template_Fields.FieldName = "FechaEjecucion"
                _Template_Fields.Coord_X = 5
                _Template_Fields.Coord_Y = 5
                _Template_Fields.Width = 112
                _TemplateCollections.Add(_Template_Fields)

                _Template_Fields = New BusinessLayer.CLS_Template_Fields()
                _Template_Fields.Description = "Fecha Terminacion"
                _Template_Fields.SectionType = "E"c
                _Template_Fields.FieldType = "FECHA"
                _Template_Fields.ActualizaChecka = True
                _Template_Fields.Length = 50
                _Template_Fields.isMandatory = True
                _Template_Fields.TabIndex = 4
                _Template_Fields.FieldName = "FechaTerminacion"
                _Template_Fields.Coord_X = 5
                ' Vertical positions step by 26 pixels: 5, 31, 57, 83, 109.
                _Template_Fields.Coord_Y = 31
                _Template_Fields.Width = 112
                _TemplateCollections.Add(_Template_Fields)

                _Template_Fields = New BusinessLayer.CLS_Template_Fields()
                _Template_Fields.Description = "Fecha Inicio"
                _Template_Fields.SectionType = "E"c
                _Template_Fields.FieldType = "FECHA"
                _Template_Fields.ActualizaChecka = True
                _Template_Fields.Length = 50
                _Template_Fields.isMandatory = True
                _Template_Fields.TabIndex = 8
                _Template_Fields.FieldName = "FechaInicio"
                _Template_Fields.Coord_X = 5
                _Template_Fields.Coord_Y = 57
                _Template_Fields.Width = 112
                _TemplateCollections.Add(_Template_Fields)

                _Template_Fields = New BusinessLayer.CLS_Template_Fields()
                _Template_Fields.Description = "Fecha Fin"
                _Template_Fields.SectionType = "E"c
                _Template_Fields.FieldType = "FECHA"
                _Template_Fields.ActualizaChecka = True
                _Template_Fields.Length = 50
                _Template_Fields.isMandatory = True
                _Template_Fields.TabIndex = 12
                _Template_Fields.FieldName = "FechaFin"
                _Template_Fields.Coord_X = 5
                _Template_Fields.Coord_Y = 83
                _Template_Fields.Width = 112
                _TemplateCollections.Add(_Template_Fields)

                _Template_Fields = New BusinessLayer.CLS_Template_Fields()
                _Template_Fields.Description = "RFC"
                _Template_Fields.SectionType = "E"c
                _Template_Fields.FieldType = "TEXTO"
                _Template_Fields.ActualizaChecka = True
                ' RFC allows up to 15 characters and is optional, unlike the four mandatory dates
                ' above.
                _Template_Fields.Length = 15
                _Template_Fields.isMandatory = False
                _Template_Fields.TabIndex = 16
                _Template_Fields.FieldName = "RFC"
                _Template_Fields.Coord_X = 5
                _Template_Fields.Coord_Y = 109
                _Template_Fields.Width = 112
                _TemplateCollections.Add(_Template_Fields)

                _Template_Fields = New BusinessLayer.CLS_Template_Fields()
                _Template_Fields.Description = "NumBuscados"
                _Template_Fields.SectionType = "E"c
                _Template_Fields.FieldType = "NUMERO"
                _Template_Fields.ActualizaChecka = True
                _Template_Fields.Length = 15
                _Template_Fields.isMandatory = False
                _Template_Fields.TabIndex = 20
                _Template_Fields.FieldName = "NumBuscados"
                _Template_Fields.Coord_X = 5
                ' Counter fields continue the column at 161, 187 and 213.
                _Template_Fields.Coord_Y = 161
                _Template_Fields.Width = 112
                _TemplateCollections.Add(_Template_Fields)

                _Template_Fields = New BusinessLayer.CLS_Template_Fields()
                _Template_Fields.Description = "NumError"
                _Template_Fields.SectionType = "E"c
                _Template_Fields.FieldType = "NUMERO"
                _Template_Fields.ActualizaChecka = True
                _Template_Fields.Length = 15
                _Template_Fields.isMandatory = False
                _Template_Fields.TabIndex = 24
                _Template_Fields.FieldName = "NumError"
                _Template_Fields.Coord_X = 5
                _Template_Fields.Coord_Y = 187
                _Template_Fields.Width = 112
                _TemplateCollections.Add(_Template_Fields)

                _Template_Fields = New BusinessLayer.CLS_Template_Fields()
                _Template_Fields.Description = "NumImportados"
                _Template_Fields.SectionType = "E"c
                _Template_Fields.FieldType = "NUMERO"
                _Template_Fields.ActualizaChecka = True
                _Template_Fields.Length = 15
                _Template_Fields.isMandatory = False
                _Template_Fields.TabIndex = 28
                _Template_Fields.FieldName = "NumImportados"
                _Template_Fields.Coord_X = 5
                _Template_Fields.Coord_Y = 213
                _Template_Fields.Width = 112
                _TemplateCollections.Add(_Template_Fields)

                _Template_Fields = New BusinessLayer.CLS_Template_Fields()
                _Template_Fields.Description = "Fecha Creación"
                ' Detail fields begin here; FechaCreacion is the only optional date.
                _Template_Fields.SectionType = "D"c
                _Template_Fields.FieldType = "FECHA"
                _Template_Fields.ActualizaChecka = True
                _Template_Fields.Length = 50
                _Template_Fields.isMandatory = False
                _Template_Fields.TabIndex = 32
                _Template_Fields.FieldName = "FechaCreacion"
                _Template_Fields.Coord_X = 5
                _Template_Fields.Coord_Y = 239
                _Template_Fields.Width = 112
                _TemplateCollections.Add(_Template_Fields)

                _Template_Fields = New BusinessLayer.CLS_Template_Fields()
                _Template_Fields.Description = "RealizadoPor"
                _Template_Fields.SectionType = "D"c
                _Template_Fields.FieldType = "TEXTO"
                _Template_Fields.ActualizaChecka = True
                _Template_Fields.Length = 50
                _Template_Fields.isMandatory = False
                _Template_Fields.TabIndex = 36
                _Template_Fields.FieldName = "RealizadoPor"
                _Template_Fields.Coord_X = 5
                _Template_Fields.Coord_Y = 265
                _Template_Fields.Width = 112
                _TemplateCollections.Add(_Template_Fields)

                _Template_Fields = New BusinessLayer.CLS_Template_Fields()
                _Template_Fields.Description = "UUID"
                _Template_Fields.SectionType = "D"c
                _Template_Fields.FieldType = "TEXTO"
                _Template_Fields.ActualizaChecka = True
                _Template_Fields.Length = 50
                _Template_Fields.isMandatory = False
                _Template_Fields.TabIndex = 40
                _Template_Fields.FieldName = "UUID"
                _Template_Fields.Coord_X = 5
                _Template_Fields.Coord_Y = 291
                _Template_Fields.Width = 112
                _TemplateCollections.Add(_Template_Fields)

                _Template_Fields = New BusinessLayer.CLS_Template_Fields()
                _Template_Fields.Description = "Archivo"
                _Template_Fields.SectionType = "D"c
                ' Same properties as the others, only assigned in a different order; Archivo is
                ' mandatory and allows 800 characters.
                _Template_Fields.isMandatory = True
                _Template_Fields.FieldType = "TEXTO"
                _Template_Fields.ActualizaChecka = True
                _Template_Fields.TabIndex = 44
                _Template_Fields.Length = 800
                _Template_Fields.FieldName = "Archivo"
                _Template_Fields.Coord_X = 5
                _Template_Fields.Coord_Y = 317
                _Template_Fields.Width = 112
                _TemplateCollections.Add(_Template_Fields)

                _Template_Fields = New BusinessLayer.CLS_Template_Fields()
                _Template_Fields.Description = "RFCEmpresa"
                _Template_Fields.SectionType = "D"c
                _Template_Fields.isMandatory = True
                _Template_Fields.FieldType = "TEXTO"
                _Template_Fields.ActualizaChecka = True
                _Template_Fields.TabIndex = 48
                ' RFCEmpresa is capped at 13 characters, tighter than the 15 allowed for RFC in
                ' the header.
                _Template_Fields.Length = 13
                _Template_Fields.FieldName = "RFCEmpresa"
                _Template_Fields.Coord_X = 5
                _Template_Fields.Coord_Y = 343
                _Template_Fields.Width = 112
                _TemplateCollections.Add(_Template_Fields)

                _Template_Fields = New BusinessLayer.CLS_Template_Fields()
                _Template_Fields.Description = "Estatus"
                _Template_Fields.SectionType = "D"c
                _Template_Fields.isMandatory = True
                _Template_Fields.FieldType = "TEXTO"
                _Template_Fields.ActualizaChecka = True
                _Template_Fields.TabIndex = 52
                _Template_Fields.Length = 50
                ' Description is the visible label and FieldName the data key, so this field is
                ' shown as "Estatus" but stored as "Status".
                _Template_Fields.FieldName = "Status"
                _Template_Fields.Coord_X = 5
                _Template_Fields.Coord_Y = 369
                _Template_Fields.Width = 112
                _TemplateCollections.Add(_Template_Fields)

                _Template_Fields = New BusinessLayer.CLS_Template_Fields()
                _Template_Fields.Description = "Mensaje"
                _Template_Fields.SectionType = "D"c
                _Template_Fields.isMandatory = True
                _Template_Fields.FieldType = "TEXTO"
                _Template_Fields.ActualizaChecka = True
                _Template_Fields.TabIndex = 56
                ' Mensaje shares the 800-character limit of Archivo; it is the last field, at Y
                ' 394.
                _Template_Fields.Length = 800
                _Template_Fields.FieldName = "Mensaje"
                _Template_Fields.Coord_X = 5
                _Template_Fields.Coord_Y = 394
                _Template_Fields.Width = 112
                _TemplateCollections.Add(_Template_Fields)


                ' The order of Add calls sets the collection order.
                Return _TemplateCollections
            Catch ex As Exception
                Throw New Exception(String.Format("GetTemplateFields: {0}", ex.Message))
            End Try
        End Function

#End Region

#Region "Acciones de Negocio "

        ''' <summary>
        ''' Declared without a return type, so it returns Object and gives back Nothing; ParamArray
        ''' lets callers pass names one by one or as an array, and passing none gives an empty array
        ''' to the data layer. There is no Try block, so data-layer exceptions reach the caller
        ''' unwrapped.
        ''' </summary>
        Public Function UpdateStatuImport(ByVal ParamArray FileNames As String())
            BitacoraMultiempresaDAL.UpdateStatuImport(FileNames)
        End Function

        ''' <summary>
        ''' Guarda o actualiza un registro de la bitacora
        ''' </summary> 
        Public Function Save(ByVal BitacoraMultiempresaInfo As CLS_BitacoraMultiempresa_Info) As Int32
            Try
                ' Id decides the operation: a positive Id updates that record, while 0 or any
                ' negative Id inserts a new one; the data layer's Int32 result is returned as is.
                If BitacoraMultiempresaInfo.Id > 0 Then
                    Return BitacoraMultiempresaDAL.Update(BitacoraMultiempresaInfo)
                Else
                    Return BitacoraMultiempresaDAL.Insert(BitacoraMultiempresaInfo)
                End If
            Catch ex As Exception
                ' Wrapped the same way as the other methods: message kept, original type lost.
                Throw New Exception(String.Format("Save: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Obtiene los encabezados de la bitacora
        ''' </summary> 
        Public Function GetEntityObject() As DataTable
            Try
                ' Returns the header rows exactly as the data layer builds them.
                Return BitacoraMultiempresaDAL.GetEntityObjectEnc()
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
            End Try
        End Function

#End Region

        ''' <summary>
        ''' Obtiene o crea el reporte del historial de importaciones 
        ''' </summary> 
        Public Function GetOrCreateReporteBitacoraEnc() As Integer
            ' Builds the header report's SQL from the data layer's template, then creates or
            ' updates the report and returns its id; 0 means nothing could be resolved.
            Dim ReporteBitacoraId As Integer = 0
            ' Resolves the book's actual header table name through the framework master table,
            ' using the BookName constant.
            Dim NombreTablaEnc As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(BookName)
            Dim QrBuilder As String = DataLayer.Zalrevik.Multiempresa.CLS_BitacoraMultimepresa_DAL.GetQueryBitacoraByExecute()
            ' Every "<Bitacora>" placeholder in the template is replaced with that table name, so
            ' the stored SQL is bound to this book's table.
            QrBuilder = QrBuilder.Replace("<Bitacora>", NombreTablaEnc)
            Dim ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim ReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = ReportBAL.GetReport(ReporteBitacora)
            ' A missing report, or one without a positive Id, is replaced by a fresh info object,
            ' so the later Save creates a report instead of updating.
            If ReportInfo Is Nothing Then
                ReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            ElseIf ReportInfo.Id <= 0 Then
                ReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            End If
            ' Name, description, type and SQL are overwritten on every call, so an existing report
            ' is brought back in line with this code when it is saved.
            With ReportInfo
                .Name = ReporteBitacora
                .Description = "Bitacora de comprobantes importados desde Zalrevik"
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
                .SQLStatement = QrBuilder

                ' Two mandatory date prompts; their filter names are upper case here, while the
                ' detail report uses mixed-case names.
                Dim filtros As New Collections.Generic.List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)


                Dim RPFechaInicio As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo()
                RPFechaInicio.FilterName = "@FECHAINICIO"
                RPFechaInicio.FilterPrompt = "Fecha Inicio"
                RPFechaInicio.FieldType = "FECHA"
                RPFechaInicio.CompareOperator = "="
                RPFechaInicio.Obligatorio = True
                filtros.Add(RPFechaInicio)

                Dim RPFechaFin As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo()
                RPFechaFin.FilterName = "@FECHAFIN"
                RPFechaFin.FilterPrompt = "Fecha Fin"
                RPFechaFin.FieldType = "FECHA"
                RPFechaFin.CompareOperator = "="
                RPFechaFin.Obligatorio = True
                filtros.Add(RPFechaFin)

                ' Saving depends on the info's ActualizarPorChk flag; when it is False nothing is
                ' written and the id comes only from .Id.
                If .ActualizarPorChk Then
                    ReporteBitacoraId = ReportBAL.Save(ReportInfo, filtros)
                End If

                ' An existing Id wins over Save's return value. For example, an existing report
                ' with Id 7 returns 7; a new report whose Save returns 12 and whose .Id is still 0
                ' returns 12; a new report that was not saved returns 0.
                If .Id > 0 Then
                    ReporteBitacoraId = .Id
                Else
                    ReporteBitacoraId = ReporteBitacoraId
                End If
            End With
            Return ReporteBitacoraId
        End Function

        ''' <summary>
        ''' Same create-or-update flow as the header report, but the SQL needs no table
        ''' substitution.
        ''' </summary>
        Public Function GetOrCreateReporteBitacoraDet() As Integer
            Dim ReporteBitacoraId As Integer = 0
            ' A separate data-layer instance, not the field, so the ConnectionString assigned to
            ' this class is not applied to it.
            Dim DalBitacora As New DataLayer.Zalrevik.Multiempresa.CLS_BitacoraMultimepresa_DAL
            Dim QrBuilder As String = DalBitacora.GetQueryBitacoraByExecuteDet()
            Dim ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim ReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = ReportBAL.GetReport(ReporteBitacoraDet)
            If ReportInfo Is Nothing Then
                ReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            ElseIf ReportInfo.Id <= 0 Then
                ReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            End If
            With ReportInfo
                .Name = ReporteBitacoraDet
                .Description = "Bitacora de comprobantes importados desde Zalrevik"
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
                .SQLStatement = QrBuilder

                Dim filtros As New Collections.Generic.List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)


                Dim RPFechaInicio As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo()
                ' Filter names are mixed case here ("@FechaInicio", "@FechaFin"), unlike the
                ' upper-case names in the header report.
                RPFechaInicio.FilterName = "@FechaInicio"
                RPFechaInicio.FilterPrompt = "Fecha Inicio"
                RPFechaInicio.FieldType = "Fecha"
                RPFechaInicio.CompareOperator = "="
                RPFechaInicio.Obligatorio = True
                filtros.Add(RPFechaInicio)

                Dim RPFechaFin As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo()
                RPFechaFin.FilterName = "@FechaFin"
                RPFechaFin.FilterPrompt = "Fecha Fin"
                RPFechaFin.FieldType = "FECHA"
                RPFechaFin.CompareOperator = "="
                RPFechaFin.Obligatorio = True
                filtros.Add(RPFechaFin)

                ' As in the header report, saving only happens when ActualizarPorChk is True.
                If .ActualizarPorChk Then
                    ReporteBitacoraId = ReportBAL.Save(ReportInfo, filtros)
                End If

                ' Same id rule: an existing positive Id is returned, otherwise Save's result,
                ' otherwise 0.
                If .Id > 0 Then
                    ReporteBitacoraId = .Id
                Else
                    ReporteBitacoraId = ReporteBitacoraId
                End If
            End With
            Return ReporteBitacoraId
        End Function

#Region "Manejo de categorias "
        ''' <summary>
        ''' Used both to look up an existing subset configuration and as the Code of a new one, so
        ''' the two must stay equal.
        ''' </summary>
        Public Const SubSetName As String = "SubSet-BitacoraMultiempresa"
        ''' <summary>
        ''' Returns the stored subset configuration when one exists and does not touch it. Otherwise
        ''' it builds and saves a new one, but only if the book already has an id; if it does not,
        ''' the method returns Nothing.
        ''' </summary>
        Public Function GetOrCreateSubsetGenericBitacoraMultiempresa() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
            Dim SubSetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing
            Dim SubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet()
            Dim CategoryInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = SubSetBAL.GetSubSetConfiguration(SubSetName)
            If Not CategoryInfo Is Nothing Then
                SubSetInfo = CategoryInfo
            Else
                Dim BookBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                BookBAL.GetBook(CLS_BitacoraMultiempresa_BAL.BookName)
                Dim BooksId As Integer = BookBAL.GetId(CLS_BitacoraMultiempresa_BAL.BookName)
                ' A book id of 0 or less means the book is not registered yet, so no reports or
                ' subset are created.
                If BooksId > 0 Then
                    CategoryInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo()
                    With CategoryInfo
                        ' Flags the framework uses for the grid: Excel export and preview are
                        ' shown, email is hidden, and new rows are not allowed.
                        .AllowEdit = True
                        .AllowNew = False
                        .ReadOnly = True
                        .Code = CLS_BitacoraMultiempresa_BAL.SubSetName
                        .DisplayEmailButton = False
                        .DisplayExcelButton = True
                        .DisplayPreviewButton = True
                        ' Both reports are created or updated here, before the subset is saved, so
                        ' that SourceId and SourceIdDetail hold their ids; either can be 0 if its
                        ' report was neither found nor saved.
                        .SourceId = GetOrCreateReporteBitacoraEnc()
                        .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
                        .SourceDetail = True
                        .SourceIdDetail = GetOrCreateReporteBitacoraDet()
                        .SourceTypeDetail = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
                        ' Header and detail rows are linked on the NUM_DOC column, so both report
                        ' queries have to return that column.
                        .RelationShipFieldEnc = "NUM_DOC"
                        .RelationShipFieldDet = "NUM_DOC"
                        .Title = "Bitacora Multiempresa"
                        ' Save's return value is written back as the subset's Id, so the caller
                        ' gets the stored id.
                        .Id = SubSetBAL.Save(CategoryInfo)
                        SubSetInfo = CategoryInfo
                    End With
                End If
            End If
            ' Returns either the existing configuration, the newly saved one, or Nothing when the
            ' book was not found.
            Return SubSetInfo
        End Function


#End Region
    End Class
End Namespace
