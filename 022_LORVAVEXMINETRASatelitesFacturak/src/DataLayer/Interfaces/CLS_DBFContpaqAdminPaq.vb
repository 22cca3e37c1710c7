' Imports invoice documents from a set of DBF files into the generic SQL operation store, and
' reports the document number configured for the import. ImportDocuments reads a configuration row
' from a header table found through the BookName book, copies the DBF files (plus three .fpt
' companions) from the directory named in that row into gSystemConfig.InputDirectory, and loads
' each copy into a DataTable. It then walks the document rows, builds or reuses a
' CLS_InterfaseGenericOperationInfo per folio and serie, fills header, receiver, tax and detail
' data from the other tables, and inserts records whose Id is 0. Three connection strings are in
' play: the inherited ConnectionString for finding the table name, CONFIG.SystemConnectionString
' for querying it, and SQLConnectionString for the generic operation DAO.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer.Interfaces

    ''' <summary>
    ''' Reads the DBF files only through the copies in the input directory, never in place, so
    ''' InputDirectory must be writable.
    ''' </summary>
    Public Class CLS_DBFContpaqAdminPaq
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Target of CLS_GenericSQLInterfaseDAO, which does the lookup and insert of operations; it
        ''' stays Nothing when the parameterless constructor is used and the property is never set.
        ''' </summary>
        Private m_SQLConnectionString As String
        ''' <summary>
        ''' Key passed to CLS_MAESTRA.GetHeaderTableName by both methods to find the configuration
        ''' header table.
        ''' </summary>
        Public Const BookName As String = "AdminPaqDBFCfg"

        ''' <summary>
        ''' Leaves SQLConnectionString unset, so it must be assigned before ImportDocuments reaches
        ''' a document that passes the type filter.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal SQLConnString As String)
            m_SQLConnectionString = SQLConnString
        End Sub

        Public Property SQLConnectionString As String
            Get
                Return m_SQLConnectionString
            End Get
            Set(ByVal value As String)
                m_SQLConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Each failure path below, missing configuration, missing table name or missing source
        ''' directory, throws, while a configuration table with no row where num_doc &gt; 0 makes
        ''' the method return without doing anything.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                'Copiar los archivos de Admin Paq al directorio de programa
                If gSystemConfig IsNot Nothing Then
                    ' InputDirectory is joined to file names by plain concatenation further down,
                    ' so it must end with a path separator.
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        Dim BAL As New CLS_MAESTRA
                        BAL.ConnectionString = Me.ConnectionString
                        ' The book name maps to a SQL table name that is then spliced into the
                        ' query text, so the name must be a valid identifier as stored.
                        Dim TableName As String = BAL.GetHeaderTableName(CLS_DBFContpaqAdminPaq.BookName)
                        If (String.IsNullOrEmpty(TableName) = False) Then
                            ' The configuration comes from this single row; its dirAdminPaq,
                            ' CondicPago, FormaPago, MetodoPago and idSucursal columns are reused
                            ' for every imported document.
                            Dim sSQL As String = String.Format("select top 1 * from {0} where num_doc > 0;", TableName)
                            ' This query runs against the system connection, not the instance's
                            ' ConnectionString used just above to resolve the table name.
                            Dim dtComponentes As DataTable = SqlHelper.ExecuteDatatable(sSQL, CONFIG.SystemConnectionString)
                            If (dtComponentes IsNot Nothing) Then
                                If (dtComponentes.Rows.Count > 0) Then
                                    ' Like InputDirectory, this value is concatenated directly
                                    ' with file names, so it needs a trailing separator;
                                    ' "C:\data\" gives "C:\data\mgw10008.DBF".
                                    Dim dirAdminPaq As String = dtComponentes.Rows(0).Item("dirAdminPaq").ToString.Trim
                                    Dim dbfDocumentos As String = "mgw10008.DBF"
                                    Dim dbfDetalle As String = "mgw10010.DBF"
                                    Dim dbfOperacion As String = "mgw10002.DBF"
                                    Dim dbfMontos_Impuesto As String = "mgw10011.DBF"
                                    Dim dbfEndosos As String = "mgw10005.DBF"
                                    Dim dbfCatalogoProductos As String = "mgw10026.DBF"
                                    Dim strConInit As String

                                    ' Checked before any copy so that a wrong path fails with a
                                    ' message naming the directory instead of a file error.
                                    If (System.IO.Directory.Exists(dirAdminPaq) = False) Then
                                        Throw New Exception("Directorio de Admin Paq no existe.: " & dirAdminPaq)
                                    End If

                                    If (System.IO.Directory.Exists(gSystemConfig.InputDirectory) = False) Then
                                        System.IO.Directory.CreateDirectory(gSystemConfig.InputDirectory)
                                    End If

                                    ' Each copy is made before any read; if any one of the nine
                                    ' files is missing the copy throws and nothing is imported.
                                    FileCopy(dirAdminPaq & dbfDocumentos, gSystemConfig.InputDirectory & dbfDocumentos)
                                    FileCopy(dirAdminPaq & dbfDetalle, gSystemConfig.InputDirectory & dbfDetalle)
                                    FileCopy(dirAdminPaq & dbfOperacion, gSystemConfig.InputDirectory & dbfOperacion)
                                    FileCopy(dirAdminPaq & dbfMontos_Impuesto, gSystemConfig.InputDirectory & dbfMontos_Impuesto)
                                    FileCopy(dirAdminPaq & dbfEndosos, gSystemConfig.InputDirectory & dbfEndosos)
                                    FileCopy(dirAdminPaq & dbfCatalogoProductos, gSystemConfig.InputDirectory & dbfCatalogoProductos)
                                    ' The .fpt files are copied next to the DBF files of the same
                                    ' base name, since those tables read their memo fields from
                                    ' them.
                                    FileCopy(dirAdminPaq & "mgw10008.fpt", gSystemConfig.InputDirectory & "mgw10008.fpt")
                                    FileCopy(dirAdminPaq & "mgw10010.fpt", gSystemConfig.InputDirectory & "mgw10010.fpt")
                                    FileCopy(dirAdminPaq & "mgw10005.fpt", gSystemConfig.InputDirectory & "mgw10005.fpt")

                                    Dim dsDocumentos As DataTable
                                    Dim dsDetalle As DataTable
                                    Dim dsOperaciones As DataTable
                                    Dim dsMontos_Impuesto As DataTable
                                    Dim dsEndosos As DataTable
                                    Dim dsCatalogoProductos As DataTable

                                    ' Each table gets its own connection string built from the
                                    ' full path of its copied file, and every table is read whole
                                    ' into memory.
                                    strConInit = DBF.DBFConnectionString(gSystemConfig.InputDirectory & dbfDocumentos)
                                    dsDocumentos = DBF.ExecuteDataTable(strConInit, "select * from " & dbfDocumentos)

                                    strConInit = DBF.DBFConnectionString(gSystemConfig.InputDirectory & dbfDetalle)
                                    dsDetalle = DBF.ExecuteDataTable(strConInit, "select * from " & dbfDetalle)

                                    strConInit = DBF.DBFConnectionString(gSystemConfig.InputDirectory & dbfOperacion)
                                    dsOperaciones = DBF.ExecuteDataTable(strConInit, "select * from " & dbfOperacion)

                                    strConInit = DBF.DBFConnectionString(gSystemConfig.InputDirectory & dbfMontos_Impuesto)
                                    dsMontos_Impuesto = DBF.ExecuteDataTable(strConInit, "select * from " & dbfMontos_Impuesto)

                                    strConInit = DBF.DBFConnectionString(gSystemConfig.InputDirectory & dbfEndosos)
                                    dsEndosos = DBF.ExecuteDataTable(strConInit, "select * from " & dbfEndosos)

                                    strConInit = DBF.DBFConnectionString(gSystemConfig.InputDirectory & dbfCatalogoProductos)
                                    dsCatalogoProductos = DBF.ExecuteDataTable(strConInit, "select * from " & dbfCatalogoProductos)

                                    ' Documents are handled one at a time; a failure on one row
                                    ' aborts the loop, so rows already inserted stay inserted and
                                    ' the rest are skipped.
                                    For Each rowDoc As DataRow In dsDocumentos.Rows
                                        'Saltar todo documento que no sea una factura
                                        Dim TipoDoc As String = rowDoc.Item("ciddocum02").ToString.Trim
                                        If (TipoDoc <> "4") Then
                                            Continue For
                                        End If

                                        ' A new DAO is built per document, all with the same
                                        ' m_SQLConnectionString.
                                        Dim BalInterfaseGenerica As New CLS_GenericSQLInterfaseDAO(m_SQLConnectionString)
                                        Dim strFolio As String = rowDoc.Item("cIdDocum01").ToString.Trim
                                        Dim strSerie As String = rowDoc.Item("cSerieDo01").ToString.Trim
                                        ' Folio and serie together identify an existing operation;
                                        ' when one is found its fields are overwritten below
                                        ' instead of a new record being built.
                                        Dim infGenericSQL As CLS_InterfaseGenericOperationInfo = BalInterfaseGenerica.GetGenericSQLOperation(strFolio, strSerie)

                                        ' With no match a fresh object is used, and the insert at
                                        ' the end depends on its Id being 0.
                                        If (infGenericSQL Is Nothing) Then
                                            infGenericSQL = New CLS_InterfaseGenericOperationInfo
                                        End If

                                        With infGenericSQL
                                            ' Both dates take the import time, not a date from the
                                            ' DBF row.
                                            .FechaFactura = Now
                                            .InvoiceDate = Now
                                            .FolioSerie = strSerie
                                            .NumeroControl = strFolio
                                            .CondicionesPago = dtComponentes.Rows(0).Item("CondicPago").ToString.Trim
                                            .FormaPago = dtComponentes.Rows(0).Item("FormaPago").ToString.Trim
                                            .MetodoPago = dtComponentes.Rows(0).Item("MetodoPago").ToString.Trim
                                            ' Parity defaults to 1 and is replaced only when
                                            ' cTipoCam01 holds a value, so a DBNull exchange rate
                                            ' leaves it at 1.
                                            .Paridad = 1
                                            ' Only the code "1" maps to MXN; any other code,
                                            ' including an empty one, gives USD.
                                            .Moneda = IIf(rowDoc.Item("cIdMoneda").ToString.Trim.ToUpper = "1", "MXN", "USD")

                                            If (IsDBNull(rowDoc.Item("cTipoCam01")) = False) Then
                                                .Paridad = rowDoc.Item("cTipoCam01")
                                            End If

                                            .Observaciones1 = rowDoc.Item("cTextoEx01").ToString.Trim
                                            .Observaciones2 = rowDoc.Item("cTextoEx02").ToString.Trim
                                            .Observaciones3 = rowDoc.Item("cTextoEx03").ToString.Trim

                                            ' These assignments take the raw column values and
                                            ' rely on implicit conversion to the property types.
                                            .Subtotal = rowDoc.Item("cNeto")
                                            .TasaIva = rowDoc.Item("cPorcent01")
                                            .TotalIva = rowDoc.Item("cImpuesto1")
                                            .TotalImporte = rowDoc.Item("cTotal")

                                            ' The extra numeric fields, notes 4 and 5,
                                            ' MotivoDescuento and NumeroRemision are filled from
                                            ' further columns of the same document row.
                                            .ExtraNumerico1 = rowDoc.Item("Cimporte01")
                                            .Observaciones4 = rowDoc.Item("Ctextoex02")
                                            .Observaciones5 = rowDoc.Item("Ctextoex03")
                                            .ExtraNumerico2 = rowDoc.Item("Cimporte02")
                                            .ExtraNumerico3 = rowDoc.Item("Cimporte03")
                                            .ExtraNumerico4 = rowDoc.Item("Cimporte04")
                                            .MotivoDescuento = rowDoc.Item("Cfechaex01")
                                            .NumeroRemision = rowDoc.Item("Ctextoex01")

                                            Dim balTipoComprobante As New CLS_TipoComprobanteBAL
                                            ' The voucher type is looked up with key "F", and its
                                            ' description is then set to "F" as well.
                                            .TipoComprobante = balTipoComprobante.GetTipoComprobanteByClave("F")
                                            .TipoComprobante.Descripcion = "F"

                                            Dim balSucursal As New CLS_SucursalBAL
                                            ' Every document takes its branch from the
                                            ' configuration row, not from the DBF data; the same
                                            ' branch becomes ExpedidoEn further down.
                                            .Sucursal = balSucursal.GetSucursal(dtComponentes.Rows(0).Item("idSucursal").ToString.Trim)

                                            Dim balSerie As New CLS_SerieBAL
                                            ' The series object is looked up from the serie
                                            ' already copied into FolioSerie.
                                            .Serie = balSerie.GetSeriesBySerie(.FolioSerie)

                                            ' The client code is read as a string, and the
                                            ' comparison with 0 below converts it to a number, so
                                            ' a code such as "12" passes and "0" skips the client
                                            ' lookup.
                                            Dim Lcl_cCodigoC As String = rowDoc.Item("cIdClien01")
                                            If (Lcl_cCodigoC IsNot Nothing) Then
                                                If (Lcl_cCodigoC > 0) Then
                                                    'Buscar los datos del cliente
                                                    For Each rowCliente As DataRow In dsOperaciones.Rows
                                                        ' Codes are compared as trimmed text, and the first
                                                        ' matching row wins because of Exit For.
                                                        If (rowCliente.Item("cIdClien01").ToString.Trim() = Lcl_cCodigoC.ToString.Trim()) Then
                                                            .Receptor.Rfc = rowCliente.Item("cRFC").ToString.Trim
                                                            .Receptor.RazonSocial = rowCliente.Item("cRazonSo01").ToString.Trim
                                                            Exit For
                                                        End If
                                                    Next

                                                    'Buscar la dirección fiscal del cliente
                                                    Dim rowDireccionFiscal() As DataRow = dsMontos_Impuesto.Select("cIdCatal01=" & Lcl_cCodigoC)
                                                    ' The code is spliced unquoted into a
                                                    ' DataTable.Select filter, so it is treated as a
                                                    ' number; only the first matching row is used for
                                                    ' the fiscal address.
                                                    If (rowDireccionFiscal IsNot Nothing) Then
                                                        If (rowDireccionFiscal.Length >= 1) Then
                                                            ' Each address part comes from the same row; values
                                                            ' are trimmed text, so DBNull columns become empty
                                                            ' strings.
                                                            .Receptor.DomicilioFical.Calle = rowDireccionFiscal(0).Item("cNombrec01").ToString.Trim
                                                            .Receptor.DomicilioFical.noExterior = rowDireccionFiscal(0).Item("cNumeroE01").ToString.Trim
                                                            .Receptor.DomicilioFical.noInterior = rowDireccionFiscal(0).Item("cNumeroI01").ToString.Trim
                                                            .Receptor.DomicilioFical.Colonia = rowDireccionFiscal(0).Item("cColonia").ToString.Trim
                                                            .Receptor.DomicilioFical.CodigoPostal = rowDireccionFiscal(0).Item("cCodigoP01").ToString.Trim
                                                            .Receptor.DomicilioFical.Municipio = rowDireccionFiscal(0).Item("cMunicipio").ToString.Trim
                                                            .Receptor.DomicilioFical.Estado = rowDireccionFiscal(0).Item("cEstado").ToString.Trim
                                                            .Receptor.DomicilioFical.Pais = rowDireccionFiscal(0).Item("cPais").ToString.Trim
                                                            .Receptor.DomicilioFical.Localidad = rowDireccionFiscal(0).Item("cCiudad").ToString.Trim
                                                        End If
                                                    End If
                                                End If
                                            End If

                                            'Agregar las lineas de impuesto
                                            Dim ImpuestoItem As New CLS_ImpuestoInfo
                                            ' A single tax entry is built from the document
                                            ' totals; it is appended to Impuestos, which is not
                                            ' cleared beforehand.
                                            ImpuestoItem.Importe = .TotalIva
                                            ImpuestoItem.Tasa = .TasaIva
                                            .Impuestos.Add(ImpuestoItem)

                                            'Agregar las lineas de detalle del documento
                                            .ExpedidoEn = .Sucursal

                                            ' Clearing first makes a reused operation hold only
                                            ' the lines read in this run.
                                            .Detalle.Clear()
                                            ' Detail lines are matched to the document by
                                            ' cIdDocum01, the same value used as the folio.
                                            For Each RowLine As DataRow In dsDetalle.Select("cIdDocum01=" & rowDoc.Item("cIdDocum01").ToString.Trim)
                                                'Buscar la unidad de medida
                                                Dim Lcl_Unidad As String = ""
                                                ' The unit abbreviation is empty when no row in the
                                                ' table read from mgw10026 has this cIdUnidad.
                                                Dim rowUnidad() As DataRow = dsCatalogoProductos.Select("cIdUnidad=" & RowLine.Item("cIdUnidad"))
                                                If (rowUnidad IsNot Nothing) Then
                                                    If (rowUnidad.Length >= 1) Then
                                                        Lcl_Unidad = rowUnidad(0).Item("cAbrevia01").ToString.Trim
                                                    End If
                                                End If

                                                'Buscar el nombre del producto
                                                Dim Lcl_Producto As String = ""
                                                ' The product name is empty when no row in the table
                                                ' read from mgw10005 has this cIdProdu01.
                                                Dim rowProducto() As DataRow = dsEndosos.Select("cIdProdu01=" & RowLine.Item("cIdProdu01"))
                                                If (rowProducto IsNot Nothing) Then
                                                    If (rowProducto.Length >= 1) Then
                                                        Lcl_Producto = rowProducto(0).Item("cNombrep01").ToString.Trim
                                                    End If
                                                End If

                                                ' Quantity, unit price and total come straight from
                                                ' the detail row; only the unit and description text
                                                ' come from the lookups above.
                                                Dim DetalleInfoItem As New CLS_OperacionDetalleInfo
                                                DetalleInfoItem.Cantidad = RowLine.Item("cUnidades")
                                                DetalleInfoItem.Unidades = Lcl_Unidad
                                                DetalleInfoItem.Identificacion = RowLine.Item("cIdProdu01")
                                                DetalleInfoItem.Descripcion = Lcl_Producto
                                                DetalleInfoItem.ValorUnitario = RowLine.Item("cPrecio")
                                                DetalleInfoItem.Importe = RowLine.Item("cTotal")
                                                ' Observaciones takes the value of the cimporte01
                                                ' column.
                                                DetalleInfoItem.Observaciones = RowLine.Item("cimporte01")
                                                .Detalle.Add(DetalleInfoItem)

                                            Next

                                            ' Only an operation with Id 0 is inserted; for one
                                            ' with a nonzero Id this method makes no database
                                            ' write, so the changes made above stay in memory.
                                            If (.Id = 0) Then
                                                BalInterfaseGenerica.Insert(infGenericSQL)
                                            End If

                                        End With
                                    Next

                                End If
                            End If
                        Else
                            ' Raised when the book has no header table configured; it passes
                            ' through the Catch below and gets the method prefix.
                            Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", CLS_DBFContpaqAdminPaq.BookName))
                        End If
                    Else
                        Throw New Exception("Falta configurar directorio de entrada.")
                    End If
                Else
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If
            Catch ex As Exception
                ' Every exception, including the ones thrown above, is logged to the console and
                ' rethrown as a new Exception whose message carries only this prefix and the
                ' original message.
                Dim Msg As String = String.Format("CLS_DBFContpaqAdminPaq.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the num_doc of a configuration row with num_doc &gt; 0, or 0 when there is no
        ''' such row; ImportDocuments only runs when this would be nonzero.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Try
                Dim BAL As New CLS_MAESTRA
                BAL.ConnectionString = Me.ConnectionString
                Dim TableName As String = BAL.GetHeaderTableName(CLS_DBFContpaqAdminPaq.BookName)

                If (String.IsNullOrEmpty(TableName) = False) Then
                    Dim SB As New Text.StringBuilder
                    ' The IF EXISTS batch yields exactly one scalar either way, so the caller gets
                    ' 0 instead of Nothing when no row qualifies.
                    SB.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", TableName))
                    ' TOP 1 without ORDER BY returns any qualifying row; with rows holding num_doc
                    ' 3 and 7, either value may come back.
                    SB.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", TableName))
                    SB.AppendLine("else")
                    SB.AppendLine("select 0;")

                    ' The scalar is converted to Integer implicitly on return, so a num_doc
                    ' outside the Integer range would throw here.
                    Return SqlHelper.ExecuteScalar(SB.ToString, CONFIG.SystemConnectionString)
                Else
                    Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", CLS_DBFContpaqAdminPaq.BookName))
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_DBFContpaqAdminPaq.GetDocumentId: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

    End Class

End Namespace
