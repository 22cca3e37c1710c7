' Imports XML files from the configured input folder into CLS_InterfaseGenericOperationInfo
' records. Each file is loaded into a DataSet whose tables come from the XML elements, and a
' single settings row is read from the header table that CLS_MAESTRA maps to the book "XMLQRCfg".
' The bill number and that row's series either find an existing operation or start a new one. The
' header is then filled from both sources. Charge lines are checked against the product catalog
' from GetProductTable and GetProductRow, and lines with code "1006" go to the ISH total instead
' of becoming details. The file is moved to an archive folder for its month and series and the
' operation is inserted. A failing file goes to CoreException handling and the loop continues.
' GetDocumentId reads the first positive num_doc from the same settings table.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Namespace DataLayer.Interfaces
''' <summary>
''' Clase para LN DAO
''' </summary>
Public Class CLS_XMLQRDAO
    Inherits CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' Book key that GetHeaderTableName turns into the name of the settings table used by
    ''' ImportDocuments and GetDocumentId.
    ''' </summary>
    Public Const BookName As String = "XMLQRCfg"

#Region "Constructor"
    ''' <summary>
    ''' Constructor por default
    ''' </summary>
    ''' <remarks>Usado para cuando el connection string no está definido en la ejecución o se utilizan componentes remotos</remarks>
    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Constructor que decide cual connectionstring usar
    ''' </summary>
    ''' <param name="SQLConnString">Cadena de conexión al SQL Server</param>
    ''' <remarks>Usado para cuando el connection string se controla en esta capa</remarks>
    Public Sub New(ByVal SQLConnString As String)
        MyBase.New(SQLConnString)

    End Sub
#End Region

