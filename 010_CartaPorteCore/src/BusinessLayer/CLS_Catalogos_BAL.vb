' Downloads official tax and carta porte catalogs, loads them into the local database and serves
' lookup tables built from them. DescargarCatalogos runs a full download in a fixed order. It
' fires SHOWLOADING, imports the CFDI 4.0 set through one shared CLS_CFDIMaster40 instance, then
' imports the carta porte set from downloaded .xls files. It ends with FINISHED or ERROR, followed
' by HIDELOADING. Each catalog reports its progress to the caller as PROGRESS events carrying a
' DescargaCatalogoResult with PROCESSING, COMPLETED or ERROR status. Each spreadsheet import
' truncates and refills its table inside one transaction, and a failure in one catalog is reported
' rather than thrown, so the rest still run.
Imports CartaPorteCore.DataLayer
Imports Lorvavex.MINETRA

Namespace BusinessLayer
Public Class CLS_Catalogos_BAL

    ''' <summary>
    ''' Set by DescargarCatalogoCFDI33 and DescargarCatalogoCFDI40 to the book being handled, once
    ''' its data fetch has returned without throwing, so after a run it holds the last such book,
    ''' even one that then failed the empty check.
    ''' </summary>
    Dim catalogo_book_name As String
    ''' <summary>
    ''' Version text handed to UpdateVersionCatalogo in DescargarCatalogo; it is read only when
    ''' Actualizar_campo_version is True.
    ''' </summary>
    Dim version_excel As String
    ''' <summary>
    ''' Gates the version-update step in DescargarCatalogo. It starts False, and while it stays
    ''' False each carta porte import commits its data without touching the stored catalog version.
    ''' </summary>
    Dim Actualizar_campo_version As Boolean = False

    ''' <summary>
    ''' Created with the object and reused by both ValueExists overloads for the object's whole
    ''' lifetime.
    ''' </summary>
    Dim CatalogosDal As New CLS_Catalogos_DAL
    ''' <summary>
    ''' Nothing extra happens here; the field initializers above already create the data-layer
    ''' instance and set Actualizar_campo_version to False.
    ''' </summary>
    Sub New()

    End Sub
#Region "Public Methods"
    ''' <summary>
    ''' Lista de objetos de resultado al importar los catalogos
    ''' </summary>
    Public Class DescargaCatalogoResult
        ''' <summary>
        ''' Nombre del catatlogo
        ''' </summary>
        Public Property Catalogo As String
        ''' <summary>
        ''' Mensaje de la operación
        ''' </summary>
        Public Property Mensaje As String
        ''' <summary>
        ''' Estatus del proceso (Proceso, Completado, Error)
        ''' </summary>
        Public Property Estatus As CartaPorteCore.General.CLS_Enumeradores.eStatusStepType
    End Class

#End Region

    ''' <summary>
    ''' Entry point for a full run, driven through CallBack, whose listener receives every event
    ''' fired by this class. The CFDI 4.0 catalogs run first and the carta porte catalogs second.
    ''' The per-catalog helpers report their own errors, so an exception reaching the Catch here
    ''' comes from work outside them, such as creating the CFDI master or the versions transaction.
    ''' It becomes a single ERROR event and skips whatever had not run yet, including the whole
    ''' carta porte set when the CFDI step throws.
    ''' </summary>
    Public Sub DescargarCatalogos(ByVal CallBack As Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundCallBack)
        Try
            ' SHOWLOADING goes out before any work, so the listener can enter its busy state; it
            ' is paired with the HIDELOADING fired in Finally.
            CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "SHOWLOADING"})
            DescargarCatalogosCfdi40(CallBack)
            DescargarCatalogosCP(CallBack)
            ' FINISHED is reached whenever both sets return without throwing, even if individual
            ' catalogs already reported ERROR through PROGRESS events.
            CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED", .StrValue = "Proceso finalizado"})
        Catch ex As Exception
            ' The inner method's prefix stays inside ex.Message, so the listener sees text such as
            ' "DescargarCatalogos: DescargarCatalogosCfdi40: " followed by the original message.
            ' An error from DescargarCatalogosCP shows the DescargarCatalogos prefix twice,
            ' because that method wraps with the same prefix.
            CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .StrValue = $"DescargarCatalogos: {ex.Message}"})
        Finally
            ' Finally makes HIDELOADING the last event of every run, arriving after FINISHED on
            ' success and after ERROR on failure.
            CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "HIDELOADING"})
        End Try
    End Sub

    ''' <summary>
    ''' Descargar los catalgos de CFDI
    ''' </summary>
    Public Sub DescargarCatalogosCfdi33(ByVal CallBack As Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundCallBack)
        ' Imports the CFDI 3.3 catalog set. DescargarCatalogos does not call this method, so it
        ' runs only when invoked directly. Each book goes through DescargarCatalogoCFDI33, which
        ' reports its own failures, so one failing book does not stop the later ones.
        Try
            ' One CLS_CFDIMaster instance serves the whole run, because every
            ' DescargarCatalogoCFDI33 call saves its book through it.
            Dim cfdi_master As New Satelites.Facturak.Business.CLS_CFDIMaster
            ' These 25 names must match the Case labels in DescargarCatalogoCFDI33; a name without
            ' a label fetches no data and is reported as an ERROR event for that book.
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CFDIAduana")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CFDIClaveProdServ")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CFDIClaveUnidad")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CFDICodigoPostal")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CFDICodigoPostal2")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CFDIFormaPago")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CFDIImpuesto")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CFDIMetodoPago")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CFDIMoneda")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CFDINumPedimentoAduana")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CFDIPais")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CFDIPatenteAduanal")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CFDIRegimenFiscal")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CFDITipoComprobante")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CFDITipoFactor")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CFDITipoRelacion")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CFDIUsoCfdi")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CCEColonia")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CCEEstado")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CCEIncoterm")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CCELocalidad")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CCEMotivoTraslado")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CCEMunicipio")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CCEUnidadAduana")
            DescargarCatalogoCFDI33(CallBack, cfdi_master, "CCEFraccionArancelaria")
        Catch ex As Exception
            ' The message is also written to the console. It is then wrapped with this method's
            ' name, with the original kept as InnerException for DescargarCatalogos or any other
            ' caller.
            System.Console.WriteLine($"Error: {ex.Message}")
            Throw New Exception($"DescargarCatalogosCfdi33: {ex.Message}", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Descargar los catalgos de CFDI 4.0
    ''' </summary>
    Public Sub DescargarCatalogosCfdi40(ByVal CallBack As Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundCallBack)
        ' Same pattern as the 3.3 set, but through CLS_CFDIMaster40 and with 29 books: the 25
        ' names shared with 3.3 plus CFDIExportacion, CFDIPeriodicidad, CFDIMeses and
        ' ObjetoImpuesto.
        Try
            ' Shared by all 29 calls below; DescargarCatalogoCFDI40 saves every book through this
            ' single instance.
            Dim cfdi_master As New Satelites.Facturak.Business.CLS_CFDIMaster40
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDIAduana")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDIClaveProdServ")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDIClaveUnidad")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDICodigoPostal")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDICodigoPostal2")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDIFormaPago")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDIImpuesto")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDIMetodoPago")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDIMoneda")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDINumPedimentoAduana")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDIPais")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDIPatenteAduanal")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDIRegimenFiscal")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDITipoComprobante")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDITipoFactor")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDITipoRelacion")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDIUsoCfdi")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CCEColonia")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CCEEstado")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CCEIncoterm")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CCELocalidad")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CCEMotivoTraslado")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CCEMunicipio")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CCEUnidadAduana")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CCEFraccionArancelaria")
            ' These four books appear only in the 4.0 list, and each maps to its own Case in
            ' DescargarCatalogoCFDI40.
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDIExportacion")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDIPeriodicidad")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDIMeses")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "ObjetoImpuesto")
        Catch ex As Exception
            ' Only exceptions that escape DescargarCatalogoCFDI40 land here. DescargarCatalogos
            ' turns the rethrown wrapper into one ERROR event and skips the carta porte set.
            System.Console.WriteLine($"Error: {ex.Message}")
            Throw New Exception($"DescargarCatalogosCfdi40: {ex.Message}", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Descargar los catalgos de carta porte
    ''' </summary>
    Public Sub DescargarCatalogosCP(ByVal CallBack As Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundCallBack)
        ' Works in two phases. First the versions catalog is imported inside a transaction owned
        ' by this method. Then 33 catalogs are imported one at a time, each in its own transaction
        ' opened by DescargarCatalogo.
        Try

            ' This transaction serves only the versions step. It is committed or rolled back
            ' before any other catalog is touched, so the catalog imports below never share it.
            Dim Transaction As New Lorvavex.PROCNASA.DataAccess.CLS_SqlCommandWithTransaction(Lorvavex.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim versions_table As DataTable = Nothing
            Dim excel_versions_table As DataTable
            Try
                ' Opening the versions book before the import means a failure here reaches the
                ' Catch and rolls back before anything has been truncated. Its HeaderTable is kept
                ' in versions_table.
                Dim bookDS As New Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("c_CartaPorteCatalogosVersiones", "", Transaction)
                If bookDS Is Nothing Then
                    Throw New Exception($"No se encontró el book para el catálogo: {"c_CartaPorteCatalogosVersiones"}")
                End If
                versions_table = bookDS.HeaderTable
                ' DescargarVersiones reports its own errors instead of rethrowing them. When the
                ' versions import stopped after the truncate it returns False, and the transaction
                ' is rolled back instead of committed, so the stored versions stay as they were.
                If DescargarVersiones(CallBack, Transaction) Then
                    Transaction.CommitTransaction()
                Else
                    Transaction.RollBackTransaction()
                End If
            Catch ex As Exception
                ' Any exception in this block, including one raised by CommitTransaction, leads to
                ' a rollback and is rethrown. That ends the carta porte phase before any of the 33
                ' catalogs starts.
                Transaction.RollBackTransaction()
                Throw ex
            End Try
            ' Reads whatever versions spreadsheet is left in the CatalogosCartaPorte folder,
            ' whether or not its import succeeded. ReadExcel returns Nothing when the file is
            ' absent, and a file that exists but cannot be opened throws and ends this phase.
            excel_versions_table = ReadExcel("c_CartaPorteCatalogosVersiones")


            ' Each call downloads, truncates and refills one catalog in its own transaction. A
            ' failure is reported as an ERROR event, so it does not stop the names that follow.
            DescargarCatalogo(CallBack, "c_CveTransporte")
            DescargarCatalogo(CallBack, "c_TipoEstacion")
            DescargarCatalogo(CallBack, "c_Estaciones")
            DescargarCatalogo(CallBack, "c_ClaveUnidadPeso")
            DescargarCatalogo(CallBack, "c_ClaveProdServCP")
            DescargarCatalogo(CallBack, "c_MaterialPeligroso")
            DescargarCatalogo(CallBack, "c_TipoEmbalaje")
            DescargarCatalogo(CallBack, "c_TipoPermiso")
            ' c_Colonia is the one name DescargarCatalogo reads from every worksheet instead of
            ' only the first.
            DescargarCatalogo(CallBack, "c_Colonia")
            DescargarCatalogo(CallBack, "c_Localidad")
            DescargarCatalogo(CallBack, "c_Municipio")
            DescargarCatalogo(CallBack, "c_ConfigAutoTransporte")
            DescargarCatalogo(CallBack, "c_SubTipoRem")
            DescargarCatalogo(CallBack, "c_ConfigMaritima")
            DescargarCatalogo(CallBack, "c_ClaveTipoCarga")
            DescargarCatalogo(CallBack, "c_ContenedorMaritimo")
            DescargarCatalogo(CallBack, "c_NumAutorizacionNaviero")
            DescargarCatalogo(CallBack, "c_CodigoTransporteAereo")
            DescargarCatalogo(CallBack, "c_ClaveProdSTCC")
            DescargarCatalogo(CallBack, "c_TipoDeServicio")
            DescargarCatalogo(CallBack, "c_DerechosDePaso")
            DescargarCatalogo(CallBack, "c_TipoCarro")
            DescargarCatalogo(CallBack, "c_Contenedor")
            DescargarCatalogo(CallBack, "c_TipoDeTrafico")
            DescargarCatalogo(CallBack, "c_ParteTransporte")
            DescargarCatalogo(CallBack, "c_FiguraTransporte")
            DescargarCatalogo(CallBack, "c_RegimenAduanero")
            DescargarCatalogo(CallBack, "c_DocumentoAduanero")
            DescargarCatalogo(CallBack, "c_TipoMateria")
            DescargarCatalogo(CallBack, "c_SectorCOFEPRIS")
            DescargarCatalogo(CallBack, "c_FormaFarmaceutica")
            DescargarCatalogo(CallBack, "c_CondicionesEspeciales")
            DescargarCatalogo(CallBack, "c_RegistroISTMO")
        Catch ex As Exception
           ' Exceptions from the versions step or from ReadExcel are rewrapped with the
           ' DescargarCatalogos prefix and the original as InnerException.
           Throw New Exception($"DescargarCatalogos: {ex.Message}", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Downloads catalog_name.xls into the CatalogosCartaPorte folder under the application base
    ''' directory, reads it into a DataTable and replaces the rows of the catalog's database table
    ''' with the spreadsheet rows. The outer Catch turns every failure into a PROGRESS event with
    ''' ERROR status, so DescargarCatalogosCP goes on to the next name.
    ''' </summary>
    Private Sub DescargarCatalogo(ByVal CallBack As Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundCallBack, catalog_name As String)
        Try
            System.Console.Write($"Descargando catálogo {catalog_name}... ")
            ' The first PROGRESS event fires before any file work, so the listener shows the
            ' catalog as processing even when the download then fails.
            CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New CLS_Catalogos_BAL.DescargaCatalogoResult With {
                                           .Mensaje = "Descargando catálogo...",
                                           .Catalogo = catalog_name,
                                           .Estatus = CartaPorteCore.General.CLS_Enumeradores.eStatusStepType.PROCESSING
            }})
            ' The folder is created on demand, so the first run on a machine needs no setup.
            Dim strBaseFolder As String = IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "CatalogosCartaPorte")
            If Not IO.Directory.Exists(strBaseFolder) Then
                IO.Directory.CreateDirectory(strBaseFolder)
            End If
            Dim excel_local_path As String = IO.Path.Combine(strBaseFolder, $"{catalog_name}.xls")

            ' Deleting first forces a fresh download. If the delete fails, the error is ignored,
            ' the file still exists, the download below is skipped, and the previously downloaded
            ' copy is imported instead.
            If IO.File.Exists(excel_local_path) Then
                Try
                    IO.File.Delete(excel_local_path)
                Catch
                    ''Do not throw exceptions
                End Try
            End If

            If Not IO.File.Exists(excel_local_path) Then
                Using myWebClient As New System.Net.WebClient
                    ' DownloadFile throws on a network or HTTP failure. That goes to the outer
                    ' Catch before any transaction is opened, so the catalog's table keeps its
                    ' current rows.
                    myWebClient.DownloadFile($"https://www.catalogos.example/Downloads/CartaPorte/Catalogos30/{catalog_name}.xls", excel_local_path)
                End Using
            End If

            ' Covers a download that returned without leaving a file; the error message names the
            ' full local path.
            If Not IO.File.Exists(excel_local_path) Then
                Throw New Exception($"No existe el archivo: " & excel_local_path)
            End If
            System.Console.WriteLine($"OK")
            System.Console.Write($"Importando catálogo {catalog_name}... ")
            CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New CLS_Catalogos_BAL.DescargaCatalogoResult With {
                                           .Mensaje = "Importando catálogo...",
                                           .Catalogo = catalog_name,
                                           .Estatus = CartaPorteCore.General.CLS_Enumeradores.eStatusStepType.PROCESSING
                }})

            ' Cells are read with FormattedText, so values arrive as the text shown in the sheet
            ' rather than raw cell values; this is why Date columns below need a conversion when
            ' their text is a plain number.
            Dim wkb As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook(excel_local_path)
            Dim excel_table As DataTable = Nothing
            Try
                ' c_Colonia is spread over several worksheets. Each sheet becomes its own
                ' DataTable, and Merge appends its rows into excel_table, adding any column not
                ' yet present. Every other catalog reads only the first sheet.
                If catalog_name.Equals("c_Colonia", StringComparison.OrdinalIgnoreCase) Then
                    excel_table = New DataTable
                    For Each ws As SpreadsheetGear.IWorksheet In wkb.Worksheets
                        Dim c_table As DataTable = ws.UsedRange.GetDataTable(SpreadsheetGear.Data.GetDataFlags.FormattedText)
                        excel_table.Merge(c_table)
                    Next
                Else
                    excel_table = wkb.Worksheets(0).UsedRange.GetDataTable(SpreadsheetGear.Data.GetDataFlags.FormattedText)
                End If
            Catch ex As Exception
                Throw ex
            End Try

            ' Declared outside the Try so the Catch rolls back only when the transaction was
            ' actually created.
            Dim Transacion As Lorvavex.PROCNASA.DataAccess.CLS_SqlCommandWithTransaction = Nothing
            Try
                Transacion = New Lorvavex.PROCNASA.DataAccess.CLS_SqlCommandWithTransaction(Lorvavex.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                ' The physical table name comes from the book metadata rather than from
                ' catalog_name itself, and it is looked up through the same transaction.
                Dim nombreDato As String = New Lorvavex.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(catalog_name, Transacion)
                ' Both statements run through this transaction, so they are committed or rolled
                ' back together with the rows inserted below. A failure later in the block leaves
                ' the table as it was.
                Dim lstrSQLTruncate As String = $"TRUNCATE TABLE {nombreDato}; UPDATE DBCONF_BLOQ Set FOL_ACT = 1 WHERE DES_BLOQ = '{catalog_name}'"
                Transacion.ExecuteNonQuery(lstrSQLTruncate)
                ' The book is opened after the truncate, with "0>1" as its second argument. Its
                ' HeaderTable supplies the schema for new rows and is what Update writes back.
                Dim bookDS As New Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(catalog_name, "0>1", Transacion)
                If bookDS Is Nothing Then
                    Throw New Exception($"No se encontró el book para el catálogo: {catalog_name}")
                End If
                If excel_table IsNot Nothing Then
                    ' Each spreadsheet row becomes one new book row. A spreadsheet column with no
                    ' matching book column aborts the whole catalog. Book columns absent from the
                    ' spreadsheet keep their default in the new row.
                    For Each exp In excel_table.Rows

                        Dim row As DataRow = bookDS.HeaderTable.NewRow
                        For Each v In excel_table.Columns
                            ' Spreadsheet headers are upper-cased before lookup. For example, a
                            ' header "Clave" is looked up in the book as CLAVE.
                            Dim strfield_name As String = CType(v, DataColumn).ColumnName.ToUpper
                            If bookDS.HeaderTable.Columns.Contains(strfield_name) Then
                                Dim valor As Object = CType(exp, DataRow).Item(strfield_name)
                                ' Only for Date columns: numeric text greater than zero is treated
                                ' as an OLE Automation date serial and converted with
                                ' Date.FromOADate. For example, "2.5" becomes the point two and a
                                ' half days after the OLE base date. "0", negative numbers and
                                ' non-numeric text such as an already formatted date are stored as
                                ' they arrived, leaving the conversion to the column.
                                If bookDS.HeaderTable.Columns(strfield_name).DataType = GetType(Date) Then
                                    If IsNumeric(valor) Then
                                        If Convert.ToDouble(valor) > 0 Then
                                            valor = Date.FromOADate(valor)
                                            Dim d As Date = valor
                                        End If
                                    End If
                                End If
                                row(strfield_name) = valor
                            Else
                                Throw New Exception($"No existe el campo [{strfield_name}] en el book [{catalog_name}]")
                            End If
                        Next
                        bookDS.HeaderTable.Rows.Add(row)
                    Next
                End If
                ' Update writes all added rows through the same transaction; none of it becomes
                ' visible outside until CommitTransaction below.
                bookDS.Update(Transacion)
                ' The stored version is updated only when Actualizar_campo_version is True. It
                ' runs in the same transaction, so the version and the data commit together.
                If Actualizar_campo_version Then
                    CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New CLS_Catalogos_BAL.DescargaCatalogoResult With {
                                       .Mensaje = "Actualizando versión del catálogo...",
                                       .Catalogo = catalog_name,
                                       .Estatus = CartaPorteCore.General.CLS_Enumeradores.eStatusStepType.PROCESSING
                                       }})
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_CartaPorteCatalogosVersiones_BAL
                    bal.UpdateVersionCatalogo(catalog_name, version_excel, Transacion)
                End If
                ' Committing after the version step means data and version either both persist or
                ' neither does.
                Transacion.CommitTransaction()
                System.Console.WriteLine($"OK")

                ' COMPLETED is sent only after a successful commit, so a catalog shown as
                ' completed has its new rows stored.
                CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New CLS_Catalogos_BAL.DescargaCatalogoResult With {
                                           .Mensaje = "Catálogo importado.",
                                           .Catalogo = catalog_name,
                                           .Estatus = CartaPorteCore.General.CLS_Enumeradores.eStatusStepType.COMPLETED
                }})

            Catch ex As Exception
                ' Rolls back the truncate and any inserts, then rethrows to the outer Catch, which
                ' reports the error for this catalog.
                If Transacion IsNot Nothing Then Transacion.RollBackTransaction()
                Throw ex
            End Try
        Catch ex As Exception
            ' Handles everything, including download and spreadsheet errors raised before any
            ' transaction exists. It reports and returns instead of rethrowing, which lets
            ' DescargarCatalogosCP continue with the next name.
            System.Console.WriteLine($"Error: {ex.Message}")
            CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New CLS_Catalogos_BAL.DescargaCatalogoResult With {
                                           .Mensaje = $"Error: {ex.Message}",
                                           .Catalogo = catalog_name,
                                           .Estatus = CartaPorteCore.General.CLS_Enumeradores.eStatusStepType.ERROR
                }})

        End Try

    End Sub
    ''' <summary>
    ''' Imports c_CartaPorteCatalogosVersiones through the caller's transaction. It never commits or
    ''' rolls back, and reports errors instead of rethrowing. It returns False when an error came
    ''' after the truncate, so the caller rolls back instead of committing.
    ''' </summary>
    Private Function DescargarVersiones(ByVal CallBack As Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundCallBack, Transaccion As Lorvavex.PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As Boolean
        ' The fixed name serves as the file name, the download name and the book name.
        Dim catalog_name As String = "c_CartaPorteCatalogosVersiones"
        ' Tracks whether the truncate has been sent. A failed download or an unreadable
        ' spreadsheet leaves it False, so the Catch returns True and the caller commits a
        ' transaction in which nothing was written.
        Dim truncado As Boolean = False
        Try
            System.Console.Write($"Descargando catálogo {catalog_name}... ")
            CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New CLS_Catalogos_BAL.DescargaCatalogoResult With {
                                           .Mensaje = "Descargando catálogo...",
                                           .Catalogo = catalog_name,
                                           .Estatus = CartaPorteCore.General.CLS_Enumeradores.eStatusStepType.PROCESSING
            }})
            ' Same download steps as DescargarCatalogo: a fresh download into the shared folder.
            ' If the delete fails, the previous copy is imported instead.
            Dim strBaseFolder As String = IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "CatalogosCartaPorte")
            If Not IO.Directory.Exists(strBaseFolder) Then
                IO.Directory.CreateDirectory(strBaseFolder)
            End If
            Dim excel_local_path As String = IO.Path.Combine(strBaseFolder, $"{catalog_name}.xls")
            If IO.File.Exists(excel_local_path) Then
                Try
                    IO.File.Delete(excel_local_path)
                Catch
                    ''Do not throw exceptions
                End Try
            End If

            If Not IO.File.Exists(excel_local_path) Then
                Using myWebClient As New System.Net.WebClient
                    myWebClient.DownloadFile($"https://www.catalogos.example/Downloads/CartaPorte/Catalogos30/{catalog_name}.xls", excel_local_path)
                End Using
            End If

            If Not IO.File.Exists(excel_local_path) Then
                Throw New Exception($"No existe el archivo: " & excel_local_path)
            End If
            System.Console.WriteLine($"OK")
            System.Console.Write($"Importando catálogo {catalog_name}... ")
            CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New CLS_Catalogos_BAL.DescargaCatalogoResult With {
                                           .Mensaje = "Importando catálogo...",
                                           .Catalogo = catalog_name,
                                           .Estatus = CartaPorteCore.General.CLS_Enumeradores.eStatusStepType.PROCESSING
                }})

            Dim wkb As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook(excel_local_path)
            ' Only the first worksheet of the versions file is read.
            Dim ws As SpreadsheetGear.IWorksheet = wkb.Worksheets(0)
            Dim excel_table As DataTable = Nothing
            Try
                excel_table = ws.UsedRange.GetDataTable(SpreadsheetGear.Data.GetDataFlags.FormattedText)
            Catch ex As Exception
                Throw ex
            End Try

            Try
                ' The name lookup, the truncate and the update all use the caller's transaction,
                ' so the caller's commit or rollback decides the outcome of all three.
                Dim nombreDato As String = New Lorvavex.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(catalog_name, Transaccion)
                Dim lstrSQLTruncate As String = $"TRUNCATE TABLE {nombreDato}; UPDATE DBCONF_BLOQ SET FOL_ACT = 1 WHERE DES_BLOQ = '{catalog_name}'"
                Transaccion.ExecuteNonQuery(lstrSQLTruncate)
                ' Set only after ExecuteNonQuery returns. If that statement itself throws,
                ' truncado stays False and the caller commits.
                truncado = True
                ' Unlike DescargarCatalogo, the book is opened with an empty second argument,
                ' still after the truncate and inside the same transaction.
                Dim bookDS As New Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(catalog_name, "", Transaccion)

                ' A spreadsheet with no rows inserts nothing. COMPLETED is still reported and the
                ' method returns True.
                If bookDS IsNot Nothing AndAlso excel_table IsNot Nothing AndAlso excel_table.Rows.Count > 0 Then
                    Dim exp_simpleTable As New DataTable
                    ' Keeps only spreadsheet rows whose Catalogo value does not already appear in
                    ' the book's HeaderTable as loaded. For example, spreadsheet rows for
                    ' c_Colonia and c_Municipio, with c_Municipio already present, leave one row
                    ' to insert. Both tables must have a column named exactly Catalogo.
                    Dim exp_query = From a In excel_table
                                    Where Not bookDS.HeaderTable.AsEnumerable.Any(Function(w) w.Field(Of String)("Catalogo") = a.Field(Of String)("Catalogo"))
                    ' CopyToDataTable throws on an empty sequence, so it is called only when Any
                    ' finds a row. Otherwise exp_simpleTable stays an empty table and the insert
                    ' block is skipped.
                    If exp_query.Any Then
                        exp_simpleTable = exp_query.CopyToDataTable
                    End If
                    If exp_simpleTable IsNot Nothing AndAlso exp_simpleTable.Rows.Count > 0 Then
                        ' Rows are copied with the same rules as DescargarCatalogo: upper-cased
                        ' column names must exist in the book, and positive numeric text in Date
                        ' columns goes through Date.FromOADate.
                        For Each exp In exp_simpleTable.Rows
                            Dim row As DataRow = bookDS.HeaderTable.NewRow
                            For Each v In exp_simpleTable.Columns
                                Dim strfield_name As String = CType(v, DataColumn).ColumnName.ToUpper
                                If bookDS.HeaderTable.Columns.Contains(strfield_name) Then
                                    Dim valor As Object = CType(exp, DataRow).Item(strfield_name)
                                    If bookDS.HeaderTable.Columns(strfield_name).DataType = GetType(Date) Then
                                        If IsNumeric(valor) Then
                                            If Convert.ToDouble(valor) > 0 Then
                                                valor = Date.FromOADate(valor)
                                                Dim d As Date = valor
                                            End If
                                        End If
                                    End If
                                    row(strfield_name) = valor
                                Else
                                    Throw New Exception($"No existe el campo [{strfield_name}] en el book [{catalog_name}]")
                                End If
                            Next
                            bookDS.HeaderTable.Rows.Add(row)
                        Next
                        ' Update runs only when at least one row was added. It writes through the
                        ' caller's transaction and does not commit.
                        bookDS.Update(Transaccion)
                        System.Console.WriteLine($"OK")
                    End If

                End If
                ' COMPLETED is sent whether or not any rows were inserted.
                CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New CLS_Catalogos_BAL.DescargaCatalogoResult With {
                                               .Mensaje = "Catálogo importado.",
                                               .Catalogo = catalog_name,
                                               .Estatus = CartaPorteCore.General.CLS_Enumeradores.eStatusStepType.COMPLETED
                    }})
            Catch ex As Exception
                ' Hands the error to the outer Catch, which picks the return value from truncado.
                Throw ex
            End Try
        Catch ex As Exception
            ' Errors end here and are reported as PROGRESS with ERROR status. They are not
            ' rethrown, so DescargarCatalogosCP continues; it commits only when the error came
            ' before the truncate.
            System.Console.WriteLine($"Error: {ex.Message}")
            CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New CLS_Catalogos_BAL.DescargaCatalogoResult With {
                                           .Mensaje = $"Error: {ex.Message}",
                                           .Catalogo = catalog_name,
                                           .Estatus = CartaPorteCore.General.CLS_Enumeradores.eStatusStepType.ERROR
                }})
            Return Not truncado
        End Try
        ' Reached only when no exception occurred; the caller then commits the truncate together
        ' with any inserted rows.
        Return True
    End Function
    ''' <summary>
    ''' Reads the first worksheet of a catalog file already in the CatalogosCartaPorte folder,
    ''' without downloading it. A missing file yields Nothing rather than an error. A file that
    ''' exists but cannot be read throws with the ReadEcxel prefix, and the original exception is
    ''' not attached as InnerException.
    ''' </summary>
    Private Function ReadExcel(catalog_name As String) As DataTable
        Try
            Dim strBaseFolder As String = IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "CatalogosCartaPorte")
            Dim excel_local_path As String = IO.Path.Combine(strBaseFolder, $"{catalog_name}.xls")
            If Not IO.File.Exists(excel_local_path) Then
                Return Nothing
            End If

            Dim wkb As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook(excel_local_path)
            Dim ws As SpreadsheetGear.IWorksheet = wkb.Worksheets(0)
            Return ws.UsedRange.GetDataTable(SpreadsheetGear.Data.GetDataFlags.FormattedText)
        Catch ex As Exception
            Throw New Exception($"ReadEcxel: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Regresa un DataTable con un sólo campo y registro para ser utilizado para ayuda de captura
    ''' </summary>
    Public Shared Function GetSimpleHelpTable(catalogo As String) As DataTable
        ' Passes Nothing as the filter. Catalogs served by their own BAL class ignore the filter
        ' in either overload.
        Return GetSimpleHelpTable(catalogo, Nothing)
    End Function
    ''' <summary>
    ''' Regresa un DataTable con un sólo campo y registro para ser utilizado para ayuda de captura
    ''' </summary>
    Public Shared Function GetSimpleHelpTable(catalogo As String, filter As String) As DataTable
        ' Dispatches on the catalog name. Some catalogs delegate to their own BAL class, whose
        ' GetSimpleHelpTable takes no filter, so filter is ignored for them. The rest go through
        ' CLS_Catalogos_DAL with a list of display fields and the filter. Names without a Case
        ' return Nothing, including several carta porte catalogs imported by DescargarCatalogosCP,
        ' such as c_TipoDeTrafico.
        Try
            ' Created on each call, because a Shared method cannot reach the CatalogosDal instance
            ' field.
            Dim capd As New CartaPorteCore.DataLayer.CLS_Catalogos_DAL
            Select Case catalogo
                Case "c_CveTransporte"
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_CveTransporte_BAL
                    GetSimpleHelpTable = bal.GetSimpleHelpTable
                Case "c_TipoEstacion"
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoEstacion_BAL
                    GetSimpleHelpTable = bal.GetSimpleHelpTable
                Case "c_Estaciones"
                    ' Carta porte names here use upper-case field names, while the CFDI and
                    ' e-prefixed names use mixed case.
                    Dim displayFields() As String = {"CLAVE", "DESCRIPCION"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("c_Estaciones", displayFields, filter)
                Case "c_ClaveUnidadPeso"
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_ClaveUnidadPeso_BAL
                    GetSimpleHelpTable = bal.GetSimpleHelpTable
                Case "c_ClaveProdServCP"
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_ClaveProdServCP_BAL
                    GetSimpleHelpTable = bal.GetSimpleHelpTable
                Case "c_MaterialPeligroso"
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_MaterialPeligroso_BAL
                    GetSimpleHelpTable = bal.GetSimpleHelpTable
                Case "c_TipoEmbalaje"
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoEmbalaje_BAL
                    GetSimpleHelpTable = bal.GetSimpleHelpTable
                Case "c_TipoPermiso"
                    Dim displayFields() As String = {"CLAVE", "DESCRIPCION"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("c_TipoPermiso", displayFields, filter)
                Case "c_Colonia"
                    Dim displayFields() As String = {"COLONIA", "CODIGO_POSTAL", "NOMBRE_ASENTAMIENTO"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("c_Colonia", displayFields, filter)
                Case "c_Localidad"
                    Dim displayFields() As String = {"LOCALIDAD", "ESTADO", "DESCRIPCION"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("c_Localidad", displayFields, filter)
                Case "c_Municipio"
                    Dim displayFields() As String = {"MUNICIPIO", "ESTADO", "DESCRIPCION"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("c_Municipio", displayFields, filter)
                Case "c_ConfigAutoTransporte"
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_ConfigAutoTransporte_BAL
                    GetSimpleHelpTable = bal.GetSimpleHelpTable
                Case "c_SubTipoRem"
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_SubTipoRem_BAL
                    GetSimpleHelpTable = bal.GetSimpleHelpTable
                Case "c_ConfigMaritima"
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_ConfigMaritima_BAL
                    GetSimpleHelpTable = bal.GetSimpleHelpTable
                Case "c_ClaveTipoCarga"
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_ClaveTipoCarga_BAL
                    GetSimpleHelpTable = bal.GetSimpleHelpTable
                Case "c_ContenedorMaritimo"
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_ContenedorMaritimo_BAL
                    GetSimpleHelpTable = bal.GetSimpleHelpTable
                Case "c_NumAutorizacionNaviero"
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_NumAutorizacionNaviero_BAL
                    GetSimpleHelpTable = bal.GetSimpleHelpTable
                Case "c_CodigoTransporteAereo"
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_CodigoTransporteAereo_BAL
                    GetSimpleHelpTable = bal.GetSimpleHelpTable
                Case "c_ClaveProdSTCC"
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_ClaveProdSTCC_BAL
                    GetSimpleHelpTable = bal.GetSimpleHelpTable
                Case "c_TipoDeServicio"
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoDeServicio_BAL
                    GetSimpleHelpTable = bal.GetSimpleHelpTable
                Case "c_DerechosDePaso"
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_DerechosDePaso_BAL
                    GetSimpleHelpTable = bal.GetSimpleHelpTable
                Case "c_TipoCarro"
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoCarro_BAL
                    GetSimpleHelpTable = bal.GetSimpleHelpTable
                Case "c_Contenedor"
                    Dim bal As New CartaPorteCore.BusinessLayer.Catalogos.CLS_Contenedor_BAL
                    GetSimpleHelpTable = bal.GetSimpleHelpTable
                Case "CFDIAduana"
                    Dim displayFields() As String = {"Clave", "Descripcion"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CFDIAduana", displayFields, filter)
                Case "CFDIClaveProdServ"
                    Dim displayFields() As String = {"Clave", "Descripcion"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CFDIClaveProdServ", displayFields, filter)
                Case "CFDIClaveUnidad"
                    Dim displayFields() As String = {"Clave", "Nombre"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CFDIClaveUnidad", displayFields, filter)
                ' Both postal code names return the same combined table: rows from
                ' CFDICodigoPostal followed by rows from CFDICodigoPostal2, with the same fields
                ' and filter applied to each. For example, a filter matching 3 rows in the first
                ' book and 2 in the second yields 5 rows.
                Case "CFDICodigoPostal", "CFDICodigoPostal2"
                    Dim displayFields() As String = {"CodigoPostal", "Estado", "Municipio", "Localidad"}
                    Dim tbl_cp1 As DataTable = capd.GetSimpleHelpTable("CFDICodigoPostal", displayFields, filter)
                    Dim tbl_cp2 As DataTable = capd.GetSimpleHelpTable("CFDICodigoPostal2", displayFields, filter)
                    tbl_cp1.Merge(tbl_cp2)
                    GetSimpleHelpTable = tbl_cp1
                Case "CFDIFormaPago"
                    Dim displayFields() As String = {"Clave", "Descripcion"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CFDIFormaPago", displayFields, filter)
                Case "CFDIImpuesto"
                    Dim displayFields() As String = {"Clave", "Descripcion"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CFDIImpuesto", displayFields, filter)
                Case "CFDIMetodoPago"
                    Dim displayFields() As String = {"Clave", "Descripcion"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CFDIMetodoPago", displayFields, filter)
                Case "CFDIMoneda"
                    Dim displayFields() As String = {"Clave", "Descripcion"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CFDIMoneda", displayFields, filter)
                Case "CFDINumPedimentoAduana"
                    Dim displayFields() As String = {"Clave", "Patente", "Ejercicio", "Cantidad"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CFDINumPedimentoAduana", displayFields, filter)
                Case "CFDIPais"
                    Dim displayFields() As String = {"Clave", "Descripcion"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CFDIPais", displayFields, filter)
                Case "CFDIPatenteAduanal"
                    Dim displayFields() As String = {"Clave"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CFDIPatenteAduanal", displayFields, filter)
                Case "CFDIRegimenFiscal"
                    Dim displayFields() As String = {"Clave", "Descripcion"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CFDIRegimenFiscal", displayFields, filter)
                Case "CFDITipoComprobante"
                    Dim displayFields() As String = {"Clave", "Descripcion"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CFDITipoComprobante", displayFields, filter)
                Case "CFDITipoFactor"
                    Dim displayFields() As String = {"Clave"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CFDITipoFactor", displayFields, filter)
                Case "CFDITipoRelacion"
                    Dim displayFields() As String = {"Clave", "Descripcion"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CFDITipoRelacion", displayFields, filter)
                Case "CFDIUsoCfdi"
                    Dim displayFields() As String = {"Clave", "Descripcion"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CFDIUsoCfdi", displayFields, filter)
                Case "CCEColonia"
                    Dim displayFields() As String = {"Colonia", "CodigoPostal", "NombreAsentamiento"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CCEColonia", displayFields, filter)
                Case "CCEEstado"
                    Dim displayFields() As String = {"Clave", "Pais", "NombreEstado"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CCEEstado", displayFields, filter)
                Case "CCEIncoterm"
                    Dim displayFields() As String = {"Incoterm", "Descripcion"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CCEIncoterm", displayFields, filter)
                Case "CCELocalidad"
                    Dim displayFields() As String = {"Localidad", "Estado", "Descripcion"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CCELocalidad", displayFields, filter)
                Case "CCEMotivoTraslado"
                    Dim displayFields() As String = {"MotivoTraslado", "Descripcion"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CCEMotivoTraslado", displayFields, filter)
                Case "CCEMunicipio"
                    Dim displayFields() As String = {"Municipio", "Estado", "Descripcion"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CCEMunicipio", displayFields, filter)
                Case "CCEUnidadAduana"
                    Dim displayFields() As String = {"UnidadAduana", "Descripcion"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CCEUnidadAduana", displayFields, filter)
                Case "CCEFraccionArancelaria"
                    Dim displayFields() As String = {"FraccionArancelaria", "Descripcion"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("CCEFraccionArancelaria", displayFields, filter)
                Case "eUbicaciones"
                    Dim displayFields() As String = {"IDUbicacion", "RFC", "Nombre", "NumRegIdTrib", "CodigoPostal", "ResidenciaFiscal", "NumEstacion", "NombreEstacion", "NavegacionTrafico", "TipoEstacion", "Calle", "NumeroExterior", "NumeroInterior", "Colonia", "Localidad", "Referencia", "Municipio", "Estado", "Pais"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("eUbicaciones", displayFields, filter)
                Case "eOperadores"
                    Dim displayFields() As String = {"RFC", "Nombre", "NumRegIdTrib", "ResidenciaFiscal", "NumLicencia", "Calle", "NumeroExterior", "NumeroInterior", "Colonia", "Localidad", "Referencia", "Municipio", "Estado", "Pais", "CodigoPostal"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("eOperadores", displayFields, filter)
                Case "ePropietarios"
                    Dim displayFields() As String = {"RFC", "Nombre", "NumRegIdTrib", "ResidenciaFiscal", "Calle", "NumeroExterior", "NumeroInterior", "Colonia", "Localidad", "Referencia", "Municipio", "Estado", "Pais", "CodigoPostal"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("ePropietarios", displayFields, filter)
                Case "eArrendatarios"
                    Dim displayFields() As String = {"RFC", "Nombre", "NumRegIdTrib", "ResidenciaFiscal", "Calle", "NumeroExterior", "NumeroInterior", "Colonia", "Localidad", "Referencia", "Municipio", "Estado", "Pais", "CodigoPostal"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("eArrendatarios", displayFields, filter)
                Case "eNotificados"
                    Dim displayFields() As String = {"RFC", "Nombre", "NumRegIdTrib", "ResidenciaFiscal", "Calle", "NumeroExterior", "NumeroInterior", "Colonia", "Localidad", "Referencia", "Municipio", "Estado", "Pais", "CodigoPostal"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("eNotificados", displayFields, filter)
                Case "eAutoTransporteFederal"
                    ' The single "*" entry is passed as is to the data layer in place of a list of
                    ' field names.
                    Dim displayFields() As String = {"*"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("eAutoTransporteFederal", displayFields, filter)
                Case "eClient"
                    Dim displayFields() As String = {"RFC", "RazonSocial", "NombreComercial", "Email", "NumRegIdTrib", "UsoCFDI", "Calle", "NoExterior", "NoInterior", "Colonia", "Localidad", "Referencia", "Municipio", "Estado", "Pais", "CodigoPostal", "ResidenciaFiscal"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("eClient", displayFields, filter)
                Case "eProduct"
                    Dim displayFields() As String = {"ClaveProdServ", "Descripcion", "Descuento", "ValorUnitario", "Clave", "ClaveUnidad", "Medida"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("eProduct", displayFields, filter)
                Case "eFact_Sucursales"
                    Dim displayFields() As String = {"*"}
                    GetSimpleHelpTable = capd.GetSimpleHelpTable("eFact_Sucursales", displayFields, filter)
                ' An unknown name returns Nothing rather than throwing, so callers must check the
                ' result before using it.
                Case Else
                    GetSimpleHelpTable = Nothing
            End Select
        Catch ex As Exception
            ' Errors from the data layer or from a catalog BAL class are wrapped with the method
            ' name and kept as InnerException.
            Throw New Exception($"GetSimpleHelpTable: {ex.Message}", ex)
        End Try
    End Function

    ''' <summary>
    ''' Passes the book, field and value unchanged to the shared CLS_Catalogos_DAL instance; the
    ''' check itself happens there.
    ''' </summary>
    Public Function ValueExists(bookname As String, fieldname As String, value As String) As Boolean
        Return CatalogosDal.ValueExists(bookname, fieldname, value)
    End Function
    ''' <summary>
    ''' Takes a single filter expression in place of a field and value, also passed through
    ''' unchanged.
    ''' </summary>
    Public Function ValueExists(bookname As String, filter As String) As Boolean
        Return CatalogosDal.ValueExists(bookname, filter)
    End Function

#Region "Private Methods"

    ''' <summary>
    ''' Descargar el catálogo de CFDI 3.3
    ''' </summary>
    Private Sub DescargarCatalogoCFDI33(ByVal CallBack As Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundCallBack, cfdi_master As Satelites.Facturak.Business.CLS_CFDIMaster, BookName As String)
        ' Fetches one CFDI 3.3 book from its own BAL class, rejects a missing or empty result, and
        ' saves it through the shared master. Each step fires a PROGRESS event. Every failure,
        ' including an unknown BookName, ends as one ERROR event instead of an exception, so the
        ' caller's list keeps going.
        Try
            Dim catalog_table As DataTable = Nothing
            CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New CLS_Catalogos_BAL.DescargaCatalogoResult With {
                       .Mensaje = "Descargando catálogo...",
                       .Catalogo = BookName,
                       .Estatus = CartaPorteCore.General.CLS_Enumeradores.eStatusStepType.PROCESSING
            }})
            ' BookName selects the source class. A name with no Case leaves catalog_table as
            ' Nothing, and it fails the check below.
            Select Case BookName
                Case "CFDIAduana"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIAduanaBAL().GetData
                Case "CFDIClaveProdServ"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIClaveProdServBAL().GetData
                Case "CFDIClaveUnidad"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIClaveUnidadBAL().GetData
                Case "CFDICodigoPostal"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDICodigoPostalBAL().GetData
                Case "CFDICodigoPostal2"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDICodigoPostal2BAL().GetData
                Case "CFDIFormaPago"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIFormaPagoBAL().GetData
                Case "CFDIImpuesto"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIImpuestoBAL().GetData
                Case "CFDIMetodoPago"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIMetodoPagoBAL().GetData
                Case "CFDIMoneda"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIMonedaBAL().GetData
                Case "CFDINumPedimentoAduana"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDINumPedimentoAduanaBAL().GetData
                Case "CFDIPais"
                    ' CFDIPais is read through a class in the Business namespace, while its
                    ' neighbours use BusinessLayer.
                    catalog_table = New Satelites.Facturak.Business.CLS_CFDIPaisBAL().GetData
                Case "CFDIPatenteAduanal"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIPatenteAduanalBAL().GetData
                Case "CFDIRegimenFiscal"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIRegimenFiscalBAL().GetData
                Case "CFDITipoComprobante"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDITipoComprobanteBAL().GetData
                Case "CFDITipoFactor"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDITipoFactorBAL().GetData
                Case "CFDITipoRelacion"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDITipoRelacionBAL().GetData
                Case "CFDIUsoCfdi"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIUsoCfdiBAL().GetData
                Case "CCEColonia"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CCEColoniaBAL().GetData
                Case "CCEEstado"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CCEEstadoBAL().GetData
                Case "CCEIncoterm"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CCEIncotermBAL().GetData
                Case "CCELocalidad"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CCELocalidadBAL().GetData
                Case "CCEMotivoTraslado"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CCEMotivoTrasladoBAL().GetData
                Case "CCEMunicipio"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CCEMunicipioBAL().GetData
                Case "CCEUnidadAduana"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CCEUnidadAduanaBAL().GetData()
                Case "CCEFraccionArancelaria"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CCEFraccionArancelariaBAL().GetData()
            End Select
            ' Recorded before the empty check, so a book that returns no rows still becomes the
            ' current name.
            catalogo_book_name = BookName
            ' Nothing and zero rows are treated the same and give the same message. In both cases
            ' nothing reaches SaveCatalogo.
            If catalog_table Is Nothing OrElse catalog_table.Rows.Count <= 0 Then
                Throw New Exception("No se encontró el catálogo o no se logro descargar.")
            End If
            CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New CLS_Catalogos_BAL.DescargaCatalogoResult With {
                       .Mensaje = "Importando catálogo...",
                       .Catalogo = BookName,
                       .Estatus = CartaPorteCore.General.CLS_Enumeradores.eStatusStepType.PROCESSING
            }})
            ' SaveCatalogo receives the book name and the full fetched table; how the stored data
            ' is replaced is decided inside the master class.
            cfdi_master.SaveCatalogo(BookName, catalog_table)
            CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New CLS_Catalogos_BAL.DescargaCatalogoResult With {
                           .Mensaje = "Catálogo importado.",
                           .Catalogo = BookName,
                           .Estatus = CartaPorteCore.General.CLS_Enumeradores.eStatusStepType.COMPLETED
            }})
        Catch ex As Exception
            ' Reports the exception's message as ERROR for this book and returns without
            ' rethrowing.
            CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New CLS_Catalogos_BAL.DescargaCatalogoResult With {
                           .Mensaje = $"Error: {ex.Message}",
                           .Catalogo = BookName,
                           .Estatus = CartaPorteCore.General.CLS_Enumeradores.eStatusStepType.ERROR
            }})
        End Try
    End Sub

    ''' <summary>
    ''' Descargar el catálogo de CFDI 4.0
    ''' </summary>
    Private Sub DescargarCatalogoCFDI40(ByVal CallBack As Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundCallBack, cfdi_master As Satelites.Facturak.Business.CLS_CFDIMaster40, BookName As String)
        ' Same flow as DescargarCatalogoCFDI33, but it saves through CLS_CFDIMaster40, handles
        ' four extra books and uses the 4.0 readers for three shared ones.
        Try
            Dim catalog_table As DataTable = Nothing
            CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New CLS_Catalogos_BAL.DescargaCatalogoResult With {
                       .Mensaje = "Descargando catálogo...",
                       .Catalogo = BookName,
                       .Estatus = CartaPorteCore.General.CLS_Enumeradores.eStatusStepType.PROCESSING
            }})
            Select Case BookName
                Case "CFDIAduana"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIAduanaBAL().GetData
                Case "CFDIClaveProdServ"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIClaveProdServBAL().GetData
                Case "CFDIClaveUnidad"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIClaveUnidadBAL().GetData
                Case "CFDICodigoPostal"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDICodigoPostalBAL().GetData
                Case "CFDICodigoPostal2"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDICodigoPostal2BAL().GetData
                Case "CFDIFormaPago"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIFormaPagoBAL().GetData
                Case "CFDIImpuesto"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIImpuestoBAL().GetData
                Case "CFDIMetodoPago"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIMetodoPagoBAL().GetData
                Case "CFDIMoneda"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIMonedaBAL().GetData
                Case "CFDINumPedimentoAduana"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDINumPedimentoAduanaBAL().GetData
                Case "CFDIPais"
                    catalog_table = New Satelites.Facturak.Business.CLS_CFDIPaisBAL().GetData
                Case "CFDIPatenteAduanal"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIPatenteAduanalBAL().GetData
                Case "CFDIRegimenFiscal"
                    ' CFDIRegimenFiscal, CFDITipoRelacion and CFDIUsoCfdi call GetData40 here,
                    ' where the 3.3 path calls GetData. Every other shared book makes the same
                    ' call in both paths.
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIRegimenFiscalBAL().GetData40
                Case "CFDITipoComprobante"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDITipoComprobanteBAL().GetData
                Case "CFDITipoFactor"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDITipoFactorBAL().GetData
                Case "CFDITipoRelacion"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDITipoRelacionBAL().GetData40
                Case "CFDIUsoCfdi"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIUsoCfdiBAL().GetData40
                Case "CCEColonia"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CCEColoniaBAL().GetData
                Case "CCEEstado"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CCEEstadoBAL().GetData
                Case "CCEIncoterm"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CCEIncotermBAL().GetData
                Case "CCELocalidad"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CCELocalidadBAL().GetData
                Case "CCEMotivoTraslado"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CCEMotivoTrasladoBAL().GetData
                Case "CCEMunicipio"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CCEMunicipioBAL().GetData
                Case "CCEUnidadAduana"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CCEUnidadAduanaBAL().GetData()
                Case "CCEFraccionArancelaria"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CCEFraccionArancelariaBAL().GetData()
                ' These four books have no Case in DescargarCatalogoCFDI33, so they are fetched
                ' only through this path.
                Case "CFDIExportacion"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIExportacionBAL().GetData()
                Case "CFDIPeriodicidad"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CFDIPeriodicidadBAL().GetData()
                Case "CFDIMeses"
                    catalog_table = New Satelites.Facturak.BusinessLayer.CLS_CDFIMesesBAL().GetData()
                Case "ObjetoImpuesto"
                    ' ObjetoImpuesto, like CFDIPais, is read through a class in the Business
                    ' namespace.
                    catalog_table = New Satelites.Facturak.Business.CLS_CFDIObjetoImpuestoBAL().GetData()
            End Select
            catalogo_book_name = BookName
            ' As in the 3.3 path, an unknown name, a Nothing result and an empty table all end
            ' here as the same failure message.
            If catalog_table Is Nothing OrElse catalog_table.Rows.Count <= 0 Then
                Throw New Exception("No se encontró el catálogo o no se logro descargar.")
            End If
            CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New CLS_Catalogos_BAL.DescargaCatalogoResult With {
                       .Mensaje = "Importando catálogo...",
                       .Catalogo = BookName,
                       .Estatus = CartaPorteCore.General.CLS_Enumeradores.eStatusStepType.PROCESSING
            }})
            ' Every 4.0 book is saved through the one CLS_CFDIMaster40 passed in by
            ' DescargarCatalogosCfdi40.
            cfdi_master.SaveCatalogo(BookName, catalog_table)
            CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New CLS_Catalogos_BAL.DescargaCatalogoResult With {
                           .Mensaje = "Catálogo importado.",
                           .Catalogo = BookName,
                           .Estatus = CartaPorteCore.General.CLS_Enumeradores.eStatusStepType.COMPLETED
            }})
        Catch ex As Exception
            ' Reported as ERROR with the exception's message. Nothing is rethrown, so
            ' DescargarCatalogosCfdi40 continues with the next book.
            CallBack.FireEvent(New Lorvavex.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New CLS_Catalogos_BAL.DescargaCatalogoResult With {
                           .Mensaje = $"Error: {ex.Message}",
                           .Catalogo = BookName,
                           .Estatus = CartaPorteCore.General.CLS_Enumeradores.eStatusStepType.ERROR
            }})
        End Try
    End Sub

#End Region

End Class
End Namespace
