' Imports XML documents from the configured input directory as operation records, using one
' configuration row from the XMLQRCfg book's header table for series, payment settings, tax rates
' and branch. ImportDocuments loads the product table once, then reads each .xml file into a
' DataSet and looks up or creates the operation for its bill number and series. It fills header
' fields and totals from the document_info, general, guest_info, total_info and PAYEE tables, and
' turns positive_charge rows into detail lines or into the ISH amount. Each file is moved to a
' monthly folder named after the series before its operation is inserted, and a failure in one
' file is reported while the loop goes on. GetProductTable and GetProductRow supply the product
' lookup, and GetDocumentId reads the first positive num_doc from the same configuration table.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.Funciones

Namespace DataLayer.Interfaces
    Public Class CLS_XMLQRDAO
        Inherits CLS_GenericSQLInterfaseDAO
        ''' <summary>
        ''' Names the configuration book; its header table name is resolved through CLS_MAESTRA each
        ''' time it is needed.
        ''' </summary>
        Public Const BookName As String = "XMLQRCfg"

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub
        ''' <summary>
        ''' A file yields at most one operation. A bill that was already imported reuses the object
        ''' that GetGenericSQLOperation returns for the same number and series instead of starting a
        ''' new one.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                If gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        Dim FinalDirectory As String = ""
                        ' No search pattern is given, so every file is listed; only .xml files, in
                        ' any letter case, are processed below, and all other files are left in
                        ' place.
                        Dim mFilesArray() As String = IO.Directory.GetFiles(gSystemConfig.InputDirectory)
                        If mFilesArray IsNot Nothing AndAlso mFilesArray.Length > 0 Then
                            ' The product table is read once per run and shared by every file, so
                            ' product changes made during the run are not seen.
                            Dim ProductDT As DataTable = GetProductTable()
                            For Each fileName As String In mFilesArray
                                Dim mFileInfo As New IO.FileInfo(fileName)
                                FinalDirectory = mod_path_(gSystemConfig.InputDirectory)
                                Try
                                    If String.Compare(mFileInfo.Extension, ".xml", True) = 0 Then
                                        Dim mDataSet As New DataSet
                                        ' ReadXml infers one DataTable per repeated element, named
                                        ' after that element, and the code below looks these
                                        ' tables up by those names.
                                        mDataSet.ReadXml(fileName)
                                        If mDataSet IsNot Nothing AndAlso mDataSet.Tables.Count > 0 Then
                                            ' The configuration table name is resolved for each
                                            ' file through this DAO's ConnectionString, while the
                                            ' query itself runs on CONFIG.SystemConnectionString.
                                            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(BookName)
                                            If Not String.IsNullOrEmpty(TableName) Then
                                                ' Only the first row with num_doc above zero is
                                                ' used. When there is no such row, the file is
                                                ' skipped without a message and stays in the input
                                                ' folder.
                                                Dim QRCfgDT As DataTable = SqlHelper.ExecuteDatatable(String.Format("select top 1 * from {0} where num_doc > 0;", TableName), CONFIG.SystemConnectionString)
                                                If QRCfgDT IsNot Nothing AndAlso QRCfgDT.Rows.Count > 0 Then
                                                    ' Table lookups by name fall back to a
                                                    ' case-insensitive match, so "Document_Info" and
                                                    ' "document_info" find the same table. Its first row
                                                    ' must exist and hold a BILLNUMBER; a missing row or
                                                    ' column throws, and the file then counts as failed.
                                                    If mDataSet.Tables.Contains("Document_Info") AndAlso Not IsDBNull(mDataSet.Tables("document_info").Rows(0)("BILLNUMBER")) Then
                                                        Dim NumeroControl As String = mDataSet.Tables("document_info").Rows(0)("BILLNUMBER").ToString.Trim
                                                        Dim Serie As String = QRCfgDT.Rows(0)("Serie").ToString.Trim
                                                        ' When the lookup finds an operation for this number
                                                        ' and series, its fields are overwritten below;
                                                        ' otherwise a new one is built.
                                                        Dim gOperationInfo As CLS_InterfaseGenericOperationInfo = Me.GetGenericSQLOperation(NumeroControl, Serie)
                                                        If gOperationInfo Is Nothing Then gOperationInfo = New CLS_InterfaseGenericOperationInfo

                                                        With gOperationInfo
                                                            ' Both dates take the time of the import, not any
                                                            ' date from the XML.
                                                            .FechaFactura = Now
                                                            .InvoiceDate = Now

                                                            .CondicionesPago = QRCfgDT.Rows(0)("CondicionesPago").ToString.Trim

                                                            .FolioSerie = Serie

                                                            .FormaPago = QRCfgDT.Rows(0)("FormaPago").ToString.Trim

                                                            ' MetodoPago gets the raw column value without
                                                            ' trimming, unlike the other configuration fields.
                                                            .MetodoPago = QRCfgDT.Rows(0)("MetodoPago")

                                                            .Moneda = "MXN"
                                                            .NumeroControl = NumeroControl


                                                            ' Each optional section is read only when its table
                                                            ' exists and has a row. A missing section leaves the
                                                            ' field as it was, which for a reused operation is
                                                            ' the value already stored.
                                                            If mDataSet.Tables.Contains("general") AndAlso mDataSet.Tables("general").Rows.Count > 0 Then
                                                                .Observaciones1 = mDataSet.Tables("general").Rows(0)("ARRIVALDATE").ToString.Trim
                                                            End If
                                                            If mDataSet.Tables.Contains("general") AndAlso mDataSet.Tables("general").Rows.Count > 0 Then
                                                                .Observaciones2 = mDataSet.Tables("general").Rows(0)("DEPARTUREDATE").ToString.Trim
                                                            End If
                                                            If mDataSet.Tables.Contains("guest_info") AndAlso mDataSet.Tables("guest_info").Rows.Count > 0 Then
                                                                .Observaciones3 = mDataSet.Tables("guest_info").Rows(0)("FIRSTNAME").ToString.Trim + " " + mDataSet.Tables("guest_info").Rows(0)("LASTNAME").ToString.Trim
                                                            End If

                                                            If mDataSet.Tables.Contains("general") AndAlso mDataSet.Tables("general").Rows.Count > 0 Then
                                                                ' Val reads only the leading number and gives 0 for
                                                                ' empty or non-numeric text, so "12B" gives 12.
                                                                .ExtraNumerico1 = Val(mDataSet.Tables("general").Rows(0)("ROOMNUMBER").ToString.Trim)
                                                            End If

                                                            ' The exchange rate is fixed at 1 to go with the
                                                            ' fixed MXN currency.
                                                            .Paridad = 1

                                                            If mDataSet.Tables.Contains("total_info") AndAlso mDataSet.Tables("total_info").Rows.Count > 0 Then
                                                                ' Val always uses '.' as the decimal separator,
                                                                ' whatever the culture, so "1234.50" gives 1234.5.
                                                                .Subtotal = Val(mDataSet.Tables("total_info").Rows(0)("TOTALNETAMOUNT").ToString.Trim)
                                                            End If

                                                            If mDataSet.Tables.Contains("total_info") AndAlso mDataSet.Tables("total_info").Rows.Count > 0 Then
                                                                .TotalImporte = Val(mDataSet.Tables("total_info").Rows(0)("TOTALGROSSAMOUNT").ToString.Trim)
                                                            End If

                                                            ' When the configured rate is null, TasaIva keeps
                                                            ' its earlier value.
                                                            If Not IsDBNull(QRCfgDT.Rows(0)("IVAPorciento")) Then
                                                                .TasaIva = CDec(QRCfgDT.Rows(0)("IVAPorciento"))
                                                            End If

                                                            If mDataSet.Tables.Contains("total_info") AndAlso mDataSet.Tables("total_info").Rows.Count > 0 Then
                                                                .TotalIva = Val(mDataSet.Tables("total_info").Rows(0)("TAX1AMOUNT").ToString.Trim)
                                                            End If

                                                            Dim mTipoComprobanteBAL As New CLS_TipoComprobanteBAL
                                                            ' The document type comes from clave F and its
                                                            ' description is forced to F. The branch comes from
                                                            ' the configured SucursalId, and the series object
                                                            ' from FolioSerie.
                                                            .TipoComprobante = mTipoComprobanteBAL.GetTipoComprobanteByClave("F")
                                                            .TipoComprobante.Descripcion = "F"

                                                            Dim mSucursalBAL As New CLS_SucursalBAL
                                                            .Sucursal = mSucursalBAL.GetSucursal(CInt(QRCfgDT.Rows(0)("SucursalId")))

                                                            Dim mSerieBAL As New CLS_SerieBAL
                                                            .Serie = mSerieBAL.GetSeriesBySerie(.FolioSerie)

                                                            If mDataSet.Tables.Contains("PAYEE") AndAlso mDataSet.Tables("PAYEE").Rows.Count > 0 Then
                                                                .Receptor.Rfc = mDataSet.Tables("PAYEE").Rows(0)("TAX1NUMBER").ToString.Trim
                                                            End If

                                                            ' The issue location is set to the same branch
                                                            ' object as Sucursal.
                                                            .ExpedidoEn = .Sucursal
                                                            .FacturakFileNameTXT = mFileInfo.Name
                                                            ' Detail lines and the ISH amount are reset before
                                                            ' the charges are read again, so a reused operation
                                                            ' keeps no lines or tax from an earlier import.
                                                            .Detalle.Clear()
                                                            .ISHImporte = 0
                                                            If mDataSet.Tables.Contains("positive_charge") AndAlso mDataSet.Tables("positive_charge").Rows.Count > 0 Then
                                                                For Each CargoRow As DataRow In mDataSet.Tables("positive_charge").Rows
                                                                    ' Looks the charge code up in the product table; the
                                                                    ' result is Nothing when the code is empty or not
                                                                    ' listed.
                                                                    Dim ProductRow As DataRow = GetProductRow(ProductDT, CargoRow("CODE").ToString.Trim)
                                                                    ' Charges with code 1006 are summed into ISHImporte
                                                                    ' instead of becoming lines, so two such charges of
                                                                    ' 30 and 20 give 50. ISHPorciento is read from the
                                                                    ' configuration on each of them.
                                                                    If String.Compare(CargoRow("CODE").ToString.Trim, "1006", True) = 0 Then
                                                                        .ISHImporte += Val(CargoRow("NETAMOUNT").ToString.Trim)
                                                                        .ISHPorciento = Val(QRCfgDT.Rows(0)("ISHPorciento").ToString.Trim)
                                                                    Else
                                                                        ' Any other charge becomes a detail line when no
                                                                        ' product matches, when ExcluirDelCFD is null, or
                                                                        ' when it equals 1; products with another value are
                                                                        ' left out. OrElse stops before ExcluirDelCFD is
                                                                        ' read from a missing row.
                                                                        If ProductRow Is Nothing OrElse IsDBNull(ProductRow("ExcluirDelCFD")) OrElse ProductRow("ExcluirDelCFD") = 1 Then
                                                                            Dim mOperationDetail As New CLS_OperacionDetalleInfo
                                                                            mOperationDetail.Identificacion = CargoRow("CODE").ToString.Trim
                                                                            mOperationDetail.Cantidad = Val(CargoRow("QUANTITY").ToString.Trim)
                                                                            mOperationDetail.Descripcion = CargoRow("DESCRIPTION").ToString.Trim
                                                                            mOperationDetail.Importe = Val(CargoRow("NETAMOUNT").ToString.Trim)
                                                                            mOperationDetail.ValorUnitario = Val(CargoRow("UNITPRICE").ToString.Trim)
                                                                            .Detalle.Add(mOperationDetail)
                                                                        End If
                                                                    End If
                                                                Next
                                                            End If
                                                            ' Archive folder: the input path, an underscore with
                                                            ' year and month, then the series as a subfolder
                                                            ' that ends with a separator.
                                                            FinalDirectory = String.Format("{0}{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), Serie & "\")
                                                            If Not IO.Directory.Exists(FinalDirectory) Then
                                                                IO.Directory.CreateDirectory(FinalDirectory)
                                                            End If
                                                            Dim newFileName As String = IO.Path.Combine(FinalDirectory, mFileInfo.Name)
                                                            If IO.File.Exists(newFileName) Then IO.File.Delete(newFileName)
                                                            ' The file is moved before Insert, so if Insert
                                                            ' fails the error handler receives this archive
                                                            ' folder as the place where the file now is.
                                                            IO.File.Move(fileName, String.Format("{0}{1}", mod_path_(FinalDirectory), mFileInfo.Name))
                                                            Me.Insert(gOperationInfo)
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
                                    ' A failure in one file is reported and the loop goes on with
                                    ' the next file. FinalDirectory starts as the input folder for
                                    ' each file and is changed only when the file reaches the move
                                    ' step, so here it is the folder that holds this file.
                                    Dim MsgEx As String = "ErrorImportacion:" + mFileInfo.Name + ":" + ex.Message
                                    ex = New CoreException(ex.Message, MsgEx)
                                    CoreException.CoreException_MoverArchivosImportacion_AError(mFileInfo.Name, FinalDirectory)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" + mFileInfo.Name, "")
                                    SetNewMensaje(MsgEx)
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
                Dim msg As String = String.Format("CLS_XMLQRDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub
        ''' <summary>
        ''' Returns the num_doc of the first configuration row with num_doc above zero, or 0 when
        ''' there is none. The else branch makes the batch return 0 instead of an empty result.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Try
                Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(TableName) Then
                    Dim sSQL As New Text.StringBuilder
                    sSQL.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", TableName))
                    sSQL.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", TableName))
                    sSQL.AppendLine("else")
                    sSQL.AppendLine("select 0;")
                    Return CInt(SqlHelper.ExecuteScalar(sSQL.ToString, CONFIG.SystemConnectionString))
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
        ''' Loads every product row with num_doc above zero from the eProduct book's header table;
        ''' failures are rethrown with the method name as a prefix.
        ''' </summary>
        Public Function GetProductTable() As DataTable
            Try
                Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName("eProduct")
                Return SqlHelper.ExecuteDatatable(String.Format("select * from {0} where num_doc > 0", TableName), CONFIG.SystemConnectionString)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_XMLQRDAO.GetProductTable: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Returns the first row whose Clave equals DesiredCode, or Nothing for a missing table, an
        ''' empty code or no match. Errors, such as a table without a Clave column, are rethrown
        ''' with the method name as a prefix.
        ''' </summary>
        Public Function GetProductRow(ByVal ProductTable As DataTable, ByVal DesiredCode As String) As DataRow
            Dim rValue As DataRow = Nothing
            Try
                If ProductTable IsNot Nothing AndAlso Not String.IsNullOrEmpty(DesiredCode) Then
                    ' Single quotes are doubled for the filter expression, so the code O'K becomes
                    ' 'O''K'. The empty sort keeps table order, so the first match is the earliest
                    ' row.
                    Dim mDataRows() As DataRow = ProductTable.Select(String.Format("Clave = '{0}'", DesiredCode.Replace("'", "''")), "", DataViewRowState.CurrentRows)
                    If mDataRows IsNot Nothing AndAlso mDataRows.Length > 0 Then
                        rValue = mDataRows(0)
                    End If
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_XMLQRDAO.GetProductRow: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            Return rValue
        End Function
    End Class
End Namespace
