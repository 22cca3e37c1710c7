' Stores and reads a log of multi-company runs as an eBOOK book: one header row per run with its
' dates, RFC and counters, and one detail row per document. The constructor takes the connection
' string from the global configuration and asks CLS_MAESTRA for the header and detail table names
' registered under BookName. Insert and Update turn an info object into ordered, typed field lists
' and hand them to the shared book functions. The read methods and query builders produce SELECT
' text over those tables, and UpdateStatuImport flags imported files in BDVELLETOR.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.Zalrevik.Multiempresa
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.Text

Namespace DataLayer.Zalrevik.Multiempresa

    Public Class CLS_BitacoraMultimepresa_DAL

#Region "Public Property "

        ''' <summary>
        ''' Key of the book in the master catalog: the constructor looks up table names with it and
        ''' Insert/Update pass it to the book functions, so renaming it changes which tables are
        ''' read and written.
        ''' </summary>
        Public Const BookName As String = "BitacoraMultiempresa"

        ''' <summary>
        ''' Stays empty unless the constructor resolves it; GetEntityObjectEnc and
        ''' GetEntityObjectDet return Nothing while either name they need is empty.
        ''' </summary>
        Public HeaderTableName As String = String.Empty
        Public DetailTableName As String = String.Empty
        ''' <summary>
        ''' Left as Nothing when no connection string is available at construction time.
        ''' </summary>
        Public MaestraDAL As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

        Public Const SubSetName As String = "SubSet-BitacoraMultiempresa"

#End Region