#Region "Métodos Públicos"

    ''' <summary>
    ''' Needs gSystemConfig with an InputDirectory. Each XML file is handled on its own, and
    ''' configuration failures stop the run with a prefixed exception.
    ''' </summary>
    Public Sub ImportDocuments()
        Try
            If gSystemConfig IsNot Nothing Then
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    Dim ErrorDirectory As String = ""

                    ' No search pattern is given, so every file is listed; the extension test
                    ' below picks out the XML ones.
                    Dim files = Directory.GetFiles(gSystemConfig.InputDirectory)
                    If files IsNot Nothing AndAlso files.Length > 0 Then
                        Dim mDataset As DataSet
                        Dim MaestraBAL As CLS_MAESTRA
                        Dim TableName As String
                        Dim sqlCommand As String
                        Dim Mt1000Table As DataTable
                        Dim op As CLS_InterfaseGenericOperationInfo
                        Dim TipoComprobanteBAL As CLS_TipoComprobanteBAL
                        Dim SucursalBAL As CLS_SucursalBAL
                        Dim SerieBAL As CLS_SerieBAL
                        ' The product catalog is loaded once and shared by all files in this run,
                        ' so catalog changes made during the run are not seen.
                        Dim productTable As DataTable = Me.GetProductTable()
                        Dim productRow As DataRow
                        For Each fileName In files
                            Dim fi As FileInfo = New FileInfo(fileName)
                            ' Reset for each file so the catch below always gets a folder for the
                            ' current file rather than the previous one.
                            ErrorDirectory = LORVAVEX.PROCNASA.Funciones.mod_path_(gSystemConfig.InputDirectory)
                            Try

                                ' Non-XML files are skipped without error and stay in the input
                                ' folder.
                                If String.Compare(fi.Extension, ".xml", True) = 0 Then
                                    mDataset = New DataSet()

                                    ' ReadXml infers the schema, so table and column names come
                                    ' from the file's element names. Tables that are not present
                                    ' are checked for before each read below.
                                    mDataset.ReadXml(fileName)
                                    If mDataset IsNot Nothing AndAlso mDataset.Tables.Count > 0 Then
                                        MaestraBAL = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                                        TableName = MaestraBAL.GetHeaderTableName(BookName)
                                        If Not String.IsNullOrEmpty(TableName) Then
                                            ' Only the first row with a positive num_doc is used
                                            ' as the import settings for series, payment terms,
                                            ' VAT, ISH and branch.
                                            sqlCommand = String.Format("select top 1 * from {0} where num_doc > 0;", TableName)
                                            ' The query runs on CONFIG.SystemConnectionString, not
                                            ' on this instance's ConnectionString.
                                            Mt1000Table = SqlHelper.ExecuteDatatable(sqlCommand, CONFIG.SystemConnectionString)
                                            ' When the settings table has no such row, nothing is
                                            ' imported and the file stays in place, and no error
                                            ' is raised.
                                            If Mt1000Table IsNot Nothing AndAlso Mt1000Table.Rows.Count > 0 Then
                                                ' Row 0 of document_info must exist, and a null
                                                ' BILLNUMBER raises the exception below, which the
                                                ' per-file catch handles.
                                                If mDataset.Tables.Contains("Document_Info") AndAlso Not IsDBNull(mDataset.Tables("document_info").Rows(0)("BILLNUMBER")) Then
                                                    Dim Numcontrol As String = mDataset.Tables("document_info").Rows(0)("BILLNUMBER").ToString().Trim()
                                                    Dim Serie As String = Mt1000Table.Rows(0)("Serie").ToString.Trim
                                                    ' Looks up an already stored operation with this
                                                    ' bill number and series, so a file sent again
                                                    ' updates that operation instead of creating a
                                                    ' second one.
                                                    op = Me.GetGenericSQLOperation(Numcontrol, Serie)
                                                    If op Is Nothing Then
                                                        op = New CLS_InterfaseGenericOperationInfo()
                                                    End If
                                                    With op
                                                        ' Both dates take the import time, not a date from
                                                        ' the XML.
                                                        .FechaFactura = Now
                                                        .InvoiceDate = Now
                                                        .CondicionesPago = Mt1000Table.Rows(0)("CondicionesPago").ToString.Trim
                                                        .FolioSerie = Serie
                                                        .FormaPago = Mt1000Table.Rows(0)("FormaPago").ToString.Trim
                                                        .MetodoPago = Mt1000Table.Rows(0)("MetodoPago")
                                                        .Moneda = "MXN"
                                                        .NumeroControl = Numcontrol
                                                        ' When a table or row is missing, the assignment is
                                                        ' skipped, so a reused operation keeps its stored
                                                        ' value.
                                                        If mDataset.Tables.Contains("general") AndAlso mDataset.Tables("general").Rows.Count > 0 Then
                                                            .Observaciones1 = mDataset.Tables("general").Rows(0)("ARRIVALDATE").ToString.Trim
                                                        End If
                                                        If mDataset.Tables.Contains("general") AndAlso mDataset.Tables("general").Rows.Count > 0 Then
                                                            .Observaciones2 = mDataset.Tables("general").Rows(0)("DEPARTUREDATE").ToString.Trim
                                                        End If
                                                        If mDataset.Tables.Contains("guest_info") AndAlso mDataset.Tables("guest_info").Rows.Count > 0 Then
                                                            .Observaciones3 = mDataset.Tables("guest_info").Rows(0)("FIRSTNAME").ToString.Trim + " " + mDataset.Tables("guest_info").Rows(0)("LASTNAME").ToString.Trim
                                                        End If
                                                        If mDataset.Tables.Contains("general") AndAlso mDataset.Tables("general").Rows.Count > 0 Then
                                                            ' Val reads the leading number and ignores the rest,
                                                            ' so room "12A" gives 12 and non-numeric text gives
                                                            ' 0.
                                                            .ExtraNumerico1 = Val(mDataset.Tables("general").Rows(0)("ROOMNUMBER").ToString.Trim)
                                                        End If
                                                        ' The rate is fixed at 1 because the currency is
                                                        ' always set to "MXN" above.
                                                        .Paridad = 1
                                                        If mDataset.Tables.Contains("total_info") AndAlso mDataset.Tables("total_info").Rows.Count > 0 Then
                                                            ' Val only accepts a period as the decimal point and
                                                            ' stops at a comma, so "1234.50" gives 1234.5 but
                                                            ' "1,234.50" gives 1.
                                                            .Subtotal = CDec(Val(mDataset.Tables("total_info").Rows(0)("TOTALNETAMOUNT").ToString.Trim))
                                                        End If
                                                        If mDataset.Tables.Contains("total_info") AndAlso mDataset.Tables("total_info").Rows.Count > 0 Then
                                                            .TotalImporte = CDec(Val(mDataset.Tables("total_info").Rows(0)("TOTALGROSSAMOUNT").ToString.Trim))
                                                        End If

                                                        ' The VAT rate comes from the settings row, not from
                                                        ' the XML; a null there leaves the current value.
                                                        If Not IsDBNull(Mt1000Table.Rows(0)("IVAPorciento")) Then
                                                            .TasaIva = CDec(Mt1000Table.Rows(0)("IVAPorciento"))
                                                        End If
                                                        If mDataset.Tables.Contains("total_info") AndAlso mDataset.Tables("total_info").Rows.Count > 0 Then
                                                            .TotalIva = CDec(Val(mDataset.Tables("total_info").Rows(0)("TAX1AMOUNT").ToString.Trim))
                                                        End If

                                                        TipoComprobanteBAL = New CLS_TipoComprobanteBAL
                                                        ' The voucher type is looked up by key "F" and its
                                                        ' description is then set to "F".
                                                        .TipoComprobante = TipoComprobanteBAL.GetTipoComprobanteByClave("F")
                                                        .TipoComprobante.Descripcion = "F"
                                                        SucursalBAL = New CLS_SucursalBAL
                                                        ' The branch id from the settings row also serves as
                                                        ' the issuing place below.
                                                        .Sucursal = SucursalBAL.GetSucursal(CInt(Mt1000Table.Rows(0)("SucursalId")))
                                                        SerieBAL = New CLS_SerieBAL
                                                        .Serie = SerieBAL.GetSeriesBySerie(.FolioSerie)
                                                        If mDataset.Tables.Contains("PAYEE") AndAlso mDataset.Tables("PAYEE").Rows.Count > 0 Then
                                                            .Receptor.Rfc = mDataset.Tables("PAYEE").Rows(0)("TAX1NUMBER").ToString.Trim
                                                        End If
                                                        .ExpedidoEn = .Sucursal
                                                        .FacturakFileNameTXT = fi.Name
                                                        ' A reused operation already has its stored details
                                                        ' and ISH total, so both are cleared to keep the
                                                        ' lines from adding up a second time.
                                                        .Detalle.Clear()
                                                        .ISHImporte = 0
                                                        If mDataset.Tables.Contains("positive_charge") _
                                                            AndAlso mDataset.Tables("positive_charge").Rows.Count > 0 Then

                                                            ' Each positive charge becomes either ISH or a
                                                            ' detail line. Its catalog row is looked up by the
                                                            ' trimmed CODE.
                                                            For Each row As DataRow In mDataset.Tables("positive_charge").Rows
                                                                productRow = Me.GetProductRow(productTable, row("CODE").ToString.Trim)
                                                                ' Code "1006" lines add to ISHImporte. For example,
                                                                ' two such lines of 50 and 30 give 80, and no detail
                                                                ' is added for them.
                                                                If String.Compare(row("CODE").ToString.Trim, "1006", True) = 0 Then
                                                                    'cuando es el ISH, no se va como detalle hay que venga aqui
                                                                    .ISHImporte += Val(row("NETAMOUNT").ToString.Trim)
                                                                    ' The ISH rate is read again from the settings row
                                                                    ' for each "1006" line.
                                                                    .ISHPorciento = CDec(Val(Mt1000Table.Rows(0)("ISHPorciento").ToString.Trim))
                                                                Else
                                                                    ' A line is kept when the product is not in the
                                                                    ' catalog, its ExcluirDelCFD is null, or it is not
                                                                    ' 1. OrElse stops before Item is read on a missing
                                                                    ' row. Catalog products whose ExcluirDelCFD is 1
                                                                    ' are dropped.
                                                                    If productRow Is Nothing OrElse IsDBNull(productRow.Item("ExcluirDelCFD")) OrElse productRow.Item("ExcluirDelCFD") <> 1 Then
                                                                        Dim det As New CLS_OperacionDetalleInfo
                                                                        ' Values go through Val, so the same period-only
                                                                        ' number rule applies, and blank fields become 0.
                                                                        det.Identificacion = row("CODE").ToString.Trim
                                                                        det.Cantidad = Val(row("QUANTITY").ToString.Trim)
                                                                        det.Descripcion = row("DESCRIPTION").ToString.Trim
                                                                        det.Importe = Val(row("NETAMOUNT").ToString.Trim)
                                                                        det.ValorUnitario = Val(row("UNITPRICE").ToString.Trim)
                                                                        .Detalle.Add(det)
                                                                    End If
                                                                End If

                                                            Next
                                                        End If
                                                        'Mover el archivo a su respectivo directorio succiones
                                                        ErrorDirectory = String.Format("{0}{1}\{2}", LORVAVEX.PROCNASA.Funciones.mod_path_(gSystemConfig.InputDirectory),
                                                                                                    Format(Now, "_yyyyMM"), Serie & "\")
                                                        ' Archive folder is the input folder, then "_yyyyMM"
                                                        ' of the current month, then the series, so each
                                                        ' month and series gets its own subfolder.
                                                        ' ErrorDirectory starts as the input folder for each
                                                        ' file: in the catch it holds the folder that holds
                                                        ' this file.
                                                        If Not Directory.Exists(ErrorDirectory) Then
                                                            Directory.CreateDirectory(ErrorDirectory)
                                                        End If
                                                        Dim destpath As String = Path.Combine(ErrorDirectory, fi.Name)
                                                        If File.Exists(destpath) Then
                                                            File.Delete(destpath)
                                                        End If

                                                        ' The file is moved into the archive folder, with
                                                        ' mod_path_ applied to the folder before the name is
                                                        ' appended.
                                                        File.Move(fileName, String.Format("{0}{1}", LORVAVEX.PROCNASA.Funciones.mod_path_(ErrorDirectory), fi.Name))
                                                        ' The insert runs after the move, so if it fails the
                                                        ' catch starts with the file already in the archive
                                                        ' folder.
                                                        Me.Insert(op)
                                                    End With
                                                Else
                                                    Throw New Exception("No fue posible extraer el campo BILLNUMBER")
                                                End If

                                            End If
                                        Else
                                            Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", BookName))
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                ' The exception is wrapped but not rethrown. After the
                                ' move-to-error and e-mail calls, the loop goes on to the next
                                ' file.
                                Dim _msg As String = "ErrorImportacion:" & fi.Name & ":" & ex.Message
                                ex = New CoreException(ex.Message, _msg)

                                CoreException.CoreException_MoverArchivosImportacion_AError(fi.Name, ErrorDirectory)
                                CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & fi.Name, "")
                                SetNewMensaje(_msg)
                            End Try

                        Next

                    End If
                Else
                    Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                End If
            Else
                Throw New Exception("Debe completar la configuración de la interface.")
            End If

        Catch ex As Exception
            ' Only failures outside the per-file work land here. The message gets a prefix and is
            ' thrown again.
            Dim msg As String = String.Format("CLS_XMLQRDAO.ImportDocuments: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first positive num_doc in the settings table, or 0 when there is none. A missing
    ''' table mapping raises an exception.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Try

            Dim maestra = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TableName As String = maestra.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(TableName) Then
                Dim cmd As New System.Text.StringBuilder
                cmd.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", TableName))
                cmd.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", TableName))
                cmd.AppendLine("else")
                cmd.AppendLine("select 0;")
                ' The SQL chooses between the row and 0 in a single round trip. With no row where
                ' num_doc > 0, the "else" branch returns 0.
                Return SqlHelper.ExecuteScalar(cmd.ToString(), CONFIG.SystemConnectionString)
            Else
                Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("CLS_XMLAlleTixDAO.GetDocumentId: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Loads every catalog row with a positive num_doc from the table mapped to the book
    ''' "eProduct", for GetProductRow to search in memory.
    ''' </summary>
    Public Function GetProductTable() As DataTable
        Try
            Dim mMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim productTableName As String = mMaestra.GetHeaderTableName("eProduct")


            Dim sqlCommand As String = String.Format("select * from {0} where num_doc > 0", productTableName)
            Return SqlHelper.ExecuteDatatable(sqlCommand, CONFIG.SystemConnectionString)
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_XMLQRDAO.GetProductTable: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first catalog row whose Clave equals DesiredCode, or Nothing when the table is
    ''' Nothing, the code is empty, or no row matches.
    ''' </summary>
    Public Function GetProductRow(ByVal ProductTable As DataTable, ByVal DesiredCode As String) As DataRow
        Dim productRow As DataRow = Nothing
        Try
            If ProductTable IsNot Nothing AndAlso Not String.IsNullOrEmpty(DesiredCode) Then
                ' Single quotes are doubled for the filter expression, so code O'K becomes 'O''K'.
                ' CurrentRows leaves out rows deleted in the DataTable.
                Dim rows As DataRow() = ProductTable.Select(String.Format("Clave = '{0}'", DesiredCode.Replace("'", "''")), "", DataViewRowState.CurrentRows)
                If rows IsNot Nothing AndAlso rows.Length > 0 Then
                    productRow = rows(0)
                    ' Exit Try jumps to the Return with the row found.
                    Exit Try
                End If
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_XMLQRDAO.GetProductRow: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return productRow
    End Function

#End Region

End Class

End Namespace
