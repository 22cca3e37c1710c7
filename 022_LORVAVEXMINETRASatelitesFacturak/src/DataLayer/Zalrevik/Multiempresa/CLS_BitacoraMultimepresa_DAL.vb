' Records and reads a log of multi-company import runs, kept as a header/detail pair in an eBOOK
' book. The constructor takes the global system connection string and asks CLS_MAESTRA for the
' physical header and detail table names for BookName. Insert and Update flatten an info object
' into one header field list plus one field list per detail item, then pass them to InsertinBook
' or UpdateinBook. The read methods build SELECT text against the resolved tables, and the shared
' builders return query text for the caller to finish. UpdateStatuImport marks source documents as
' processed by file name, and every method rethrows failures as a new Exception that keeps only a
' label and the original message.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.Zalrevik.Multiempresa
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.CLS_CONFIG
Namespace DataLayer.Zalrevik.Multiempresa
Public Class CLS_BitacoraMultimepresa_DAL

    ''' <summary>
    ''' Key for the book, passed both to MaestraDAL for the table-name lookups and to
    ''' InsertinBook/UpdateinBook.
    ''' </summary>
    Public Const BookName As String = "BitacoraMultiempresa"
    ''' <summary>
    ''' These stay empty when the constructor finds no connection string, and then
    ''' GetEntityObjectEnc and GetEntityObjectDet return Nothing.
    ''' </summary>
    Public HeaderTableName As String = String.Empty
    Public DetailTableName As String = String.Empty

    Public Property ConnectionString As String

    ''' <summary>
    ''' Set only by the constructor, and only when a connection string is available, so it is
    ''' Nothing otherwise.
    ''' </summary>
    Public MaestraDAL As MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

    Public Const SubSetName As String = "SubSet-BitacoraMultiempresa"

    Public Sub New()

        ' The property has no initializer, so inside New it is always empty here and the global
        ' system connection string is copied whenever that string is non-empty.
        If (String.IsNullOrEmpty(ConnectionString) AndAlso Not PROCNASA.[GLOBAL].CONFIG.SystemConnectionString Is Nothing) AndAlso Not String.IsNullOrEmpty(PROCNASA.[GLOBAL].CONFIG.SystemConnectionString) Then
            ConnectionString = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
        End If

        ' An object initializer such as New CLS_BitacoraMultimepresa_DAL With {.ConnectionString =
        ' x} runs after this constructor, so it does not trigger the table-name lookup; without a
        ' global connection string the names stay empty.
        If Not String.IsNullOrEmpty(ConnectionString) Then
            MaestraDAL = New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            HeaderTableName = MaestraDAL.GetHeaderTableName(CLS_BitacoraMultimepresa_DAL.BookName)
            DetailTableName = MaestraDAL.GetDetailTableName(CLS_BitacoraMultimepresa_DAL.BookName)
        End If

    End Sub

    ''' <summary>
    ''' Returns whatever InsertinBook returns for the book. A Nothing argument throws with an
    ''' "Update:" message, which the Catch then wraps as "Insert :Update: ...".
    ''' </summary>
    Public Function Insert(BitacoraMultiempresa As CLS_BitacoraMultiempresa_Info) As Integer
        Try

            If Not BitacoraMultiempresa Is Nothing Then

                Dim FieldsEnc As New List(Of CLS_FieldValues)
                Dim FieldsDet As New List(Of List(Of CLS_FieldValues))

                With BitacoraMultiempresa
                    ' CStr formats the date with the current culture; the DATE_ tag tells the book
                    ' layer how to treat the string.
                    FieldsEnc.Add(New CLS_FieldValues("FechaEjecucion", CStr(.FechaEjecucion), MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATE_))
                    FieldsEnc.Add(New CLS_FieldValues("FechaTerminacion", CStr(.FechaTerminacion), MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATE_))
                    FieldsEnc.Add(New CLS_FieldValues("FechaInicio", CStr(.FechaInicio), MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATE_))
                    FieldsEnc.Add(New CLS_FieldValues("FechaFin", CStr(.FechaFin), MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATE_))
                    FieldsEnc.Add(New CLS_FieldValues("RFC", .RFC, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING_))
                    FieldsEnc.Add(New CLS_FieldValues("NumBuscados", CStr(.NumBuscados), MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC_))
                    FieldsEnc.Add(New CLS_FieldValues("NumError", CStr(.NumError), MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC_))
                    FieldsEnc.Add(New CLS_FieldValues("NumImportados", CStr(.NumImportados), MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC_))

                End With

                ' Each detail item becomes its own field list, so three details give three lists
                ' in FieldsDet. An empty collection adds no detail lists, and a Nothing collection
                ' throws inside For Each and is wrapped below.
                For Each item In BitacoraMultiempresa.details
                    Dim Fields As New List(Of CLS_FieldValues)
                    Fields.Add(New CLS_FieldValues("UUID", item.UUID, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING_))
                    Fields.Add(New CLS_FieldValues("FechaCreacion", CStr(item.FechaCreacion), MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATE_))
                    Fields.Add(New CLS_FieldValues("RealizadoPor", item.RealizadoPor, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING_))
                    Fields.Add(New CLS_FieldValues("Archivo", item.Archivo, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING_))
                    Fields.Add(New CLS_FieldValues("RFCEmpresa", item.RFCEmpresa, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING_))
                    Fields.Add(New CLS_FieldValues("Mensaje", item.Mensaje, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING_))
                    Fields.Add(New CLS_FieldValues("Status", item.Status, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING_))
                    FieldsDet.Add(Fields)
                Next

                Return InsertinBook(BookName, FieldsEnc, FieldsDet, ConnectionString)

            Else
                Throw New Exception("Update: No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' Only the message text is carried over, so the caller sees "Insert :" followed by the
            ' inner message.
            Throw New Exception(String.Format("Insert :{0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Uses the same header and detail field layout as Insert, so a column added to one method must
    ''' be added to the other. It also passes BitacoraMultiempresa.Id to UpdateinBook along with the
    ''' book name.
    ''' </summary>
    Public Function Update(BitacoraMultiempresa As CLS_BitacoraMultiempresa_Info) As Integer
        Try

            If Not BitacoraMultiempresa Is Nothing Then

                Dim FieldsEnc As New List(Of CLS_FieldValues)
                Dim FieldsDet As New List(Of List(Of CLS_FieldValues))

                With BitacoraMultiempresa
                    FieldsEnc.Add(New CLS_FieldValues("FechaEjecucion", CStr(.FechaEjecucion), MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATE_))
                    FieldsEnc.Add(New CLS_FieldValues("FechaTerminacion", CStr(.FechaTerminacion), MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATE_))
                    FieldsEnc.Add(New CLS_FieldValues("FechaInicio", CStr(.FechaInicio), MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATE_))
                    FieldsEnc.Add(New CLS_FieldValues("FechaFin", CStr(.FechaFin), MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATE_))
                    FieldsEnc.Add(New CLS_FieldValues("RFC", .RFC, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING_))
                    FieldsEnc.Add(New CLS_FieldValues("NumBuscados", CStr(.NumBuscados), MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC_))
                    FieldsEnc.Add(New CLS_FieldValues("NumError", CStr(.NumError), MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC_))
                    FieldsEnc.Add(New CLS_FieldValues("NumImportados", CStr(.NumImportados), MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC_))
                End With

                For Each item In BitacoraMultiempresa.details
                    Dim Fields As New List(Of CLS_FieldValues)
                    Fields.Add(New CLS_FieldValues("UUID", item.UUID, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING_))
                    Fields.Add(New CLS_FieldValues("FechaCreacion", CStr(item.FechaCreacion), MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATE_))
                    Fields.Add(New CLS_FieldValues("RealizadoPor", item.RealizadoPor, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING_))
                    Fields.Add(New CLS_FieldValues("Archivo", item.Archivo, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING_))
                    Fields.Add(New CLS_FieldValues("RFCEmpresa", item.RFCEmpresa, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING_))
                    Fields.Add(New CLS_FieldValues("Mensaje", item.Mensaje, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING_))
                    Fields.Add(New CLS_FieldValues("Status", item.Status, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING_))
                    FieldsDet.Add(Fields)
                Next

                Return UpdateinBook(BookName, FieldsEnc, FieldsDet, BitacoraMultiempresa.Id, ConnectionString)
            Else
                Throw New Exception("Update: No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Update :{0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Needs both resolved table names and returns Nothing if either is empty. It reads only header
    ''' columns (FechaTerminacion is not selected), and the NUM_DOC &gt; 0 filter limits the result
    ''' to rows with a positive document number.
    ''' </summary>
    Public Function GetEntityObjectEnc() As DataTable
        Try

            If Not String.IsNullOrEmpty(Me.HeaderTableName) AndAlso Not String.IsNullOrEmpty(Me.DetailTableName) Then

                Dim sb As New System.Text.StringBuilder

                sb.AppendFormat("SELECT ")
                sb.AppendFormat("{0}, ", "NUM_DOC")
                sb.AppendFormat("{0}, ", "FechaEjecucion")
                sb.AppendFormat("{0}, ", "FechaInicio")
                sb.AppendFormat("{0}, ", "FechaFin")
                sb.AppendFormat("{0}, ", "RFC")
                sb.AppendFormat("{0}, ", "NumBuscados")
                sb.AppendFormat("{0}, ", "NumError")
                sb.AppendFormat("{0} ", "NumImportados")
                sb.AppendFormat("FROM {0} ", Me.HeaderTableName)
                sb.AppendFormat("WHERE NUM_DOC > 0")

                Return SqlHelper.ExecuteDatatable(sb.ToString(), Me.ConnectionString)

            End If

            Return Nothing

        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObjectDet: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Needs only the detail table name. NUM_DOC is not in the column list, so the returned rows
    ''' carry no value that ties them to their header.
    ''' </summary>
    Public Function GetEntityObjectDet() As DataTable
        Try

            If Not String.IsNullOrEmpty(Me.DetailTableName) Then
                Dim sb As New System.Text.StringBuilder

                sb.AppendFormat("SELECT ")
                sb.AppendFormat("{0}, ", "UUID")
                sb.AppendFormat("{0}, ", "FechaCreacion")
                sb.AppendFormat("{0}, ", "RealizadoPor")
                sb.AppendFormat("{0}, ", "Archivo")
                sb.AppendFormat("{0}, ", "RFCEmpresa")
                sb.AppendFormat("{0}, ", "Status")
                sb.AppendFormat("{0} ", "Mensaje")
                sb.AppendFormat("FROM {0} ", Me.DetailTableName)
                sb.AppendFormat("WHERE NUM_DOC > 0")

                Return SqlHelper.ExecuteDatatable(sb.ToString(), Me.ConnectionString)

            End If

            Return Nothing

        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObjectDet: {0}", ex.Message))
        End Try
    End Function

    Public Shared Function GetQueryBitacoraByCreationEnc() As String
        Try

            Dim sb As New System.Text.StringBuilder

            sb.AppendFormat("SELECT ")
            sb.AppendFormat("{0}, ", "NUM_DOC")
            sb.AppendFormat("{0}, ", "FechaEjecucion")
            sb.AppendFormat("{0}, ", "FechaInicio")
            sb.AppendFormat("{0}, ", "FechaFin")
            sb.AppendFormat("{0}, ", "RFC")
            sb.AppendFormat("{0}, ", "NumBuscados")
            sb.AppendFormat("{0}, ", "NumError")
            sb.AppendFormat("{0} ", "NumImportados")
            sb.AppendFormat("FROM <Bitacora> WHERE {0} > 0 ", "NUM_DOC")
            ' DateAdd(dd, DateDiff(dd, 0, x), 0) drops the time of day, so a parameter at 14:30
            ' becomes midnight of that day. Only the parameters are truncated here, not the
            ' columns.
            sb.AppendFormat("And {0} >= DateAdd(dd, DateDiff(dd, 0, @FechaInicio ),0) ", "FechaInicio")
            ' Because the FechaFin column keeps its time, a row whose FechaFin is 09:00 on the end
            ' day fails this test: the parameter is truncated to midnight, and 09:00 is later than
            ' midnight.
            sb.AppendFormat("And {0} <= DateAdd(dd, DateDiff(dd, 0, @FechaFin ),0) ", "FechaFin")

            Return sb.ToString

        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject :{0}", ex.Message))
        End Try
    End Function

    Public Shared Function GetQueryBitacoraByExecute() As String
        Try

            Dim sb As New System.Text.StringBuilder

            sb.AppendFormat("SELECT ")
            sb.AppendFormat("{0}, ", "NUM_DOC")
            sb.AppendFormat("{0}, ", "FechaEjecucion")
            sb.AppendFormat("{0}, ", "FechaInicio")
            sb.AppendFormat("{0}, ", "FechaFin")
            sb.AppendFormat("{0}, ", "RFC")
            sb.AppendFormat("{0}, ", "NumBuscados")
            sb.AppendFormat("{0}, ", "NumError")
            sb.AppendFormat("{0} ", "NumImportados")
            sb.AppendFormat("FROM <Bitacora> WHERE {0} > 0 ", "NUM_DOC")
            ' Both the column and the parameters are truncated to whole days, so the range is
            ' inclusive of full days; an execution at 23:59 on the @FechaFin day still matches.
            sb.AppendFormat("And DateAdd(dd, DateDiff(dd, 0, {0}), 0) >= DateAdd(dd, DateDiff(dd, 0, @FechaInicio), 0) and DateAdd(dd, DateDiff(dd, 0, {0}), 0) <= DateAdd(dd, DateDiff(dd, 0, @FechaFin), 0)", "FechaEjecucion")
            Return sb.ToString

        Catch ex As Exception
            Throw New Exception(String.Format("GetQueryBitacoraByExecute: {0}", ex.Message))
        End Try
    End Function

    Public Function GetQueryBitacoraByExecuteDet() As String
        Try

            Dim sb As New System.Text.StringBuilder

            sb.AppendFormat("SELECT ")
            sb.AppendFormat("BitacoraDet.{0}, ", "NUM_DOC")
            sb.AppendFormat("BitacoraDet.{0}, ", "UUID")
            sb.AppendFormat("BitacoraDet.{0}, ", "FechaCreacion")
            sb.AppendFormat("BitacoraDet.{0}, ", "RealizadoPor")
            sb.AppendFormat("BitacoraDet.{0}, ", "Archivo")
            sb.AppendFormat("BitacoraDet.{0}, ", "RFCEmpresa")
            sb.AppendFormat("BitacoraDet.{0}, ", "Status")
            sb.AppendFormat("BitacoraDet.{0} ", "Mensaje")
            sb.AppendFormat("FROM {0} AS BitacoraEnc ", HeaderTableName)
            ' Header and detail rows are paired on NUM_DOC, so a detail row without a matching
            ' header number does not appear.
            sb.AppendFormat("INNER JOIN {0} AS BitacoraDet ON BitacoraEnc.{1} = BitacoraDet.{2} ", Me.DetailTableName, "NUM_DOC", "NUM_DOC")
            sb.AppendFormat("WHERE BitacoraEnc.{0} > 0 ", "NUM_DOC")
            ' BETWEEN is inclusive at both ends, and with the day truncation a start and end on
            ' the same day match every execution on that day.
            sb.AppendFormat("And DATEADD(DD, DATEDIFF(DD, 0, BITACORAENC.{0}), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, @FECHAINICIO), 0) AND DATEADD(DD, DATEDIFF(DD, 0, @FECHAFIN), 0)", "FechaEjecucion")
            Return sb.ToString

        Catch ex As Exception
            Throw New Exception(String.Format("GetQueryBitacoraByExecute: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Does nothing when no file names are passed. The UPDATE goes to the fixed table BDVELLETOR
    ''' and sets Procesado = 1 on rows whose historical XML document name is in the list.
    ''' </summary>
    Public Sub UpdateStatuImport(ParamArray FileNames As String())
        Try

            If FileNames IsNot Nothing AndAlso FileNames.Length > 0 Then
                Dim sb As New System.Text.StringBuilder
                ' The indexed Select overload numbers the placeholders by position; for three
                ' names it gives @Archivo0, @Archivo1 and @Archivo2, and the IN list becomes
                ' "@Archivo0, @Archivo1, @Archivo2".
                Dim ParamNames As String() = FileNames.Select(Function(f, i) "@Archivo" & i).ToArray()

                sb.AppendFormat("UPDATE BDVELLETOR SET Procesado = 1 WHERE StrNombreDocumentoXml_Historico IN({0})", String.Join(", ", ParamNames))

                Dim DataObject As New CLS_BaseDataObject With {.ConnectionString = Me.ConnectionString}
                ' Parameter names and file names are matched by position, so the file names go in
                ' as parameter values rather than as SQL text. The scalar result of the UPDATE is
                ' discarded.
                DataObject.ExecuteScalar(sb.ToString(), ParamNames, FileNames)
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("UpdateStatuImport: {0}", ex.Message))
        End Try
    End Sub

End Class
End Namespace
