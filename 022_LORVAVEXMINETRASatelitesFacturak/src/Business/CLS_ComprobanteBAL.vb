' Business layer for comprobante records. It forwards reads, saves, deletes and schema changes to
' the one CLS_gComprobanteDAL held in m_gComprobanteDAL, and adds a few rules of its own: insert
' or update chosen from the Id, an optional transaction, and rewrapping of error messages. It also
' creates or refreshes a stored-procedure print report with a single @gMaestraIds question and its
' attached file. It describes the record as an eBook book whose template holds the 61 fields built
' in GetTemplateFieldCollection. A connection string set through ConnectionString or GetDetalle
' stays on that shared DAL for every later call on the same instance.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.CoreFoundation
Namespace Business
    ''' <summary>
    ''' Each instance creates its own DAL, so two instances can point at different connection
    ''' strings. Six members are Overridable so a subclass can change them: the two single-record
    ''' lookups, the print format, the schema change, the template fields and the book structure.
    ''' </summary>
    Public Class CLS_ComprobanteBAL
        Public Const m_BookDescription As String = ""
        Public Const m_Version As String = "4.2.8.9"
        ''' <summary>
        ''' GetBookStructure uses this name twice, as the book Name and as the template Description,
        ''' and stamps m_Version above as the template Version.
        ''' </summary>
        Public Const m_BookName As String = "gComprobanteENC"

        ''' <summary>
        ''' The field is public, so callers can reach the DAL directly. Every data method here and
        ''' the ConnectionString property go through this single instance, so state set on it, such
        ''' as the connection string, is seen by all of them.
        ''' </summary>
        Public m_gComprobanteDAL As New CLS_gComprobanteDAL
        ''' <summary>
        ''' The property stores nothing of its own. Reads and writes go straight to the DAL, so this
        ''' setter and the optional argument of GetDetalle change the same stored string.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return m_gComprobanteDAL.ConnectionString
            End Get
            Set(ByVal value As String)
                m_gComprobanteDAL.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Maps one DataRow into an entity through the DAL. A failure is rethrown as a plain
        ''' Exception carrying only the original message, so callers cannot catch the DAL's specific
        ''' exception types or reach an InnerException. The other wrappers that use New
        ''' Exception(ex.Message) behave the same way.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Row As DataRow) As Entity.CLS_gComprobanteInfo
            Try
                Return m_gComprobanteDAL.GetEntityObjects(Row)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Reads the detail lines of one comprobante by Id from the table named in
        ''' NombreTablaeFacts, through the DAL's GetDetalleComprobante. GetDetalle further down
        ''' reaches detail lines through a different DAL call, GetDetalles, which takes no table
        ''' name.
        ''' </summary>
        Public Function GetEntityObjectsDetalle(ByVal Id As Integer, ByVal NombreTablaeFacts As String) As List(Of Entity.CLS_gComprobanteDetalleInfo)
            Try
                Dim info As List(Of Entity.CLS_gComprobanteDetalleInfo)
                info = m_gComprobanteDAL.GetDetalleComprobante(Id, NombreTablaeFacts)
                Return info
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Integer overload of the lookup. The compiler chooses among the DataRow, Integer and
        ''' two-string overloads by the argument types at the call site.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Id As Integer) As Entity.CLS_gComprobanteInfo
            Try
                Return m_gComprobanteDAL.GetEntityObjects(Id)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' The filter and conn go to the DAL as arguments. This method does not write conn into the
        ''' ConnectionString property, unlike the optional argument of GetDetalle.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Filtro As String, ByVal conn As String) As Entity.CLS_gComprobanteInfo
            Try
                Return m_gComprobanteDAL.GetEntityObjects(Filtro, conn)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' There is no Try block, so DAL exceptions reach the caller with their original type.
        ''' Being Overridable, a subclass can change how a single record is found by IdgMaestra.
        ''' </summary>
        Public Overridable Function GetEntityObject(ByVal IdgMaestra As Integer) As Entity.CLS_gComprobanteInfo
            Return m_gComprobanteDAL.GetEntityObject(IdgMaestra)
        End Function
        ''' <summary>
        ''' Returns the list the DAL builds. No filtering, sorting or copying is added here.
        ''' </summary>
        Public Function GetEntityObjects() As List(Of Entity.CLS_gComprobanteInfo)
            Try
                Dim info As List(Of Entity.CLS_gComprobanteInfo)
                info = m_gComprobanteDAL.GetEntityObjects()
                Return info
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Acts as an upsert keyed on Id. A positive Id is treated as an existing record: it is
        ''' updated and the same Id is returned. Zero or negative means insert, and whatever the
        ''' DAL's Insert returns is passed back. Example: Id = 15 updates and returns 15, while Id =
        ''' 0 inserts and returns Insert's result. A Nothing argument skips both branches, and
        ''' because the function then ends without a Return, it yields the Int32 default, 0.
        ''' </summary>
        Public Function Save(ByVal gComprobanteInfo As Entity.CLS_gComprobanteInfo) As Int32
            Try
                If Not gComprobanteInfo Is Nothing Then
                    If gComprobanteInfo.Id > 0 Then
                        m_gComprobanteDAL.Update(gComprobanteInfo)
                        Return gComprobanteInfo.Id
                    Else
                        Return m_gComprobanteDAL.Insert(gComprobanteInfo)
                    End If
                End If
            Catch ex As Exception
                ' Throw ex rethrows the same exception object, so its type and message reach the
                ' caller as the DAL raised them.
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Follows the same Id rule as Save, and a Nothing argument also returns 0. New records go
        ''' through the DAL's InsertLayout instead of Insert. Existing records still use the
        ''' ordinary Update, so only the insert path differs from Save.
        ''' </summary>
        Public Function SaveLayout(ByVal gComprobanteInfo As Entity.CLS_gComprobanteInfo) As Int32
            Try
                If Not gComprobanteInfo Is Nothing Then
                    If gComprobanteInfo.Id > 0 Then
                        m_gComprobanteDAL.Update(gComprobanteInfo)
                        Return gComprobanteInfo.Id
                    Else
                        Return m_gComprobanteDAL.InsertLayout(gComprobanteInfo)
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Transaction-aware Save. When Transaction is Nothing it uses the plain DAL calls;
        ''' otherwise it uses the overloads that take the transaction, so the write joins whatever
        ''' the caller opened. There is no Try block, so exceptions propagate as thrown, and a
        ''' Nothing entity again falls through to return 0.
        ''' </summary>
        Public Function Save(ByVal gComprobanteInfo As Entity.CLS_gComprobanteInfo, ByRef Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As Int32
            If (Not gComprobanteInfo Is Nothing) Then
                ' Here the Id is converted to Boolean, so any non-zero Id, negative ones included,
                ' takes the update path. The Save overload without a transaction tests Id > 0
                ' instead. Example: Id = -1 inserts through Save(info) but is updated through this
                ' overload.
                If (gComprobanteInfo.Id) Then
                    If Transaction Is Nothing Then
                        m_gComprobanteDAL.Update(gComprobanteInfo)
                    Else
                        m_gComprobanteDAL.Update(gComprobanteInfo, Transaction)
                    End If
                    Return gComprobanteInfo.Id
                Else
                    ' Both insert branches return whatever the chosen DAL Insert overload returns,
                    ' with no further check here.
                    If Transaction Is Nothing Then
                        Return m_gComprobanteDAL.Insert(gComprobanteInfo)
                    Else
                        Return m_gComprobanteDAL.Insert(gComprobanteInfo, Transaction)
                    End If
                End If
            Else
            End If
        End Function

        ''' <summary>
        ''' Returns the DAL's integer result for the delete unchanged; the DAL decides what that
        ''' number means.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer
            Try
                Return m_gComprobanteDAL.Delete(Id)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Creates or refreshes the print report named GetComprobantes and its attached report
        ''' file, and returns the report Id. The SQL is read from the DAL's stored-procedure script
        ''' on every call, so a changed script reaches an existing report the next time this runs,
        ''' as long as ActualizarPorChk lets the save happen. Returns 0 when no stored report exists
        ''' and nothing was saved.
        ''' </summary>
        Public Overridable Function GetOrCreateDefaultFormatPrint() As Integer
            Dim IdReporte As Integer = 0
            Dim sql As String = m_gComprobanteDAL.GetStoredProcedureScript()
            Dim reportBAL As New eBook.BusinessLayer.CLS_ReportBAL
            Dim rptName As String = "GetComprobantes"
            ' Looks the report up by name. A report that is missing, or whose Id is 0 or less, is
            ' replaced by a fresh CLS_ReportInfo, so the fill-in code below serves both create and
            ' update.
            Dim reporte As eBook.EntityObjects.CLS_ReportInfo = reportBAL.GetReport(rptName)

            If reporte Is Nothing OrElse Not reporte.Id > 0 Then
                reporte = New eBook.EntityObjects.CLS_ReportInfo
            End If

            ' Every call rewrites the name, description, report type and SQL on the object,
            ' whether it came from storage or is new. These edits reach storage only through the
            ' Save further down.
            With reporte
                .Name = rptName
                .Description = "Formato de impresion"
                .ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.StoredProcedure
                .SQLStatement = sql
                'Preguntas
                Dim questions As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)
                ' Builds a single question bound to the stored-procedure parameter @gMaestraIds,
                ' with FieldType TEXTO and operator "=". The list is rebuilt on every call and is
                ' used only as the argument to Save.
                Dim fMsProjectId As New eBook.EntityObjects.CLS_ReportQuestionInfo
                With fMsProjectId
                    .FilterName = "@gMaestraIds"
                    .FilterPrompt = "Comprobantes Id"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                End With
                questions.Add(fMsProjectId)

                ' The save runs only when the report's ActualizarPorChk flag is set. Otherwise the
                ' edits above and the question list are dropped, and IdReporte is still 0 at this
                ' point.
                If .ActualizarPorChk Then
                    IdReporte = reportBAL.Save(reporte, questions)
                End If
            End With

            ' Prefers the Id on the report object; the result of Save is kept only while the
            ' object's Id is 0 or less. Example: an existing report with Id 12 returns 12 whatever
            ' Save returned, while a new report whose Save returns 30 without setting its Id
            ' returns 30.
            If reporte.Id > 0 Then
                IdReporte = reporte.Id
            Else
                ' This self-assignment leaves the Save result, or 0 when no save ran, in place.
                IdReporte = IdReporte
            End If

            'Guardar el reporte
            If reporte.ActualizarPorChk Then
                ' This block runs only under the same ActualizarPorChk condition as the report
                ' save. The attachment is keyed by "dbCONF_REPORTES" plus the report Id.
                'Guardar el reporte
                Dim filebal As New eBook.BusinessLayer.CLS_FileAttach
                'Buscar el archivo
                Dim fileInfo As eBook.EntityObjects.CLS_FileAttachInfo = filebal.GetFileAttach("dbCONF_REPORTES", IdReporte, True)
                ' A missing attachment, or one whose Id is 0 or less, is replaced by a new one
                ' carrying the same ProgramSec and IdSec the lookup used. When IdReporte is 0,
                ' that key is 0 as well.
                If fileInfo Is Nothing OrElse fileInfo.Id <= 0 Then
                    fileInfo = New eBook.EntityObjects.CLS_FileAttachInfo With {.ProgramSec = "dbCONF_REPORTES", .IdSec = IdReporte}
                End If

                With fileInfo
                    ' The attach date and file name are overwritten on every update, so the stored
                    ' date is the time of the last call, not the time of creation.
                    ' The file data, read with the attachment above, is kept.
                    .AttachDate = Now()
                    ' The file name is a fixed literal, written on each call for both new and
                    ' existing attachments.
                    .FileName = "ZalrevikRPTver11.rpt"
                End With
                ' The attachment is saved after the report because its IdSec depends on the
                ' IdReporte settled above. For an existing report with Id 12, it is saved under
                ' dbCONF_REPORTES and 12.
                filebal.Save(fileInfo)
            End If

            Return IdReporte
        End Function
        ''' <summary>
        ''' Passes the DAL's Boolean result through. There is no exception handling, so failures
        ''' surface from the DAL unchanged.
        ''' </summary>
        Public Function CreateIdgMaestraIndex() As Boolean
            Return Me.m_gComprobanteDAL.CreateIdgMaestraIndex()
        End Function

        ''' <summary>
        ''' Same pass-through pattern as CreateIdgMaestraIndex, with no handling of its own.
        ''' </summary>
        Public Function CreateIndexComprobanteCFDIRelacionado() As Boolean
            Return Me.m_gComprobanteDAL.CreateIndexComprobanteCFDIRelacionado()
        End Function

        ''' <summary>
        ''' Delegates the schema change to the DAL. It is Overridable so a subclass can replace it,
        ''' and Throw ex passes any failure on with its original type.
        ''' </summary>
        Public Overridable Sub AltergComprobante()
            Try
                m_gComprobanteDAL.AltergComprobante()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' A second single-record lookup by IdgMaestra, kept apart from GetEntityObject. Which
        ''' query each one runs is decided by the DAL, and neither has a Try block.
        ''' </summary>
        Public Overridable Function GetEntityObject2(ByVal IdgMaestra As Integer) As Entity.CLS_gComprobanteInfo
            Return m_gComprobanteDAL.GetEntityObject2(IdgMaestra)
        End Function
        ''' <summary>
        ''' Inside this method the optional ConnectionString parameter hides the class property of
        ''' the same name, so the test below reads the argument. A non-blank argument is written
        ''' into the shared DAL and stays there for every later call on this instance. A blank,
        ''' whitespace-only or omitted argument leaves the current connection string in place.
        ''' Errors are rethrown with a "GetDetalle:" prefix on the message.
        ''' </summary>
        Public Function GetDetalle(ByVal gComprobanteId As Integer, Optional ByVal ConnectionString As String = "") As List(Of Entity.CLS_gComprobanteDetalleInfo)
            Try
                If Not String.IsNullOrWhiteSpace(ConnectionString) Then Me.m_gComprobanteDAL.ConnectionString = ConnectionString
                Return Me.m_gComprobanteDAL.GetDetalles(gComprobanteId)
            Catch ex As Exception
                Throw New Exception($"GetDetalle: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' Builds the template's fixed field list: entries with SectionType E in two columns, then
        ''' entries with SectionType D in one column after the "Seccion de detalle" marker. Every
        ''' entry has the same string in FieldName and Description, Hide and Read_Only set to False,
        ''' and Width 112. Within a column, Coord_Y mostly steps by 20. The method is Overridable,
        ''' and GetBookStructure picks up an override automatically.
        ''' </summary>
        Public Overridable Function GetTemplateFieldCollection() As eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Try
                Dim info As New eBOOK.BusinessLayer.CLS_Template_Field_Collection
                Dim oItemInfo As New eBook.BusinessLayer.CLS_Template_Fields
                ' Each block assigns a new CLS_Template_Fields to oItemInfo before filling it, so
                ' every call to info.Add receives a distinct object.
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                ' The first E column sits at Coord_X 5 and starts at Coord_Y 5. Its TabIndex
                ' values start at 1 but do not follow list order; see Confirmacion further down.
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 5
                oItemInfo.Description = "CantidadConLetra"
                oItemInfo.FieldName = "CantidadConLetra"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 1
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                ' CondicionesDePago takes Length 500, as most address-style text fields do,
                ' against 255 for the shorter single values.
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 25
                oItemInfo.Description = "CondicionesDePago"
                oItemInfo.FieldName = "CondicionesDePago"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 2
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                ' Coord_Y jumps from 25 to 65, leaving 45 unused in this column, and TabIndex
                ' jumps from 2 to 4. No E entry uses TabIndex 3.
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 65
                oItemInfo.Description = "Descuento"
                oItemInfo.FieldName = "Descuento"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 4
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                ' TabIndex 8 follows 4 here. Values 5 to 7 belong to Confirmacion, TipoRelacion
                ' and CfdiRelacionadoUUID, which are listed last in this column, so tab order and
                ' vertical order differ.
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 85
                oItemInfo.Description = "EmisorCalle"
                oItemInfo.FieldName = "EmisorCalle"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 8
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                ' The Emisor fields run from Coord_Y 85 to 245 in steps of 20 with TabIndex 8 to
                ' 16, one tab step per row.
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 105
                oItemInfo.Description = "EmisorCodigoPostal"
                oItemInfo.FieldName = "EmisorCodigoPostal"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                ' EmisorCodigoPostal uses Length 300, while ReceptorCodigoPostal in the second
                ' column uses 500. Every other Emisor field uses 500.
                oItemInfo.Length = 300
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 9
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 125
                oItemInfo.Description = "EmisorColonia"
                oItemInfo.FieldName = "EmisorColonia"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 10
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 145
                oItemInfo.Description = "EmisorEstado"
                oItemInfo.FieldName = "EmisorEstado"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 11
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 165
                oItemInfo.Description = "EmisorMunicipio"
                oItemInfo.FieldName = "EmisorMunicipio"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 12
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 185
                oItemInfo.Description = "EmisorNoExterior"
                oItemInfo.FieldName = "EmisorNoExterior"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 13
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 205
                oItemInfo.Description = "EmisorPais"
                oItemInfo.FieldName = "EmisorPais"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 14
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 225
                oItemInfo.Description = "EmisorRazonSocial"
                oItemInfo.FieldName = "EmisorRazonSocial"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 15
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 245
                oItemInfo.Description = "EmisorRFC"
                oItemInfo.FieldName = "EmisorRFC"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 16
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                ' Confirmacion sits at the bottom of the first column, at Coord_Y 265, yet takes
                ' TabIndex 5, right after Descuento in tab order.
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 265
                oItemInfo.Description = "Confirmacion"
                oItemInfo.FieldName = "Confirmacion"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 5
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                ' TipoRelacion takes TabIndex 6, between Confirmacion and CfdiRelacionadoUUID,
                ' which keeps these three consecutive in tab order even though they are placed
                ' below the Emisor rows.
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 285
                oItemInfo.Description = "TipoRelacion"
                oItemInfo.FieldName = "TipoRelacion"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 6
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 305
                oItemInfo.Description = "CfdiRelacionadoUUID"
                oItemInfo.FieldName = "CfdiRelacionadoUUID"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                ' Length 8000 is the largest of any entry; the seal fields, UUID and Descripcion
                ' use 4000.
                oItemInfo.Length = 8000
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 7
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                ' The second E column starts at Coord_X 300 and Coord_Y 5, with TabIndex running
                ' from 17 to 40 in list order. FechaTimbrado is the only entry with FieldType
                ' FECHA.
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 5
                oItemInfo.Description = "FechaTimbrado"
                oItemInfo.FieldName = "FechaTimbrado"
                oItemInfo.FieldType = "FECHA"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 17
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                ' Folio and Serie both keep Length 255, but they sit far apart in this column at
                ' Coord_Y 25 and 405.
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 25
                oItemInfo.Description = "Folio"
                oItemInfo.FieldName = "Folio"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 18
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 45
                oItemInfo.Description = "FormaDePago"
                oItemInfo.FieldName = "FormaDePago"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 19
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 65
                oItemInfo.Description = "IdgMaestra"
                oItemInfo.FieldName = "IdgMaestra"
                ' In the E section, the only entries with FieldType NUMERO are IdgMaestra, Iva,
                ' Subtotal and Total. Every other E entry is TEXTO except FechaTimbrado.
                oItemInfo.FieldType = "NUMERO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 20
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 85
                oItemInfo.Description = "Iva"
                oItemInfo.FieldName = "Iva"
                oItemInfo.FieldType = "NUMERO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 21
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 105
                oItemInfo.Description = "NoCertificadoSAT"
                oItemInfo.FieldName = "NoCertificadoSAT"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 22
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                ' The Receptor fields take Coord_Y 125 to 345 and TabIndex 23 to 34, twelve
                ' entries, each with Length 500.
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 125
                oItemInfo.Description = "ReceptorCalle"
                oItemInfo.FieldName = "ReceptorCalle"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 23
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 145
                oItemInfo.Description = "ReceptorCodigoPostal"
                oItemInfo.FieldName = "ReceptorCodigoPostal"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 24
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 165
                oItemInfo.Description = "ReceptorColonia"
                oItemInfo.FieldName = "ReceptorColonia"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 25
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 185
                oItemInfo.Description = "ReceptorEstado"
                oItemInfo.FieldName = "ReceptorEstado"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 26
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 205
                oItemInfo.Description = "ReceptorMunicipio"
                oItemInfo.FieldName = "ReceptorMunicipio"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 27
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 225
                oItemInfo.Description = "ReceptorNoExterior"
                oItemInfo.FieldName = "ReceptorNoExterior"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 28
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 245
                oItemInfo.Description = "ReceptorPais"
                oItemInfo.FieldName = "ReceptorPais"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 29
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 265
                oItemInfo.Description = "ReceptorRazonSocial"
                oItemInfo.FieldName = "ReceptorRazonSocial"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 30
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 285
                oItemInfo.Description = "ReceptorRFC"
                oItemInfo.FieldName = "ReceptorRFC"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 31
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 305
                oItemInfo.Description = "ReceptorResidenciafiscal"
                oItemInfo.FieldName = "ReceptorResidenciafiscal"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 32
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 325
                oItemInfo.Description = "ReceptorNumRegIdTrib"
                oItemInfo.FieldName = "ReceptorNumRegIdTrib"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 33
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 345
                oItemInfo.Description = "ReceptorUsoCFDI"
                oItemInfo.FieldName = "ReceptorUsoCFDI"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 34
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 365
                oItemInfo.Description = "SelloCFD"
                oItemInfo.FieldName = "SelloCFD"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                ' SelloCFD and SelloSAT, like UUID below, use Length 4000. Serie, between them and
                ' Subtotal, goes back to 255.
                oItemInfo.Length = 4000
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 35
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 385
                oItemInfo.Description = "SelloSAT"
                oItemInfo.FieldName = "SelloSAT"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 4000
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 36
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 405
                oItemInfo.Description = "Serie"
                oItemInfo.FieldName = "Serie"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 37
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 425
                oItemInfo.Description = "Subtotal"
                oItemInfo.FieldName = "Subtotal"
                oItemInfo.FieldType = "NUMERO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 38
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                oItemInfo.Coord_Y = 445
                oItemInfo.Description = "Total"
                oItemInfo.FieldName = "Total"
                oItemInfo.FieldType = "NUMERO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 39
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 300
                ' UUID is the last E entry, at Coord_Y 465, the bottom of the longer E column,
                ' which holds 24 entries against 15 in the first.
                oItemInfo.Coord_Y = 465
                oItemInfo.Description = "UUID"
                oItemInfo.FieldName = "UUID"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 4000
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "E"
                oItemInfo.TabIndex = 40
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                'Seccion de detalle
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                ' The detail section starts again at Coord_X 5, Coord_Y 5 and TabIndex 1. These
                ' values repeat those of the E section, and only SectionType D tells the entries
                ' apart.
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 5
                oItemInfo.Description = "Cantidad"
                oItemInfo.FieldName = "Cantidad"
                oItemInfo.FieldType = "NUMERO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 1
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 25
                oItemInfo.Description = "Descripcion"
                oItemInfo.FieldName = "Descripcion"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                ' Descripcion is the only detail entry with Length 4000; most others use 255 or
                ' 500.
                oItemInfo.Length = 4000
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 2
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 45
                oItemInfo.Description = "Importe"
                oItemInfo.FieldName = "Importe"
                oItemInfo.FieldType = "NUMERO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 3
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 65
                ' noIdentificacion, unidad and valorUnitario begin with a lower-case letter,
                ' unlike the other names, and are kept exactly as written.
                oItemInfo.Description = "noIdentificacion"
                oItemInfo.FieldName = "noIdentificacion"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 4
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 85
                oItemInfo.Description = "unidad"
                oItemInfo.FieldName = "unidad"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 500
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 5
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 105
                oItemInfo.Description = "valorUnitario"
                oItemInfo.FieldName = "valorUnitario"
                oItemInfo.FieldType = "NUMERO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 6
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                ' ClaveProdServ and ClaveUnidad take TabIndex 7 and 8, the last detail entries
                ' with their own tab value before the run of 9s.
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 125
                oItemInfo.Description = "ClaveProdServ"
                oItemInfo.FieldName = "ClaveProdServ"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 7
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 145
                oItemInfo.Description = "ClaveUnidad"
                oItemInfo.FieldName = "ClaveUnidad"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 8
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                ' From here to RetencionImporte, thirteen entries all use TabIndex 9, so TabIndex
                ' alone gives no order among them. Values 10 and 11 are not used in this section.
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 165
                oItemInfo.Description = "DescuentoConcepto"
                oItemInfo.FieldName = "DescuentoConcepto"
                oItemInfo.FieldType = "NUMERO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 9
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                ' The Traslado group lists Base, Impuesto, TipoFactor, TasaoCuota and Importe in
                ' that order. Impuesto and TipoFactor are TEXTO and the other three are NUMERO,
                ' and the Retencion group below repeats the same suffixes and types.
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 185
                oItemInfo.Description = "TrasladoBase"
                oItemInfo.FieldName = "TrasladoBase"
                oItemInfo.FieldType = "NUMERO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 9
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 205
                oItemInfo.Description = "TrasladoImpuesto"
                oItemInfo.FieldName = "TrasladoImpuesto"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 9
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 225
                oItemInfo.Description = "TrasladoTipoFactor"
                oItemInfo.FieldName = "TrasladoTipoFactor"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 9
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 245
                oItemInfo.Description = "TrasladoTasaoCuota"
                oItemInfo.FieldName = "TrasladoTasaoCuota"
                oItemInfo.FieldType = "NUMERO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 9
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 265
                oItemInfo.Description = "TrasladoImporte"
                oItemInfo.FieldName = "TrasladoImporte"
                oItemInfo.FieldType = "NUMERO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                ' TrasladoImporte, IvaTraslado and IEPSTraslado are the only entries that set
                ' DefaultValue, each to the string "0". Every other entry leaves DefaultValue as
                ' CLS_Template_Fields creates it.
                oItemInfo.DefaultValue = "0"
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 9
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                'Traslado balance 
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 285
                oItemInfo.Description = "IvaTraslado"
                oItemInfo.FieldName = "IvaTraslado"
                oItemInfo.FieldType = "NUMERO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.DefaultValue = "0"
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 9
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 305
                oItemInfo.Description = "IEPSTraslado"
                oItemInfo.FieldName = "IEPSTraslado"
                oItemInfo.FieldType = "NUMERO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.DefaultValue = "0"
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 9
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                'Retenciones
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 325
                oItemInfo.Description = "RetencionBase"
                oItemInfo.FieldName = "RetencionBase"
                oItemInfo.FieldType = "NUMERO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 9
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 345
                oItemInfo.Description = "RetencionImpuesto"
                oItemInfo.FieldName = "RetencionImpuesto"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 9
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 365
                oItemInfo.Description = "RetencionTipoFactor"
                oItemInfo.FieldName = "RetencionTipoFactor"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 9
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 385
                oItemInfo.Description = "RetencionTasaoCuota"
                oItemInfo.FieldName = "RetencionTasaoCuota"
                oItemInfo.FieldType = "NUMERO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 9
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 405
                oItemInfo.Description = "RetencionImporte"
                oItemInfo.FieldName = "RetencionImporte"
                oItemInfo.FieldType = "NUMERO"
                oItemInfo.Hide = False
                oItemInfo.Length = 255
                oItemInfo.Letter = ""
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 9
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                oItemInfo = New eBook.BusinessLayer.CLS_Template_Fields
                ' NumeroPedimento has Length 30, the shortest of all, and TabIndex 12 after the
                ' run of 9s. It is the only entry that does not set Letter, so Letter keeps
                ' whatever value CLS_Template_Fields gives it on creation.
                oItemInfo.Coord_X = 5
                oItemInfo.Coord_Y = 425
                oItemInfo.Description = "NumeroPedimento"
                oItemInfo.FieldName = "NumeroPedimento"
                oItemInfo.FieldType = "TEXTO"
                oItemInfo.Hide = False
                oItemInfo.Length = 30
                oItemInfo.Read_Only = False
                oItemInfo.SectionType = "D"
                oItemInfo.TabIndex = 12
                oItemInfo.Width = 112
                info.Add(oItemInfo)
                ' Returns 61 entries, 39 with SectionType E and 22 with D, in the order they were
                ' added above.
                Return info
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Assembles the book description for this record. It combines book data named by
        ''' m_BookName and flagged IsForModule, a template carrying m_BookName, m_Version and the
        ''' fields from GetTemplateFieldCollection, and the AssemblyName the caller passes. Because
        ''' the fields come through the Overridable GetTemplateFieldCollection, a subclass that
        ''' overrides only that method still gets its fields into the structure.
        ''' </summary>
        Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure

            Dim info As eBook.BusinessLayer.CLS_BookStructure
            Dim bookInfo As eBook.EntityObjects.CLS_BookInfo
            Dim template As eBook.BusinessLayer.CLS_Template
            Try

                'Creando Book
                bookInfo = New eBook.EntityObjects.CLS_BookInfo
                With bookInfo
                    .Description = "Tabla de comprobantes"
                    .IsForModule = True
                    .Name = m_BookName
                End With

                'Creando Plantilla
                template = New eBook.BusinessLayer.CLS_Template
                With template
                    .Description = m_BookName
                    ' GetTemplateFieldCollection is called on the instance, so an override
                    ' supplies these fields. An exception it throws is caught below and wrapped a
                    ' second time.
                    .Fields = GetTemplateFieldCollection()
                    .Version = m_Version
                End With

                'Creando estructura
                info = New eBook.BusinessLayer.CLS_BookStructure(AssemblyName, bookInfo, "Tabla de comprobantes", template)

            Catch ex As Exception

                ' Unlike the other wrappers in this class, this one keeps the caught exception as
                ' InnerException and adds a "GetBookStructure:" prefix, so the original error and
                ' its type stay reachable.
                Dim description As String = String.Format("GetBookStructure: {0}", ex.Message)
                Throw New Exception(description, ex)
            End Try
            ' This line is reached only when the Try block completed, because every failure is
            ' rethrown above, so info is always assigned here.
            Return info
        End Function


    End Class
End Namespace
