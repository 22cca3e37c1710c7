' Copies per-line tax data from stored invoice XML into the product-tax book, and also offers
' single-record insert and update for that book. GetXMLs returns the Num_Doc and UUID rows for one
' period and origin, which is the table shape GuardaImpuestosDeLosProductos reads. For each of
' those rows, the bulk save loads the stored XML and deserializes it as a cfdv3_3 Comprobante. It
' then matches each concept to an existing invoice detail line, merges that concept's taxes and
' appends guarded insert statements. Batches of statements go through EjecutaInserciones, which
' numbers new rows from the folio counter in dbconf_bloq inside one transaction. Progress, errors
' and completion are reported through the CallBack property, which must be set before the bulk
' save runs.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Data
Public Class CLS_ImpuestoProducto_DAL

#Region " Variables Locales "

    ''' <summary>
    ''' Book used by the bulk save and its folio counter; Insert and Update use it only when
    ''' TypeModule is Zalrevik.
    ''' </summary>
    Public Const m_BookName As String = "gImpuestoProducto"
    ''' <summary>
    ''' Book chosen by GetBookName when TypeModule is ValidaNET, which is also the value of an unset
    ''' TypeModule because that member is 0.
    ''' </summary>
    Public Const v_BookName As String = "vImpuestoProducto"

    Dim MaestraDAL As CLS_MAESTRA

    ''' <summary>
    ''' Resolved once in the constructor from BookName; the bulk save looks its own table names up
    ''' again rather than reading this field.
    ''' </summary>
    Dim HeaderTableName As String = String.Empty

    Enum TypeSystem
        ValidaNET = 0
        Zalrevik = 1
    End Enum

#End Region

#Region " Propiedades "

    ''' <summary>
    ''' Always returns the constant m_BookName, whatever TypeModule holds; being Overridable, a
    ''' derived class can change the book used by the bulk save and by the folio lookup.
    ''' </summary>
    Public Overridable ReadOnly Property BookName() As String
        Get
            Return m_BookName
        End Get
    End Property
    ''' <summary>
    ''' Cadena de Conexion a la BD.
    ''' </summary>
    Public Property ConnectionString() As String

    Public Property CallBack As BackgroundTask.CLS_BackgroundCallBack

    ''' <summary>
    ''' Selects the book for Insert and Update through GetBookName; if it is never set, it is
    ''' ValidaNET.
    ''' </summary>
    Public Property TypeModule As TypeSystem

#End Region

#Region " Constructor de Clase "


    ''' <summary>
    ''' ConnectionString is still empty when the constructor runs, so it is taken from the global
    ''' configuration when that has a non-empty system connection string. Assigning ConnectionString
    ''' later does not change MaestraDAL or HeaderTableName, because both are fixed here.
    ''' </summary>
    Public Sub New()
        If (String.IsNullOrEmpty(ConnectionString)) AndAlso ([GLOBAL].CONFIG IsNot Nothing) AndAlso
           (Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString)) Then
            ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If

        MaestraDAL = New CLS_MAESTRA()
        MaestraDAL.ConnectionString = ConnectionString

        HeaderTableName = MaestraDAL.GetHeaderTableName(BookName)

    End Sub

