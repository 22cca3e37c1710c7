' Provides the business layer for the invoice-cancellation book. It describes the book and its
' field template for the eBook framework, and it creates or refreshes a query report for pending
' cancellations. Almost every other method passes straight through to the one
' CLS_FacturasCancelacion_DAL instance that the constructor creates. That instance is the only
' shared state, and ConnectionString reads and writes through it, so the connection should be set
' on this object before any data method is called. Each wrapper catches any failure and rethrows a
' plain Exception whose message is prefixed with a method label. File attachments go through the
' eBook file services, and the book is looked up each time by the BookName constant.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.[GLOBAL]

Namespace BusinessLayer
Public Class CLS_FacturasCancelacion_BAL
    ''' <summary>
    ''' Copied into the template's Version in GetBookStructure, so it is the version the eBook
    ''' framework sees for this book's template.
    ''' </summary>
    Public Const TemplateVersion As String = "1.0.1.2"
    ''' <summary>
    ''' Used three ways: as the book name, as the template description, and as the lookup key in
    ''' SaveFile and GetFile. Changing it makes those lookups look for a different book.
    ''' </summary>
    Public Const BookName As String = "eFactCancelacion"

    ''' <summary>
    ''' A public field, so callers can replace the data-access object. ConnectionString and every
    ''' wrapper dereference it without a check, so it must never be left as Nothing.
    ''' </summary>
    Public FacturasCancelacionDAL As CLS_FacturasCancelacion_DAL

    ''' <summary>
    ''' Has no backing field of its own; both accessors forward to the data-access object, so the
    ''' value always matches what the DAL uses.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return FacturasCancelacionDAL.ConnectionString
        End Get
        Set(value As String)
            FacturasCancelacionDAL.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Creates the data-access object immediately, so ConnectionString can be assigned right after
    ''' construction without a NullReferenceException.
    ''' </summary>
    Public Sub New()
        FacturasCancelacionDAL = New CLS_FacturasCancelacion_DAL()
    End Sub

    ''' <summary>
    ''' Combines three parts into one CLS_BookStructure: book metadata (name, description, active
    ''' status), a template stamped with TemplateVersion, and the field list from GetTemplateFields.
    ''' AssemblyName and the display title are passed through unchanged.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure
        Try
            Dim bookInfo As New eBook.EntityObjects.CLS_BookInfo

            With bookInfo
                .Name = BookName
                .Description = "Book de cancelacion de facturas"
                .Status = eBook.EntityObjects.CLS_BookInfo.eStatus.Activo
            End With

            Dim template As New eBook.BusinessLayer.CLS_Template

            With template
                .Version = TemplateVersion
                .Description = BookName
                ' Fields are rebuilt on every call, so the template always reflects the current
                ' GetTemplateFields definitions, including the help lookup done for MotivoSAT.
                .Fields = GetTemplateFields()
            End With

            Return New eBook.BusinessLayer.CLS_BookStructure(AssemblyName, bookInfo, "Book Cancelacion de Facturas", template)

        Catch ex As Exception
            ' Any failure here, including one raised while building the fields, reaches the caller
            ' as a plain Exception with "GetBookStructure: " before the original message.
            Throw New Exception(String.Format("GetBookStructure: {0} ", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Builds the ordered field collection for the book template. A run of fields with SectionType
    ''' "E" comes first, then six fields with SectionType "D" whose names end in an underscore. The
    ''' method has no Try block, so an exception from the MotivoSAT help lookup propagates directly
    ''' to the caller.
    ''' </summary>
    Public Function GetTemplateFields() As eBook.BusinessLayer.CLS_Template_Field_Collection
        Dim FieldsTemplate As New eBook.BusinessLayer.CLS_Template_Field_Collection
        ' One variable is reused for every field. After each Add it is pointed at a fresh
        ' instance, so every entry in the collection is a separate object.
        Dim LField As New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            ' Fields without a Length assignment, such as this one, keep whatever default
            ' CLS_Template_Fields gives them.
            .FieldType = "NUMERO"
            .FieldName = "Tipo"
            .Description = "Tipo"
            .Coord_X = 5
            .Coord_Y = 5
            .Width = 112
            .TabIndex = 0
        End With

        ' Assigning a new instance after Add matters because the collection holds the reference.
        ' Reusing the same object would make every entry show the last field's settings.
        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "TEXTO"
            .FieldName = "RFCEmisor"
            .Description = "RFC Emisor"
            .Coord_X = 5
            .Coord_Y = 26
            .Width = 112
            .TabIndex = 4
            ' Length caps the stored text size for this field at 20 characters.
            .Length = 20
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "TEXTO"
            .FieldName = "RFCReceptor"
            .Description = "RFC Receptor"
            .Coord_X = 5
            .Coord_Y = 47
            .Width = 112
            .TabIndex = 8
            .Length = 20
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "TEXTO"
            .FieldName = "EmailEmisor"
            .Description = "Email Emisor"
            .Coord_X = 5
            .Coord_Y = 68
            .Width = 112
            .TabIndex = 12
            ' Length 500 matches the width that UpdateFields applies to the EmailEmisor column of
            ' the header table.
            .Length = 500
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "TEXTO"
            .FieldName = "EmailReceptor"
            .Description = "Email Receptor"
            .Coord_X = 5
            .Coord_Y = 89
            .Width = 112
            .TabIndex = 16
            ' Also 500, matching the second AlterColumnVarchar call in UpdateFields.
            .Length = 500
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "TEXTO"
            .FieldName = "UUID"
            .Description = "UUID"
            .Coord_X = 5
            .Coord_Y = 110
            .Width = 112
            .TabIndex = 20
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "TEXTO"
            .FieldName = "FolioSerie"
            .Description = "Folio Serie"
            .Coord_X = 5
            .Coord_Y = 131
            .Width = 112
            .TabIndex = 24
            .Length = 20
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "TEXTO"
            .FieldName = "FolioNumber"
            .Description = "Folio Number"
            .Coord_X = 5
            .Coord_Y = 152
            .Width = 112
            .TabIndex = 28
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "TEXTO"
            .FieldName = "TipoComprobante"
            .Description = "Tipo Comprobante"
            .Coord_X = 5
            .Coord_Y = 173
            .Width = 112
            .TabIndex = 32
            .Length = 10
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            ' FECHA is the date field type; FechaEmision, FechaCancelacion and FechaSolicitud use
            ' the same type.
            .FieldType = "FECHA"
            .FieldName = "FechaEmision"
            .Description = "Fecha Emisión"
            .Coord_X = 5
            .Coord_Y = 194
            .Width = 112
            .TabIndex = 36
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "NUMERO"
            .FieldName = "Total"
            .Description = "Total"
            .Coord_X = 5
            .Coord_Y = 215
            .Width = 112
            .TabIndex = 40
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "NUMERO"
            ' Stored with the NUMERO type, while the separate Estatus field further down is TEXTO
            ' with Length 100.
            .FieldName = "EstatusCancelacion"
            .Description = "Estatus Cancelación"
            .Coord_X = 5
            .Coord_Y = 236
            .Width = 112
            .TabIndex = 44
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "FECHA"
            .FieldName = "FechaCancelacion"
            .Description = "Fecha Cancelación"
            .Coord_X = 5
            .Coord_Y = 257
            .Width = 112
            .TabIndex = 48
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "FECHA"
            .FieldName = "FechaSolicitud"
            .Description = "Fecha Solicitud"
            .Coord_X = 5
            .Coord_Y = 278
            .Width = 112
            .TabIndex = 52
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "NUMERO"
            ' These four NUMERO fields hold book and row identifiers; the names suggest links to
            ' comprobante and operation records, but the code does not show that.
            .FieldName = "ComprobanteBookId"
            .Description = "ComprobanteBookId"
            .Coord_X = 5
            .Coord_Y = 299
            .Width = 112
            .TabIndex = 56
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "NUMERO"
            .FieldName = "ComprobanteId"
            .Description = "ComprobanteId"
            .Coord_X = 5
            .Coord_Y = 320
            .Width = 112
            .TabIndex = 60
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "NUMERO"
            .FieldName = "OperacionBookId"
            .Description = "OperacionBookId"
            .Coord_X = 5
            .Coord_Y = 341
            .Width = 112
            .TabIndex = 64
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "NUMERO"
            .FieldName = "OperacionId"
            .Description = "OperacionId"
            .Coord_X = 5
            .Coord_Y = 362
            .Width = 112
            .TabIndex = 68
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "TEXTO"
            .FieldName = "EmisorRazonSocial"
            .Description = "Emisor Razon Social"
            .Coord_X = 5
            .Coord_Y = 26
            .Width = 112
            .TabIndex = 72
            .Length = 200
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "TEXTO"
            .FieldName = "ReceptorRazonSocial"
            .Description = "Receptor Razon Social"
            .Coord_X = 5
            .Coord_Y = 26
            .Width = 112
            .TabIndex = 76
            .Length = 200
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "TEXTO"
            .FieldName = "MotivoCancelacion"
            .Description = "Motivo Cancelacion"
            .Coord_X = 5
            .Coord_Y = 26
            .Width = 112
            .TabIndex = 80
            .Length = 200
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "TEXTO"
            .FieldName = "Estatus"
            .Description = "Estatus"
            .Coord_X = 5
            .Coord_Y = 26
            .Width = 112
            .TabIndex = 4
            .Length = 100
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "TEXTO"
            .FieldName = "UsuarioEstatus"
            .Description = "UsuarioEstatus"
            .Coord_X = 5
            .Coord_Y = 26
            .Width = 112
            .TabIndex = 84
            .Length = 100
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "TEXTO"
            .FieldName = "MotivoSAT"
            .Description = "Motivo SAT"
            .Coord_X = 5
            .Coord_Y = 46
            .Width = 112
            .TabIndex = 88
            .Length = 100
            ' HelpId is fetched from CLS_CFDIMotivoCancelacionDAL each time the template is built.
            ' Building the template therefore performs that data call, and any failure there
            ' aborts the whole field list.
            .HelpId = New CLS_CFDIMotivoCancelacionDAL().GetMotivoCancelacionHelp()
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "TEXTO"
            .FieldName = "FolioSustitucion"
            .Description = "Folio Sustitucion"
            .Coord_X = 5
            .Coord_Y = 66
            .Width = 112
            .TabIndex = 92
            .Length = 100
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            ' ARCHIVO marks a file field. SaveFile and GetFile attach and read files under section
            ' "E" with a FieldName such as this one, keyed by the row id.
            .FieldType = "ARCHIVO"
            .FieldName = "AcuseCancelacionSolicitud"
            .Description = "Acuse Solicitud"
            .Coord_X = 5
            .Coord_Y = 396
            .Width = 112
            .TabIndex = 4
            .Length = 200
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "ARCHIVO"
            .FieldName = "AcuseCancelacionFinal"
            .Description = "Acuse Final"
            .Coord_X = 5
            .Coord_Y = 426
            .Width = 112
            .TabIndex = 4
            .Length = 200
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "FECHA"
            .FieldName = "FechaSolicitudCancelacion"
            .Description = "Fecha Solicitud Cancelacion"
            .Coord_X = 5
            .Coord_Y = 456
            .Width = 112
            ' TabIndex values are not unique or strictly ordered across the list. For example, 4
            ' appears on several fields, and 59 and 63 fall between the steps of four used by
            ' earlier fields.
            .TabIndex = 59
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "E"
            .FieldType = "NUMERO"
            .FieldName = "EsCancelable"
            .Description = "Es Cancelable"
            .Coord_X = 5
            .Coord_Y = 486
            .Width = 112
            .Length = 100
            .TabIndex = 63
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            ' The remaining fields use SectionType "D", and their names carry a trailing
            ' underscore that sets them apart from the "E" fields with similar names, such as
            ' FolioSerie_ and FolioSerie.
            .SectionType = "D"
            .FieldType = "FECHA"
            .FieldName = "FechaConsulta_"
            .Description = "Fecha de consulta"
            .Coord_X = 5
            .Coord_Y = 383
            .Width = 112
            .TabIndex = 44
            ' DefaultValue "HOY" is passed to the eBook framework as is; how it is interpreted is
            ' decided there.
            .DefaultValue = "HOY"
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "D"
            .FieldType = "TEXTO"
            .FieldName = "Usuario_"
            .Description = "Usuario"
            .Coord_X = 5
            .Coord_Y = 404
            .Width = 112
            .TabIndex = 48
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "D"
            .FieldType = "TEXTO"
            .FieldName = "FolioSerie_"
            .Description = "Folio Serie"
            .Coord_X = 5
            .Coord_Y = 425
            .Width = 112
            .TabIndex = 52
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "D"
            .FieldType = "TEXTO"
            .FieldName = "FolioNumber_"
            .Description = "Folio"
            .Coord_X = 5
            .Coord_Y = 425
            .Width = 112
            .TabIndex = 56
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "D"
            .FieldType = "TEXTO"
            .FieldName = "UUID_"
            .Description = "UUID"
            .Coord_X = 5
            .Coord_Y = 446
            .Width = 112
            .TabIndex = 60
        End With

        FieldsTemplate.Add(LField)
        LField = New eBook.BusinessLayer.CLS_Template_Fields

        With LField
            .SectionType = "D"
            .FieldType = "NUMERO"
            .FieldName = "PSECFDI_"
            .Description = "PSECFDI"
            .Coord_X = 5
            .Coord_Y = 450
            .Width = 112
            .TabIndex = 64
        End With

        FieldsTemplate.Add(LField)

        ' The caller receives the fields in insertion order: all "E" fields first, then the six
        ' "D" fields.
        Return FieldsTemplate
    End Function

    ''' <summary>
    ''' Loads one record by Id through the DAL; the DAL decides what is returned when no row
    ''' matches.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_FacturasCancelacion_Info
        Try
            Return FacturasCancelacionDAL.GetEntityObject(Id)
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns the DAL's value unchanged, as a String.
    ''' </summary>
    Public Function GetLastVerify() As String
        Try
            Return FacturasCancelacionDAL.GetLastVerify()
        Catch ex As Exception
            Throw New Exception(String.Format("GetLastVerify: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' The parameterless overload returns whatever the DAL's unfiltered query produces.
    ''' </summary>
    Public Function GetEntityObjects() As List(Of CLS_FacturasCancelacion_Info)
        Try
            Return FacturasCancelacionDAL.GetEntityObjects()
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObjects: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Filters by cancellation type only; the three GetEntityObjects overloads share the same error
    ''' label.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion) As List(Of CLS_FacturasCancelacion_Info)
        Try
            Return FacturasCancelacionDAL.GetEntityObjects(Tipo)
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObjects: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Horas defaults to 0 and goes to the DAL unchanged, so how 0 or negative values are treated
    ''' is decided there.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion, Optional Horas As Integer = 0) As List(Of CLS_FacturasCancelacion_Info)
        Try
            Return FacturasCancelacionDAL.GetEntityObjects(Tipo, EstatusCancelacion, Horas)
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObjects: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Passes the UUID list, type and status straight to the DAL; an empty or Nothing list is not
    ''' handled here.
    ''' </summary>
    Public Function GetCancelacionesInfo(ByVal ListUUID As List(Of String), Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, ByVal EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion) As List(Of CLS_FacturasCancelacion_Info)
        Try
            Return FacturasCancelacionDAL.GetCancelacionesInfo(ListUUID, Tipo, EstatusCancelacion)
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesInfo: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Maps a DataRow that is already loaded into an entity through the DAL, without a database
    ''' query.
    ''' </summary>
    Public Function GetEntityObject(ByVal EntityRow As DataRow) As CLS_FacturasCancelacion_Info
        Try
            Return FacturasCancelacionDAL.GetEntityObject(EntityRow)
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Chooses between insert and update using Id alone. Id = 0 means a new record and calls
    ''' Insert. Any other Id, including negatives, calls Update. The Integer result is whatever the
    ''' DAL returns.
    ''' </summary>
    Public Function Save(ByVal EntityObject As CLS_FacturasCancelacion_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then
                With EntityObject
                    ' Example: an object with Id 0 goes to Insert; the same object with Id 15 goes
                    ' to Update.
                    If .Id = 0 Then
                        Return FacturasCancelacionDAL.Insert(EntityObject)
                    Else
                        Return FacturasCancelacionDAL.Update(EntityObject)
                    End If
                End With
            Else
                ' This exception is raised inside the Try, so the Catch below wraps it and the
                ' caller sees "Save: No recibí el parámetro correcto para guardar los datos.".
                Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Save: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' No As clause is given, so the return type is Object, and the DAL's result is returned
    ''' untyped.
    ''' </summary>
    Public Function UpdateEstatusCancelacion(CancelacionInfo As CLS_FacturasCancelacion_Info)
        Try
            Return FacturasCancelacionDAL.UpdateEstatusCancelacion(CancelacionInfo)
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateEstatusCancelacion: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns typed entities for the date range and comprobante type, while GetComprobantesByDate
    ''' returns the same kind of query as a DataTable.
    ''' </summary>
    Public Function GetComprobantesByRangeDate(ByVal dInicio As Date, dFinal As Date, ByVal tipoComprobante As Integer) As List(Of CLS_FacturasCancelacion_Info)
        Try
            Return FacturasCancelacionDAL.GetComprobantesByRangeDate(dInicio, dFinal, tipoComprobante)
        Catch ex As Exception
            Throw New Exception(String.Format("GetComprobantesByRangeDate: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' The date bounds and tipoComprobante go to the DAL unchanged; inclusivity of the range is
    ''' decided there.
    ''' </summary>
    Public Function GetComprobantesByDate(ByVal dInicio As Date, dFinal As Date, ByVal tipoComprobante As Integer) As DataTable
        Try
            Return FacturasCancelacionDAL.GetComprobantesByDate(dInicio, dFinal, tipoComprobante)
        Catch ex As Exception
            Throw New Exception(String.Format("GetComprobantesByRangeDate: {0}", ex.Message))
        End Try
    End Function

    Public Function GetCancelacionesPendientes(ByVal Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, Optional LoadOnlyInProcess As Boolean = False) As DataTable
        Try
            Return FacturasCancelacionDAL.GetCancelacionesPendientes(Tipo, LoadOnlyInProcess)
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesPendientes: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Adds a list of classification strings to the pending-cancellation query; the DAL decides how
    ''' an empty list is treated.
    ''' </summary>
    Public Function GetCancelacionesPendientesPorClasificacion(ByVal Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, ByVal Clasificaciones As List(Of String), Optional LoadOnlyInProcess As Boolean = False) As DataTable
        Try
            Return FacturasCancelacionDAL.GetCancelacionesPendientesPorClasificacion(Tipo, Clasificaciones, LoadOnlyInProcess)
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesPendientesPorClasificacion: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns a DataTable for the given UUIDs; there is no local check on the list.
    ''' </summary>
    Public Function GetCancelaciones(ByVal ListUUID As List(Of String)) As DataTable
        Try
            Return FacturasCancelacionDAL.GetCancelaciones(ListUUID)
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelaciones: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' This wrapper's name omits "RFC", but it calls the DAL method
    ''' GetCancelacionesPorResponderSinRFCEmisor.
    ''' </summary>
    Public Function GetCancelacionesPorResponderSinEmisor() As List(Of CLS_FacturasCancelacion_Info)
        Try
            Return FacturasCancelacionDAL.GetCancelacionesPorResponderSinRFCEmisor()
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesPorResponderSinRFCEmisor: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same label in the error message as the wrapper above, so the two are told apart only by the
    ''' stack trace or the context of the call.
    ''' </summary>
    Public Function GetCancelacionesPorResponderSinRFCEmisorConEstatusEnProceso() As List(Of CLS_FacturasCancelacion_Info)
        Try
            Return FacturasCancelacionDAL.GetCancelacionesPorResponderSinRFCEmisorConEstatusEnProceso()
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesPorResponderSinRFCEmisor: {0}", ex.Message))
        End Try
    End Function

    Public Function GetCancelacionesPorResponderSinSerieYFolioConEstatusEnProceso() As List(Of CLS_FacturasCancelacion_Info)
        Try
            Return FacturasCancelacionDAL.GetCancelacionesPorResponderSinSerieYFolioConEstatusEnProceso()
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesPorResponderSinSerieYFolioConEstatusEnProceso: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Fetches detail rows for a list of record Ids as a DataTable.
    ''' </summary>
    Public Function GetCancelacionesDetails(ByVal Ids As List(Of Integer)) As DataTable
        Try
            Return FacturasCancelacionDAL.GetCancelacionesDetails(Ids)
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesDetails: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' True or False comes entirely from the DAL's lookup by UUID.
    ''' </summary>
    Public Function ExisteComprobante(ByVal UUID As String) As Boolean
        Try
            Return FacturasCancelacionDAL.ExisteComprobante(UUID)
        Catch ex As Exception
            Throw New Exception(String.Format("ExisteComprobante: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Looks up a single cancellation by UUID; whether Nothing is returned when none is found is
    ''' decided by the DAL.
    ''' </summary>
    Public Function GetCancelacionInfo(ByVal UUID As String) As CLS_FacturasCancelacion_Info
        Try
            Return FacturasCancelacionDAL.GetCancelacionInfo(UUID)
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionInfo: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Widens the two email columns of the header table to varchar(500), matching the template
    ''' Lengths. The calls run in order, so if the first fails, the second is not attempted.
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
    ''' Returns the DAL's Integer result from creating the pending-cancellations stored procedure.
    ''' </summary>
    Public Function CreateStoredProcedureCancelacionesPendientes() As Integer
        Try
            Return FacturasCancelacionDAL.CreateStoredProcedureCancelacionesPendientes()
        Catch ex As Exception
            Throw New Exception(String.Format("CreateStoredProcedureCancelacionesPendientes: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Shared, so it needs no instance or connection setup here. It loads the report by name,
    ''' reuses it if it exists, and overwrites its metadata and SQL with the embedded resource
    ''' script. It then defines three filters and saves only when ActualizarPorChk is True. It has
    ''' no Try block, so errors propagate unwrapped.
    ''' </summary>
    Public Shared Function GetOrCreateReportCancelacionesPendientes() As Integer
        Dim result As Integer = 0
        ' The SQL text comes from the project's embedded resources, so changing the report query
        ' means changing that resource.
        Dim lscr_CancelacionesPendientes As String = My.Resources.scr_CancelaNET_CancelacionesPendientes.ToString()

        ' Layer de reportes
        Dim lCLS_ReportBAL As New eBook.BusinessLayer.CLS_ReportBAL()
        Dim lCLS_Report As eBook.EntityObjects.CLS_ReportInfo = lCLS_ReportBAL.GetReport("CancelaNet_CancelacionesPendientes")

        ' A missing report and one with a non-positive Id are both treated as absent, and a new
        ' CLS_ReportInfo is built in place of either.
        If lCLS_Report Is Nothing OrElse lCLS_Report.Id <= 0 Then
            lCLS_Report = New eBook.EntityObjects.CLS_ReportInfo()
        End If

        With lCLS_Report
            ' Same name as the lookup above; if it changes, later calls will not find the stored
            ' report and will build a new one.
            .Name = "CancelaNet_CancelacionesPendientes"
            .Description = "Cancelaciones pendientes"
            .ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.Query
            .SQLStatement = lscr_CancelacionesPendientes

            'Filtros
            Dim listFilter As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim filterO1 As New eBook.EntityObjects.CLS_ReportQuestionInfo
            Dim filterO2 As New eBook.EntityObjects.CLS_ReportQuestionInfo
            Dim filterO3 As New eBook.EntityObjects.CLS_ReportQuestionInfo

            With filterO1
                ' The three filter names must match the parameter placeholders used by the
                ' resource SQL script.
                .FilterName = "@TIPO"
                .FilterPrompt = "Tipo"
                .FieldType = "NUMERO"
                .CompareOperator = "="
            End With

            listFilter.Add(filterO1)

            With filterO2
                .FilterName = "@ONLYINPROCESS"
                .FilterPrompt = "Solo en proceso"
                .FieldType = "NUMERO"
                .CompareOperator = "="
            End With

            listFilter.Add(filterO2)

            With filterO3
                ' @UUIDS is a single TEXTO filter; the script receives the UUID list as one
                ' string.
                .FilterName = "@UUIDS"
                .FilterPrompt = "Lista de UUIDs"
                .FieldType = "TEXTO"
                .CompareOperator = "="
            End With

            listFilter.Add(filterO3)

            ' Nothing is written unless the report's ActualizarPorChk is True. An existing report
            ' with that flag off keeps its stored definition, and the changes made above stay only
            ' in memory.
            If (lCLS_Report.ActualizarPorChk) Then
                result = lCLS_ReportBAL.Save(lCLS_Report, listFilter)
            End If

            ' A positive Id wins over the Save result. For example, an existing report with Id 12
            ' returns 12 whether or not it was saved. A new report returns Save's result if its Id
            ' was not updated, or 0 if Save was skipped.
            If .Id > 0 Then
                result = lCLS_Report.Id
            Else
                result = result
            End If
        End With

        Return result
    End Function

    ''' <summary>
    ''' Attaches a file to one row of this book. FieldName should be one of the ARCHIVO fields, and
    ''' AcuseId is the row id. If no book named BookName exists, the method returns without saving
    ''' and without an error.
    ''' </summary>
    Public Sub SaveFile(ByVal AcuseId As Integer, ByVal FileName As String, ByVal FieldName As String, ByVal FileData As Byte())
        Try
            Dim BookBAL As New eBook.BusinessLayer.CLS_Book
            Dim book As eBook.EntityObjects.CLS_BookInfo = BookBAL.GetBook(BookName)

            If book IsNot Nothing Then
                Dim FileAttach As New eBook.EntityObjects.CLS_FileFieldAttachInfo

                With FileAttach
                    .FileName = FileName
                    ' Reading FileData.Length raises an exception when FileData is Nothing; the
                    ' Catch then reports it with the "SaveFile:" prefix.
                    .FileSize = FileData.Length
                    .FileData = FileData
                    ' ContentType is always ".pdf", whatever the file name or content.
                    .ContentType = ".pdf"
                    .BookId = book.Id
                    ' Section "E" matches the section of the ARCHIVO fields in the template and
                    ' the section that GetFile reads from.
                    .SectionType = "E"
                    .FieldName = FieldName
                    .RowId = AcuseId
                    ' The initials come from the global gUsuario, so a user context must be set
                    ' before this is called.
                    .UserInitials = gUsuario.Iniciales
                    .UploadDate = Date.Now
                End With

                Dim FileBAL As New eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
                FileBAL.Save(FileAttach)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("SaveFile:{0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the stored file for a row and field, writes it into a Temp folder, and returns its
    ''' full path. It returns String.Empty when no file name is stored. If the book is not found,
    ''' book.Id raises an exception, which is reported with the "GetFile:" prefix.
    ''' </summary>
    Public Function GetFile(ByVal Id As Integer, ByVal FieldName As String) As String
        Try
            Dim BookBAL As New eBook.BusinessLayer.CLS_Book
            Dim book As eBook.EntityObjects.CLS_BookInfo = BookBAL.GetBook(BookName)

            Dim FileBAL As New eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
            ' The stored file name is checked first, so the file data is read only when an
            ' attachment exists.
            Dim FileName As String = FileBAL.GetFileName(book.Id, "E", Id, FieldName)
            If Not String.IsNullOrEmpty(FileName) Then

                Dim FileData As Byte() = FileBAL.GetFileData(book.Id, "E", Id, FieldName)

                ' Temp is resolved against the process's current working directory, not the
                ' application folder, so the path depends on how the process was started.
                Dim TempPath As String = IO.Path.Combine(Environment.CurrentDirectory, "Temp")
                Dim FullFileName As String = IO.Path.Combine(TempPath, FileName)

                ' Creates the folder on first use, so WriteFile always has a parent directory to
                ' write into.
                If Not IO.Directory.Exists(TempPath) Then
                    IO.Directory.CreateDirectory(TempPath)
                End If

                ' The file keeps its stored name, so two attachments with the same name are
                ' written to the same path in Temp.
                LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(FullFileName, FileData)

                ' The caller receives a local path to a copy of the file; the copy is not removed
                ' here.
                Return FullFileName
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetFile:{0}", ex.Message))
        End Try
    End Function
End Class
End Namespace
