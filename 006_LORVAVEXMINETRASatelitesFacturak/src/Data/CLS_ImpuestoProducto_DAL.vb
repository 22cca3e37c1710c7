' Saves per-product tax rows into a book table, either one record at a time through the eBOOK data
' layer or in bulk from invoice XML already stored in the database. The bulk path takes a table
' with uuid and NUM_DOC columns, which is the shape GetXMLs returns. For each row it loads the
' stored XML and deserializes it as a cfdv3_3.Comprobante. It then finds the detail row id for
' each concept, merges that concept's transfer and withholding taxes, and appends guarded insert
' statements to a script. EjecutaInserciones runs each batch of that script in one transaction,
' numbering the new rows from the dbconf_bloq counter of BookName. CallBack events report progress
' and the outcome, so CallBack must be set before the bulk path runs.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports System.ComponentModel.TypeConverter
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Namespace Data
Public Class CLS_ImpuestoProducto_DAL
    ''' <summary>
    ''' Book used by BookName, which the bulk save, the folio counter and the constructor rely on;
    ''' Insert and Update use it only when TypeModule is Zalrevik.
    ''' </summary>
    Public Const m_BookName As String = "gImpuestoProducto"
    ''' <summary>
    ''' Book that Insert and Update write to when TypeModule is ValidaNET.
    ''' </summary>
    Public Const v_BookName As String = "vImpuestoProducto"

    ''' <summary>
    ''' MaestraDAL class
    ''' </summary>
    ''' <remarks>
    ''' These variables are used to access data tables name, ConnectionString
    ''' PrimaryColumnName in associated Book in order to get data from sql server.
    ''' </remarks>
    Private MaestraDAL As eBOOK.DataLayer.CLS_MAESTRA
    Private HeaderTableName As String = String.Empty

    'Propiedades
    ''' <summary>
    ''' Connection String for the database
    ''' </summary>
    Private _ConnectionString As String
    Public Property ConnectionString() As String
        Get
            Return Me._ConnectionString
        End Get
        Set(ByVal value As String)
            Me._ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Property that help us to fire events
    ''' </summary>
    Private _CallBack As PROCNASA.BackgroundTask.CLS_BackgroundCallBack
    ''' <summary>
    ''' Receives SHOWLOADING, MESSAGE, UPDATEROW, PROGRESS, FINISHED, CANCELLED, ERROR and
    ''' HIDELOADING events from GuardaImpuestosDeLosProductos. It is used there without a null
    ''' check.
    ''' </summary>
    Public Property CallBack() As PROCNASA.BackgroundTask.CLS_BackgroundCallBack
        Get
            Return Me._CallBack
        End Get
        Set(value As PROCNASA.BackgroundTask.CLS_BackgroundCallBack)
            Me._CallBack = value
        End Set
    End Property

    ''' <summary>
    ''' Overridable, so a derived class that overrides it changes the table checked by the bulk save
    ''' and the dbconf_bloq row whose folio counter is read and advanced.
    ''' </summary>
    Public Overridable ReadOnly Property BookName() As String
        Get
            Return m_BookName
        End Get
    End Property
    Public Enum TypeSystem
        ValidaNET = 0
        Zalrevik = 1
    End Enum
    Private _TypeModule As TypeSystem
    ''' <summary>
    ''' The field starts at its enum default, ValidaNET (0). Until this property is set, Insert and
    ''' Update therefore target v_BookName.
    ''' </summary>
    Public Property TypeModule() As TypeSystem
        Get
            Return _TypeModule
        End Get
        Set(value As TypeSystem)
            _TypeModule = value
        End Set
    End Property
    ''' <summary>
    ''' Insert and Update pick their book through this: ValidaNET uses v_BookName, Zalrevik uses
    ''' m_BookName, and any other value gives an empty string. BookName always returns m_BookName,
    ''' whatever TypeModule is.
    ''' </summary>
    Private Function GetBookName() As String
        Select Case _TypeModule
            Case TypeSystem.ValidaNET
                Return v_BookName
            Case TypeSystem.Zalrevik
                Return m_BookName
            Case Else
                Return String.Empty
        End Select
    End Function
    ''' <summary>
    ''' Constructor, get the ConnectionString Value and initialize MaestraDAL
    ''' </summary>
    ''' <remarks>
    ''' MaestraDAL is initialized with ConnectionString value by default
    ''' Se agrego la propiedad TypeModule para diferenciar si el modulo es DocumentoElectronico o ZalreVik
    ''' </remarks>
    Public Sub New()
        ' The backing field is still empty at this point, so the connection string is always taken
        ' from CONFIG.SystemConnectionString when that value is present. Otherwise it stays empty
        ' until a caller sets the property.
        If String.IsNullOrEmpty(Me.ConnectionString) Then
            If CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then Me.ConnectionString = CONFIG.SystemConnectionString
            End If
        End If
        ' The data-layer helper gets the connection string as it stands now; setting
        ' ConnectionString later does not update this instance.
        MaestraDAL = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}

        'Asignamos propiedades principales
        Me.HeaderTableName = MaestraDAL.GetHeaderTableName(Me.BookName)

    End Sub

    ''' <summary>
    ''' Insert a product tax
    ''' </summary>
    ''' <param name="ImpuestoProducto">CLS_ImpuestoProducto</param>
    ''' <returns>New Folio</returns>
    Public Function Insert(ByVal ImpuestoProducto As Entity.CLS_ImpuestoProducto_Info) As Integer
        Try
            ' A null entity writes nothing and returns 0, the same value a caller might see for a
            ' failed insert.
            If ImpuestoProducto IsNot Nothing Then
                Dim ValuesList As New List(Of CLS_FieldValues)
                With ImpuestoProducto
                    ValuesList.Add(New CLS_FieldValues("IdDetalle", .IdDetalle, eBOOK.DataLayer.ModEnums.FieldType.Moneda))
                    ValuesList.Add(New CLS_FieldValues("Importe", .Importe, eBOOK.DataLayer.ModEnums.FieldType.Decimales))
                    ValuesList.Add(New CLS_FieldValues("Impuesto", .Impuesto, eBOOK.DataLayer.ModEnums.FieldType.Alfanumerico))
                    ValuesList.Add(New CLS_FieldValues("Base", .Base, eBOOK.DataLayer.ModEnums.FieldType.Decimales))
                    ValuesList.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota, eBOOK.DataLayer.ModEnums.FieldType.Decimales))
                    ValuesList.Add(New CLS_FieldValues("Tipo", .Tipo, eBOOK.DataLayer.ModEnums.FieldType.Alfanumerico))
                    ValuesList.Add(New CLS_FieldValues("TipoFactor", .TipoFactor, eBOOK.DataLayer.ModEnums.FieldType.Alfanumerico))
                End With
                ' Field names and types must match the columns of the book returned by
                ' GetBookName. The folio the data layer produces is returned unchanged.
                Dim NewFolio As Integer = eBOOK.DataLayer.Functions.InsertinBook(Me.GetBookName, ValuesList, Nothing, Me.ConnectionString)
                Return NewFolio
            Else
                Return 0
            End If
        Catch ex As Exception
            ' The message is rewrapped with a method prefix, so callers see text like "Insert:
            ' <original message>".
            Throw New Exception(String.Format("Insert: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Update a product tax
    ''' </summary>
    ''' <param name="ImpuestoProducto">CLS_ImpuestoProducto</param>
    ''' <returns>1 or 0</returns>
    Public Function Update(ByVal ImpuestoProducto As Entity.CLS_ImpuestoProducto_Info) As Integer
        Try
            If ImpuestoProducto IsNot Nothing Then
                Dim ValuesList As New List(Of CLS_FieldValues)
                With ImpuestoProducto
                    ValuesList.Add(New CLS_FieldValues("IdDetalle", .IdDetalle, eBOOK.DataLayer.ModEnums.FieldType.Moneda))
                    ValuesList.Add(New CLS_FieldValues("Importe", .Importe, eBOOK.DataLayer.ModEnums.FieldType.Decimales))
                    ValuesList.Add(New CLS_FieldValues("Impuesto", .Impuesto, eBOOK.DataLayer.ModEnums.FieldType.Alfanumerico))
                    ValuesList.Add(New CLS_FieldValues("Base", .Base, eBOOK.DataLayer.ModEnums.FieldType.Decimales))
                    ValuesList.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota, eBOOK.DataLayer.ModEnums.FieldType.Decimales))
                    ValuesList.Add(New CLS_FieldValues("Tipo", .Tipo, eBOOK.DataLayer.ModEnums.FieldType.Alfanumerico))
                    ValuesList.Add(New CLS_FieldValues("TipoFactor", .TipoFactor, eBOOK.DataLayer.ModEnums.FieldType.Alfanumerico))
                End With
                ' The entity's Id selects the record to change. The result is whatever
                ' UpdateinBook reports, so the caller gets that value rather than a boolean.
                Dim out As Integer = eBOOK.DataLayer.Functions.UpdateinBook(Me.GetBookName, ValuesList, Nothing, ImpuestoProducto.Id, Me.ConnectionString)
                Return out
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Update: {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Expects columns uuid and NUM_DOC. A missing uuid column or an empty table skips all work but
    ''' still fires FINISHED. Rows are processed in order, and every 500th row (in the first batch)
    ''' triggers a batch commit.
    ''' </summary>
    Public Sub GuardaImpuestosDeLosProductos(ByVal dt As DataTable)
        Try
            ' Events bracket the whole run: SHOWLOADING here, and HIDELOADING in Finally, which
            ' fires on success, error and cancellation.
            Me.CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWLOADING"})

            ' Declared As Object, so calls on it are late-bound. These locals shadow the class
            ' fields with the same names for the rest of this method.
            Dim MaestraDAL As Object = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim HeaderTableName As String = MaestraDAL.GetHeaderTableName(Me.BookName)
            Dim HeaderTableNameMaestra = MaestraDAL.GetHeaderTableName("gMaestra")

            ' An unknown book stops the run before any row is read. The exception reaches the
            ' Catch below and is reported as an ERROR event.
            If String.IsNullOrEmpty(HeaderTableName) Then Throw New Exception($"No se encontró el book: {BookName}")

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 AndAlso dt.Columns.Contains("uuid") Then
                ' Batch size. NoPaso counts rows since the last flush and is compared against
                ' TotalNoRows - 1.
                Dim TotalNoRows As Integer = 500
                Dim NoPaso As Integer = 0
                Dim InsertScript As New StringBuilder

                For CaseNo = 0 To dt.Rows.Count - 1
                    Dim row As DataRow
                    row = dt.Rows(CaseNo)
                    Dim uuid As String = row("uuid").ToString.Trim
                    Dim NUM_DOC As Integer = Convert.ToInt32(row("NUM_DOC"))

                    'Se busca el XML
                    Dim XMlContent As Object = SqlHelper.ExecuteScalar((String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", "Xml", HeaderTableNameMaestra, "UUID", uuid.Replace("'", "''"))), Me.ConnectionString)

                    Dim XML As String
                    XML = ""
                    ' A missing UUID match or a null Xml leaves XML empty, and the row is skipped
                    ' but still reported through UPDATEROW and PROGRESS.
                    If XMlContent IsNot Nothing Then XML = XMlContent.ToString.Trim

                    If Not String.IsNullOrEmpty(XML) Then
                        Dim Comprobante As cfdv3_3.Comprobante = cfdv3_3.Comprobante.Deserialize(XML)

                        If Comprobante IsNot Nothing Then
                            If Comprobante.Conceptos IsNot Nothing AndAlso Comprobante.Conceptos.Count > 0 Then

                                For Each Concepto In Comprobante.Conceptos
                                    If Concepto.Impuestos IsNot Nothing Then
                                        If Concepto.Impuestos.Traslados IsNot Nothing OrElse Concepto.Impuestos.Retenciones IsNot Nothing Then
                                            ' Only concepts with at least one transfer or one
                                            ' withholding go on to the detail-row lookup.
                                            If (Concepto.Impuestos.Traslados IsNot Nothing AndAlso Concepto.Impuestos.Traslados.Count > 0) OrElse (Concepto.Impuestos.Retenciones IsNot Nothing AndAlso Concepto.Impuestos.Retenciones.Count > 0) Then
                                                'Obtenemos el IdDetalle del producto
                                                Dim HeaderTableNameComprobante As String = MaestraDAL.GetHeaderTableName("gComprobanteENC")
                                                Dim DetailTableNameComprobante As String = MaestraDAL.GetDetailTableName("gComprobanteENC")
                                                ' Matches the invoice detail by header IdgMaestra =
                                                ' NUM_DOC, by noIdentificacion, and by exact
                                                ' Descripcion. An empty NoIdentificacion is searched
                                                ' as "Sin clasificar". Quotes are doubled so the
                                                ' values stay inside their SQL literals.
                                                Dim IdDetalle As Object = SqlHelper.ExecuteScalar((String.Format("select Det.iddet from {0} Det left outer join {1} Enc on (Enc.Num_Doc = Det.Num_doc) where Enc.{2} = {3} and Det.{4} = '{5}' and Det.{6} = '{7}' and enc.num_doc > 0", DetailTableNameComprobante, HeaderTableNameComprobante, "IdgMaestra", NUM_DOC, "noIdentificacion", IIf(Not String.IsNullOrEmpty(Concepto.NoIdentificacion), Replace(Concepto.NoIdentificacion, "'", "''"), "Sin clasificar"), "Descripcion", Replace(Concepto.Descripcion, "'", "''"))), Me.ConnectionString)
                                                Dim IdDct As Integer = 0

                                                ' No match gives IdDct = 0, and the concept's taxes
                                                ' are then dropped.
                                                If IdDetalle IsNot Nothing Then IdDct = Convert.ToInt32(IdDetalle)
                                                If IdDct > 0 Then

                                                    ' The list is rebuilt for each concept, so merging
                                                    ' only happens among that concept's own taxes.
                                                    Dim ListaImpuestos As New List(Of CLS_ImpuestoProducto_Info)

                                                    If Concepto.Impuestos.Traslados IsNot Nothing AndAlso Concepto.Impuestos.Traslados.Count > 0 Then
                                                        For Each TrasladoTmp In Concepto.Impuestos.Traslados
                                                            ' Taxes with the same Impuesto, TasaOCuota, Tipo and
                                                            ' TipoFactor (case-insensitive) merge into one
                                                            ' entry. For example, two Traslado IVA lines at 0.16
                                                            ' Tasa with Importe 16 and 8 become one entry with
                                                            ' Importe 24 and the Base of the first line.
                                                            Dim Impuesto As CLS_ImpuestoProducto_Info = ListaImpuestos.Find(Function(x) x.IdDetalle = IdDct AndAlso String.Compare(x.Impuesto, TrasladoTmp.Impuesto.ToString, True) = 0 AndAlso x.TasaOCuota = TrasladoTmp.TasaOCuota AndAlso String.Compare(x.Tipo, "Traslado", True) = 0 AndAlso String.Compare(x.TipoFactor, TrasladoTmp.TipoFactor.ToString, True) = 0)
                                                            If Impuesto Is Nothing Then
                                                                ListaImpuestos.Add(New CLS_ImpuestoProducto_Info With {.Base = TrasladoTmp.Base, .IdDetalle = IdDct, .Importe = TrasladoTmp.Importe, .Impuesto = TrasladoTmp.Impuesto.ToString, .TasaOCuota = TrasladoTmp.TasaOCuota, .Tipo = "Traslado", .TipoFactor = TrasladoTmp.TipoFactor.ToString})
                                                            Else
                                                                Impuesto.Importe += TrasladoTmp.Importe
                                                            End If
                                                        Next
                                                    End If
                                                    If Concepto.Impuestos.Retenciones IsNot Nothing AndAlso Concepto.Impuestos.Retenciones.Count > 0 Then
                                                        For Each Retenciontmp In Concepto.Impuestos.Retenciones
                                                            ' Same merge rule as for transfers, with Tipo
                                                            ' "Retención". A withholding never merges with a
                                                            ' transfer of the same tax, because Tipo is part of
                                                            ' the key.
                                                            Dim Impuesto As CLS_ImpuestoProducto_Info = ListaImpuestos.Find(Function(x) x.IdDetalle = IdDct AndAlso String.Compare(x.Impuesto, Retenciontmp.Impuesto.ToString, True) = 0 AndAlso x.TasaOCuota = Retenciontmp.TasaOCuota AndAlso String.Compare(x.Tipo, "Retención", True) = 0 AndAlso String.Compare(x.TipoFactor, Retenciontmp.TipoFactor.ToString, True) = 0)
                                                            If Impuesto Is Nothing Then
                                                                ListaImpuestos.Add(New CLS_ImpuestoProducto_Info With {.Base = Retenciontmp.Base, .IdDetalle = IdDct, .Importe = Retenciontmp.Importe, .Impuesto = Retenciontmp.Impuesto.ToString, .TasaOCuota = Retenciontmp.TasaOCuota, .Tipo = "Retención", .TipoFactor = Retenciontmp.TipoFactor.ToString})
                                                            Else
                                                                Impuesto.Importe += Retenciontmp.Importe
                                                            End If
                                                        Next
                                                    End If
                                                    If ListaImpuestos.Count > 0 Then
                                                        For Each item In ListaImpuestos
                                                            Dim sb As New StringBuilder
                                                            ' The existence check keys on IdDetalle, Tipo,
                                                            ' Impuesto and TipoFactor but not TasaOCuota. When a
                                                            ' rerun or a second entry matches those four values,
                                                            ' its insert and its folio increment are skipped.
                                                            Dim CommandSQL As String = "if not exists(select num_doc from {0} where IdDetalle = {1} and Tipo = '{2}' and Impuesto = '{3}' and TipoFactor = '{4}')"
                                                            sb.AppendLine(String.Format(CommandSQL, HeaderTableName, item.IdDetalle, Replace(item.Tipo, "'", "''"), Replace(item.Impuesto, "'", "''"), Replace(item.TipoFactor, "'", "''")))
                                                            sb.AppendLine("begin")
                                                            sb.AppendLine(String.Format("   insert into {0}({1}, {2}, {3}, {4}, {5}, {6}, {7}, {8})", HeaderTableName, "Num_Doc", "IdDetalle", "Tipo", "Impuesto", "TipoFactor", "TasaOCuota", "Base", "Importe"))
                                                            ' @NextFolio is not declared here; it exists only
                                                            ' inside the wrapper built by EjecutaInserciones, so
                                                            ' this text cannot run on its own. Numbers are
                                                            ' written with their default string form.
                                                            sb.AppendLine(String.Format("   values(@NextFolio, {0}, '{1}', '{2}', '{3}', {4}, {5}, {6});", item.IdDetalle, Replace(item.Tipo, "'", "''"), Replace(item.Impuesto, "'", "''"), Replace(item.TipoFactor, "'", "''"), item.TasaOCuota, item.Base, item.Importe))
                                                            ' Advancing the folio only inside the begin/end
                                                            ' block means each inserted row gets the next
                                                            ' number, with no gaps for skipped rows.
                                                            sb.AppendLine("   set @NextFolio = @NextFolio + 1;")
                                                            sb.AppendLine("end")
                                                            InsertScript.AppendLine(sb.ToString)
                                                        Next
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If

                    ' Flushes at the last row, or when NoPaso reaches 499. NoPaso is reset to 0
                    ' and then immediately raised to 1 below. The first batch therefore holds rows
                    ' 0 to 499 (500 rows), and later batches hold 499 rows each, e.g. rows 500 to
                    ' 998.
                    If NoPaso = TotalNoRows - 1 OrElse CaseNo = dt.Rows.Count - 1 Then
                        Me.CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "MESSAGE", .StrValue = "Ejecutando Insersiones..."})
                        EjecutaInserciones(InsertScript)
                        InsertScript = New StringBuilder
                        NoPaso = 0
                    End If

                    ' Counting happens after the flush check, so a flushed row is already included
                    ' in the batch just sent.
                    NoPaso += 1
                    ' Each processed row is handed back to the caller through UPDATEROW, even when
                    ' nothing was inserted for it.
                    Me.CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "UPDATEROW", .BoolValue = True, .Obj = row})
                    Me.CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .IntValue = CaseNo})
                Next
            End If

            Me.CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED"})
        Catch ex As Exception
            ' The error text is written to a local text file before the caller is notified.
            LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteTextFile("Mtorres.txt", ex.Message)
            ' The same exception path serves cancellation. When CallBack reports a pending cancel,
            ' the caller gets CANCELLED instead of ERROR. Batches already committed stay in the
            ' database in either case.
            If Me.CallBack.CancellationPending Then
                Me.CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "CANCELLED"})
            Else
                Me.CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .MssgDet = String.Format("ProcessData: {0}", ex.Message)})
            End If
        Finally
            Me.CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "HIDELOADING"})
        End Try
    End Sub
    ''' <summary>
    ''' Runs one batch in a single transaction. It reads fol_act from the active dbconf_bloq row of
    ''' BookName, runs the inserts, and stores the advanced folio. On a SQL error the batch is
    ''' rolled back inside the script and the error is raised again, so the caller gets an exception.
    ''' </summary>
    Private Sub EjecutaInserciones(ByVal InsertScript As StringBuilder)
        Try
            Dim CommandSQL As New StringBuilder
            CommandSQL.AppendLine("begin tran ")
            CommandSQL.AppendLine("begin try ")
            CommandSQL.AppendLine("declare @NextFolio int;")
            ' The counter row is chosen by BookName and estatus 'A'. The folio is read inside the
            ' same transaction that later writes it back.
            CommandSQL.AppendLine(String.Format("select @NextFolio = fol_act from dbconf_bloq where des_bloq = '{0}' and estatus = 'A';", BookName))
            ' An empty batch still runs the transaction, and fol_act is written back unchanged.
            If Not String.IsNullOrEmpty(InsertScript.ToString) Then CommandSQL.AppendLine(InsertScript.ToString)
            ' Stores the folio one past the last row inserted, so the next batch or run continues
            ' the sequence.
            CommandSQL.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio where des_bloq = '{0}' and estatus = 'A';", BookName))
            CommandSQL.AppendLine("commit tran; ")
            CommandSQL.AppendLine("end try ")
            ' Any failing insert rolls back the whole batch, including the counter update.
            ' raiserror then sends the message to the client, where it becomes an exception
            ' prefixed with "EjecutaInserciones:".
            CommandSQL.AppendLine("begin catch ")
            CommandSQL.AppendLine("rollback tran; ")
            CommandSQL.AppendLine("declare @ErrMsg nvarchar(4000); set @ErrMsg = ERROR_MESSAGE(); ")
            CommandSQL.AppendLine("raiserror(@ErrMsg, 16, 1); ")
            CommandSQL.AppendLine("end catch ")

            If Not String.IsNullOrEmpty(CommandSQL.ToString) Then SqlHelper.ExecuteNonQuery(CommandSQL.ToString, Me.ConnectionString, 999)
        Catch ex As Exception
            Throw New Exception(String.Format("EjecutaInserciones: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Lists Num_Doc and UUID from the gMaestra header table for one year, month and origin. Month
    ''' is given as a number in text and stored as its Spanish name, through GetMonth.
    ''' </summary>
    Public Function GetXMLs(ByVal Year As Integer, ByVal Month As String, ByVal Origin As String) As DataTable
        Try
            Dim MaestraDAL As New eBOOK.DataLayer.CLS_MAESTRA
            ' Unlike the constructor, this helper gets no connection string; only the query below
            ' uses Me.ConnectionString.
            Dim HeaderTableName = MaestraDAL.GetHeaderTableName("gMaestra")
            Dim command As New StringBuilder
            command.Append(String.Format("SELECT {0},{1} ", "Num_Doc", "UUID"))
            command.Append(String.Format("FROM {0} ", HeaderTableName))
            ' Year is written unquoted as a number. Month and Origin are compared as quoted text,
            ' and quotes in Origin are doubled.
            command.Append(String.Format("WHERE {0} = {1} AND {2} = '{3}' AND {4} = '{5}'", "Anio", Year, "Mes", GetMonth(Month), "Origen", Replace(Origin, "'", "''")))

            Return SqlHelper.ExecuteDatatable(command.ToString, Me.ConnectionString, 999)

        Catch ex As Exception
            Throw New Exception(String.Format("GetXML: {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Maps a month number held in a string to its Spanish name. The return type is Object, since
    ''' none is declared.
    ''' </summary>
    Public Function GetMonth(Month As String)
        Try
            Dim Months() As String = New String() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"}

            ' Month is implicitly converted to a number. "3" gives index 2 and returns "Marzo".
            ' Non-numeric text, or a value outside 1 to 12, throws, and the error surfaces as
            ' "GetMonth: <message>".
            Return Months(Month - 1)
        Catch ex As Exception
            Throw New Exception(String.Format("GetMonth: {0}", ex.Message))
        End Try
    End Function

End Class
End Namespace
