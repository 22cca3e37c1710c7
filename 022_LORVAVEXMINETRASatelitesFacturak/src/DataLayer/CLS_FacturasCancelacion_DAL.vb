' Reads and writes invoice cancellation requests kept as one header row and any number of detail
' rows, in tables whose names are looked up from the book name at construction. Most readers build
' a SELECT on the header table, turn each row into an entity by copying columns onto same-named
' properties through reflection, and then run one query per header on the detail table to fill its
' Details list. Insert and Update go the other way: reflection turns the entity and its details
' into name/value/type lists for the shared book functions. The remaining members filter by UUID,
' classification, company RFC or date range, and some return raw DataTables. Every method rethrows
' failures as a new exception whose message starts with the method label.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BOOKS
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace DataLayer
''' <summary>
''' Data access for the eFactCancelacion book; one instance holds the connection string and resolved
''' table names that every query method uses.
''' </summary>
Public Class CLS_FacturasCancelacion_DAL

    ''' <summary>
    ''' Key passed both to the master lookup for table names and to the shared book insert/update
    ''' functions, so these always act on the same book.
    ''' </summary>
    Public Const BookName As String = "eFactCancelacion"
    ''' <summary>
    ''' Resolved by the constructor; most header readers check it is non-empty before querying and
    ''' otherwise throw a message naming the book.
    ''' </summary>
    Public HeaderTableName As String
    Public DetailTableName As String

    ''' <summary>
    ''' Master-table helper created in the constructor with this instance's connection string; it
    ''' resolves the header and detail table names for a book.
    ''' </summary>
    Public MaestraDAL As CLS_MAESTRA
    Public Property ConnectionString As String

    ''' <summary>
    ''' Only appears in the error message of GetLastVerify; nothing in this class assigns it, so it
    ''' stays an empty string.
    ''' </summary>
    Private path As String = String.Empty
    ''' <summary>
    ''' Setup happens only when the global system connection string is present; otherwise
    ''' ConnectionString, MaestraDAL and both table names stay Nothing, and header readers that
    ''' check HeaderTableName will throw.
    ''' </summary>
    Sub New()
        ' Table names are resolved once here, so a book whose tables change after construction
        ' needs a new instance.
        If (Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString)) Then
            Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            MaestraDAL = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Me.HeaderTableName = MaestraDAL.GetHeaderTableName(BookName)
            Me.DetailTableName = MaestraDAL.GetDetailTableName(BookName)
        End If
    End Sub
#Region "Metodos Generales"

    ''' <summary>
    ''' Loads one request by its NUM_DOC key together with its detail rows; returns Nothing when no
    ''' header matches.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As EntityObjects.CLS_FacturasCancelacion_Info
        Try
            If (Not String.IsNullOrEmpty(Me.HeaderTableName)) Then
                ' The NUM_DOC > 0 condition means an Id of 0 or below never matches, so such a
                ' call returns Nothing instead of throwing.
                Dim sSQL As String = String.Format("Select top 1 * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", Me.HeaderTableName, Id)
                Dim dtable As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                If dtable IsNot Nothing AndAlso dtable.Rows.Count > 0 Then
                    Dim _entityObjectInfo As EntityObjects.CLS_FacturasCancelacion_Info = Me.GetEntityObject(dtable.Rows(0))
                    If _entityObjectInfo IsNot Nothing Then
                        sSQL = String.Format("select * from {0} where NUM_DOC = {1}", Me.DetailTableName, Id)
                        Dim dtableDetail As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                        If dtableDetail IsNot Nothing AndAlso dtableDetail.Rows.Count > 0 Then
                            ' Details is created only when detail rows exist, so a request with no
                            ' detail rows keeps whatever Details value the entity starts with
                            ' rather than an empty list.
                            _entityObjectInfo.Details = New List(Of EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo)
                            For Each row As DataRow In dtableDetail.Rows
                                _entityObjectInfo.Details.Add(Me.GetEntityObjectDetails(row))
                            Next
                        End If
                    End If
                    ' Returned even if the mapper gave Nothing, though with a non-null row it
                    ' always builds an entity.
                    Return _entityObjectInfo
                End If
            Else
                ' This throw is caught by the Catch below and wrapped again, so the caller sees
                ' e.g. "GetEntityObject: No se ha cargado el nombre de la tabla encabezado del
                ' book <eFactCancelacion>".
                Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
            End If
            ' Reached when the header query returns no rows or a null table.
            Return Nothing
        Catch ex As Exception
            ' Only the message is carried into the new exception, so callers get the method label
            ' plus the original text.
            Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Loads every header with NUM_DOC &gt; 0 and its details; an empty result gives Nothing rather
    ''' than an empty list, so callers must test for Nothing.
    ''' </summary>
    Public Function GetEntityObjects() As List(Of EntityObjects.CLS_FacturasCancelacion_Info)
        Try
            If (Not String.IsNullOrEmpty(Me.HeaderTableName)) Then
                ' One query for headers, then one extra detail query per header below, so N
                ' headers cost N + 1 round trips.
                Dim sSQL As String = String.Format("Select * from {0} where NUM_DOC >0", Me.HeaderTableName)
                Dim dtable As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                If dtable IsNot Nothing AndAlso dtable.Rows.Count > 0 Then
                    Dim list As New List(Of EntityObjects.CLS_FacturasCancelacion_Info)
                    For Each row As DataRow In dtable.Rows
                        Dim _entityObjectInfo As EntityObjects.CLS_FacturasCancelacion_Info = Me.GetEntityObject(row)
                        If _entityObjectInfo IsNot Nothing Then
                            ' The entity Id came from the row's NUM_DOC column in
                            ' GetEntityObject(DataRow), which links the header to its detail rows.
                            sSQL = String.Format("select * from {0} where NUM_DOC = {1}", Me.DetailTableName, _entityObjectInfo.Id)
                            Dim dtableDetail As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                            If dtableDetail IsNot Nothing AndAlso dtableDetail.Rows.Count > 0 Then
                                _entityObjectInfo.Details = New List(Of EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo)
                                For Each drow As DataRow In dtableDetail.Rows
                                    _entityObjectInfo.Details.Add(Me.GetEntityObjectDetails(drow))
                                Next
                            End If
                        End If
                        ' Each header row produces one list entry, in the order the table returned
                        ' them.
                        list.Add(_entityObjectInfo)
                    Next
                    Return list
                End If
            Else
                Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
            End If
            ' Reached only when the header query gives no rows; an empty list is never returned.
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObjects: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same as the unfiltered overload but limited to one cancellation type, written into the SQL
    ''' as the enum's integer value.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Tipo As EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion) As List(Of EntityObjects.CLS_FacturasCancelacion_Info)
        Try
            If (Not String.IsNullOrEmpty(Me.HeaderTableName)) Then
                Dim Response As New List(Of EntityObjects.CLS_FacturasCancelacion_Info)
                ' For an enum member whose value is 2 the condition becomes "Tipo = 2".
                Dim sSQL As String = String.Format("Select * from {0} where NUM_DOC>0 and Tipo = {1}", Me.HeaderTableName, CInt(Tipo))
                Dim dtable As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                If dtable IsNot Nothing AndAlso dtable.Rows.Count > 0 Then
                    For Each row As DataRow In dtable.Rows
                        Dim _entityObjectInfo As EntityObjects.CLS_FacturasCancelacion_Info = Me.GetEntityObject(row)
                        If _entityObjectInfo IsNot Nothing Then
                            sSQL = String.Format("select * from {0} where NUM_DOC = {1}", Me.DetailTableName, _entityObjectInfo.Id)
                            Dim dtableDetail As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                            If dtableDetail IsNot Nothing AndAlso dtableDetail.Rows.Count > 0 Then
                                _entityObjectInfo.Details = New List(Of EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo)
                                For Each drow As DataRow In dtableDetail.Rows
                                    _entityObjectInfo.Details.Add(Me.GetEntityObjectDetails(drow))
                                Next
                            End If
                        End If
                        Response.Add(_entityObjectInfo)
                    Next
                    Return Response
                End If
            Else
                Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObjects: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Filters by type and cancellation status and, when Horas is positive, keeps only requests old
    ''' enough; empty results give Nothing.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Tipo As EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion, ByVal EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion, Optional ByVal Horas As Integer = 0) As List(Of EntityObjects.CLS_FacturasCancelacion_Info)
        Try
            If (Not String.IsNullOrEmpty(Me.HeaderTableName)) Then
                Dim Response As New List(Of EntityObjects.CLS_FacturasCancelacion_Info)
                Dim sFiltro As String = String.Empty
                ' Horas of 0 or below adds no time filter at all.
                If (Horas > 0) Then
                    sFiltro = String.Format("and FechaSolicitud <= DATEADD(hh,-{0},getdate())", Horas)
                End If
                ' With Horas = 24 the tail reads "and FechaSolicitud <=
                ' DATEADD(hh,-24,getdate())", keeping only requests made at least 24 hours before
                ' the server's current time.
                Dim sSQL As String = String.Format("Select * from {0} where NUM_DOC>0 and Tipo = {1} and EstatusCancelacion = {2} {3}", Me.HeaderTableName, CInt(Tipo), CInt(EstatusCancelacion), sFiltro)
                Dim dtable As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                If dtable IsNot Nothing AndAlso dtable.Rows.Count > 0 Then
                    For Each row As DataRow In dtable.Rows
                        Dim _entityObjectInfo As EntityObjects.CLS_FacturasCancelacion_Info = Me.GetEntityObject(row)
                        If _entityObjectInfo IsNot Nothing Then
                            sSQL = String.Format("select * from {0} where NUM_DOC = {1}", Me.DetailTableName, _entityObjectInfo.Id)
                            Dim dtableDetail As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                            If dtableDetail IsNot Nothing AndAlso dtableDetail.Rows.Count > 0 Then
                                _entityObjectInfo.Details = New List(Of EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo)
                                For Each drow As DataRow In dtableDetail.Rows
                                    _entityObjectInfo.Details.Add(Me.GetEntityObjectDetails(drow))
                                Next
                            End If
                        End If
                        Response.Add(_entityObjectInfo)
                    Next
                    Return Response
                End If
            Else
                Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObjects: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Maps one header row to an entity; used by every list and single-record reader in this class,
    ''' and returns Nothing for a null row.
    ''' </summary>
    Public Function GetEntityObject(ByVal EntityRow As DataRow) As EntityObjects.CLS_FacturasCancelacion_Info
        Try
            If EntityRow IsNot Nothing Then
                Dim Response As New EntityObjects.CLS_FacturasCancelacion_Info
                ' All public instance properties are candidates; a property is set only when a
                ' column with the same name exists and is not DBNull, so unmatched properties keep
                ' their defaults.
                Dim EntityProperties() As System.Reflection.PropertyInfo = Response.GetType.GetProperties()
                '
                If EntityRow.Table.Columns.Contains("NUM_DOC") AndAlso Not IsDBNull(EntityRow("NUM_DOC")) Then
                    ' NUM_DOC is the key column and has no same-named property, so it is copied
                    ' into Id explicitly before the generic loop.
                    Response.Id = EntityRow("NUM_DOC")
                End If
                ' Queries that select fewer columns, such as the fixed column lists further down,
                ' leave the missing properties at their defaults.
                For Each prop As Reflection.PropertyInfo In EntityProperties
                    If EntityRow.Table.Columns.Contains(prop.Name) AndAlso Not IsDBNull(EntityRow(prop.Name)) Then
                        ' CTypeDynamic converts the database value to the property's type at run
                        ' time; a value that cannot be converted throws and is rewrapped with the
                        ' "GetEntityObject" label.
                        Dim dValue As Object = CTypeDynamic(EntityRow(prop.Name), prop.PropertyType)
                        prop.SetValue(Response, dValue, Nothing)
                    End If
                Next
                Return Response
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same reflection mapping as the header version, applied to one detail row; its failures are
    ''' also labelled "GetEntityObject".
    ''' </summary>
    Public Function GetEntityObjectDetails(ByVal EntityRow As DataRow) As EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo
        Try
            If EntityRow IsNot Nothing Then
                Dim Response As New EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo
                Dim EntityProperties() As System.Reflection.PropertyInfo = Response.GetType.GetProperties()
                '
                If EntityRow.Table.Columns.Contains("idDet") AndAlso Not IsDBNull(EntityRow("idDet")) Then
                    Response.Id = EntityRow("idDet")
                End If
                For Each prop As Reflection.PropertyInfo In EntityProperties
                    If EntityRow.Table.Columns.Contains(prop.Name) AndAlso Not IsDBNull(EntityRow(prop.Name)) Then
                        Dim dValue As Object = CTypeDynamic(EntityRow(prop.Name), prop.PropertyType)
                        prop.SetValue(Response, dValue, Nothing)
                    End If
                Next
                Return Response
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Converts the entity and each of its details into field lists and hands them to the shared
    ''' book insert, returning that call's integer result.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As EntityObjects.CLS_FacturasCancelacion_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then
                Dim Detail As List(Of List(Of CLS_FieldValues)) = Nothing
                ' A null or empty Details list sends Nothing as the detail argument instead of an
                ' empty list.
                If (EntityObject.Details IsNot Nothing AndAlso EntityObject.Details.Count > 0) Then
                    Detail = New List(Of List(Of CLS_FieldValues))
                    For Each row As EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo In EntityObject.Details
                        Detail.Add(Me.GetFieldValues(row))
                    Next
                End If
                ' The header field list excludes Id and Details (see GetFieldValues), so the key
                ' is left to the book function.
                Return Functions.InsertinBook(BookName, Me.GetFieldValues(EntityObject), Detail, Me.ConnectionString)
            End If
            ' A null entity lands here; the Catch turns it into "Insert: No se recibió el
            ' parámetro correcto".
            Throw New Exception("No se recibió el parámetro correcto")
        Catch ex As Exception
            ' The message is written to the console before rethrowing, so it is visible even if a
            ' caller swallows the exception.
            Dim msg As String = String.Format("Insert: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Same conversion as Insert, but the entity's Id selects which book record is updated.
    ''' </summary>
    Public Function Update(ByVal EntityObject As EntityObjects.CLS_FacturasCancelacion_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then
                Dim Detail As List(Of List(Of CLS_FieldValues)) = Nothing
                If (EntityObject.Details IsNot Nothing AndAlso EntityObject.Details.Count > 0) Then
                    Detail = New List(Of List(Of CLS_FieldValues))
                    For Each row As EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo In EntityObject.Details
                        Detail.Add(Me.GetFieldValues(row))
                    Next
                End If
                ' Every non-null property goes into the update, so null properties are left out of
                ' the field list.
                Return Functions.UpdateinBook(BookName, Me.GetFieldValues(EntityObject), Detail, EntityObject.Id, Me.ConnectionString)
            End If
            Throw New Exception("No se recibió el parámetro correcto")
        Catch ex As Exception
            Dim msg As String = String.Format("Update: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Turns any object's readable properties into name/string-value/type triples for the book
    ''' functions; works for both header and detail entities.
    ''' </summary>
    Public Function GetFieldValues(ByVal EntityObject As Object) As List(Of CLS_FieldValues)
        Try
            Dim Response As New List(Of CLS_FieldValues)
            ' Earliest value a SQL Server datetime column accepts; dates before it are not sent.
            Dim _DEFAULTDATE As New Date(1753, 1, 1)
            Dim EntityProperties() As Reflection.PropertyInfo = EntityObject.GetType.GetProperties()
            '
            For Each prop As Reflection.PropertyInfo In EntityProperties
                ' Id is the record key and Details is a collection, so neither is written as a
                ' column.
                If prop.Name = "Id" Then
                    Continue For
                ElseIf prop.Name = "Details" Then
                    Continue For
                End If
                Dim value As Object = prop.GetValue(EntityObject, Nothing)
                If value IsNot Nothing Then
                    ' Starts as Texto, so any type not listed below, such as Decimal, is sent as
                    ' text.
                    Dim eFCValueType As FieldType = FieldType.Texto
                    ' Matches the exact runtime type of the boxed value, so for example an Integer
                    ' 5 becomes ("Name", "5", Numero) and True becomes ("Name", "True", SINO).
                    Select Case value.GetType
                        Case GetType(String)
                            eFCValueType = FieldType.Texto
                        Case GetType(Short), GetType(Integer), GetType(Long), GetType(Single), GetType(Double)
                            eFCValueType = FieldType.Numero
                        Case GetType(Boolean)
                            eFCValueType = FieldType.SINO
                        Case GetType(Date)
                            eFCValueType = FieldType.Fecha
                    End Select
                    ' Only Fecha values get an extra check here; the Texto case cannot see Nothing
                    ' because the outer If already removed it.
                    Select Case eFCValueType
                        Case FieldType.Texto
                            If value Is Nothing Then
                                Continue For
                            End If
                        Case FieldType.Fecha
                            ' A Date property left at its default of 0001-01-01 is below
                            ' 1753-01-01 and is skipped, so the column is not touched.
                            If value < _DEFAULTDATE Then
                                Continue For
                            End If
                    End Select
                    '    
                    Response.Add(New CLS_FieldValues(prop.Name, CStr(value), eFCValueType))
                End If
            Next
            ' Property order follows the reflection order of GetProperties, which .NET does not
            ' guarantee.
            Return Response
        Catch ex As Exception
            Throw New Exception(String.Format("GetFieldValues: {0}", ex.Message))
        End Try
    End Function

#End Region

#Region "Metodos Especificos"

    ''' <summary>
    ''' Writes only the status-related columns of one request, finding it by Id or, when Id is not
    ''' set, by UUID.
    ''' </summary>
    Public Function UpdateEstatusCancelacion(ByVal CancelacionInfo As EntityObjects.CLS_FacturasCancelacion_Info) As Integer
        Try
            If CancelacionInfo IsNot Nothing Then
                ' At least one key is required: an Id above zero, or a UUID with non-space text.
                If (CancelacionInfo.Id <= 0 AndAlso String.IsNullOrWhiteSpace(CancelacionInfo.UUID)) Then
                    Throw New Exception("No se recibieron los parámetros correctos. Se requiere el Id o el UUID")
                ElseIf (CancelacionInfo.Id <= 0 AndAlso Not String.IsNullOrWhiteSpace(CancelacionInfo.UUID)) Then
                    ' Single quotes in the UUID are doubled so the value stays one SQL string
                    ' literal, e.g. ab'c becomes 'ab''c'.
                    Dim sSQL As String = String.Format("select top 1 NUM_DOC from {0} where NUM_DOC>0 and {1} = '{2}'", Me.HeaderTableName, "UUID", CancelacionInfo.UUID.Replace("'", "''"))
                    ' The looked-up NUM_DOC is written back into the caller's object, so after the
                    ' call the entity carries the resolved Id.
                    CancelacionInfo.Id = CInt(SqlHelper.ExecuteScalar(sSQL, Me.ConnectionString))
                End If
                ' When the UUID lookup gives no Id above zero, no update is issued and the
                ' function returns Integer's default of 0.
                If (CancelacionInfo.Id > 0) Then
                    Dim FieldValues As New List(Of CLS_FieldValues)
                    Dim _DEFAULTDATE As New Date(1753, 1, 1)
                    With CancelacionInfo
                        FieldValues.Add(New CLS_FieldValues("EstatusCancelacion", CStr(CInt(.EstatusCancelacion)), FieldType.Numero))
                        ' FechaCancelacion is sent only when it is on or after 1753-01-01, so an
                        ' unset date leaves the stored value as it was.
                        If (.FechaCancelacion >= _DEFAULTDATE) Then
                            FieldValues.Add(New CLS_FieldValues("FechaCancelacion", CStr(.FechaCancelacion), FieldType.Fecha))
                        End If
                        ' Motivo and Estatus are sent as text even when empty, so they always
                        ' overwrite the stored values.
                        FieldValues.Add(New CLS_FieldValues("MotivoCancelacion", .MotivoCancelacion, FieldType.Texto))
                        FieldValues.Add(New CLS_FieldValues("Estatus", .Estatus, FieldType.Texto))
                        FieldValues.Add(New CLS_FieldValues("EsCancelable", CStr(CInt(.EsCancelable)), FieldType.Numero))
                    End With
                    ' Nothing is passed as detail, so only the header fields listed above are
                    ' updated.
                    Return Functions.UpdateinBook(BookName, FieldValues, Nothing, CancelacionInfo.Id, Me.ConnectionString)
                End If
            Else
                ' This exception and all others are reported with the "Update:" prefix, the same
                ' one used by Update.
                Throw New Exception("No se recibió el parámetro correcto")
            End If
        Catch ex As Exception
            ' Written to the console before rethrowing, like Insert and Update.
            Dim msg As String = String.Format("Update: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Returns pending cancellations of one type as a raw DataTable, either from a direct query or
    ''' from a stored procedure depending on the configured license serial.
    ''' </summary>
    Public Function GetCancelacionesPendientes(ByVal Tipo As EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion, Optional LoadOnlyInProcess As Boolean = False) As DataTable
        Try
            Dim Response As DataTable = Nothing
            ' Only when the license serial equals this literal is the table queried directly; for
            ' any other serial the stored procedure below supplies the rows.
            If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "LICENSE-SERIAL-PLACEHOLDER" Then
                Dim sFiltro As String = String.Empty
                If (LoadOnlyInProcess) Then
                    ' LoadOnlyInProcess narrows the direct query to EstatusCancelacion 6; in the
                    ' other branch the flag is passed to the procedure as 1 or 0.
                    sFiltro = String.Format(" and EstatusCancelacion = {0}", 6)
                End If
                ' Nullable numeric columns are wrapped in isnull(...,0), so Total,
                ' EstatusCancelacion and the Id columns never come back as DBNull from this query.
                Dim sSQL As String = "select NUM_DOC,Tipo,EmailEmisor,EmailReceptor,FechaEmision,FolioSerie,FolioNumber,TipoComprobante,RFCEmisor,RFCReceptor,UUID,isnull(Total,0) as Total,FechaSolicitud,FechaCancelacion,isnull(EstatusCancelacion,0) as EstatusCancelacion,isnull(OperacionId,0) as OperacionId,isnull(OperacionBookId,0) as OperacionBookId,isnull(ComprobanteId,0) as ComprobanteId,isnull(ComprobanteBookId,0) as ComprobanteBookId, EmisorRazonSocial, ReceptorRazonSocial, Estatus, UsuarioEstatus "
                sSQL += String.Format("from {0} where NUM_DOC>0 and Tipo = {1}{2}", Me.HeaderTableName, CInt(Tipo), sFiltro)
                Response = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
            Else
                ' An empty @UUIDS asks the procedure for no UUID filter as far as this call is
                ' concerned; GetCancelaciones fills it instead.
                Dim ht As New Hashtable()
                ht.Add("@TIPO", CInt(Tipo))
                ht.Add("@ONLYINPROCESS", If(LoadOnlyInProcess, 1, 0))
                ht.Add("@UUIDS", String.Empty)
                Response = SqlHelper.GetTableFromStoredProcedure("usp_RPT_CANCELANET_CANCELACIONESPENDIENTES", ht, Me.ConnectionString)
            End If
            '
            If (Response IsNot Nothing AndAlso Response.Columns.Count > 0) Then
                ' Column names are upper-cased and trailing spaces trimmed so both sources give
                ' the same names, e.g. EmailEmisor becomes EMAILEMISOR; callers must index columns
                ' by these upper-case names.
                For Each colum As DataColumn In Response.Columns
                    colum.ColumnName = colum.ColumnName.ToUpper.TrimEnd
                Next
            End If
            '
            Return Response
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesPendientes: {0}", ex.Message))
        End Try
    End Function

    ''' <param name="tipoComprobante">0 ingreso 1 egreso</param>
    ''' <returns>List(Of CLS_FacturasCancelacion_Info)</returns>
    Public Function GetComprobantesByRangeDate(ByVal dInicio As Date, ByVal dFinal As Date, ByVal tipoComprobante As Integer) As List(Of EntityObjects.CLS_FacturasCancelacion_Info)
        ' Loads requests where the company is issuer (tipoComprobante 0) or receiver (any other
        ' value) with FechaSolicitud in the given days, skipping one status, with details; empty
        ' results give Nothing.
        Try
            If (Not String.IsNullOrEmpty(Me.HeaderTableName)) Then
                Dim Response As New List(Of EntityObjects.CLS_FacturasCancelacion_Info)
                Dim aliasRFC As String = ""
                Dim compaBAL As New CLS_CompaniaBAL
                Dim compaInfo As CLS_CompaniaInfo = compaBAL.GetCompaniaInfo()
                ' With tipoComprobante = 0 and a company RFC of X this is "RFCEmisor='X'"; a null
                ' RFC becomes an empty string so the filter then matches blank RFCs.
                aliasRFC = $"{IIf(tipoComprobante = 0, "RFCEmisor", "RFCReceptor")}='{If(compaInfo.Rfc, String.Empty).Replace("'", "''")}'"
                ' The enum member is stored in an Integer so it prints as its number in the SQL
                ' text.
                Dim sEstatus As Integer = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso
                ' Both bounds go through dateadd(dd, datediff(dd, 0, x), 0), which truncates them
                ' to midnight; the end bound is the midnight after dFinal. For dInicio on day 1
                ' and dFinal on day 5, the range is day 1 00:00:00 up to, not including, day 6
                ' 00:00:00. The times in the format strings are dropped.
                ' Rows with status 6 are excluded.
                Dim sSQL As String = String.Format("Select * from {0} where NUM_DOC>0 AND EstatusCancelacion <> {5} AND {1} AND {2} >= dateadd(dd, datediff(dd, 0, '{3}'), 0) and {2} < dateadd(dd, datediff(dd, 0, '{4}') + 1, 0)", Me.HeaderTableName, aliasRFC, "FechaSolicitud", dInicio.ToString("yyyy-MM-dd 00:00:01"), dFinal.ToString("yyyy-MM-dd 23:59:59"), sEstatus)

                ' The final SQL is written to a text file in the current directory before running,
                ' so the last query issued can be inspected after a call.
                CLS_FileAccess.WriteTextFile(IO.Path.Combine(Environment.CurrentDirectory, "FacturasCancelacionRangoFecha.txt"), sSQL.ToString())
                Dim dtable As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                If dtable IsNot Nothing AndAlso dtable.Rows.Count > 0 Then
                    For Each row As DataRow In dtable.Rows
                        Dim _entityObjectInfo As EntityObjects.CLS_FacturasCancelacion_Info = Me.GetEntityObject(row)
                        If _entityObjectInfo IsNot Nothing Then
                            sSQL = String.Format("select * from {0} where NUM_DOC = {1}", Me.DetailTableName, _entityObjectInfo.Id)
                            ' Each detail query is written to its own text file before being run.
                            CLS_FileAccess.WriteTextFile(IO.Path.Combine(Environment.CurrentDirectory, "FacturasCancelacionRangoFechaDetalle.txt"), sSQL.ToString())
                            Dim dtableDetail As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                            If dtableDetail IsNot Nothing AndAlso dtableDetail.Rows.Count > 0 Then
                                _entityObjectInfo.Details = New List(Of EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo)
                                For Each drow As DataRow In dtableDetail.Rows
                                    _entityObjectInfo.Details.Add(Me.GetEntityObjectDetails(drow))
                                Next
                            End If
                        End If
                        Response.Add(_entityObjectInfo)
                    Next
                    Return Response
                End If
            Else
                Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetComprobantesByRangeDate: {0}", ex.Message))
        End Try
    End Function

    ''' <param name="tipoComprobante">0 ingreso 1 egreso</param>
    Public Function GetComprobantesByDate(ByVal dInicio As Date, ByVal dFinal As Date, ByVal tipoComprobante As Integer) As DataTable
        ' Returns the raw header rows for the company as issuer or receiver whose FechaEmision
        ' falls in the given days.
        Try
            If (Not String.IsNullOrEmpty(Me.HeaderTableName)) Then
                Dim sSQL As String

                Dim aliasRFC As String = ""
                Dim compaBAL As New CLS_CompaniaBAL
                Dim compaInfo As CLS_CompaniaInfo = compaBAL.GetCompaniaInfo()
                ' Built the same way as in GetComprobantesByRangeDate, so tipoComprobante 0
                ' filters on RFCEmisor and any other value on RFCReceptor.
                aliasRFC = $"{IIf(tipoComprobante = 0, "RFCEmisor", "RFCReceptor")}='{If(compaInfo.Rfc, String.Empty).Replace("'", "''")}'"

                ' The same day bounds as above apply (whole final day), here against FechaEmision
                ' with no status filter. The raw table is returned without mapping to entities and
                ' without detail rows.
                sSQL = String.Format("Select * from {0} where NUM_DOC>0 AND {1} AND {2} >= dateadd(dd, datediff(dd, 0, '{3}'), 0) and {2} < dateadd(dd, datediff(dd, 0, '{4}') + 1, 0)", Me.HeaderTableName, aliasRFC, "FechaEmision", dInicio.ToString("yyyy-MM-dd 00:00:01"), dFinal.ToString("yyyy-MM-dd 23:59:59"))

                ' The table is returned as SqlHelper gives it, with no column renaming and no
                ' detail queries.
                Return SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)


            Else
                Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetComprobantesByRangeDate: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns, as text, the ultimaconsulta value from the first row of the eFact_ConfigPAC header
    ''' table, or the server's current time when that value is NULL; Nothing when the table has no
    ''' rows.
    ''' </summary>
    Public Function GetLastVerify() As String
        Try
            Dim Maestra As New CLS_MAESTRA
            ' The table name is resolved on each call through a new master helper rather than from
            ' this instance's fields.
            Dim sSQL As String = String.Format("select isnull(ultimaconsulta, GETDATE()) from {0}", Maestra.GetHeaderTableName("eFact_ConfigPAC"))
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ' Only the first column of the first row is read; its ToString form depends on the
                ' current culture.
                Return dt.Rows(0)(0).ToString
            End If
            Return Nothing
        Catch ex As Exception
            ' The message carries the project code and name from global config to show which
            ' project failed, under the label "GetCancelacionesPendientes".
            Throw New Exception(String.Format("GetCancelacionesPendientes: {0} - {1} -- {2} - {3}", ex.Message, Me.path, PROCNASA.GLOBAL.CONFIG.ProjectCode, PROCNASA.GLOBAL.CONFIG.ProjectName))
        End Try
    End Function

    ''' <summary>
    ''' Returns pending cancellations of one type whose matching observation record has
    ''' Observaciones1 in the given list; Nothing when the list is null, empty or holds only blank
    ''' entries.
    ''' </summary>
    Public Function GetCancelacionesPendientesPorClasificacion(ByVal Tipo As EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion, ByVal Clasificaciones As List(Of String), Optional LoadOnlyInProcess As Boolean = False) As DataTable
        Try
            If (Clasificaciones IsNot Nothing AndAlso Clasificaciones.Count > 0) Then
                Dim sClasificaciones As String = String.Empty
                ' Blank entries are dropped and quotes doubled, so ["A", " ", "B'"] becomes
                ' 'A','B''' for the IN clause.
                For Each clas As String In Clasificaciones
                    If (Not String.IsNullOrWhiteSpace(sClasificaciones)) AndAlso (Not String.IsNullOrWhiteSpace(clas)) Then
                        sClasificaciones += ","
                    End If
                    If (Not String.IsNullOrWhiteSpace(clas)) Then
                        sClasificaciones += String.Format("'{0}'", clas.Replace("'", "''"))
                    End If
                Next
                '
                If (Not String.IsNullOrWhiteSpace(sClasificaciones)) Then
                    ' Both table names are resolved here on each call, and a missing one throws a
                    ' message naming its book.
                    Dim MaestraDAL As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                    Dim sHeaderTableName As String = MaestraDAL.GetHeaderTableName(BookName)
                    Dim sHeaderTableObsName As String = MaestraDAL.GetHeaderTableName("gMaestraObservaciones")
                    If (String.IsNullOrWhiteSpace(sHeaderTableName)) Then
                        Throw New Exception(String.Format("No se ha cargado el noombre de la tabla encabezado del Book <{0}>", BookName))
                    ElseIf (String.IsNullOrWhiteSpace(sHeaderTableObsName)) Then
                        Throw New Exception(String.Format("No se ha cargado el noombre de la tabla encabezado del Book <{0}>", "gMaestraObservaciones"))
                    End If
                    Dim sFiltro As String = String.Empty
                    If (LoadOnlyInProcess) Then
                        sFiltro = String.Format(" and EstatusCancelacion = {0}", 6)
                    End If
                    Dim sSQL As String = "select can.NUM_DOC,can.Tipo,can.EmailEmisor,can.EmailReceptor,can.FechaEmision,can.FolioSerie,can.FolioNumber,can.TipoComprobante,can.RFCEmisor,can.RFCReceptor,can.UUID,isnull(can.Total,0) as Total,can.FechaSolicitud,can.FechaCancelacion,isnull(can.EstatusCancelacion,0) as EstatusCancelacion,isnull(can.OperacionId,0) as OperacionId,isnull(can.OperacionBookId,0) as OperacionBookId,isnull(can.ComprobanteId,0) as ComprobanteId,isnull(can.ComprobanteBookId,0) as ComprobanteBookId "
                    ' Observations are linked to requests by UUID, considering only observation
                    ' rows with NUM_DOC > 0.
                    sSQL += String.Format("from {0} as can left outer join {1} as com on com.NUM_DOC>0 and can.UUID = com.UUID ", sHeaderTableName, sHeaderTableObsName)
                    ' Because Observaciones1 must be in the list, requests with no matching
                    ' observation row never pass, even though the join is an outer join.
                    sSQL += String.Format("where can.NUM_DOC>0 and can.Tipo = {0} and com.Observaciones1 in ({1}){2}", CInt(Tipo), sClasificaciones, sFiltro)
                    Return SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                End If
            End If
            ' Reached when no usable classification was given; no query runs.
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesPendientesPorClasificacion: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns the cancellations for a list of UUIDs as a raw table with upper-cased column names;
    ''' a null or empty list throws.
    ''' </summary>
    Public Function GetCancelaciones(ByVal ListUUID As List(Of String)) As DataTable
        Try
            If (ListUUID Is Nothing OrElse ListUUID.Count <= 0) Then
                Throw New Exception("No se recibieron los parámetros correctos. Falta la lista de UUIDs.")
            Else
                Dim sListUUID As String = String.Empty
                ' Each UUID is quoted and its quotes doubled, and a null entry becomes '', so
                ' ["a", "b"] yields 'a','b'.
                For Each uuid As String In ListUUID
                    If (Not String.IsNullOrWhiteSpace(sListUUID)) Then
                        sListUUID += ","
                    End If
                    sListUUID += String.Format("'{0}'", If(uuid, String.Empty).Replace("'", "''"))
                Next
                Dim dt As DataTable = Nothing
                ' Same license check as GetCancelacionesPendientes: a direct query for the
                ' matching serial, the stored procedure otherwise.
                If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "LICENSE-SERIAL-PLACEHOLDER" Then
                    Dim sSQL As String = "select NUM_DOC,Tipo,EmailEmisor,EmailReceptor,FechaEmision,FolioSerie,FolioNumber,TipoComprobante,RFCEmisor,RFCReceptor,UUID,isnull(Total,0) as Total,FechaSolicitud,FechaCancelacion,isnull(EstatusCancelacion,0) as EstatusCancelacion,isnull(OperacionId,0) as OperacionId,isnull(OperacionBookId,0) as OperacionBookId,isnull(ComprobanteId,0) as ComprobanteId,isnull(ComprobanteBookId,0) as ComprobanteBookId, EmisorRazonSocial, ReceptorRazonSocial, Estatus, UsuarioEstatus "
                    sSQL += String.Format("from {0} where NUM_DOC>0 and UUID in ({1})", Me.HeaderTableName, sListUUID)
                    dt = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                Else
                    Dim ht As New Hashtable()
                    ' Here the procedure receives zero for type and the in-process flag and the
                    ' quoted UUID list as @UUIDS.
                    ht.Add("@TIPO", 0)
                    ht.Add("@ONLYINPROCESS", 0)
                    ht.Add("@UUIDS", sListUUID)
                    dt = SqlHelper.GetTableFromStoredProcedure("usp_RPT_CANCELANET_CANCELACIONESPENDIENTES", ht, Me.ConnectionString)
                End If
                ' Same renaming as GetCancelacionesPendientes, so both methods expose identical
                ' column names.
                If (dt IsNot Nothing AndAlso dt.Columns.Count > 0) Then
                    For Each colum As DataColumn In dt.Columns
                        colum.ColumnName = colum.ColumnName.ToUpper.TrimEnd
                    Next
                End If
                Return dt
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelaciones: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Loads type 1 requests whose RFCEmisor is NULL or empty, with details; Nothing when there are
    ''' none.
    ''' </summary>
    Public Function GetCancelacionesPorResponderSinRFCEmisor() As List(Of EntityObjects.CLS_FacturasCancelacion_Info)
        Try
            Dim sSQL As String = "select NUM_DOC,Tipo,EmailEmisor,EmailReceptor,FechaEmision,FolioSerie,FolioNumber,TipoComprobante,RFCEmisor,RFCReceptor,UUID,isnull(Total,0) as Total,FechaSolicitud,FechaCancelacion,isnull(EstatusCancelacion,0) as EstatusCancelacion,isnull(OperacionId,0) as OperacionId,isnull(OperacionBookId,0) as OperacionBookId,isnull(ComprobanteId,0) as ComprobanteId,isnull(ComprobanteBookId,0) as ComprobanteBookId, Estatus, UsuarioEstatus "
            ' The type is the literal 1, and this method does not check HeaderTableName before
            ' querying.
            sSQL += String.Format("from {0} where NUM_DOC>0 and Tipo = {1} and isnull(RFCEmisor,'')='' ", Me.HeaderTableName, 1)
            Dim dtable As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
            If dtable IsNot Nothing AndAlso dtable.Rows.Count > 0 Then
                Dim List As New List(Of EntityObjects.CLS_FacturasCancelacion_Info)
                ' The fixed column list has no razón social columns, so the mapped entities keep
                ' default values for those properties.
                For Each dRow As DataRow In dtable.Rows
                    Dim _entityObject As EntityObjects.CLS_FacturasCancelacion_Info = Me.GetEntityObject(dRow)
                    If (_entityObject IsNot Nothing) Then
                        sSQL = String.Format("select * from {0} where NUM_DOC = {1}", Me.DetailTableName, _entityObject.Id)
                        Dim dtableDetail As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                        If dtableDetail IsNot Nothing AndAlso dtableDetail.Rows.Count > 0 Then
                            _entityObject.Details = New List(Of EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo)
                            For Each details As DataRow In dtableDetail.Rows
                                _entityObject.Details.Add(Me.GetEntityObjectDetails(details))
                            Next
                        End If
                    End If
                    List.Add(_entityObject)
                Next
                Return List
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesPorResponderSinRFCEmisor: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same as GetCancelacionesPorResponderSinRFCEmisor but also limited to EstatusCancelacion 6.
    ''' </summary>
    Public Function GetCancelacionesPorResponderSinRFCEmisorConEstatusEnProceso() As List(Of EntityObjects.CLS_FacturasCancelacion_Info)
        Try
            Dim sSQL As String = "select NUM_DOC,Tipo,EmailEmisor,EmailReceptor,FechaEmision,FolioSerie,FolioNumber,TipoComprobante,RFCEmisor,RFCReceptor,UUID,isnull(Total,0) as Total,FechaSolicitud,FechaCancelacion,isnull(EstatusCancelacion,0) as EstatusCancelacion,isnull(OperacionId,0) as OperacionId,isnull(OperacionBookId,0) as OperacionBookId,isnull(ComprobanteId,0) as ComprobanteId,isnull(ComprobanteBookId,0) as ComprobanteBookId, Estatus, UsuarioEstatus "
            ' isnull(RFCEmisor,'')='' treats NULL and empty RFCs alike.
            sSQL += String.Format("from {0} where NUM_DOC>0 and EstatusCancelacion = 6 and Tipo = {1} and isnull(RFCEmisor,'')='' ", Me.HeaderTableName, 1)
            Dim dtable As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
            If dtable IsNot Nothing AndAlso dtable.Rows.Count > 0 Then
                Dim List As New List(Of EntityObjects.CLS_FacturasCancelacion_Info)
                For Each dRow As DataRow In dtable.Rows
                    Dim _entityObject As EntityObjects.CLS_FacturasCancelacion_Info = Me.GetEntityObject(dRow)
                    If (_entityObject IsNot Nothing) Then
                        sSQL = String.Format("select * from {0} where NUM_DOC = {1}", Me.DetailTableName, _entityObject.Id)
                        Dim dtableDetail As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                        If dtableDetail IsNot Nothing AndAlso dtableDetail.Rows.Count > 0 Then
                            _entityObject.Details = New List(Of EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo)
                            For Each details As DataRow In dtableDetail.Rows
                                _entityObject.Details.Add(Me.GetEntityObjectDetails(details))
                            Next
                        End If
                    End If
                    List.Add(_entityObject)
                Next
                Return List
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesPorResponderSinRFCEmisorConEstatusEnProceso: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Loads type 1 requests with status 6 whose series and folio number are both NULL or empty,
    ''' with details.
    ''' </summary>
    Public Function GetCancelacionesPorResponderSinSerieYFolioConEstatusEnProceso() As List(Of EntityObjects.CLS_FacturasCancelacion_Info)
        Try
            Dim sSQL As String = "select NUM_DOC,Tipo,EmailEmisor,EmailReceptor,FechaEmision,FolioSerie,FolioNumber,TipoComprobante,RFCEmisor,RFCReceptor,UUID,isnull(Total,0) as Total,FechaSolicitud,FechaCancelacion,FechaSolicitudCancelacion,isnull(EstatusCancelacion,0) as EstatusCancelacion,isnull(OperacionId,0) as OperacionId,isnull(OperacionBookId,0) as OperacionBookId,isnull(ComprobanteId,0) as ComprobanteId,isnull(ComprobanteBookId,0) as ComprobanteBookId, Estatus, UsuarioEstatus "
            ' A row is kept only when both FolioSerie and FolioNumber are blank; one filled value
            ' excludes it.
            sSQL += String.Format("from {0} where NUM_DOC>0 and EstatusCancelacion = 6 and Tipo = {1} and (isnull(FolioSerie,'')='' and isnull(FolioNumber,'')='') ", Me.HeaderTableName, 1)
            Dim dtable As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
            If dtable IsNot Nothing AndAlso dtable.Rows.Count > 0 Then
                Dim List As New List(Of EntityObjects.CLS_FacturasCancelacion_Info)
                For Each dRow As DataRow In dtable.Rows
                    Dim _entityObject As EntityObjects.CLS_FacturasCancelacion_Info = Me.GetEntityObject(dRow)
                    If (_entityObject IsNot Nothing) Then
                        sSQL = String.Format("select * from {0} where NUM_DOC = {1}", Me.DetailTableName, _entityObject.Id)
                        Dim dtableDetail As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                        If dtableDetail IsNot Nothing AndAlso dtableDetail.Rows.Count > 0 Then
                            _entityObject.Details = New List(Of EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo)
                            For Each details As DataRow In dtableDetail.Rows
                                _entityObject.Details.Add(Me.GetEntityObjectDetails(details))
                            Next
                        End If
                    End If
                    List.Add(_entityObject)
                Next
                Return List
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesPorResponderSinSerieYFolioConEstatusEnProceso: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Returns selected detail columns for the given header keys as a raw table.
    ''' </summary>
    Public Function GetCancelacionesDetails(ByVal Ids As List(Of Integer)) As DataTable
        Try
            Dim sIds As String = String.Empty
            ' Keys are joined with commas, e.g. [3, 7] becomes 3,7.
            If Ids IsNot Nothing AndAlso Ids.Count > 0 Then
                For Each _Id As Integer In Ids
                    If (Not String.IsNullOrWhiteSpace(sIds)) Then
                        sIds += ","
                    End If
                    sIds += CStr(_Id)
                Next
            End If
            ' A null or empty key list becomes "in (0)", which keeps the SQL valid and matches
            ' only detail rows with NUM_DOC 0.
            Dim sSQL As String = String.Format("select NUM_DOC,Usuario_,FolioSerie_,FolioNumber_,UUID_,FechaConsulta_,PSECFDI_ from {0} where NUM_DOC in ({1})", Me.DetailTableName, If(String.IsNullOrWhiteSpace(sIds), 0, sIds))
            Return SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesDetails: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Tells whether a header with NUM_DOC &gt; 0 has the given UUID; a null UUID is searched as an
    ''' empty string.
    ''' </summary>
    Public Function ExisteComprobante(ByVal UUID As String) As Boolean
        Try
            ' The CASE makes the scalar exactly 1 or 0, which CBool turns into True or False.
            Dim sSQL As String = String.Format("select case when exists(select top 1 NUM_DOC from {0} where NUM_DOC>0 and UUID = '{1}') then 1 else 0 end as [Exists]", Me.HeaderTableName, If(UUID, String.Empty).Replace("'", "''"))
            Return CBool(SqlHelper.ExecuteScalar(sSQL, Me.ConnectionString))
        Catch ex As Exception
            Throw New Exception(String.Format("ExisteComprobante: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Loads one request by UUID together with its details; Nothing when no header matches.
    ''' </summary>
    Public Function GetCancelacionInfo(ByVal UUID As String) As EntityObjects.CLS_FacturasCancelacion_Info
        Try
            If (Not String.IsNullOrEmpty(Me.HeaderTableName)) Then
                ' With no ORDER BY, if several headers share the UUID the database decides which
                ' one top 1 returns.
                Dim sSQL As String = String.Format("Select top 1 * from {0} where NUM_DOC > 0 and UUID = '{1}'", Me.HeaderTableName, If(UUID, String.Empty).Replace("'", "''"))
                Dim dtable As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                If dtable IsNot Nothing AndAlso dtable.Rows.Count > 0 Then
                    Dim _entityObjectInfo As EntityObjects.CLS_FacturasCancelacion_Info = Me.GetEntityObject(dtable.Rows(0))
                    If _entityObjectInfo IsNot Nothing Then
                        sSQL = String.Format("select * from {0} where NUM_DOC = {1}", Me.DetailTableName, _entityObjectInfo.Id)
                        Dim dtableDetail As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                        If dtableDetail IsNot Nothing AndAlso dtableDetail.Rows.Count > 0 Then
                            _entityObjectInfo.Details = New List(Of EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo)
                            For Each row As DataRow In dtableDetail.Rows
                                _entityObjectInfo.Details.Add(Me.GetEntityObjectDetails(row))
                            Next
                        End If
                    End If
                    Return _entityObjectInfo
                End If
            Else
                Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionInfo: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Loads requests of one type and status whose UUID is in the given list, with details; a null
    ''' or empty list throws and no matches give Nothing.
    ''' </summary>
    Public Function GetCancelacionesInfo(ByVal ListUUID As List(Of String), ByVal Tipo As EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion, ByVal EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion) As List(Of EntityObjects.CLS_FacturasCancelacion_Info)
        Try
            If (Not String.IsNullOrEmpty(Me.HeaderTableName)) Then
                ' The list check comes after the table-name check, so a missing table name is
                ' reported first.
                If (ListUUID Is Nothing OrElse ListUUID.Count <= 0) Then
                    Throw New Exception("No se recibieron los parámetros correctos. Falta la lista de UUIDs.")
                Else
                    Dim sListUUID As String = String.Empty
                    For Each uuid As String In ListUUID
                        If (Not String.IsNullOrWhiteSpace(sListUUID)) Then
                            sListUUID += ","
                        End If
                        sListUUID += String.Format("'{0}'", If(uuid, String.Empty).Replace("'", "''"))
                    Next
                    Dim Response As New List(Of EntityObjects.CLS_FacturasCancelacion_Info)
                    ' All three filters must hold, so a listed UUID with another type or status is
                    ' left out of the result.
                    Dim sSQL As String = String.Format("Select * from {0} where NUM_DOC > 0 and Tipo = {1} and EstatusCancelacion = {2} and UUID in ({3})", Me.HeaderTableName, CInt(Tipo), CInt(EstatusCancelacion), sListUUID)
                    Dim dtable As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                    If dtable IsNot Nothing AndAlso dtable.Rows.Count > 0 Then
                        For Each row As DataRow In dtable.Rows
                            Dim _entityObjectInfo As EntityObjects.CLS_FacturasCancelacion_Info = Me.GetEntityObject(row)
                            If _entityObjectInfo IsNot Nothing Then
                                sSQL = String.Format("select * from {0} where NUM_DOC = {1}", Me.DetailTableName, _entityObjectInfo.Id)
                                Dim dtableDetail As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                                If dtableDetail IsNot Nothing AndAlso dtableDetail.Rows.Count > 0 Then
                                    _entityObjectInfo.Details = New List(Of EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo)
                                    For Each drow As DataRow In dtableDetail.Rows
                                        _entityObjectInfo.Details.Add(Me.GetEntityObjectDetails(drow))
                                    Next
                                End If
                            End If
                            Response.Add(_entityObjectInfo)
                        Next
                        Return Response
                    End If
                End If
            Else
                Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesInfo: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Installs the cancellations-pending stored procedure from the embedded resource script and
    ''' returns ExecuteNonQuery's result.
    ''' </summary>
    Public Function CreateStoredProcedureCancelacionesPendientes() As Integer
        Try
            Dim sSQL As String = My.Resources.SP_CancelaNet_CancelacionesPendientes.ToString
            ' When the procedure already exists the script is switched to ALTER so running this
            ' again updates it instead of failing on CREATE.
            If SqlHelper.StoreProcedureExists("SP_CancelaNet_CancelacionesPendientes") Then
                sSQL = sSQL.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
            End If
            ' The whole script runs as one batch on this instance's connection string.
            Return SqlHelper.ExecuteNonQuery(sSQL, Me.ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("CreateStoredProcedureCancelacionesPendientes: {0}", ex.Message))
        End Try
    End Function

#End Region

End Class
End Namespace
