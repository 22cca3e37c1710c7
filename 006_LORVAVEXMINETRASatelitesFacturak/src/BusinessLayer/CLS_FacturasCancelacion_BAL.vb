' Business-layer logic for the invoice-cancellation book: it describes the book's structure and
' template fields, passes record queries and updates to a single data-access object, and stores or
' retrieves file attachments for cancellation records. Almost every public method forwards its
' arguments unchanged to FacturasCancelacionDAL. Those wrapped calls catch any exception and throw
' a new Exception whose message is the method name, a colon and the original message, with no
' inner exception attached. The connection string is held only on that DAL object, so it must be
' set there, through ConnectionString, before any data call. Attachment methods look up the book
' by BookName and always use section "E", which ties them to the ARCHIVO fields declared in
' GetTemplateFields; GetOrCreateReportCancelacionesPendientes is shared and registers a SQL report
' independently of any instance.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace BusinessLayer
    Public Class CLS_FacturasCancelacion_BAL
        ''' <summary>
        ''' GetBookStructure stamps this value onto the template it builds. It is the only version
        ''' information the template carries in this class.
        ''' </summary>
        Public Const TemplateVersion As String = "1.0.1.4"
        ''' <summary>
        ''' Used as the book info name and the template description, and as the key SaveFile and
        ''' GetFile pass to CLS_Book.GetBook. Changing it changes which book attachments are written
        ''' to and read from.
        ''' </summary>
        Public Const BookName As String = "eFactCancelacion"
        ''' <summary>
        ''' Each BAL instance creates its own DAL instance. Because the field is public, a caller
        ''' who replaces it also replaces the connection string that ConnectionString reports, since
        ''' that property has no storage of its own.
        ''' </summary>
        Public FacturasCancelacionDAL As New CLS_FacturasCancelacion_DAL

        ''' <summary>
        ''' Propriedad que Obtiene o estable el Connection String de BD a utilizar
        ''' </summary>
        ''' <value>Cadena de conexión de la base.</value>
        ''' <returns>Cadena de conexión de la base.</returns>
        Public Property ConnectionString() As String
            Get
                ' Reads and writes go straight to the DAL, so setting this on the BAL configures
                ' every data method below at once.
                Return FacturasCancelacionDAL.ConnectionString
            End Get
            Set(ByVal Value As String)
                FacturasCancelacionDAL.ConnectionString = Value
            End Set
        End Property

        ''' <summary>
        ''' Builds an active book info and a template carrying TemplateVersion and the fields from
        ''' GetTemplateFields, then hands them, the caller's assembly name and a fixed caption to
        ''' the CLS_BookStructure constructor. A failure anywhere, including the help lookup inside
        ''' GetTemplateFields, comes out as "GetBookStructure: " plus the original message.
        ''' </summary>
        Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Try
                Dim oBookInfo As New CLS_BookInfo
                oBookInfo.Name = BookName
                oBookInfo.Description = "Book de cancelacion de facturas"
                oBookInfo.Status = CLS_BookInfo.eStatus.Active
                Dim tpl_Book As New CLS_Template
                tpl_Book.Version = TemplateVersion
                tpl_Book.Description = BookName
                ' The field list is rebuilt on every call, so each call to GetBookStructure
                ' repeats the help lookup made for MotivoSAT.
                tpl_Book.Fields = GetTemplateFields()
                Return New CLS_BookStructure(AssemblyName, oBookInfo, "Book Cancelacion de Facturas", tpl_Book)
            Catch ex As Exception
                Throw New Exception(String.Format("GetBookStructure: {0} ", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns the template's fields in the order they are added, with header fields (section
        ''' "E") first and then the "D" fields. This method has no Try block, so exceptions, such as
        ''' one from the MotivoSAT help lookup, reach the caller without a prefix. Properties not
        ''' assigned to a field, such as Length on numeric and date fields, keep whatever default
        ''' CLS_Template_Fields gives them.
        ''' </summary>
        Public Function GetTemplateFields() As CLS_Template_Field_Collection
            Dim templateFields As New CLS_Template_Field_Collection
            Dim oTemplateFields As New CLS_Template_Fields()
            ' Section "E" is also hard-coded in SaveFile and GetFile, so only fields declared in
            ' this section can be addressed by those attachment methods.
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "NUMERO"
            oTemplateFields.FieldName = "Tipo"
            oTemplateFields.Description = "Tipo"
            ' For the first block of fields, Coord_Y rises by 21 and TabIndex by 4 per field. Tipo
            ' is at Y 5 with tab 0, RFCEmisor at 26 with tab 4, RFCReceptor at 47 with tab 8,
            ' continuing to OperacionId at 5 + 21 × 17 = 362 with tab 68.
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 5
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 0
            templateFields.Add(oTemplateFields)
            ' A new instance is required before each field is filled in. The collection keeps a
            ' reference to the object just added, so reusing it would overwrite that field instead
            ' of creating a new one.
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "RFCEmisor"
            oTemplateFields.Description = "RFC Emisor"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 26
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 4
            ' Length is set only on text fields that need a size. The 500 given to the two email
            ' fields matches the varchar(500) that UpdateFields applies to those columns.
            oTemplateFields.Length = 20
            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "RFCReceptor"
            oTemplateFields.Description = "RFC Receptor"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 47
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 8
            oTemplateFields.Length = 20

            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "EmailEmisor"
            oTemplateFields.Description = "Email Emisor"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 68
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 12
            oTemplateFields.Length = 500
            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "EmailReceptor"
            oTemplateFields.Description = "Email Receptor"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 89
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 16
            oTemplateFields.Length = 500
            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "UUID"
            oTemplateFields.Description = "UUID"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 110
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 20
            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "FolioSerie"
            oTemplateFields.Description = "Folio Serie"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 131
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 24
            oTemplateFields.Length = 20

            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "FolioNumber"
            oTemplateFields.Description = "Folio Number"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 152
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 28
            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "TipoComprobante"
            oTemplateFields.Description = "Tipo Comprobante"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 173
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 32
            oTemplateFields.Length = 10

            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            ' FECHA, NUMERO, TEXTO and ARCHIVO are the only FieldType values used in this list.
            oTemplateFields.FieldType = "FECHA"
            oTemplateFields.FieldName = "FechaEmision"
            oTemplateFields.Description = "Fecha Emisión"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 194
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 36
            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "NUMERO"
            oTemplateFields.FieldName = "Total"
            oTemplateFields.Description = "Total"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 215
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 40
            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "NUMERO"
            oTemplateFields.FieldName = "EstatusCancelacion"
            oTemplateFields.Description = "Estatus Cancelación"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 236
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 44
            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "FECHA"
            oTemplateFields.FieldName = "FechaCancelacion"
            oTemplateFields.Description = "Fecha Cancelación"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 257
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 48
            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "FECHA"
            oTemplateFields.FieldName = "FechaSolicitud"
            oTemplateFields.Description = "Fecha Solicitud"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 278
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 52
            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "NUMERO"
            oTemplateFields.FieldName = "ComprobanteBookId"
            oTemplateFields.Description = "ComprobanteBookId"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 299
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 56
            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "NUMERO"
            oTemplateFields.FieldName = "ComprobanteId"
            oTemplateFields.Description = "ComprobanteId"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 320
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 60
            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "NUMERO"
            oTemplateFields.FieldName = "OperacionBookId"
            oTemplateFields.Description = "OperacionBookId"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 341
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 64
            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "NUMERO"
            oTemplateFields.FieldName = "OperacionId"
            oTemplateFields.Description = "OperacionId"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 362
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 68
            templateFields.Add(oTemplateFields)
            ' From here on, positions stop following the 21-point step. This field and several
            ' after it reuse X 5 and Y 26, while TabIndex continues at 72, 76 and 80.
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "EmisorRazonSocial"
            oTemplateFields.Description = "Emisor Razon Social"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 26
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 72
            oTemplateFields.Length = 200

            templateFields.Add(oTemplateFields)

            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "ReceptorRazonSocial"
            oTemplateFields.Description = "Receptor Razon Social"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 26
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 76
            oTemplateFields.Length = 200

            templateFields.Add(oTemplateFields)

            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "MotivoCancelacion"
            oTemplateFields.Description = "Motivo Cancelacion"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 26
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 80
            oTemplateFields.Length = 200

            templateFields.Add(oTemplateFields)

            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "Estatus"
            oTemplateFields.Description = "Estatus"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 26
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 4
            oTemplateFields.Length = 100
            templateFields.Add(oTemplateFields)

            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "UsuarioEstatus"
            oTemplateFields.Description = "UsuarioEstatus"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 26
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 84
            oTemplateFields.Length = 100
            templateFields.Add(oTemplateFields)

            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "MotivoSAT"
            oTemplateFields.Description = "Motivo SAT"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 46
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 88
            oTemplateFields.Length = 100
            ' The help id is obtained when the list is built, by calling GetMotivoCancelacionHelp
            ' on a new CLS_CFDIMotivoCancelacionDAL. Whatever value or exception that call
            ' produces becomes part of every template built here.
            oTemplateFields.HelpId = New CLS_CFDIMotivoCancelacionDAL().GetMotivoCancelacionHelp()
            templateFields.Add(oTemplateFields)

            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "FolioSustitucion"
            oTemplateFields.Description = "Folio Sustitucion"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 66
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 92
            oTemplateFields.Length = 100

            templateFields.Add(oTemplateFields)

            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            ' This field and AcuseCancelacionFinal are the only ARCHIVO fields. Their names are
            ' the kind of FieldName that SaveFile and GetFile accept for section "E".
            oTemplateFields.FieldType = "ARCHIVO"
            oTemplateFields.FieldName = "AcuseCancelacionSolicitud"
            oTemplateFields.Description = "Acuse Solicitud"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 396
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 4
            oTemplateFields.Length = 200
            templateFields.Add(oTemplateFields)

            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "ARCHIVO"
            oTemplateFields.FieldName = "AcuseCancelacionFinal"
            oTemplateFields.Description = "Acuse Final"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 426
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 4
            oTemplateFields.Length = 200
            templateFields.Add(oTemplateFields)

            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "FECHA"
            ' This date field is distinct from the earlier FechaSolicitud; both are kept as
            ' separate header columns.
            oTemplateFields.FieldName = "FechaSolicitudCancelacion"
            oTemplateFields.Description = "Fecha Solicitud Cancelacion"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 456
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 59
            templateFields.Add(oTemplateFields)

            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "NUMERO"
            oTemplateFields.FieldName = "EsCancelable"
            oTemplateFields.Description = "Es Cancelable"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 486
            oTemplateFields.Width = 112
            oTemplateFields.Length = 100
            oTemplateFields.TabIndex = 63
            templateFields.Add(oTemplateFields)

            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "UsuarioRespondio"
            oTemplateFields.Description = "Usuario que respondio"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 516
            oTemplateFields.Width = 200
            oTemplateFields.Length = 200
            oTemplateFields.TabIndex = 68
            templateFields.Add(oTemplateFields)

            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "E"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "Respuesta"
            oTemplateFields.Description = "Respuesta"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 546
            oTemplateFields.Width = 200
            oTemplateFields.Length = 200
            oTemplateFields.TabIndex = 73
            templateFields.Add(oTemplateFields)

            oTemplateFields = New CLS_Template_Fields
            ' The detail-section fields are named with a trailing underscore. This keeps them
            ' apart from header fields with the same base name, such as FolioSerie, FolioNumber
            ' and UUID.
            oTemplateFields.SectionType = "D"c
            oTemplateFields.FieldType = "FECHA"
            oTemplateFields.FieldName = "FechaConsulta_"
            oTemplateFields.Description = "Fecha de consulta"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 383
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 44
            ' The string is stored as the field's default value, and the template engine decides
            ' how to interpret it.
            oTemplateFields.DefaultValue = "HOY"
            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "D"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "Usuario_"
            oTemplateFields.Description = "Usuario"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 404
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 48
            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "D"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "FolioSerie_"
            oTemplateFields.Description = "Folio Serie"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 425
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 52
            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "D"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "FolioNumber_"
            oTemplateFields.Description = "Folio"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 425
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 56
            templateFields.Add(oTemplateFields)

            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "D"c
            oTemplateFields.FieldType = "TEXTO"
            oTemplateFields.FieldName = "UUID_"
            oTemplateFields.Description = "UUID"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 446
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 60
            templateFields.Add(oTemplateFields)
            oTemplateFields = New CLS_Template_Fields
            oTemplateFields.SectionType = "D"c
            oTemplateFields.FieldType = "NUMERO"
            oTemplateFields.FieldName = "PSECFDI_"
            oTemplateFields.Description = "PSECFDI"
            oTemplateFields.Coord_X = 5
            oTemplateFields.Coord_Y = 450
            oTemplateFields.Width = 112
            oTemplateFields.TabIndex = 64
            templateFields.Add(oTemplateFields)
            ' The caller receives a new collection on each call, so changing it does not affect
            ' later results.
            Return templateFields
        End Function

        ''' <summary>
        ''' Obtiene una instancia del Objeto de Acceso a Datos 
        ''' </summary>
        ''' <param name="Id">Identificador del registro</param>
        ''' <returns>El objeto de tipo CLS_FacturasCancelacion_Info asociado a los datos obtenidos</returns>
        Public Function GetEntityObject(Id As Integer) As CLS_FacturasCancelacion_Info
            ' Loads a single cancellation record by its Id.
            Try
                Return FacturasCancelacionDAL.GetEntityObject(Id)
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns whatever string the DAL reports as the last verification, wrapping any failure
        ''' with the method name.
        ''' </summary>
        Public Function GetLastVerify() As String
            Try
                Return FacturasCancelacionDAL.GetLastVerify()
            Catch ex As Exception
                Throw New Exception(String.Format("GetLastVerify: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Obtiene una colección de objetos de Acceso a Datos 
        ''' </summary>
        ''' <returns>La colección de objetos de Acceso a Datos</returns>
        Public Function GetEntityObjects() As List(Of CLS_FacturasCancelacion_Info)
            Try
                ' This overload has no filter and returns every record the DAL loads.
                Return FacturasCancelacionDAL.GetEntityObjects()
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityObjects: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Obtiene una lista de objetos FacturasCancelacionInfo.
        ''' </summary>
        ''' <param name="Tipo">Tipo de cancelación.</param>
        ''' <returns></returns>
        Public Function GetEntityObjects(Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion) As List(Of CLS_FacturasCancelacion_Info)
            ' Same as the parameterless overload but filtered by cancellation type.
            Try
                Return FacturasCancelacionDAL.GetEntityObjects(Tipo)
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityObjects: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Horas defaults to 0 and is passed through unchanged. Any meaning of 0, such as no time
        ''' limit, is decided by the DAL.
        ''' </summary>
        Public Function GetEntityObjects(Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion, Optional Horas As Integer = 0) As List(Of CLS_FacturasCancelacion_Info)
            Try
                Return FacturasCancelacionDAL.GetEntityObjects(Tipo, EstatusCancelacion, Horas)
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityObjects: {0}", ex.Message))
            End Try

        End Function


        ''' <summary>
        ''' Narrows the type and status filter to the given UUIDs. How an empty or Nothing list is
        ''' handled is up to the DAL.
        ''' </summary>
        Public Function GetCancelacionesInfo(ListUUID As List(Of String), Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion) As List(Of CLS_FacturasCancelacion_Info)
            Try
                Return FacturasCancelacionDAL.GetCancelacionesInfo(ListUUID, Tipo, EstatusCancelacion)
            Catch ex As Exception
                Throw New Exception(String.Format("GetCancelacionesInfo: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Obtiene un Oobjeto de sde Acceso a Datos de acuerdo al valor del objeto DataRow
        ''' </summary>
        ''' <param name="EntityRow">Objeto DataRow a buscar</param>
        ''' <returns>El objeto de tipo CLS_FacturasCancelacion_Info asociado a los datos obtenidos</returns>
        Public Function GetEntityObject(EntityRow As DataRow) As CLS_FacturasCancelacion_Info
            ' Maps a row the caller already holds into an entity, instead of loading one by Id.
            Try
                Return FacturasCancelacionDAL.GetEntityObject(EntityRow)
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Guarda un objeto de Acceso a base de datos
        ''' </summary>
        ''' <param name="EntityObject">Objeto de Acceso a Datos a guardar</param>
        ''' <returns>El identificador del registro guardado en la base de datos</returns>
        Public Function Save(EntityObject As CLS_FacturasCancelacion_Info) As Integer
            ' An Id of 0 is treated as a new record and inserted; any other Id, negative ones
            ' included, is updated. In both cases the DAL's integer result is returned. With
            ' Nothing, the throw below is caught by the same Try, so the caller sees "Save: No
            ' recibí el parámetro correcto para guardar los datos."
            Try
                If EntityObject IsNot Nothing Then
                    If EntityObject.Id = 0 Then
                        Return FacturasCancelacionDAL.Insert(EntityObject)
                    Else
                        Return FacturasCancelacionDAL.Update(EntityObject)
                    End If
                Else
                    Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Save: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Updates only the cancellation status, through the DAL's dedicated method instead of a
        ''' full Update. The DAL's result is returned untyped as Object.
        ''' </summary>
        Public Function UpdateEstatusCancelacion(CancelacionInfo As CLS_FacturasCancelacion_Info) As Object
            Try
                Return FacturasCancelacionDAL.UpdateEstatusCancelacion(CancelacionInfo)
            Catch ex As Exception
                Throw New Exception(String.Format("UpdateEstatusCancelacion: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Takes the same arguments as GetComprobantesByDate below, but returns typed entities
        ''' instead of a DataTable.
        ''' </summary>
        Public Function GetComprobantesByRangeDate(dInicio As Date, dFinal As Date, tipoComprobante As Integer) As List(Of CLS_FacturasCancelacion_Info)
            Try
                Return FacturasCancelacionDAL.GetComprobantesByRangeDate(dInicio, dFinal, tipoComprobante)
            Catch ex As Exception
                Throw New Exception(String.Format("GetComprobantesByRangeDate: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Returns the raw DataTable from the DAL, for callers that bind or read columns directly.
        ''' </summary>
        Public Function GetComprobantesByDate(dInicio As Date, dFinal As Date, tipoComprobante As Integer) As DataTable
            Try
                Return FacturasCancelacionDAL.GetComprobantesByDate(dInicio, dFinal, tipoComprobante)
            Catch ex As Exception
                Throw New Exception(String.Format("GetComprobantesByRangeDate: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' LoadOnlyInProcess defaults to False, and Tipo is passed unchanged to the DAL.
        ''' </summary>
        Public Function GetCancelacionesPendientes(Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, Optional LoadOnlyInProcess As Boolean = False) As DataTable
            Try
                Return FacturasCancelacionDAL.GetCancelacionesPendientes(Tipo, LoadOnlyInProcess)
            Catch ex As Exception
                Throw New Exception(String.Format("GetCancelacionesPendientes: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Adds a list of classification strings to the pending-cancellation filter. The DAL
        ''' decides how the list is applied.
        ''' </summary>
        Public Function GetCancelacionesPendientesPorClasificacion(Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, Clasificaciones As List(Of String), Optional LoadOnlyInProcess As Boolean = False) As DataTable
            Try
                Return FacturasCancelacionDAL.GetCancelacionesPendientesPorClasificacion(Tipo, Clasificaciones, LoadOnlyInProcess)
            Catch ex As Exception
                Throw New Exception(String.Format("GetCancelacionesPendientesPorClasificacion: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns rows for the given UUIDs as a DataTable. The list is passed to the DAL
        ''' unchanged.
        ''' </summary>
        Public Function GetCancelaciones(ListUUID As List(Of String)) As DataTable
            Try
                Return FacturasCancelacionDAL.GetCancelaciones(ListUUID)
            Catch ex As Exception
                Throw New Exception(String.Format("GetCancelaciones: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Delegates to the DAL method GetCancelacionesPorResponderSinRFCEmisor, whose name differs
        ''' from this method's.
        ''' </summary>
        Public Function GetCancelacionesPorResponderSinEmisor() As List(Of CLS_FacturasCancelacion_Info)
            Try
                Return FacturasCancelacionDAL.GetCancelacionesPorResponderSinRFCEmisor()
            Catch ex As Exception
                Throw New Exception(String.Format("GetCancelacionesPorResponderSinRFCEmisor: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' A narrower variant of the previous query, passed through to the DAL method of the same
        ''' name.
        ''' </summary>
        Public Function GetCancelacionesPorResponderSinRFCEmisorConEstatusEnProceso() As List(Of CLS_FacturasCancelacion_Info)
            Try
                Return FacturasCancelacionDAL.GetCancelacionesPorResponderSinRFCEmisorConEstatusEnProceso()
            Catch ex As Exception
                Throw New Exception(String.Format("GetCancelacionesPorResponderSinRFCEmisor: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns the records the DAL selects by missing series and folio with an in-process
        ''' status.
        ''' </summary>
        Public Function GetCancelacionesPorResponderSinSerieYFolioConEstatusEnProceso() As List(Of CLS_FacturasCancelacion_Info)
            Try

                Return FacturasCancelacionDAL.GetCancelacionesPorResponderSinSerieYFolioConEstatusEnProceso()
            Catch ex As Exception
                Throw New Exception(String.Format("GetCancelacionesPorResponderSinSerieYFolioConEstatusEnProceso: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Looks up details for a list of record Ids and returns them as a DataTable.
        ''' </summary>
        Public Function GetCancelacionesDetails(Ids As List(Of Integer)) As DataTable
            Try
                Return FacturasCancelacionDAL.GetCancelacionesDetails(Ids)
            Catch ex As Exception
                Throw New Exception(String.Format("GetCancelacionesDetails: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns the DAL's answer for whether the UUID exists. Any error raises an exception
        ''' instead of returning False.
        ''' </summary>
        Public Function ExisteComprobante(UUID As String) As Boolean
            Try
                Return FacturasCancelacionDAL.ExisteComprobante(UUID)
            Catch ex As Exception
                Throw New Exception(String.Format("ExisteComprobante: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Loads a single cancellation by UUID rather than by Id.
        ''' </summary>
        Public Function GetCancelacionInfo(UUID As String) As CLS_FacturasCancelacion_Info
            Try
                Return FacturasCancelacionDAL.GetCancelacionInfo(UUID)
            Catch ex As Exception
                Throw New Exception(String.Format("GetCancelacionInfo: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Resizes both email columns of the DAL's header table to varchar(500), the same length
        ''' their template fields declare. The calls run in sequence, so if the first one fails the
        ''' second is not attempted.
        ''' </summary>
        Public Sub UpdateFields()
            Try
                AlterColumnVarchar(FacturasCancelacionDAL.HeaderTableName, "EmailEmisor", 500)
                AlterColumnVarchar(FacturasCancelacionDAL.HeaderTableName, "EmailReceptor", 500)
            Catch ex As Exception
                Throw New Exception(String.Format("UpdateFields: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Passes the DAL's integer result back unchanged.
        ''' </summary>
        Public Function CreateStoredProcedureCancelacionesPendientes() As Integer
            Try
                Return FacturasCancelacionDAL.CreateStoredProcedureCancelacionesPendientes()
            Catch ex As Exception
                Throw New Exception(String.Format("CreateStoredProcedureCancelacionesPendientes: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Because this function is Shared, it uses neither this class's DAL nor its connection
        ''' string; CLS_ReportBAL does its own data access. It finds the report by name, or starts a
        ''' new CLS_ReportInfo if none is found or the one found has an Id of 0 or less. It then
        ''' overwrites the report's name, description, type and SQL from the embedded resource, and
        ''' returns an Id.
        ''' </summary>
        Shared Function GetOrCreateReportCancelacionesPendientes() As Integer
            Dim result_ As Integer = 0
            ' The SQL text comes from an embedded project resource, so changing the report query
            ' means editing that resource, not this code.
            Dim queryComprobanteNoPendientes As String = My.Resources.scr_CancelaNET_CancelacionesPendientes.ToString

            Dim bal = New CoreFoundation.eBOOK.BusinessLayer.CLS_ReportBAL()
            Dim oExistingReport = bal.GetReport("CancelaNet_CancelacionesPendientes")
            ' A report with an Id of 0 or less is treated as missing and replaced by a new object.
            ' That new object's Id decides which branch is taken further down.
            If oExistingReport Is Nothing OrElse oExistingReport.Id <= 0 Then
                oExistingReport = New CLS_ReportInfo
            End If
            With oExistingReport
                .Name = "CancelaNet_CancelacionesPendientes"
                .Description = "Cancelaciones pendientes"
                .ReportType = CLS_ReportInfo.eReportType.SQL
                .SQLStatement = queryComprobanteNoPendientes

                ' Three filters are declared: @TIPO and @ONLYINPROCESS as numbers and @UUIDS as
                ' text. They correspond to the Tipo and LoadOnlyInProcess arguments of
                ' GetCancelacionesPendientes and to a UUID list. The list is used only if the
                ' report is saved below.
                Dim reportQuestions As New List(Of CLS_ReportQuestionInfo)
                Dim verifyQuestion As New CLS_ReportQuestionInfo
                verifyQuestion.FilterName = "@TIPO"
                verifyQuestion.FilterPrompt = "Tipo"
                verifyQuestion.FieldType = "NUMERO"
                verifyQuestion.CompareOperator = "="
                reportQuestions.Add(verifyQuestion)

                Dim NoProcessed As New CLS_ReportQuestionInfo
                NoProcessed.FilterName = "@ONLYINPROCESS"
                NoProcessed.FilterPrompt = "Solo en proceso"
                NoProcessed.FieldType = "NUMERO"
                NoProcessed.CompareOperator = "="
                reportQuestions.Add(NoProcessed)

                Dim lstUUIDs As New CLS_ReportQuestionInfo
                lstUUIDs.FilterName = "@UUIDS"
                lstUUIDs.FilterPrompt = "Lista de UUIDs"
                lstUUIDs.FieldType = "TEXTO"
                lstUUIDs.CompareOperator = "="
                reportQuestions.Add(lstUUIDs)

                ' The report and its filters are saved only when ActualizarPorChk is True;
                ' otherwise the report definition is never written.
                If .ActualizarPorChk = True Then
                    result_ = bal.Save(oExistingReport, reportQuestions)
                End If

                ' A positive Id takes precedence over Save's return value. For example, an
                ' existing report with Id 12 returns 12 whether or not it was saved. A new report
                ' that is not saved returns 0.
                If .Id > 0 Then
                    result_ = .Id
                Else
                    result_ = result_

                End If
            End With
            Return result_
        End Function


        ''' <summary>
        ''' When no book is found under BookName, nothing is stored and no error is raised. The
        ''' attachment is keyed by book Id, section "E", FieldName and AcuseId as the row id, which
        ''' is the same key GetFile reads. A Nothing FileData fails on its Length and comes out with
        ''' the "SaveFile: " prefix.
        ''' </summary>
        Public Sub SaveFile(AcuseId As Integer, FileName As String, FieldName As String, FileData As Byte())
            Try
                Dim CancelacionBook = New CLS_Book().GetBook(CLS_FacturasCancelacion_BAL.BookName)
                If CancelacionBook IsNot Nothing Then
                    Dim oFile As New CLS_FileFieldAttachInfo
                    oFile.FileName = FileName
                    oFile.FileSize = FileData.Length
                    oFile.FileData = FileData
                    ' Every attachment is stored with ContentType ".pdf", whatever the extension
                    ' of FileName.
                    oFile.ContentType = ".pdf"
                    oFile.BookId = CancelacionBook.Id

                    oFile.SectionType = "E"

                    oFile.FieldName = FieldName
                    oFile.RowId = AcuseId
                    ' The uploader's initials come from the global gUsuario object, so a user must
                    ' be set before this method is called.
                    oFile.UserInitials = gUsuario.Iniciales
                    oFile.UploadDate = Date.Now
                    Dim oBal As New CLS_FileFieldAttachmentBAL
                    oBal.Save(oFile)
                End If
            Catch exc As Exception
                Throw New Exception(String.Format("SaveFile: {0}", exc.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Looks up the attachment's file name under the same key SaveFile writes. If the name is
        ''' empty, String.Empty is returned and no data is fetched. Otherwise the bytes are written
        ''' to a Temp folder under the current directory and the full path is returned. For example,
        ''' with a current directory of C:\App and a file name of acuse.pdf, the method returns
        ''' C:\App\Temp\acuse.pdf.
        ''' </summary>
        Public Function GetFile(Id As Integer, FieldName As String) As String
            Try
                Dim CancelacionBook = New CLS_Book().GetBook(CLS_FacturasCancelacion_BAL.BookName)
                Dim fileBal As New CLS_FileFieldAttachmentBAL
                Dim FileName As String = fileBal.GetFileName(CancelacionBook.Id, "E", Id, FieldName)
                If Not String.IsNullOrEmpty(FileName) Then
                    Dim FileData As Byte() = fileBal.GetFileData(CancelacionBook.Id, "E", Id, FieldName)
                    ' The path depends on Environment.CurrentDirectory at the time of the call,
                    ' not on where the executable is located, so a change to the working directory
                    ' moves the output folder.
                    Dim DirTempPath As String = Path.Combine(System.Environment.CurrentDirectory, "Temp")
                    Dim FilePath As String = Path.Combine(DirTempPath, FileName)
                    ' The folder is created on demand so that WriteFile has a directory to write
                    ' into.
                    If Not Directory.Exists(DirTempPath) Then
                        Directory.CreateDirectory(DirTempPath)
                    End If
                    CLS_FileAccess.WriteFile(FilePath, FileData)
                    Return FilePath
                Else
                    Return String.Empty
                End If
            Catch ex As System.Exception
                Throw New System.Exception(String.Format("GetFile:{0}", ex.Message))
            End Try
        End Function
    End Class
End Namespace