#Region "Property"

        ''' <summary>
        ''' An object initializer assigns this only after New has run, so table names always come
        ''' from the global connection string; setting it later changes where statements run but not
        ''' the resolved table names.
        ''' </summary>
        Public Property ConnectionString As String

#End Region

#Region "Constructor"

        Public Sub New()
            ' On a new instance this property has not been assigned yet, so the global
            ' configuration value is what gets used.
            If String.IsNullOrEmpty(ConnectionString) Then
                If PROCNASA.GLOBAL.CONFIG.SystemConnectionString IsNot Nothing AndAlso Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                    ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                End If
            End If
            ' With no global connection string the instance keeps empty table names and no
            ' MaestraDAL, and the read methods then return Nothing.
            If Not String.IsNullOrEmpty(ConnectionString) Then
                MaestraDAL = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                HeaderTableName = MaestraDAL.GetHeaderTableName(CLS_BitacoraMultimepresa_DAL.BookName)
                DetailTableName = MaestraDAL.GetDetailTableName(CLS_BitacoraMultimepresa_DAL.BookName)
            End If
        End Sub

#End Region

#Region "Insert - Update"

        ''' <summary>
        ''' Returns whatever InsertinBook returns. A null argument throws, and the catch prefixes
        ''' the message, so the caller sees "Insert :Update: No recibí…".
        ''' </summary>
        Public Function Insert(ByVal BitacoraMultiempresa As CLS_BitacoraMultiempresa_Info) As Integer
            Try
                If BitacoraMultiempresa IsNot Nothing Then
                    Dim HeaderFields As New List(Of CLS_FieldValues)
                    With BitacoraMultiempresa
                        ' The FieldType tag tells the book helper how to treat each value; dates
                        ' go as DatetimeValue, RFC as a string and the three counters as numbers.
                        HeaderFields.Add(New CLS_FieldValues("FechaEjecucion", .FechaEjecucion, ModEnums.FieldType.DatetimeValue))
                        HeaderFields.Add(New CLS_FieldValues("FechaTerminacion", .FechaTerminacion, ModEnums.FieldType.DatetimeValue))
                        HeaderFields.Add(New CLS_FieldValues("FechaInicio", .FechaInicio, ModEnums.FieldType.DatetimeValue))
                        HeaderFields.Add(New CLS_FieldValues("FechaFin", .FechaFin, ModEnums.FieldType.DatetimeValue))
                        HeaderFields.Add(New CLS_FieldValues("RFC", .RFC, ModEnums.FieldType.StringValue))
                        HeaderFields.Add(New CLS_FieldValues("NumBuscados", .NumBuscados, ModEnums.FieldType.NumericValue))
                        HeaderFields.Add(New CLS_FieldValues("NumError", .NumError, ModEnums.FieldType.NumericValue))
                        HeaderFields.Add(New CLS_FieldValues("NumImportados", .NumImportados, ModEnums.FieldType.NumericValue))
                    End With
                    Dim DetailRowValues As New List(Of List(Of CLS_FieldValues))
                    ' An empty details collection sends an empty detail list, leaving a
                    ' header-only record; a null collection makes For Each throw, and the catch
                    ' rewraps that error.
                    For Each det In BitacoraMultiempresa.details
                        Dim Detail = New List(Of CLS_FieldValues)
                        Detail.Add(New CLS_FieldValues("UUID", det.UUID, ModEnums.FieldType.StringValue))
                        Detail.Add(New CLS_FieldValues("FechaCreacion", det.FechaCreacion, ModEnums.FieldType.DatetimeValue))
                        Detail.Add(New CLS_FieldValues("RealizadoPor", det.RealizadoPor, ModEnums.FieldType.StringValue))
                        Detail.Add(New CLS_FieldValues("Archivo", det.Archivo, ModEnums.FieldType.StringValue))
                        Detail.Add(New CLS_FieldValues("RFCEmpresa", det.RFCEmpresa, ModEnums.FieldType.StringValue))
                        Detail.Add(New CLS_FieldValues("Mensaje", det.Mensaje, ModEnums.FieldType.StringValue))
                        Detail.Add(New CLS_FieldValues("Status", det.Status, ModEnums.FieldType.StringValue))
                        ' Each inner list is one detail row, with its columns in the same order as
                        ' the header-free detail mapping used by Update.
                        DetailRowValues.Add(Detail)
                    Next
                    ' Uses the ConnectionString property directly rather than MaestraDAL, so it
                    ' works even when the constructor resolved no table names.
                    Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_BitacoraMultimepresa_DAL.BookName, HeaderFields, DetailRowValues, ConnectionString)
                Else
                    Throw New Exception("Update: No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                ' Only the message survives the rewrap; the original exception type and stack are
                ' not kept.
                Throw New Exception("Insert :" & ex.Message)
            End Try
        End Function


        ''' <summary>
        ''' Same field mapping as Insert, plus the record's Id so UpdateinBook can target the
        ''' existing record; any column added to one method has to be added to the other.
        ''' </summary>
        Public Function Update(ByVal BitacoraMultiempresa As CLS_BitacoraMultiempresa_Info) As Integer
            Try
                If BitacoraMultiempresa IsNot Nothing Then
                    Dim HeaderFields As New List(Of CLS_FieldValues)
                    With BitacoraMultiempresa
                        HeaderFields.Add(New CLS_FieldValues("FechaEjecucion", .FechaEjecucion, ModEnums.FieldType.DatetimeValue))
                        HeaderFields.Add(New CLS_FieldValues("FechaTerminacion", .FechaTerminacion, ModEnums.FieldType.DatetimeValue))
                        HeaderFields.Add(New CLS_FieldValues("FechaInicio", .FechaInicio, ModEnums.FieldType.DatetimeValue))
                        HeaderFields.Add(New CLS_FieldValues("FechaFin", .FechaFin, ModEnums.FieldType.DatetimeValue))
                        HeaderFields.Add(New CLS_FieldValues("RFC", .RFC, ModEnums.FieldType.StringValue))
                        HeaderFields.Add(New CLS_FieldValues("NumBuscados", .NumBuscados, ModEnums.FieldType.NumericValue))
                        HeaderFields.Add(New CLS_FieldValues("NumError", .NumError, ModEnums.FieldType.NumericValue))
                        HeaderFields.Add(New CLS_FieldValues("NumImportados", .NumImportados, ModEnums.FieldType.NumericValue))
                    End With
                    Dim DetailRowValues As New List(Of List(Of CLS_FieldValues))
                    For Each det In BitacoraMultiempresa.details
                        Dim Detail = New List(Of CLS_FieldValues)
                        Detail.Add(New CLS_FieldValues("UUID", det.UUID, ModEnums.FieldType.StringValue))
                        Detail.Add(New CLS_FieldValues("FechaCreacion", det.FechaCreacion, ModEnums.FieldType.DatetimeValue))
                        Detail.Add(New CLS_FieldValues("RealizadoPor", det.RealizadoPor, ModEnums.FieldType.StringValue))
                        Detail.Add(New CLS_FieldValues("Archivo", det.Archivo, ModEnums.FieldType.StringValue))
                        Detail.Add(New CLS_FieldValues("RFCEmpresa", det.RFCEmpresa, ModEnums.FieldType.StringValue))
                        Detail.Add(New CLS_FieldValues("Mensaje", det.Mensaje, ModEnums.FieldType.StringValue))
                        Detail.Add(New CLS_FieldValues("Status", det.Status, ModEnums.FieldType.StringValue))
                        DetailRowValues.Add(Detail)
                    Next
                    ' Id is the only key passed; the header and detail lists are passed whole,
                    ' exactly as Insert builds them.
                    Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(CLS_BitacoraMultimepresa_DAL.BookName, HeaderFields, DetailRowValues, BitacoraMultiempresa.Id, ConnectionString)
                Else
                    Throw New Exception("Update: No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Throw New Exception("Update :" & ex.Message)
            End Try
        End Function

#End Region

#Region "GetEntityObject"


        ''' <summary>
        ''' Needs both table names even though only the header table is queried, and returns every
        ''' header row whose NUM_DOC is above zero.
        ''' </summary>
        Public Function GetEntityObjectEnc() As DataTable
            Try
                'Verifica que el catalogo tenga asociada una tabla en la DB
                If Not String.IsNullOrEmpty(Me.HeaderTableName) AndAlso Not String.IsNullOrEmpty(Me.DetailTableName) Then
                    'Se crea el comando sql para leer los registros de la tabla
                    Dim sql As New StringBuilder
                    sql.AppendFormat("SELECT ")
                    ' NUM_DOC is selected so callers can match headers to detail rows.
                    ' FechaTerminacion is written by Insert but is not part of this result.
                    sql.AppendFormat("{0}, ", "NUM_DOC")
                    sql.AppendFormat("{0}, ", "FechaEjecucion")
                    sql.AppendFormat("{0}, ", "FechaInicio")
                    sql.AppendFormat("{0}, ", "FechaFin")
                    sql.AppendFormat("{0}, ", "RFC")
                    sql.AppendFormat("{0}, ", "NumBuscados")
                    sql.AppendFormat("{0}, ", "NumError")
                    sql.AppendFormat("{0} ", "NumImportados")
                    sql.AppendFormat("FROM {0} ", HeaderTableName)
                    sql.AppendFormat("WHERE NUM_DOC > 0")
                    Return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql.ToString(), ConnectionString)
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Throw New Exception($"GetEntityObjectDet: {ex.Message}")
            End Try
        End Function


        ''' <summary>
        ''' Returns detail rows from every record. NUM_DOC is not selected, so rows in this result
        ''' cannot be tied back to their header.
        ''' </summary>
        Public Function GetEntityObjectDet() As DataTable
            Try
                'Verifica que el catalogo tenga asociada una tabla en la DB
                If Not String.IsNullOrEmpty(Me.DetailTableName) Then
                    'Se crea el comando sql para leer los registros de la tabla
                    Dim sql As New StringBuilder
                    sql.AppendFormat("SELECT ")
                    sql.AppendFormat("{0}, ", "UUID")
                    sql.AppendFormat("{0}, ", "FechaCreacion")
                    sql.AppendFormat("{0}, ", "RealizadoPor")
                    sql.AppendFormat("{0}, ", "Archivo")
                    sql.AppendFormat("{0}, ", "RFCEmpresa")
                    sql.AppendFormat("{0}, ", "Status")
                    sql.AppendFormat("{0} ", "Mensaje")
                    sql.AppendFormat("FROM {0} ", DetailTableName)
                    ' Filters on the detail table's own NUM_DOC column.
                    sql.AppendFormat("WHERE NUM_DOC > 0")
                    Return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql.ToString(), ConnectionString)
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Throw New Exception($"GetEntityObjectDet: {ex.Message}")
            End Try
        End Function

#End Region

#Region "GetQuery"

        Public Shared Function GetQueryBitacoraByCreationEnc() As String
            Try
                Dim sql As New StringBuilder
                sql.AppendFormat("SELECT ")
                sql.AppendFormat("{0}, ", "NUM_DOC")
                sql.AppendFormat("{0}, ", "FechaEjecucion")
                sql.AppendFormat("{0}, ", "FechaInicio")
                sql.AppendFormat("{0}, ", "FechaFin")
                sql.AppendFormat("{0}, ", "RFC")
                sql.AppendFormat("{0}, ", "NumBuscados")
                sql.AppendFormat("{0}, ", "NumError")
                sql.AppendFormat("{0} ", "NumImportados")
                sql.AppendFormat("FROM <Bitacora> WHERE {0} > 0 ", "NUM_DOC")
                ' DateAdd(dd, DateDiff(dd, 0, x), 0) cuts a value down to midnight of its day; a
                ' parameter at 15:30 becomes 00:00 of that day.
                sql.AppendFormat("And {0} >= DateAdd(dd, DateDiff(dd, 0, @FechaInicio ),0) ", "FechaInicio")
                ' Only the parameter is truncated here, so a stored FechaFin later than midnight
                ' on the last requested day fails this test.
                sql.AppendFormat("And {0} <= DateAdd(dd, DateDiff(dd, 0, @FechaFin ),0) ", "FechaFin")
                Return sql.ToString()
            Catch ex As Exception
                Throw New Exception($"GetEntityObject :{ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Shared like the previous builder, with the same &lt;Bitacora&gt; placeholder and
        ''' parameters, but it filters on the day the run was executed.
        ''' </summary>
        Public Shared Function GetQueryBitacoraByExecute() As String
            Try
                Dim sql As New StringBuilder
                sql.AppendFormat("SELECT ")
                sql.AppendFormat("{0}, ", "NUM_DOC")
                sql.AppendFormat("{0}, ", "FechaEjecucion")
                sql.AppendFormat("{0}, ", "FechaInicio")
                sql.AppendFormat("{0}, ", "FechaFin")
                sql.AppendFormat("{0}, ", "RFC")
                sql.AppendFormat("{0}, ", "NumBuscados")
                sql.AppendFormat("{0}, ", "NumError")
                sql.AppendFormat("{0} ", "NumImportados")
                sql.AppendFormat("FROM <Bitacora> WHERE {0} > 0 ", "NUM_DOC")
                ' Both sides are truncated to the day, so any FechaEjecucion time on the first or
                ' last requested day is included.
                sql.AppendFormat("And DateAdd(dd, DateDiff(dd, 0, {0}), 0) >= DateAdd(dd, DateDiff(dd, 0, @FechaInicio), 0) and DateAdd(dd, DateDiff(dd, 0, {0}), 0) <= DateAdd(dd, DateDiff(dd, 0, @FechaFin), 0)", "FechaEjecucion")
                Return sql.ToString()
            Catch ex As Exception
                Throw New Exception($"GetQueryBitacoraByExecute: {ex.Message}")
            End Try
        End Function


        Public Function GetQueryBitacoraByExecuteDet() As String
            Try
                Dim sql As New StringBuilder
                sql.AppendFormat("SELECT ")
                sql.AppendFormat("BitacoraDet.{0}, ", "NUM_DOC")
                sql.AppendFormat("BitacoraDet.{0}, ", "UUID")
                sql.AppendFormat("BitacoraDet.{0}, ", "FechaCreacion")
                sql.AppendFormat("BitacoraDet.{0}, ", "RealizadoPor")
                sql.AppendFormat("BitacoraDet.{0}, ", "Archivo")
                sql.AppendFormat("BitacoraDet.{0}, ", "RFCEmpresa")
                sql.AppendFormat("BitacoraDet.{0}, ", "Status")
                sql.AppendFormat("BitacoraDet.{0} ", "Mensaje")
                sql.AppendFormat("FROM {0} AS BitacoraEnc ", HeaderTableName)
                ' The inner join drops detail rows that have no matching header NUM_DOC.
                sql.AppendFormat("INNER JOIN {0} AS BitacoraDet ON BitacoraEnc.{1} = BitacoraDet.{2} ", DetailTableName, "NUM_DOC", "NUM_DOC")
                sql.AppendFormat("WHERE BitacoraEnc.{0} > 0 ", "NUM_DOC")
                ' BETWEEN includes both end days, the same rule as the inclusive comparisons in
                ' GetQueryBitacoraByExecute.
                sql.AppendFormat("And DATEADD(DD, DATEDIFF(DD, 0, BITACORAENC.{0}), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, @FECHAINICIO), 0) AND DATEADD(DD, DATEDIFF(DD, 0, @FECHAFIN), 0)", "FechaEjecucion")
                Return sql.ToString()
            Catch ex As Exception
                Throw New Exception($"GetQueryBitacoraByExecute: {ex.Message}")
            End Try
        End Function

#End Region

#Region "Funciones Extras"

        ''' <summary>
        ''' Sets Procesado = 1 on every BDVELLETOR row whose StrNombreDocumentoXml_Historico equals
        ''' one of the given names. It does nothing for a null or empty array.
        ''' </summary>
        Public Sub UpdateStatuImport(ByVal ParamArray FileNames As String())
            Try
                If FileNames IsNot Nothing AndAlso FileNames.Length > 0 Then
                    Dim Sql As New StringBuilder
                    ' Builds one parameter per name, so three files give @Archivo0, @Archivo1 and
                    ' @Archivo2. File names are bound as values instead of being pasted into the
                    ' SQL text.
                    Dim ParamNames As String() = FileNames.Select(Function(f, i) "@Archivo" & i).ToArray()
                    Sql.AppendFormat("UPDATE BDVELLETOR SET Procesado = 1 WHERE StrNombreDocumentoXml_Historico IN({0})", String.Join(", ", ParamNames))
                    Dim DataObject As New CLS_BaseDataObject With {.ConnectionString = ConnectionString}
                    ' Parameter names and values are matched by position, so ParamNames and
                    ' FileNames must stay the same length and order.
                    DataObject.ExecuteScalar(Sql.ToString(), ParamNames, FileNames)
                End If
            Catch ex As Exception
                ' As in the other methods, errors reach the caller as a new Exception that keeps
                ' only the prefixed message.
                Throw New Exception($"UpdateStatuImport: {ex.Message}")
            End Try
        End Sub

#End Region

    End Class

End Namespace