#End Region

    ''' <summary>
    ''' Maps TypeModule to a book name: Zalrevik gives gImpuestoProducto and ValidaNET gives
    ''' vImpuestoProducto. Any other integer cast into the enum gives an empty string, which is then
    ''' passed on as the book name.
    ''' </summary>
    Private Function GetBookName() As String

        Select Case _TypeModule
            Case TypeSystem.Zalrevik
                Return m_BookName

            Case TypeSystem.ValidaNET
                Return v_BookName

        End Select

        Return String.Empty

    End Function

    ''' <summary>
    ''' Makes a value fit inside a single-quoted SQL literal by doubling each quote, so a'b becomes
    ''' a''b; Nothing becomes an empty string instead of raising an error.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal value As String) As String
        Return If(value, String.Empty).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Inserta el impuesto del producto.
    ''' </summary>
    ''' <param name="ImpuestoProducto">Datos del Impuesto</param>
    Public Function Insert(ByVal ImpuestoProducto As CLS_ImpuestoProducto_Info) As Integer

        Try

            ' A Nothing argument writes nothing and returns 0; otherwise the result is whatever
            ' InsertinBook returns for the seven fields below.
            If (Not ImpuestoProducto Is Nothing) Then
                Dim lstFields As New List(Of CLS_FieldValues)

                With ImpuestoProducto
                    lstFields.Add(New CLS_FieldValues("IdDetalle", .IdDetalle, ModEnums.FieldType.ftNumeric))
                    lstFields.Add(New CLS_FieldValues("Importe", .Importe, ModEnums.FieldType.ftDecimal))
                    lstFields.Add(New CLS_FieldValues("Impuesto", .Impuesto, ModEnums.FieldType.ftString))
                    lstFields.Add(New CLS_FieldValues("Base", .Base, ModEnums.FieldType.ftDecimal))
                    lstFields.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota, ModEnums.FieldType.ftDecimal))
                    lstFields.Add(New CLS_FieldValues("Tipo", .Tipo, ModEnums.FieldType.ftString))
                    lstFields.Add(New CLS_FieldValues("TipoFactor", .TipoFactor, ModEnums.FieldType.ftString))
                End With


                Return Functions.InsertinBook(GetBookName(), lstFields, Nothing, ConnectionString)
            End If

            Return 0

        Catch ex As Exception
            ' Only the message is kept, prefixed with the method name; the original exception is
            ' not attached as an inner exception.
            Throw New Exception(String.Format("Insert: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Actualiza el impuesto del producto.
    ''' </summary>
    ''' <param name="ImpuestoProducto">Datos del Impuesto</param>
    Public Function Update(ByVal ImpuestoProducto As CLS_ImpuestoProducto_Info) As Integer

        Try

            ' A Nothing argument returns 0 without touching the database.
            If (Not ImpuestoProducto Is Nothing) Then

                Dim lstFields As New List(Of CLS_FieldValues)

                With ImpuestoProducto
                    lstFields.Add(New CLS_FieldValues("IdDetalle", .IdDetalle, ModEnums.FieldType.ftNumeric))
                    lstFields.Add(New CLS_FieldValues("Importe", .Importe, ModEnums.FieldType.ftDecimal))
                    lstFields.Add(New CLS_FieldValues("Impuesto", .Impuesto, ModEnums.FieldType.ftString))
                    lstFields.Add(New CLS_FieldValues("Base", .Base, ModEnums.FieldType.ftDecimal))
                    lstFields.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota, ModEnums.FieldType.ftDecimal))
                    lstFields.Add(New CLS_FieldValues("Tipo", .Tipo, ModEnums.FieldType.ftString))
                    lstFields.Add(New CLS_FieldValues("TipoFactor", .TipoFactor, ModEnums.FieldType.ftString))
                End With

                ' Sends the same seven fields as Insert; the record is located by
                ' ImpuestoProducto.Id, which is not itself written as a field.
                Return Functions.UpdateinBook(GetBookName(), lstFields, Nothing, ImpuestoProducto.Id, ConnectionString)

            End If

            Return 0

        Catch ex As Exception
            Throw New Exception(String.Format("Update: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Expects a table with uuid and NUM_DOC columns, like the one GetXMLs returns. The
    ''' DataColumnCollection.Contains check ignores case, so the UUID column from GetXMLs passes it.
    ''' A Nothing or empty table, or one without that column, goes straight to FINISHED.
    ''' </summary>
    Public Sub GuardaImpuestosDeLosProductos(ByVal dt As DataTable)

        Try

            ' CallBack is used before any other work. If it is Nothing, the catch and finally
            ' blocks fail as well, so the method throws instead of reporting.
            CallBack.FireEvent(New BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "SHOWLOADING"})

            'Obtiene el nombre de la tabla
            Dim DocRelacDAL As Object = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            ' TableHeader is where tax rows are inserted and TableMaestra holds the stored XML per
            ' UUID; the lookup object is typed Object, so these calls are late-bound.
            Dim TableHeader As String = DocRelacDAL.GetHeaderTableName(BookName)
            Dim TableMaestra As Object = DocRelacDAL.GetHeaderTableName("gMaestra")

            ' Thrown inside the Try, so a missing book reaches the caller only as an ERROR event.
            If String.IsNullOrEmpty(TableHeader) Then Throw New Exception(String.Format("No se encontró el book: {0}", BookName))

            If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) AndAlso (dt.Columns.Contains("uuid")) Then

                ' x counts rows in the current batch, and a flush happens when x equals count - 1
                ' or at the last row. Because x is reset to 0 and then incremented, the first
                ' flush covers rows 0 to 499 (500 rows). Each later flush covers 499 rows, for
                ' example rows 500 to 998.
                Dim count As Integer = 500, x As Integer = 0
                Dim InsertScript As New Text.StringBuilder

                For i As Integer = 0 To dt.Rows.Count - 1

                    Dim row As DataRow = dt.Rows(i)
                    Dim itemUUID As String = row("uuid").ToString().Trim()
                    ' NUM_DOC links this row to invoice headers through IdgMaestra; a DBNull or
                    ' non-numeric value throws and ends the whole run as ERROR.
                    Dim j As Int32 = Convert.ToInt32(row("NUM_DOC"))

                    Dim s As String = $"select {"Xml"} from {TableMaestra} where {"UUID"} = '{EscapeSql(itemUUID)}' and num_doc > 0"

                    Dim objXml As Object = SqlHelper.ExecuteScalar(s, ConnectionString)
                    Dim strXML As String = ""

                    If (objXml IsNot Nothing) Then
                        strXML = objXml.ToString().Trim()
                    End If

                    ' A missing or blank XML means no tax inserts for this row. The row still
                    ' counts toward the batch and still gets UPDATEROW and PROGRESS events.
                    If Not String.IsNullOrEmpty(strXML) Then

                        Dim Comprobante As cfdv3_3.Comprobante = cfdv3_3.Comprobante.Deserialize(strXML)

                        If (Comprobante IsNot Nothing) Then

                            If (Comprobante.Conceptos IsNot Nothing) AndAlso (Comprobante.Conceptos.Count > 0) Then

                                For Each Concepto As cfdv3_3.ComprobanteConcepto In Comprobante.Conceptos

                                    If (Concepto.Impuestos Is Nothing) Then Continue For

                                    If (Concepto.Impuestos.Traslados Is Nothing) AndAlso (Concepto.Impuestos.Retenciones Is Nothing) Then Continue For

                                    ' Concepts whose transfer and withholding lists are both
                                    ' absent or empty produce nothing.
                                    If (Concepto.Impuestos.Traslados Is Nothing OrElse Concepto.Impuestos.Traslados.Count <= 0) AndAlso
                                       (Concepto.Impuestos.Retenciones Is Nothing OrElse Concepto.Impuestos.Retenciones.Count <= 0) Then Continue For

                                    ' Header and detail tables of the gComprobanteENC book; the
                                    ' detail table is resolved from the same book name.
                                    Dim gComprobanteENC As String = DocRelacDAL.GetHeaderTableName("gComprobanteENC")
                                    Dim gComprobanteDET As String = DocRelacDAL.GetDetailTableName("gComprobanteENC")

                                    ' Finds the detail line for this concept by the invoice's
                                    ' IdgMaestra (the row's NUM_DOC), its identifier and its
                                    ' description. An empty NoIdentificacion is matched against
                                    ' 'Sin clasificar'.
                                    s = $"select Det.iddet from {gComprobanteDET} Det " &
                                        $"left outer join {gComprobanteENC} Enc on (Enc.Num_Doc = Det.Num_doc) " &
                                        $"where Enc.{"IdgMaestra"} = {j} " &
                                        $"and Det.{"noIdentificacion"} = '{IIf(Not String.IsNullOrEmpty(Concepto.NoIdentificacion), EscapeSql(Concepto.NoIdentificacion), "Sin clasificar")}' " &
                                        $"and Det.{"Descripcion"} = '{EscapeSql(Concepto.Descripcion)}' and enc.num_doc > 0"

                                    Dim uObj As Object = SqlHelper.ExecuteScalar(s, ConnectionString)

                                    Dim id As Integer = 0

                                    If Not uObj Is Nothing Then
                                        id = Convert.ToInt32(uObj)
                                    End If

                                    ' Concepts without a matching detail line are skipped, so
                                    ' their taxes are never stored.
                                    If (id <= 0) Then Continue For

                                    ' Built fresh for each concept, so merging only combines taxes
                                    ' within one concept.
                                    Dim lstImpuesto As New List(Of CLS_ImpuestoProducto_Info)

                                    If (Concepto.Impuestos.Traslados IsNot Nothing) AndAlso (Concepto.Impuestos.Traslados.Count > 0) Then

                                        For Each ImpuestoTraslado As cfdv3_3.ComprobanteConceptoImpuestosTraslado In Concepto.Impuestos.Traslados

                                            ' Transfers with the same detail, tax, rate, kind and
                                            ' factor are merged: their amounts are added and the
                                            ' first entry's Base is kept. For example, two
                                            ' transfers of one tax at rate 0.16 with Importe 16
                                            ' and 8 become one entry with Importe 24.
                                            Dim currPod = lstImpuesto.Find(Function(item) item.IdDetalle = id AndAlso
                                                                                          String.Compare(item.Impuesto, ImpuestoTraslado.Impuesto.ToString(), True) = 0 AndAlso
                                                                                          item.TasaOCuota = ImpuestoTraslado.TasaOCuota AndAlso
                                                                                          String.Compare(item.Tipo, "Traslado", True) = 0 AndAlso
                                                                                          String.Compare(item.TipoFactor, ImpuestoTraslado.TipoFactor.ToString(), True) = 0)

                                            If (currPod Is Nothing) Then
                                                lstImpuesto.Add(New CLS_ImpuestoProducto_Info With {
                                                                .Base = ImpuestoTraslado.Base,
                                                                .IdDetalle = id,
                                                                .Importe = ImpuestoTraslado.Importe,
                                                                .Impuesto = ImpuestoTraslado.Impuesto.ToString(),
                                                                .TasaOCuota = ImpuestoTraslado.TasaOCuota,
                                                                .Tipo = "Traslado",
                                                                .TipoFactor = ImpuestoTraslado.TipoFactor.ToString()
                                                                })
                                            Else
                                                currPod.Importe += ImpuestoTraslado.Importe
                                            End If


                                        Next
                                    End If

                                    If (Concepto.Impuestos.Retenciones IsNot Nothing) AndAlso (Concepto.Impuestos.Retenciones.Count > 0) Then

                                        For Each ImpuestoRetencion As cfdv3_3.ComprobanteConceptoImpuestosRetencion In Concepto.Impuestos.Retenciones

                                            ' Uses the same merging rule as for transfers, with
                                            ' Tipo set to Retencion; a withholding never merges
                                            ' with a transfer because Tipo differs.
                                            Dim currPod = lstImpuesto.Find(Function(item) item.IdDetalle = id AndAlso
                                                                                  String.Compare(item.Impuesto, ImpuestoRetencion.Impuesto.ToString(), True) = 0 AndAlso
                                                                                  item.TasaOCuota = ImpuestoRetencion.TasaOCuota AndAlso
                                                                                  String.Compare(item.Tipo, "Retencion", True) = 0 AndAlso
                                                                                  String.Compare(item.TipoFactor, ImpuestoRetencion.TipoFactor.ToString(), True) = 0)

                                            If (currPod Is Nothing) Then
                                                lstImpuesto.Add(New CLS_ImpuestoProducto_Info With {
                                                                .Base = ImpuestoRetencion.Base,
                                                                .IdDetalle = id,
                                                                .Importe = ImpuestoRetencion.Importe,
                                                                .Impuesto = ImpuestoRetencion.Impuesto.ToString(),
                                                                .TasaOCuota = ImpuestoRetencion.TasaOCuota,
                                                                .Tipo = "Retencion",
                                                                .TipoFactor = ImpuestoRetencion.TipoFactor.ToString()
                                                                })
                                            Else
                                                currPod.Importe += ImpuestoRetencion.Importe
                                            End If

                                        Next
                                    End If

                                    If lstImpuesto.Count > 0 Then

                                        For Each ImpuestoPr As CLS_ImpuestoProducto_Info In lstImpuesto
                                            Dim sb As New Text.StringBuilder
                                            ' The existence test compares detail, kind, tax and
                                            ' factor but not TasaOCuota. So if two entries differ
                                            ' only in rate, only the first is inserted. Rows
                                            ' stored by an earlier run are skipped, so rerunning
                                            ' over the same invoices adds no duplicates.
                                            sb.AppendLine($"if not exists(select num_doc from {TableHeader} where IdDetalle = {ImpuestoPr.IdDetalle} and Tipo = '{EscapeSql(ImpuestoPr.Tipo)}' and Impuesto = '{EscapeSql(ImpuestoPr.Impuesto)}' and TipoFactor = '{EscapeSql(ImpuestoPr.TipoFactor)}')")
                                            sb.AppendLine("begin")
                                            sb.AppendLine($"   insert into {TableHeader}({"Num_Doc"}, {"IdDetalle"}, {"Tipo"}, {"Impuesto"}, {"TipoFactor"}, {"TasaOCuota"}, {"Base"}, {"Importe"})")
                                            ' Decimals are written in the invariant culture's
                                            ' format, so the decimal separator is always a
                                            ' period.
                                            sb.AppendLine($"   values(@NextFolio, {ImpuestoPr.IdDetalle}, '{EscapeSql(ImpuestoPr.Tipo)}', '{EscapeSql(ImpuestoPr.Impuesto)}', '{EscapeSql(ImpuestoPr.TipoFactor)}', {ImpuestoPr.TasaOCuota.ToString(Globalization.CultureInfo.InvariantCulture)}, {ImpuestoPr.Base.ToString(Globalization.CultureInfo.InvariantCulture)}, {ImpuestoPr.Importe.ToString(Globalization.CultureInfo.InvariantCulture)});")
                                            ' @NextFolio advances only when a row is actually
                                            ' inserted, so skipped rows use no folio.
                                            sb.AppendLine("   set @NextFolio = @NextFolio + 1;")
                                            sb.AppendLine("end")
                                            InsertScript.AppendLine(sb.ToString())
                                        Next

                                    End If

                                Next

                            End If

                        End If

                    End If

                    ' On the last row the flush runs even when the script is empty; it still reads
                    ' the folio and writes it back.
                    If (x = (count - 1)) OrElse (i = (dt.Rows.Count - 1)) Then
                        CallBack.FireEvent(New BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "MESSAGE", .StrValue = "Ejecutando Insersiones..."})
                        EjecutaInserciones(InsertScript)
                        InsertScript = New Text.StringBuilder()
                        x = 0
                    End If

                    x += 1

                    ' Sent for every input row, whether or not any tax was written for it.
                    CallBack.FireEvent(New BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "UPDATEROW", .BoolValue = True, .Obj = row})

                    CallBack.FireEvent(New BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .IntValue = i})

                Next

            End If

            CallBack.FireEvent(New BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED"})

        Catch ex As Exception
            ' The error text is also written to a fixed text file before it is reported.
            CLS_FileAccess.WriteTextFile("Tadeo.txt", ex.Message)
            ' The loop never checks CancellationPending, so a pending cancel is reported as
            ' CANCELLED only when some exception ends the run.
            If CallBack.CancellationPending Then
                CallBack.FireEvent(New BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "CANCELLED"})
            Else
                CallBack.FireEvent(New BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .MssgDet = String.Format("ProcessData: {0}", ex.Message)})
            End If

        Finally
            ' Sent after FINISHED, ERROR or CANCELLED, matching the SHOWLOADING sent at the start.
            CallBack.FireEvent(New BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "HIDELOADING"})
        End Try

    End Sub

    ''' <summary>
    ''' Runs one batch in a single transaction. The folio counter for BookName is read from its
    ''' active dbconf_bloq row, used as Num_Doc for each inserted row, and written back as the next
    ''' free value. For example, fol_act 100 with three inserts gives Num_Doc 100, 101 and 102 and
    ''' leaves fol_act at 103.
    ''' </summary>
    Private Sub EjecutaInserciones(ByVal InsertScript As Text.StringBuilder)

        Try

            Dim sb As New Text.StringBuilder()
            sb.AppendLine("begin tran ")
            sb.AppendLine("begin try ")
            sb.AppendLine("declare @NextFolio int;")
            ' If no active row exists, @NextFolio stays NULL, NULL + 1 stays NULL, and inserted
            ' rows get a NULL Num_Doc.
            sb.AppendLine($"select @NextFolio = fol_act from dbconf_bloq where des_bloq = '{BookName}' and estatus = 'A';")
            If Not String.IsNullOrEmpty(InsertScript.ToString()) Then
                sb.AppendLine(InsertScript.ToString())
            End If
            sb.AppendLine($"update dbconf_bloq set fol_act = @NextFolio where des_bloq = '{BookName}' and estatus = 'A';")
            sb.AppendLine("commit tran; ")
            sb.AppendLine("end try ")
            sb.AppendLine("begin catch ")
            ' Any failing statement rolls back the whole batch, including the folio update.
            ' raiserror at severity 16 then returns the message to the client as an error, which
            ' is rewrapped below.
            sb.AppendLine("rollback tran; ")
            sb.AppendLine("declare @ErrMsg nvarchar(4000); set @ErrMsg = ERROR_MESSAGE(); ")
            sb.AppendLine("raiserror(@ErrMsg, 16, 1); ")
            sb.AppendLine("end catch ")
            If Not String.IsNullOrEmpty(sb.ToString()) Then
                SqlHelper.ExecuteNonQuery(sb.ToString(), ConnectionString, 999)
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("EjecutaInserciones: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Returns Num_Doc and UUID of the master rows for one year, month and origin; Month is a month
    ''' number given as text, turned into a month name by GetMonth. The CLS_MAESTRA used for the
    ''' table lookup is not given this instance's ConnectionString.
    ''' </summary>
    Public Function GetXMLs(ByVal Year As Integer, ByVal Month As String, ByVal Origin As String) As DataTable

        Try

            Dim DocRelDAL As New CLS_MAESTRA()
            Dim TableMaestra As Object = DocRelDAL.GetHeaderTableName("gMaestra")

            Dim sb As New Text.StringBuilder()
            sb.Append($"SELECT {"Num_Doc"},{"UUID"} ")
            sb.Append($"FROM {TableMaestra} ")
            sb.Append($"WHERE {"Anio"} = {Year} AND {"Mes"} = '{GetMonth(Month)}' AND {"Origen"} = '{EscapeSql(Origin)}'")

            Return SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString, 999)

        Catch ex As Exception
            Throw New Exception(String.Format("GetXML: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Month is converted implicitly when 1 is subtracted, so "3" gives index 2 and returns Marzo.
    ''' "0", "13" or non-numeric text throws, and the error is rewrapped with a GetMonth prefix.
    ''' </summary>
    Public Function GetMonth(ByVal Month As String) As Object

        Try

            Dim lstMonths() As String = {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"}

            Return lstMonths(Month - 1)

        Catch ex As Exception
            Throw New Exception(String.Format("GetMonth: {0}", ex.Message))
        End Try

    End Function

End Class
End Namespace
