' Reads and writes invoice-cancellation records kept in the "eFactCancelacion" book. Each record
' is a header row plus detail rows, mapped to CLS_FacturasCancelacion_Info and its DetailsInfo
' children. The constructor resolves both physical table names through CLS_MAESTRA, and the
' methods that check HeaderTableName throw when it was not loaded. Most readers select header
' rows, map each one through the reflection-based GetEntityObject(DataRow), then run one detail
' query per header by NUM_DOC and map those rows through GetEntityObjectDetails. Writers go the
' other way: GetFieldValues flattens an object into typed field/value pairs that Insert, Update
' and UpdateEstatusCancelacion hand to the book-level Functions helpers, while the report methods
' return raw DataTables.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Reflection

Namespace DataLayer
''' <summary>
''' Holds a connection string and two table names set once by the constructor, so every query on an
''' instance targets the same physical tables.
''' </summary>
Public Class CLS_FacturasCancelacion_DAL

#Region "Declarations"

    ''' <summary>
    ''' Logical book name used to look up the physical tables and passed to
    ''' Functions.InsertinBook/UpdateinBook; it also appears in the "table not loaded" error
    ''' messages.
    ''' </summary>
    Public Const BookName As String = "eFactCancelacion"
    ''' <summary>
    ''' Physical table names resolved from BookName in the constructor; both stay Nothing when the
    ''' system connection string was empty at construction time, and being public fields they can be
    ''' reassigned by callers afterwards.
    ''' </summary>
    Public HeaderTableName As String
    Public DetailTableName As String

    ''' <summary>
    ''' Obtiene o establece la cadena de conexión  
    ''' </summary>
    ''' <value>Cadena de conexión de tipo string</value>
    ''' <returns>Cadena de conexión de tipo string</returns>
    Public Property ConnectionString As String

    ''' <summary>
    ''' Created by the constructor with the same connection string, and used there for the
    ''' table-name lookups.
    ''' </summary>
    Public MaestraDAL As CLS_MAESTRA

    ''' <summary>
    ''' Only read when building the error message of GetLastVerify.
    ''' </summary>
    Private path As String = String.Empty

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Everything depends on the global system connection string: when it is empty, the connection
    ''' string, MaestraDAL and both table names remain unset, and later header-table checks throw.
    ''' </summary>
    Sub New()
        If Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            MaestraDAL = New CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            ' The header and detail names are looked up separately, so one may load while the
            ' other comes back empty.
            HeaderTableName = MaestraDAL.GetHeaderTableName(BookName)
            DetailTableName = MaestraDAL.GetDetailTableName(BookName)
        End If
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Loads one cancellation by its NUM_DOC. Returns Nothing when no header row matches, and
    ''' leaves Details as created by the Info class when the detail table has no rows for it.
    ''' </summary>
    Public Function GetEntityObject(Id As Integer) As CLS_FacturasCancelacion_Info
        Try
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim dt As DataTable
                ' The NUM_DOC > 0 condition means an Id of zero or less never matches, so such
                ' calls return Nothing.
                dt = SqlHelper.ExecuteDatatable(String.Format("Select top 1 * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", HeaderTableName, Id), ConnectionString)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim Cancelacion As CLS_FacturasCancelacion_Info
                    Cancelacion = GetEntityObject(dt.Rows(0))
                    If Cancelacion IsNot Nothing Then
                        ' The dt variable is reused for the detail rows once the header row has
                        ' been mapped; detail rows are matched on NUM_DOC, the same key as the
                        ' header.
                        dt = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where NUM_DOC = {1}", DetailTableName, Id), ConnectionString)
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                            ' A fresh list replaces any Details value the row mapping may have
                            ' produced, so details always come from the detail table.
                            Cancelacion.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                            For Each Row As DataRow In dt.Rows
                                Cancelacion.Details.Add(GetEntityObjectDetails(Row))
                            Next

                        End If
                    End If
                    Return Cancelacion
                End If
            Else
                ' Thrown inside the Try, so the caller receives it re-wrapped as "GetEntityObject:
                ' No se ha cargado ...".
                Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
            End If
            ' Reached when the header query returns no rows.
            Return Nothing
        Catch ex As Exception
            ' Only the message text is carried over; the caught exception is not attached as the
            ' inner exception.
            Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Loads every header with NUM_DOC &gt; 0, plus its details. Returns Nothing rather than an
    ''' empty list when there are no rows, and issues one extra detail query per header row.
    ''' </summary>
    Public Function GetEntityObjects() As List(Of CLS_FacturasCancelacion_Info)
        Try
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim dt As DataTable
                dt = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where NUM_DOC >0", HeaderTableName), ConnectionString)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim Cancelaciones As New List(Of CLS_FacturasCancelacion_Info)
                    Dim CFDIs As DataTable

                    Dim Cancelacion As CLS_FacturasCancelacion_Info
                    For Each Row As DataRow In dt.Rows
                        Cancelacion = GetEntityObject(Row)
                        If Cancelacion IsNot Nothing Then
                            ' The detail lookup uses the Id filled from the header's NUM_DOC
                            ' column by GetEntityObject(DataRow).
                            CFDIs = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where NUM_DOC = {1}", DetailTableName, Cancelacion.Id), ConnectionString)
                            If CFDIs IsNot Nothing AndAlso CFDIs.Rows.Count > 0 Then

                                Cancelacion.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                                For Each CFDI As DataRow In CFDIs.Rows
                                    Cancelacion.Details.Add(GetEntityObjectDetails(CFDI))
                                Next

                            End If
                        End If
                        ' Added even when the mapper returned Nothing, so the list has exactly one
                        ' entry per header row.
                        Cancelaciones.Add(Cancelacion)
                    Next

                    Return Cancelaciones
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
    ''' Same as the parameterless overload, but only headers whose Tipo equals the numeric value of
    ''' the given enum are returned.
    ''' </summary>
    Public Function GetEntityObjects(Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion) As List(Of CLS_FacturasCancelacion_Info)
        Try
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim dt As DataTable
                ' Created before the query, but when no rows match the method returns Nothing, not
                ' this empty list.
                Dim Cancels As New List(Of CLS_FacturasCancelacion_Info)
                ' CInt turns the enum into its underlying integer, which is compared directly with
                ' the Tipo column.
                dt = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where NUM_DOC>0 and Tipo = {1}", HeaderTableName, CInt(Tipo)), ConnectionString)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim CFDIs As DataTable

                    Dim Cancelacion As CLS_FacturasCancelacion_Info
                    For Each Row As DataRow In dt.Rows
                        Cancelacion = GetEntityObject(Row)
                        If Cancelacion IsNot Nothing Then
                            CFDIs = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where NUM_DOC = {1}", DetailTableName, Cancelacion.Id), ConnectionString)
                            If CFDIs IsNot Nothing AndAlso CFDIs.Rows.Count > 0 Then

                                Cancelacion.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                                For Each CFDI As DataRow In CFDIs.Rows
                                    Cancelacion.Details.Add(GetEntityObjectDetails(CFDI))
                                Next

                            End If
                        End If
                        Cancels.Add(Cancelacion)
                    Next

                    Return Cancels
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
    ''' Filters by Tipo and EstatusCancelacion, and optionally by the age of the request in hours.
    ''' </summary>
    Public Function GetEntityObjects(Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion, Optional Horas As Integer = 0) As List(Of CLS_FacturasCancelacion_Info)
        Try
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim Cancels As New List(Of CLS_FacturasCancelacion_Info)
                Dim strHoras As String = String.Empty
                ' With Horas = 24 the extra clause becomes "and FechaSolicitud <=
                ' DATEADD(hh,-24,getdate())", keeping only requests at least 24 hours old by the
                ' database server's clock. With Horas at zero or below no time filter is added.
                If Horas > 0 Then
                    strHoras = String.Format("and FechaSolicitud <= DATEADD(hh,-{0},getdate())", Horas)
                End If

                Dim dt As DataTable
                ' The fourth placeholder is either empty or the hour clause above, which supplies
                ' its own leading "and".
                dt = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where NUM_DOC>0 and Tipo = {1} and EstatusCancelacion = {2} {3}", HeaderTableName, CInt(Tipo), CType(EstatusCancelacion, Integer), strHoras), ConnectionString)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim CFDIs As DataTable

                    Dim Cancelacion As CLS_FacturasCancelacion_Info
                    For Each Row As DataRow In dt.Rows
                        Cancelacion = GetEntityObject(Row)
                        If Cancelacion IsNot Nothing Then
                            CFDIs = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where NUM_DOC = {1}", DetailTableName, Cancelacion.Id), ConnectionString)
                            If CFDIs IsNot Nothing AndAlso CFDIs.Rows.Count > 0 Then

                                Cancelacion.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                                For Each CFDI As DataRow In CFDIs.Rows
                                    Cancelacion.Details.Add(GetEntityObjectDetails(CFDI))
                                Next

                            End If
                        End If
                        Cancels.Add(Cancelacion)
                    Next

                    Return Cancels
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
    ''' Maps a header row onto a new CLS_FacturasCancelacion_Info. Returns Nothing for a Nothing
    ''' row; properties whose column is absent or DBNull keep their default values, so a row from a
    ''' narrow select fills only the properties it names.
    ''' </summary>
    Public Function GetEntityObject(EntityRow As DataRow) As CLS_FacturasCancelacion_Info
        Try
            If EntityRow Is Nothing Then Return Nothing

            Dim Cancelacion_Info = New CLS_FacturasCancelacion_Info
            Dim PropertiesInfo() As PropertyInfo = Cancelacion_Info.GetType().GetProperties()

            ' NUM_DOC is copied into Id first because no property carries that name. A column
            ' literally named Id would then overwrite it in the loop below.
            If EntityRow.Table.Columns.Contains("NUM_DOC") AndAlso Not IsDBNull(EntityRow.Item("NUM_DOC")) Then
                Cancelacion_Info.Id = EntityRow.Item("NUM_DOC")
            End If

            ' Matches each public property to a column of the same name, so renaming a property or
            ' column silently stops that field from loading.
            For Each PropertyInfo As PropertyInfo In PropertiesInfo
                If EntityRow.Table.Columns.Contains(PropertyInfo.Name) AndAlso Not IsDBNull(EntityRow.Item(PropertyInfo.Name)) Then
                    ' CTypeDynamic converts the stored value to the property's declared type at
                    ' run time; a value that cannot be converted throws and is re-wrapped by the
                    ' Catch below.
                    Dim value = CTypeDynamic(EntityRow.Item(PropertyInfo.Name), PropertyInfo.PropertyType)
                    PropertyInfo.SetValue(Cancelacion_Info, value, Nothing)
                End If
            Next

            Return Cancelacion_Info
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same reflection mapping as the header mapper, but for detail rows. The row key is read from
    ''' the idDet column into Id.
    ''' </summary>
    Public Function GetEntityObjectDetails(EntityRow As DataRow) As CLS_FacturasCancelacion_Info.DetailsInfo
        Try
            If EntityRow Is Nothing Then Return Nothing

            Dim Detail_Info = New CLS_FacturasCancelacion_Info.DetailsInfo
            Dim PropertiesInfo() As PropertyInfo = Detail_Info.GetType().GetProperties()

            If EntityRow.Table.Columns.Contains("idDet") AndAlso Not IsDBNull(EntityRow.Item("idDet")) Then
                Detail_Info.Id = EntityRow.Item("idDet")
            End If

            For Each PropertyInfo As PropertyInfo In PropertiesInfo
                If EntityRow.Table.Columns.Contains(PropertyInfo.Name) AndAlso Not IsDBNull(EntityRow.Item(PropertyInfo.Name)) Then
                    Dim value = CTypeDynamic(EntityRow.Item(PropertyInfo.Name), PropertyInfo.PropertyType)
                    PropertyInfo.SetValue(Detail_Info, value, Nothing)
                End If
            Next

            Return Detail_Info
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Inserta los datos de una factura en la base de datos
    ''' </summary>
    Public Function Insert(EntityObject As CLS_FacturasCancelacion_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then
                ' Stays Nothing when the object has no details, so the book insert receives no
                ' detail set at all rather than an empty one.
                Dim ListOfListValues As List(Of List(Of CLS_FieldValues)) = Nothing

                If EntityObject.Details IsNot Nothing AndAlso EntityObject.Details.Count > 0 Then
                    ListOfListValues = New List(Of List(Of CLS_FieldValues))
                    For Each DetailInfo In EntityObject.Details
                        ' Each detail is flattened with the same GetFieldValues used for the
                        ' header, so the same type and skip rules apply.
                        ListOfListValues.Add(GetFieldValues(DetailInfo))
                    Next
                End If

                ' The header pairs are built here; Id and Details are excluded by GetFieldValues,
                ' and the Integer result is whatever InsertinBook returns.
                Return Functions.InsertinBook(BookName, GetFieldValues(EntityObject), ListOfListValues, ConnectionString)
            Else
                ' Thrown inside the Try, so it reaches the caller as "Insert: No se recibió el
                ' parámetro correcto".
                Throw New Exception("No se recibió el parámetro correcto")
            End If
        Catch ex As Exception
            Dim Msg As String = String.Format("Insert: {0}", ex.Message)
            ' The message is written to the console before the exception is re-thrown, so failures
            ' show up in console output even when a caller swallows the exception.
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' Actualiza los datos del comprobante en la base de datos
    ''' </summary>
    Public Function Update(EntityObject As CLS_FacturasCancelacion_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then
                ' Built the same way as in Insert; with no details the update receives Nothing for
                ' the detail set.
                Dim ListOfListValues As List(Of List(Of CLS_FieldValues)) = Nothing

                If EntityObject.Details IsNot Nothing AndAlso EntityObject.Details.Count > 0 Then
                    ListOfListValues = New List(Of List(Of CLS_FieldValues))
                    For Each DetailInfo In EntityObject.Details
                        ListOfListValues.Add(GetFieldValues(DetailInfo))
                    Next
                End If

                ' EntityObject.Id selects the record to update. All non-null header properties are
                ' sent, so a property left at a default value, such as zero or False, is written
                ' over the stored one.
                Return Functions.UpdateinBook(BookName, GetFieldValues(EntityObject), ListOfListValues, EntityObject.Id, ConnectionString)
            Else
                Throw New Exception("No se recibió el parámetro correcto")
            End If
        Catch ex As Exception
            Dim Msg As String = String.Format("Update: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' Turns the public properties of any object into CLS_FieldValues, tagging each with a
    ''' FieldType taken from the runtime type of its value. Properties named Id or Details are never
    ''' included, and Nothing values are skipped.
    ''' </summary>
    Public Function GetFieldValues(EntityObject As Object) As List(Of CLS_FieldValues)
        Try
            Dim ListOfValues As New List(Of CLS_FieldValues)
            ' 1753-01-01 is the lowest value SQL Server's datetime type accepts. Dates before it,
            ' such as an unset Date property at 0001-01-01, are left out instead of being sent.
            Dim DateTimeMin As New Date(1753, 1, 1)

            For Each Item As PropertyInfo In EntityObject.GetType().GetProperties()
                If Item.Name <> "Id" AndAlso Item.Name <> "Details" Then
                    Dim ValueProperty = Item.GetValue(EntityObject, Nothing)
                    If ValueProperty IsNot Nothing Then
                        ' Texto is the fallback, so value types not listed below, such as Decimal
                        ' or enum values, are sent tagged as text.
                        Dim FieldType As FieldType = FieldType.Texto
                        ' Compares the exact runtime type of the boxed value, so an enum value
                        ' matches none of these cases even though it is numeric.
                        Select Case ValueProperty.GetType()
                            Case GetType(String)
                                FieldType = FieldType.Texto
                            Case GetType(Int16), GetType(Int32), GetType(Int64), GetType(Single), GetType(Double)
                                FieldType = FieldType.Numero
                            Case GetType(Boolean)
                                FieldType = FieldType.SINO
                            Case GetType(Date)
                                FieldType = FieldType.Fecha
                        End Select
                        Select Case FieldType
                            Case FieldType.Texto
                                If ValueProperty Is Nothing Then Continue For
                            Case FieldType.Fecha
                                ' Late-bound comparison against the minimum; only reached for Date
                                ' values.
                                If ValueProperty < DateTimeMin Then Continue For
                        End Select

                        ListOfValues.Add(New CLS_FieldValues(Item.Name, ValueProperty, FieldType))
                    End If
                End If
            Next
            Return ListOfValues
        Catch ex As Exception
            Throw New Exception(String.Format("GetFieldValues: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Writes only the status-related fields of an existing cancellation. The record is found by
    ''' Id, or by UUID when Id is zero or less, and at least one of the two must be supplied.
    ''' </summary>
    Public Function UpdateEstatusCancelacion(CancelacionInfo As CLS_FacturasCancelacion_Info) As Integer
        Try
            If CancelacionInfo IsNot Nothing Then
                If CancelacionInfo.Id <= 0 AndAlso String.IsNullOrWhiteSpace(CancelacionInfo.UUID) Then
                    Throw New Exception("No se recibieron los parámetros correctos. Se requiere el Id o el UUID")
                End If

                Dim Query As String
                ' An Id given above zero wins even when a UUID is also supplied; the UUID lookup
                ' only runs when Id is zero or less.
                If CancelacionInfo.Id <= 0 AndAlso Not String.IsNullOrWhiteSpace(CancelacionInfo.UUID) Then
                    ' Apostrophes in the UUID are doubled so the value stays inside its SQL string
                    ' literal.
                    Query = String.Format("select top 1 NUM_DOC from {0} where NUM_DOC>0 and {1} = '{2}'", HeaderTableName, "UUID", Replace(CancelacionInfo.UUID, "'", "''"))
                    ' The found NUM_DOC is written back into the caller's object, so after this
                    ' call CancelacionInfo.Id holds the database key.
                    CancelacionInfo.Id = SqlHelper.ExecuteScalar(Query, ConnectionString)
                End If

                ' When no record was found, Id stays at zero or below, nothing is written, and the
                ' function falls through to its default return value of 0.
                If CancelacionInfo.Id > 0 Then
                    Dim ListOfValues As New List(Of CLS_FieldValues)
                    Dim DateTimeMin As New Date(1753, 1, 1)

                    With CancelacionInfo
                        ' EstatusCancelacion and EsCancelable are sent as numbers.
                        ' MotivoCancelacion and Estatus use the two-argument constructor and take
                        ' whatever field type CLS_FieldValues assigns by default.
                        ListOfValues.Add(New CLS_FieldValues("EstatusCancelacion", .EstatusCancelacion, FieldType.Numero))

                        ' The cancellation date is only written when it is at or after 1753-01-01;
                        ' an unset date leaves the stored value as it was.
                        If .FechaCancelacion >= DateTimeMin Then
                            ListOfValues.Add(New CLS_FieldValues("FechaCancelacion", .FechaCancelacion, FieldType.Fecha))
                        End If

                        ListOfValues.Add(New CLS_FieldValues("MotivoCancelacion", .MotivoCancelacion))
                        ListOfValues.Add(New CLS_FieldValues("Estatus", .Estatus))
                        ListOfValues.Add(New CLS_FieldValues("EsCancelable", .EsCancelable, FieldType.Numero))

                    End With

                    ' No detail list is passed, so only these header fields take part in the
                    ' update.
                    Return Functions.UpdateinBook(BookName, ListOfValues, Nothing, CancelacionInfo.Id, ConnectionString)
                End If
            Else
                Throw New Exception("No se recibió el parámetro correcto")
            End If
        Catch ex As Exception
            Dim Msg As String = String.Format("Update: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' Returns pending cancellations of one Tipo as a raw DataTable. The source depends on the
    ''' configured license serial: an inline select when it equals the fixed value below, otherwise
    ''' a stored procedure.
    ''' </summary>
    Public Function GetCancelacionesPendientes(Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, Optional LoadOnlyInProcess As Boolean = False) As DataTable
        Try
            Dim dt As DataTable
            ' The inline path reads HeaderTableName directly and does not check it first, unlike
            ' the entity loaders.
            If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-XXXX" Then
                Dim strEstatus = String.Empty
                If LoadOnlyInProcess Then
                    ' The leading space is needed because this text is appended directly after the
                    ' Tipo value in the query.
                    strEstatus = String.Format(" and EstatusCancelacion = {0}", CType(CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso, Integer))
                End If
                ' isnull gives numeric columns a default of 0, so consumers never see DBNull in
                ' Total, EstatusCancelacion or the Operacion/Comprobante id columns.
                dt = SqlHelper.ExecuteDatatable("select NUM_DOC,Tipo,EmailEmisor,EmailReceptor,FechaEmision,FolioSerie,FolioNumber,TipoComprobante,RFCEmisor,RFCReceptor,UUID," +
                                       "isnull(Total,0) as Total,FechaSolicitud,FechaCancelacion,isnull(EstatusCancelacion,0) as EstatusCancelacion,isnull(OperacionId,0) as OperacionId," +
                                       "isnull(OperacionBookId,0) as OperacionBookId,isnull(ComprobanteId,0) as ComprobanteId,isnull(ComprobanteBookId,0) as ComprobanteBookId, " +
                                       "EmisorRazonSocial, ReceptorRazonSocial, Estatus, UsuarioEstatus, UsuarioRespondio, Respuesta " +
                                       String.Format("from {0} where NUM_DOC>0 and Tipo = {1}{2}", HeaderTableName, CInt(Tipo), strEstatus), ConnectionString)
            Else
                Dim sqlParameters As Hashtable = New Hashtable()
                sqlParameters.Add("@TIPO", CInt(Tipo))
                ' The procedure takes the in-process flag as 1 or 0. An empty @UUIDS is passed
                ' here, while GetCancelaciones passes a UUID list to the same procedure.
                sqlParameters.Add("@ONLYINPROCESS", If(LoadOnlyInProcess, 1, 0))
                sqlParameters.Add("@UUIDS", String.Empty)
                dt = SqlHelper.GetTableFromStoredProcedure("usp_RPT_CANCELANET_CANCELACIONESPENDIENTES", sqlParameters, ConnectionString)
            End If

            If dt IsNot Nothing AndAlso dt.Columns.Count > 0 Then
                For Each column As DataColumn In dt.Columns
                    ' Column names are upper-cased and trailing spaces trimmed, so callers can use
                    ' the same names whichever path produced the table. For example,
                    ' EstatusCancelacion becomes ESTATUSCANCELACION.
                    column.ColumnName = column.ColumnName.ToUpper.TrimEnd
                Next
            End If
            Return dt
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesPendientes: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Loads full cancellations, details included, whose FechaSolicitud falls within the given days
    ''' for the company's own RFC. Returns Nothing when nothing matches.
    ''' </summary>
    Public Function GetComprobantesByRangeDate(dInicio As Date, dFinal As Date, tipoComprobante As Integer) As List(Of CLS_FacturasCancelacion_Info)
        Try
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim ClientInfo As CLS_CompaniaInfo
                Dim BAL As New CLS_CompaniaBAL
                ClientInfo = BAL.GetCompaniaInfo
                ' A tipoComprobante of 0 filters on RFCEmisor, and any other value filters on
                ' RFCReceptor. Either way the column is compared with the RFC returned by
                ' CLS_CompaniaBAL, with apostrophes doubled.
                Dim strColumnName As String = String.Format("{0}='{1}'", IIf(tipoComprobante = 0, "RFCEmisor", "RFCReceptor"), Replace(ClientInfo.Rfc, "'", "''"))
                Dim EstatusCancelacion As Integer = 6
                ' The dateadd/datediff pair cuts each bound down to midnight, so the time parts
                ' written by ToString never reach the comparison. The end bound is the midnight
                ' after the final day, so the whole final day is included. Rows with
                ' EstatusCancelacion 6 are left out.
                Dim Query As String = String.Format("Select * from {0} where NUM_DOC>0 AND EstatusCancelacion <> {5} AND {1} AND {2} >= dateadd(dd, datediff(dd, 0, '{3}'), 0) and {2} < dateadd(dd, datediff(dd, 0, '{4}') + 1, 0)",
                                                    HeaderTableName,
                                                    strColumnName,
                                                    "FechaSolicitud",
                                                    dInicio.ToString("yyyy-MM-dd 00:00:01"),
                                                    dFinal.ToString("yyyy-MM-dd 23:59:59"),
                                                    EstatusCancelacion)
                ' The final header query text is written to a file in the current working
                ' directory before it runs, which lets the exact SQL be inspected afterwards.
                CLS_FileAccess.WriteTextFile(IO.Path.Combine(Environment.CurrentDirectory, "FacturasCancelacionRangoFecha.txt"), Query.ToString)
                Dim dt As DataTable
                dt = SqlHelper.ExecuteDatatable(Query, ConnectionString)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim Cancelaciones As New List(Of CLS_FacturasCancelacion_Info)
                    Dim CFDIs As DataTable

                    Dim Cancelacion As CLS_FacturasCancelacion_Info
                    For Each Row As DataRow In dt.Rows
                        Cancelacion = GetEntityObject(Row)
                        If Cancelacion IsNot Nothing Then
                            Query = String.Format("select * from {0} where NUM_DOC = {1}", DetailTableName, Cancelacion.Id)
                            ' The detail query for each header is also written out, under a
                            ' separate file name, just before it executes.
                            CLS_FileAccess.WriteTextFile(IO.Path.Combine(Environment.CurrentDirectory, "FacturasCancelacionRangoFechaDetalle.txt"), Query.ToString)
                            CFDIs = SqlHelper.ExecuteDatatable(Query, ConnectionString)
                            If CFDIs IsNot Nothing AndAlso CFDIs.Rows.Count > 0 Then

                                Cancelacion.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                                For Each CFDI As DataRow In CFDIs.Rows
                                    Cancelacion.Details.Add(GetEntityObjectDetails(CFDI))
                                Next

                            End If
                        End If
                        Cancelaciones.Add(Cancelacion)
                    Next

                    Return Cancelaciones
                End If
            Else
                Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetComprobantesByRangeDate: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same company-RFC and whole-day logic as GetComprobantesByRangeDate, but filtered on
    ''' FechaEmision, without the EstatusCancelacion exclusion and without loading details. It
    ''' returns the raw header DataTable.
    ''' </summary>
    Public Function GetComprobantesByDate(dInicio As Date, dFinal As Date, tipoComprobante As Integer) As DataTable
        Try
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim ClientInfo As CLS_CompaniaInfo
                Dim BAL As New CLS_CompaniaBAL
                ClientInfo = BAL.GetCompaniaInfo
                Dim strColumnName As String = String.Format("{0}='{1}'", IIf(tipoComprobante = 0, "RFCEmisor", "RFCReceptor"), Replace(ClientInfo.Rfc, "'", "''"))
                ' For example, when dInicio and dFinal are the same day, both bounds reduce to
                ' that day's midnight and the following midnight, so every row from that day is
                ' included.
                Return SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where NUM_DOC>0 AND {1} AND {2} >= dateadd(dd, datediff(dd, 0, '{3}'), 0) and {2} < dateadd(dd, datediff(dd, 0, '{4}') + 1, 0)",
                                                    HeaderTableName,
                                                    strColumnName,
                                                    "FechaEmision",
                                                    dInicio.ToString("yyyy-MM-dd 00:00:01"),
                                                    dFinal.ToString("yyyy-MM-dd 23:59:59")), ConnectionString)
            Else
                Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetComprobantesByRangeDate: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns the ultimaconsulta value of the "eFact_ConfigPAC" book's header table as text, using
    ''' the database's current time when it is null. Returns Nothing when that table has no rows.
    ''' </summary>
    Public Function GetLastVerify() As String
        Try
            Dim maestra_dal As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            ' The table name comes from a new CLS_MAESTRA instance rather than from MaestraDAL.
            ' Only the first column of the first row is read, and ToString formats a date by the
            ' current culture.
            Dim tableConfigPAC As DataTable = SqlHelper.ExecuteDatatable(String.Format("select isnull(ultimaconsulta, GETDATE()) from {0}", maestra_dal.GetHeaderTableName("eFact_ConfigPAC")), ConnectionString)

            If tableConfigPAC IsNot Nothing AndAlso tableConfigPAC.Rows.Count > 0 Then
                Return tableConfigPAC.Rows(0)(0).ToString
            End If
            Return Nothing
        Catch ex As Exception
            ' The error text carries the path field and the global project code and name to help
            ' place the failure.
            Throw New Exception(String.Format("GetCancelacionesPendientes: {0} - {1} -- {2} - {3}", ex.Message, Me.path, PROCNASA.GLOBAL.CONFIG.ProjectCode, PROCNASA.GLOBAL.CONFIG.ProjectName))
        End Try
    End Function

    ''' <summary>
    ''' Returns pending cancellations whose UUID appears in the gMaestraObservaciones header table
    ''' with an Observaciones1 value from the given list. Returns Nothing when the list is Nothing,
    ''' empty or has only blank entries.
    ''' </summary>
    Public Function GetCancelacionesPendientesPorClasificacion(Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, Clasificaciones As List(Of String), Optional LoadOnlyInProcess As Boolean = False) As DataTable
        Try
            If Clasificaciones IsNot Nothing AndAlso Clasificaciones.Count > 0 Then
                Dim Filtro As String = String.Empty
                For Each Cla In Clasificaciones
                    ' A comma is added only when something was already written and the current
                    ' entry is not blank. For example, {"A", "", "B"} yields 'A','B' with no empty
                    ' item.
                    If Not String.IsNullOrWhiteSpace(Filtro) AndAlso Not String.IsNullOrWhiteSpace(Cla) Then Filtro &= ","
                    If Not String.IsNullOrWhiteSpace(Cla) Then
                        Filtro &= String.Format("'{0}'", Replace(Cla, "'", "''"))
                    End If
                Next
                If Not String.IsNullOrWhiteSpace(Filtro) Then
                    ' Both table names are resolved again here through a new CLS_MAESTRA, instead
                    ' of reusing the fields set by the constructor.
                    Dim BAL As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                    Dim TableName As String = BAL.GetHeaderTableName(BookName)
                    Dim strClasif As String = BAL.GetHeaderTableName("gMaestraObservaciones")
                    ' Each missing table name raises its own error naming the book that failed to
                    ' resolve.
                    If String.IsNullOrWhiteSpace(TableName) Then Throw New Exception(String.Format("No se ha cargado el noombre de la tabla encabezado del Book <{0}>", BookName))
                    If String.IsNullOrWhiteSpace(strClasif) Then Throw New Exception(String.Format("No se ha cargado el noombre de la tabla encabezado del Book <{0}>", "gMaestraObservaciones"))
                    Dim strEstatus = String.Empty
                    If LoadOnlyInProcess Then
                        strEstatus = String.Format(" and EstatusCancelacion = {0}", CType(CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso, Integer))
                    End If
                    ' The left outer join is narrowed by the Observaciones1 filter in the WHERE
                    ' clause, so cancellations without a matching observation row drop out. These
                    ' column names are not upper-cased, unlike in GetCancelacionesPendientes.
                    Return SqlHelper.ExecuteDatatable("select can.NUM_DOC,can.Tipo,can.EmailEmisor,can.EmailReceptor,can.FechaEmision,can.FolioSerie,can.FolioNumber,can.TipoComprobante,can.RFCEmisor,can.RFCReceptor,can.UUID," +
                                           "isnull(can.Total,0) as Total,can.FechaSolicitud,can.FechaCancelacion,isnull(can.EstatusCancelacion,0) as EstatusCancelacion,isnull(can.OperacionId,0) as OperacionId," +
                                           "isnull(can.OperacionBookId,0) as OperacionBookId,isnull(can.ComprobanteId,0) as ComprobanteId,isnull(can.ComprobanteBookId,0) as ComprobanteBookId " +
                                           String.Format("from {0} as can left outer join {1} as com on com.NUM_DOC>0 and can.UUID = com.UUID ", TableName, strClasif) +
                                           String.Format("where can.NUM_DOC>0 and can.Tipo = {0} and com.Observaciones1 in ({1}){2}", CInt(Tipo), Filtro, strEstatus), ConnectionString)
                End If
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesPendientesPorClasificacion: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns the cancellations for a list of UUIDs as a raw DataTable, using the same
    ''' license-serial switch and column-name normalisation as GetCancelacionesPendientes.
    ''' </summary>
    Public Function GetCancelaciones(ListUUID As List(Of String)) As DataTable
        Try
            If ListUUID Is Nothing OrElse ListUUID.Count <= 0 Then
                Throw New Exception("No se recibieron los parámetros correctos. Falta la lista de UUIDs.")
            End If

            Dim filtroUUID As String = String.Empty
            For Each uuid In ListUUID
                ' Builds a list of quoted values with apostrophes doubled, such as 'u1','u2', used
                ' both inline in the IN clause and as the @UUIDS procedure argument.
                If Not String.IsNullOrWhiteSpace(filtroUUID) Then filtroUUID &= ","
                filtroUUID &= String.Format("'{0}'", Replace(uuid, "'", "''"))
            Next

            Dim dt As DataTable
            If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-XXXX" Then
                dt = SqlHelper.ExecuteDatatable("select NUM_DOC,Tipo,EmailEmisor,EmailReceptor,FechaEmision,FolioSerie,FolioNumber,TipoComprobante,RFCEmisor,RFCReceptor,UUID," +
                                       "isnull(Total,0) as Total,FechaSolicitud,FechaCancelacion,isnull(EstatusCancelacion,0) as EstatusCancelacion,isnull(OperacionId,0) as OperacionId," +
                                       "isnull(OperacionBookId,0) as OperacionBookId,isnull(ComprobanteId,0) as ComprobanteId,isnull(ComprobanteBookId,0) as ComprobanteBookId, " +
                                       "EmisorRazonSocial, ReceptorRazonSocial, Estatus, UsuarioEstatus " +
                                       String.Format("from {0} where NUM_DOC>0 and UUID in ({1})", HeaderTableName, filtroUUID), ConnectionString)
            Else
                Dim sqlParameters As Hashtable = New Hashtable()
                ' Tipo and the in-process flag are sent as 0, and the UUID list is passed in
                ' @UUIDS.
                sqlParameters.Add("@TIPO", CInt(0))
                sqlParameters.Add("@ONLYINPROCESS", CInt(0))
                sqlParameters.Add("@UUIDS", filtroUUID)
                dt = SqlHelper.GetTableFromStoredProcedure("usp_RPT_CANCELANET_CANCELACIONESPENDIENTES", sqlParameters, ConnectionString)
            End If

            If dt IsNot Nothing AndAlso dt.Columns.Count > 0 Then
                For Each column As DataColumn In dt.Columns
                    ' Normalised the same way as in GetCancelacionesPendientes, so both methods
                    ' give callers the same column names.
                    column.ColumnName = column.ColumnName.ToUpper.TrimEnd
                Next
            End If
            Return dt
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelaciones: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Loads cancellations whose Tipo is ResponderPeticionesCancelacion and whose RFCEmisor is null
    ''' or empty, each with its details. Returns Nothing when none match.
    ''' </summary>
    Public Function GetCancelacionesPorResponderSinRFCEmisor() As List(Of CLS_FacturasCancelacion_Info)
        Try
            ' Only the listed columns are selected, so GetEntityObject fills just those properties
            ' and the rest keep their defaults. isnull(RFCEmisor,'')='' catches both NULL and
            ' empty strings.
            Dim dt As DataTable = SqlHelper.ExecuteDatatable("select NUM_DOC,Tipo,EmailEmisor,EmailReceptor,FechaEmision,FolioSerie,FolioNumber,TipoComprobante,RFCEmisor,RFCReceptor,UUID," +
                                       "isnull(Total,0) as Total,FechaSolicitud,FechaCancelacion,isnull(EstatusCancelacion,0) as EstatusCancelacion,isnull(OperacionId,0) as OperacionId," +
                                       "isnull(OperacionBookId,0) as OperacionBookId,isnull(ComprobanteId,0) as ComprobanteId,isnull(ComprobanteBookId,0) as ComprobanteBookId, Estatus, UsuarioEstatus " +
                                       String.Format("from {0} where NUM_DOC>0 and Tipo = {1} and isnull(RFCEmisor,'')='' ", HeaderTableName, CType(CLS_FacturasCancelacion_Info.eTipoCancelacion.ResponderPeticionesCancelacion, Integer)), ConnectionString)

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim Cancelaciones As New List(Of CLS_FacturasCancelacion_Info)
                Dim Cancelacion As CLS_FacturasCancelacion_Info
                Dim CFDIs As DataTable
                For Each Row As DataRow In dt.Rows
                    Cancelacion = GetEntityObject(Row)
                    If Cancelacion IsNot Nothing Then
                        CFDIs = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where NUM_DOC = {1}", DetailTableName, Cancelacion.Id), ConnectionString)
                        If CFDIs IsNot Nothing AndAlso CFDIs.Rows.Count > 0 Then

                            Cancelacion.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                            For Each CFDI As DataRow In CFDIs.Rows
                                Cancelacion.Details.Add(GetEntityObjectDetails(CFDI))
                            Next

                        End If
                    End If
                    Cancelaciones.Add(Cancelacion)
                Next
                Return Cancelaciones
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesPorResponderSinRFCEmisor: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same as GetCancelacionesPorResponderSinRFCEmisor, further limited to rows whose
    ''' EstatusCancelacion is 6.
    ''' </summary>
    Public Function GetCancelacionesPorResponderSinRFCEmisorConEstatusEnProceso() As List(Of CLS_FacturasCancelacion_Info)
        Try
            Dim dt As DataTable = SqlHelper.ExecuteDatatable("select NUM_DOC,Tipo,EmailEmisor,EmailReceptor,FechaEmision,FolioSerie,FolioNumber,TipoComprobante,RFCEmisor,RFCReceptor,UUID," +
                                       "isnull(Total,0) as Total,FechaSolicitud,FechaCancelacion,isnull(EstatusCancelacion,0) as EstatusCancelacion,isnull(OperacionId,0) as OperacionId," +
                                       "isnull(OperacionBookId,0) as OperacionBookId,isnull(ComprobanteId,0) as ComprobanteId,isnull(ComprobanteBookId,0) as ComprobanteBookId, Estatus, UsuarioEstatus " +
                                       String.Format("from {0} where NUM_DOC>0 and EstatusCancelacion = 6 and Tipo = {1} and isnull(RFCEmisor,'')='' ", HeaderTableName, CType(CLS_FacturasCancelacion_Info.eTipoCancelacion.ResponderPeticionesCancelacion, Integer)), ConnectionString)

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim Cancelaciones As New List(Of CLS_FacturasCancelacion_Info)
                Dim Cancelacion As CLS_FacturasCancelacion_Info
                Dim CFDIs As DataTable
                For Each Row As DataRow In dt.Rows
                    Cancelacion = GetEntityObject(Row)
                    If Cancelacion IsNot Nothing Then
                        CFDIs = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where NUM_DOC = {1}", DetailTableName, Cancelacion.Id), ConnectionString)
                        If CFDIs IsNot Nothing AndAlso CFDIs.Rows.Count > 0 Then

                            Cancelacion.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                            For Each CFDI As DataRow In CFDIs.Rows
                                Cancelacion.Details.Add(GetEntityObjectDetails(CFDI))
                            Next

                        End If
                    End If
                    Cancelaciones.Add(Cancelacion)
                Next
                Return Cancelaciones
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesPorResponderSinRFCEmisorConEstatusEnProceso: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Loads ResponderPeticionesCancelacion rows with EstatusCancelacion 6 where both FolioSerie
    ''' and FolioNumber are null or empty. A row that has either one is excluded.
    ''' </summary>
    Public Function GetCancelacionesPorResponderSinSerieYFolioConEstatusEnProceso() As List(Of CLS_FacturasCancelacion_Info)
        Try
            ' Unlike the two methods above, this select also returns FechaSolicitudCancelacion, so
            ' that property is filled on the mapped objects.
            Dim dt As DataTable = SqlHelper.ExecuteDatatable("select NUM_DOC,Tipo,EmailEmisor,EmailReceptor,FechaEmision,FolioSerie,FolioNumber,TipoComprobante,RFCEmisor,RFCReceptor,UUID," +
                                       "isnull(Total,0) as Total,FechaSolicitud,FechaCancelacion,FechaSolicitudCancelacion,isnull(EstatusCancelacion,0) as EstatusCancelacion,isnull(OperacionId,0) as OperacionId," +
                                       "isnull(OperacionBookId,0) as OperacionBookId,isnull(ComprobanteId,0) as ComprobanteId,isnull(ComprobanteBookId,0) as ComprobanteBookId, Estatus, UsuarioEstatus " +
                                       String.Format("from {0} where NUM_DOC>0 and EstatusCancelacion = 6 and Tipo = {1} and (isnull(FolioSerie,'')='' and isnull(FolioNumber,'')='') ", HeaderTableName, CType(CLS_FacturasCancelacion_Info.eTipoCancelacion.ResponderPeticionesCancelacion, Integer)), ConnectionString)

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim Cancelaciones As New List(Of CLS_FacturasCancelacion_Info)
                Dim Cancelacion As CLS_FacturasCancelacion_Info
                Dim CFDIs As DataTable
                For Each Row As DataRow In dt.Rows
                    Cancelacion = GetEntityObject(Row)
                    If Cancelacion IsNot Nothing Then
                        CFDIs = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where NUM_DOC = {1}", DetailTableName, Cancelacion.Id), ConnectionString)
                        If CFDIs IsNot Nothing AndAlso CFDIs.Rows.Count > 0 Then

                            Cancelacion.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                            For Each CFDI As DataRow In CFDIs.Rows
                                Cancelacion.Details.Add(GetEntityObjectDetails(CFDI))
                            Next

                        End If
                    End If
                    Cancelaciones.Add(Cancelacion)
                Next
                Return Cancelaciones
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesPorResponderSinSerieYFolioConEstatusEnProceso: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns selected detail columns for the given header ids as a raw DataTable. For example,
    ''' ids {3, 7} produce the filter NUM_DOC in (3,7).
    ''' </summary>
    Public Function GetCancelacionesDetails(Ids As List(Of Integer)) As DataTable
        Try
            Dim filtroId As String = String.Empty
            If Ids IsNot Nothing AndAlso Ids.Count > 0 Then
                For Each id In Ids
                    If Not String.IsNullOrWhiteSpace(filtroId) Then filtroId &= ","
                    ' The integer is appended through implicit string conversion.
                    filtroId &= id
                Next
            End If
            ' When the list is Nothing or empty, the filter becomes NUM_DOC in (0).
            Return SqlHelper.ExecuteDatatable(String.Format("select NUM_DOC,Usuario_,FolioSerie_,FolioNumber_,UUID_,FechaConsulta_,PSECFDI_ from {0} where NUM_DOC in ({1})", DetailTableName, If(String.IsNullOrWhiteSpace(filtroId), 0, filtroId)), ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesDetails: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns True when at least one header row with NUM_DOC &gt; 0 has the given UUID. The EXISTS
    ''' query yields 1 or 0, which CBool turns into the result.
    ''' </summary>
    Public Function ExisteComprobante(UUID As String) As Boolean
        Try
            Dim val = SqlHelper.ExecuteScalar(String.Format("select case when exists(select top 1 NUM_DOC from {0} where NUM_DOC>0 and UUID = '{1}') then 1 else 0 end as [Exists]", HeaderTableName, Replace(UUID, "'", "''")), ConnectionString)
            Return CBool(val)
        Catch ex As Exception
            Throw New Exception(String.Format("ExisteComprobante: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same loading logic as GetEntityObject(Id), but the header is found by UUID with apostrophes
    ''' doubled. With several matching rows, top 1 without ORDER BY returns one of them in no
    ''' defined order.
    ''' </summary>
    Public Function GetCancelacionInfo(UUID As String) As CLS_FacturasCancelacion_Info
        Try
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim dt As DataTable
                dt = SqlHelper.ExecuteDatatable(String.Format("Select top 1 * from {0} where NUM_DOC > 0 and UUID = '{1}'", HeaderTableName, Replace(UUID, "'", "''")), ConnectionString)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim Cancelacion As CLS_FacturasCancelacion_Info
                    Cancelacion = GetEntityObject(dt.Rows(0))
                    If Cancelacion IsNot Nothing Then
                        dt = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where NUM_DOC = {1}", DetailTableName, Cancelacion.Id), ConnectionString)
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                            Cancelacion.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                            For Each Row As DataRow In dt.Rows
                                Cancelacion.Details.Add(GetEntityObjectDetails(Row))
                            Next

                        End If
                    End If
                    Return Cancelacion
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
    ''' Loads full cancellations whose UUID is in the list and whose Tipo and EstatusCancelacion
    ''' both match. Returns Nothing when no rows match.
    ''' </summary>
    Public Function GetCancelacionesInfo(ListUUID As List(Of String), Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion) As List(Of CLS_FacturasCancelacion_Info)
        Try
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                ' The UUID list is checked only after the header table name, so a missing table
                ' name is reported first.
                If ListUUID Is Nothing OrElse ListUUID.Count <= 0 Then
                    Throw New Exception("No se recibieron los parámetros correctos. Falta la lista de UUIDs.")
                End If
                Dim filtroUUID As String = String.Empty
                For Each uuid In ListUUID
                    If Not String.IsNullOrWhiteSpace(filtroUUID) Then filtroUUID &= ","
                    filtroUUID &= String.Format("'{0}'", Replace(uuid, "'", "''"))
                Next

                Dim dt As DataTable
                ' All three conditions must match, so a UUID whose row has another Tipo or status
                ' is silently left out of the result.
                dt = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where NUM_DOC > 0 and Tipo = {1} and EstatusCancelacion = {2} and UUID in ({3})", HeaderTableName, CInt(Tipo), CInt(EstatusCancelacion), filtroUUID), ConnectionString)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim CancelacionesInfo As New List(Of CLS_FacturasCancelacion_Info)
                    Dim Cancelacion As CLS_FacturasCancelacion_Info
                    Dim dtDetail As DataTable
                    For Each Row As DataRow In dt.Rows
                        Cancelacion = GetEntityObject(Row)
                        If Cancelacion IsNot Nothing Then
                            dtDetail = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where NUM_DOC = {1}", DetailTableName, Cancelacion.Id), ConnectionString)
                            If dtDetail IsNot Nothing AndAlso dtDetail.Rows.Count > 0 Then
                                Cancelacion.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                                For Each DetailRow As DataRow In dtDetail.Rows
                                    Cancelacion.Details.Add(GetEntityObjectDetails(DetailRow))
                                Next
                            End If
                        End If
                        CancelacionesInfo.Add(Cancelacion)
                    Next
                    Return CancelacionesInfo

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
    ''' Creates or updates a stored procedure from the script kept in the project resources, and
    ''' returns the ExecuteNonQuery result.
    ''' </summary>
    Public Function CreateStoredProcedureCancelacionesPendientes() As Integer
        Try
            Dim Query As String = My.Resources.SP_CancelaNet_CancelacionesPendientes.ToString
            If SqlHelper.StoreProcedureExists("SP_CancelaNet_CancelacionesPendientes") Then
                ' When the procedure already exists, the script is turned into an ALTER by
                ' replacing every "CREATE PROCEDURE" occurrence in the text.
                Query = Query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
            End If
            Return SqlHelper.ExecuteNonQuery(Query, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("CreateStoredProcedureCancelacionesPendientes: {0}", ex.Message))
        End Try
    End Function

#End Region

End Class
End Namespace
