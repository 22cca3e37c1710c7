' Refreshes local tax-catalog tables and answers lookup queries over them. DescargarCatalogos
' drives a run. First it fetches each CFDI 4.0 catalog through its own business class and saves it
' via CLS_CFDIMaster40. Then it handles the Carta Porte catalogs, whose spreadsheet files are
' cached in a CatalogosCartaPorte folder under the application directory and bulk-loaded into
' their book tables. For that set, a versions spreadsheet is fetched first and compared with the
' locally recorded versions, and the fields Actualizar_campo_version and version_excel carry that
' decision from DescargarCatalogosCP into each DescargarCatalogo call. Progress goes to the caller
' as CLS_BackgroundCallBack events carrying DescargaCatalogoResult objects, and a failing catalog
' is reported and skipped rather than ending the run.
Option Explicit On
Imports System.IO
Imports System.Net
Imports CartaPorteCore.DataLayer
Imports CartaPorteCore.General
Imports MinetraCore
Imports CartaPorteCore.BusinessLayer.Catalogos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports SpreadsheetGear

''' <summary>
''' Instances carry state between calls: DescargarCatalogosCP writes fields that the
''' DescargarCatalogo calls it makes read afterwards, so two overlapping downloads on one instance
''' would read and write the same values.
''' </summary>
Public Class CLS_Catalogos_BAL

    ''' <summary>
    ''' Set by the CFDI download steps to the book name they last handled. It is assigned after the
    ''' fetch and before the emptiness check, so it also holds names whose fetch came back empty.
    ''' </summary>
    Private catalogo_book_name As String
    ''' <summary>
    ''' Version text from the downloaded versions sheet for the catalog being checked in the current
    ''' loop iteration of DescargarCatalogosCP. It is stored here instead of passed as an argument
    ''' because DescargarCatalogo writes it to the versions book after a successful import when
    ''' Actualizar_campo_version is True.
    ''' </summary>
    Private version_excel As String
    ''' <summary>
    ''' When True, DescargarCatalogo always re-downloads its file and records version_excel.
    ''' DescargarCatalogosCP sets it only when both the local versions table and the downloaded
    ''' versions sheet have rows. Nothing in this class sets it back to False, so later calls on the
    ''' same instance keep forcing downloads and version updates.
    ''' </summary>
    Private Actualizar_campo_version As Boolean = False
    ''' <summary>
    ''' Used only by the two ValueExists overloads; the download and help-table code create their
    ''' own CLS_Catalogos_DAL instances.
    ''' </summary>
    Private CatalogosDal As New CLS_Catalogos_DAL

    ''' <summary>
    ''' Payload placed in Obj of every PROGRESS event. For one catalog the caller normally sees
    ''' PROCESSING events ("Descargando catálogo...", "Importando catálogo...", plus "Actualizando
    ''' versión del catálogo..." on the versioned path), followed by exactly one COMPLETED or ERROR,
    ''' all keyed by Catalogo.
    ''' </summary>
    Public Class DescargaCatalogoResult
        Public Property Catalogo As String
        Public Property Mensaje As String
        Public Property Estatus As CLS_Enumeradores.eStatusStepType
    End Class


    ''' <summary>
    ''' Entry point for a full refresh. The caller always gets SHOWLOADING first and HIDELOADING
    ''' last; FINISHED follows success and ERROR follows an escaped exception. The per-catalog
    ''' helpers catch their own failures, so ERROR here means a step outside them failed, such as
    ''' the versions transaction or reading the cached versions sheet. CFDI 4.0 catalogs run before
    ''' the Carta Porte ones, and an exception from the first set skips the second.
    ''' </summary>
    Public Sub DescargarCatalogos(CallBack As CLS_BackgroundCallBack)
        Try

            ' Fired before any work so the caller can show a busy state; the matching HIDELOADING
            ' is in Finally.
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "SHOWLOADING"})

            DescargarCatalogosCfdi40(CallBack)
            DescargarCatalogosCP(CallBack)

            ' Sent even when individual catalogs reported ERROR progress events, because those
            ' failures do not propagate up to this method.
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "FINISHED", .StrValue = "Proceso finalizado"})
        Catch ex As Exception
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "ERROR", .StrValue = $"DescargarCatalogos: {ex.Message}"})
        Finally
            ' In Finally so the busy indicator is dismissed after FINISHED or ERROR alike.
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "HIDELOADING"})
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as DescargarCatalogosCfdi40 for the older catalog set: one CLS_CFDIMaster instance
    ''' is reused to save all 25 books in the order listed. A failing book is reported as an ERROR
    ''' progress event inside DescargarCatalogoCFDI33, and the next book still runs. Only exceptions
    ''' outside those calls, such as constructing the master, reach the Catch, which logs to the
    ''' console and rethrows with the method name prefixed.
    ''' </summary>
    Public Sub DescargarCatalogosCfdi33(CallBack As CLS_BackgroundCallBack)
        Try
            Dim cfdi_master As New CLS_CFDIMaster()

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
            Console.WriteLine($"Error: {ex.Message}")
            Throw New Exception($"DescargarCatalogosCfdi33: {ex.Message}", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Refreshes 29 CFDI 4.0 catalogs through one shared CLS_CFDIMaster40. The list repeats the 25
    ''' books of DescargarCatalogosCfdi33 and adds CFDIExportacion, CFDIPeriodicidad, CFDIMeses and
    ''' ObjetoImpuesto. The order is fixed, and a failing book only produces an ERROR event before
    ''' the next one starts.
    ''' </summary>
    Public Sub DescargarCatalogosCfdi40(CallBack As CLS_BackgroundCallBack)
        Try
            Dim cfdi_master As New CLS_CFDIMaster40()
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
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDIExportacion")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDIPeriodicidad")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "CFDIMeses")
            DescargarCatalogoCFDI40(CallBack, cfdi_master, "ObjetoImpuesto")

        Catch ex As Exception
            ' Reached only when something outside the per-book helper throws. The exception is
            ' rewrapped with this method's name, and DescargarCatalogos turns it into its ERROR
            ' event.
            Console.WriteLine($"Error: {ex.Message}")
            Throw New Exception($"DescargarCatalogosCfdi40: {ex.Message}", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Decides which Carta Porte catalogs to import, with three outcomes. If the local versions
    ''' table and the downloaded versions sheet both have rows, each locally listed catalog is
    ''' reimported only when needed. If the local versions table is empty, all 26 catalogs are
    ''' imported without version tracking. If local versions exist but the sheet is missing or
    ''' empty, no catalog is imported at all. The versions book is refreshed first, inside its own
    ''' transaction.
    ''' </summary>
    Public Sub DescargarCatalogosCP(CallBack As CLS_BackgroundCallBack)
        Try

            ' This transaction covers only the versions book; each catalog import later opens and
            ' commits its own.
            Dim Transaccion As New CLS_SqlCommandWithTransaction(CONFIG.SystemConnectionString)
            Dim dt_Versiones As DataTable
            dt_Versiones = Nothing

            Try
                ' The local versions book is opened before DescargarVersiones runs, and its
                ' HeaderTable is what the per-catalog loop below iterates.
                Dim db_Versiones As New CLS_BookDataset("c_CartaPorteCatalogosVersiones", "", Transaccion)
                If db_Versiones Is Nothing Then
                    Throw New Exception($"No se encontró el book para el catálogo: {"c_CartaPorteCatalogosVersiones"}")
                End If
                dt_Versiones = db_Versiones.HeaderTable

                ' DescargarVersiones only adds rows for catalogs not yet listed, and it reports
                ' its own errors instead of throwing, so the commit below still runs when the
                ' versions download fails.
                DescargarVersiones(CallBack, Transaccion)

                Transaccion.CommitTransaction()
            Catch ex As Exception
                ' Rollback covers failures opening the versions book or committing. The exception
                ' is rethrown and wrapped again by this method's outer Catch.
                Transaccion.RollBackTransaction()
                Throw ex
            End Try

            ' Reads the versions file that DescargarVersiones saved in the cache folder, without
            ' downloading again. The result is Nothing if that file is absent.
            Dim dt_versiones_excel = ReadExcel("c_CartaPorteCatalogosVersiones")

            If dt_Versiones IsNot Nothing And dt_Versiones.Rows.Count > 0 Then

                If dt_versiones_excel IsNot Nothing AndAlso dt_versiones_excel.Rows.Count > 0 Then
                    ' From here on, every DescargarCatalogo call on this instance re-downloads its
                    ' file and records version_excel. This includes catalogs that are reimported
                    ' only because their table is empty.
                    Actualizar_campo_version = True
                    ' Iterates the catalogs listed in the local versions table; a catalog that
                    ' appears only in the downloaded sheet is not imported by this loop.
                    For Each vr As DataRow In dt_Versiones.Rows
                        ' Name and version are trimmed and upper-cased. The Select Case below
                        ' compares against upper-cased literals, so the stored name's case does
                        ' not matter. Only the local version is upper-cased, which makes a
                        ' difference only when EsVersionMayor falls back to an ordinal comparison.
                        Dim Catalogo = vr("CATALOGO").ToString.Trim.ToUpper
                        Dim version = vr("VERSION").ToString.Trim.ToUpper

                        ' DataTable.Select compares strings case-insensitively unless the table's
                        ' CaseSensitive is set, so the upper-cased name still finds a mixed-case
                        ' CATALOGO in the sheet. A catalog missing from the sheet is skipped
                        ' without any progress event.
                        Dim dr_dt_versiones_excel = dt_versiones_excel.Select($"{ "CATALOGO"} = '{Catalogo}'").FirstOrDefault
                        If dr_dt_versiones_excel IsNot Nothing Then
                            Dim dt As DataTable = Nothing
                            Dim objDal As New CLS_Catalogos_DAL
                            ' The catalog's local rows are fetched only to test whether the table
                            ' is empty, which forces a reimport regardless of version.
                            dt = objDal.GetBookDataTable($"{Catalogo}")
                            ' Assigned before the decision so that DescargarCatalogo, called just
                            ' below, records this exact text as the catalog's new version.
                            version_excel = dr_dt_versiones_excel("VERSION").ToString
                            ' Versions are compared part by part as numbers, so "10.0" >
                            ' "9.0" is True. An empty or missing local table forces a reimport
                            ' even when the versions are equal.
                            If dt Is Nothing OrElse dt.Rows.Count <= 0 OrElse EsVersionMayor(version_excel, version) Then
                                ' Each case forwards the canonical mixed-case name, which
                                ' DescargarCatalogo needs for the file name, the download and the
                                ' book name. A CATALOGO value outside these 26 falls through with
                                ' no import and no progress event. Adding a catalog therefore
                                ' needs a case here as well as a call in the Else list below.
                                Select Case Catalogo
                                    Case "c_ClaveProdServCP".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_ClaveProdServCP")
                                    Case "c_ClaveProdSTCC".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_ClaveProdSTCC")
                                    Case "c_ClaveTipoCarga".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_ClaveTipoCarga")
                                    Case "c_ClaveUnidadPeso".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_ClaveUnidadPeso")
                                    Case "c_CodigoTransporteAereo".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_CodigoTransporteAereo")
                                    Case "c_ConfigAutoTransporte".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_ConfigAutoTransporte")
                                    Case "c_ConfigMaritima".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_ConfigMaritima")
                                    Case "c_Contenedor".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_Contenedor")
                                    Case "c_ContenedorMaritimo".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_ContenedorMaritimo")
                                    Case "c_CveTransporte".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_CveTransporte")
                                    Case "c_DerechosDePaso".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_DerechosDePaso")
                                    Case "c_Estaciones".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_Estaciones")
                                    Case "c_MaterialPeligroso".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_MaterialPeligroso")
                                    Case "c_NumAutorizacionNaviero".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_NumAutorizacionNaviero")
                                    Case "c_SubTipoRem".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_SubTipoRem")
                                    Case "c_TipoCarro".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_TipoCarro")
                                    Case "c_TipoDeServicio".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_TipoDeServicio")
                                    Case "c_TipoEmbalaje".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_TipoEmbalaje")
                                    Case "c_TipoEstacion".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_TipoEstacion")
                                    Case "c_TipoPermiso".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_TipoPermiso")
                                    Case "c_Localidad".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_Localidad")
                                    Case "c_Municipio".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_Municipio")
                                    Case "c_Colonia".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_Colonia")
                                    Case "c_TipoDeTrafico".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_TipoDeTrafico")
                                    Case "c_ParteTransporte".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_ParteTransporte")
                                    Case "c_FiguraTransporte".Trim.ToUpper
                                        DescargarCatalogo(CallBack, "c_FiguraTransporte")
                                End Select
                            Else
                                ' Reported as COMPLETED so the caller can mark the catalog done
                                ' even though nothing was imported.
                                CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {.Mensaje = "Ultima versión.", .Catalogo = Catalogo, .Estatus = CLS_Enumeradores.eStatusStepType.COMPLETED}})
                            End If
                        End If
                    Next
                End If
            Else
                ' The local versions table is empty, so all 26 catalogs are imported in this fixed
                ' order. Actualizar_campo_version keeps its current value, which is False on a
                ' fresh instance. In that case cached .xls files are reused instead of downloaded,
                ' and no versions are recorded.
                DescargarCatalogo(CallBack, "c_CveTransporte")
                DescargarCatalogo(CallBack, "c_TipoEstacion")
                DescargarCatalogo(CallBack, "c_Estaciones")
                DescargarCatalogo(CallBack, "c_ClaveUnidadPeso")
                DescargarCatalogo(CallBack, "c_ClaveProdServCP")
                DescargarCatalogo(CallBack, "c_MaterialPeligroso")
                DescargarCatalogo(CallBack, "c_TipoEmbalaje")
                DescargarCatalogo(CallBack, "c_TipoPermiso")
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
            End If

        Catch ex As Exception
            ' Wraps failures from the versions transaction, ReadExcel and the loop setup;
            ' per-catalog import errors never reach here because DescargarCatalogo swallows them.
            Throw New Exception($"DescargarCatalogos: {ex.Message}", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Downloads catalog_name.xls when it is missing or a version is being recorded, then replaces the catalog's
    ''' table with its rows. When Actualizar_campo_version is set, it also records version_excel
    ''' for that catalog.
    ''' </summary>
    Private Sub DescargarCatalogo(CallBack As CLS_BackgroundCallBack, catalog_name As String)
        Try
            Console.Write($"Descargando catálogo {catalog_name}... ")
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {.Mensaje = "Descargando catálogo...", .Catalogo = catalog_name, .Estatus = CLS_Enumeradores.eStatusStepType.PROCESSING}})
            ' Cache folder under the application base directory, created on demand.
            ' DescargarVersiones and ReadExcel build the same path, so a given file name always
            ' resolves to the same local copy in all three methods.
            Dim up_Path = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CatalogosCartaPorte")
            If Not Directory.Exists(up_Path) Then
                Directory.CreateDirectory(up_Path)
            End If

            ' The file name equals the catalog name, so a cached copy stays in use across runs
            ' until the versioned path forces a new download.
            Dim catalogopath As String = IO.Path.Combine(up_Path, $"{catalog_name}.xls")

            'Podemos apuntar hacia otro servidor con el mismo nombre de carpeta, y el mismo archivo de Excel
            Dim webClient As New WebClient()

            ' A missing file is downloaded, and so is every file imported after a version
            ' check, replacing the local copy. Otherwise an existing local file is reused as is.
            If Not File.Exists(catalogopath) OrElse Actualizar_campo_version Then
                ' The remote file name is the catalog name plus .xls, so catalog_name must match
                ' the server's file exactly. DownloadFile overwrites the local copy and throws on
                ' network or HTTP errors; the outer Catch turns that into an ERROR event.
                webClient.DownloadFile($"https://www.catalogos.example/Downloads/CartaPorte/Catalogos20/{catalog_name}.xls", catalogopath)
            End If

            If Not File.Exists(catalogopath) Then
                Throw New Exception($"No existe el archivo: {catalogopath}")
            End If
            Console.WriteLine($"OK")

            Console.Write($"Importando catálogo {catalog_name}... ")
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {.Mensaje = "Importando catálogo...", .Catalogo = catalog_name, .Estatus = CLS_Enumeradores.eStatusStepType.PROCESSING}})
            ' The workbook is opened from disk with SpreadsheetGear. Each used range becomes a
            ' DataTable whose column names come from the sheet's first row, and those names are
            ' later matched to book columns.
            Dim workbook As IWorkbook = Factory.GetWorkbook(catalogopath)

            Dim dt_excel As DataTable = Nothing
            Try
                ' c_Colonia is the only catalog read from every worksheet. Merge appends each
                ' sheet's rows into one table and matches columns by name. Any column a sheet adds
                ' becomes a table column, and it fails the book-column check below if the book
                ' lacks it.
                If catalog_name.Equals("c_Colonia", StringComparison.OrdinalIgnoreCase) Then
                    dt_excel = New DataTable()
                    For Each worksheet As IWorksheet In workbook.Worksheets
                        Dim dataTable As DataTable = worksheet.UsedRange.GetDataTable(SpreadsheetGear.Data.GetDataFlags.NoColumnTypes)
                        dt_excel.Merge(dataTable)
                    Next
                Else
                    ' Every other catalog is read from the first worksheet only.
                    dt_excel = workbook.Worksheets(0).UsedRange.GetDataTable(SpreadsheetGear.Data.GetDataFlags.NoColumnTypes)
                End If

            Catch ex As Exception
                Throw ex
            End Try


            Dim Transaccion As CLS_SqlCommandWithTransaction = Nothing
            Try

                ' The truncate, the row inserts and the optional version update all go through
                ' this one transaction. They are committed together at CommitTransaction or
                ' discarded together by RollBackTransaction, so a failed import leaves the
                ' previous rows in place.
                Transaccion = New CLS_SqlCommandWithTransaction(CONFIG.SystemConnectionString)
                Dim CSGen As New CLS_MAESTRA
                ' The physical table name comes from CLS_MAESTRA for this book. The table is
                ' emptied before any new row is validated, which is safe only because of the
                ' shared transaction.
                Transaccion.ExecuteNonQuery($"TRUNCATE TABLE {CSGen.GetHeaderTableName(catalog_name, Transaccion)};")


                ' Opened on the same transaction after the truncate. New rows are built in its
                ' HeaderTable in memory and written only by Update.
                Dim mainBook As New CLS_BookDataset(catalog_name, "0>1", Transaccion)
                If mainBook Is Nothing Then
                    Throw New Exception($"No se encontró el book para el catálogo: {catalog_name}")
                End If

                If dt_excel IsNot Nothing Then
                    For Each dr As DataRow In dt_excel.Rows
                        Dim newRow = mainBook.HeaderTable.NewRow()
                        ' The loop runs over the sheet's columns, not the book's. Book columns
                        ' absent from the sheet keep the new row's defaults, while a sheet column
                        ' the book lacks stops the whole catalog. Upper-casing the header works
                        ' because DataColumnCollection lookups ignore case, so a header Clave maps
                        ' to a CLAVE column.
                        For Each col As DataColumn In dt_excel.Columns
                            Dim dcName = col.ColumnName.ToUpper()
                            If mainBook.HeaderTable.Columns.Contains(dcName) Then
                                Dim tempValue = dr(dcName)
                                ' For a Date column, a positive numeric cell value is treated as
                                ' an OLE Automation serial date and converted with
                                ' Date.FromOADate. Zero, negative numbers and non-numeric text are
                                ' assigned unchanged, leaving any conversion to the DataRow
                                ' setter.
                                If mainBook.HeaderTable.Columns(dcName).DataType Is GetType(Date) AndAlso IsNumeric(tempValue) AndAlso Convert.ToDouble(tempValue) > 0 Then
                                    tempValue = Date.FromOADate(tempValue)
                                    Dim temp As Date = tempValue
                                End If
                                newRow(dcName) = tempValue
                            Else
                                Throw New Exception($"No existe el campo [{dcName}] en el book [{catalog_name}]")
                            End If
                        Next
                        mainBook.HeaderTable.Rows.Add(newRow)
                    Next
                End If


                ' Writes every added row through the transaction; nothing is visible outside it
                ' until the commit below.
                mainBook.Update(Transaccion)

                ' Only on the versioned path. The version row is updated inside the same
                ' transaction, so a failed import never advances the recorded version.
                If Actualizar_campo_version Then
                    CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {.Mensaje = "Actualizando versión del catálogo...", .Catalogo = catalog_name, .Estatus = CLS_Enumeradores.eStatusStepType.PROCESSING}})
                    Dim objVesion As New CLS_CartaPorteCatalogosVersiones_BAL
                    objVesion.UpdateVersionCatalogo(catalog_name, version_excel, Transaccion)
                End If

                Transaccion.CommitTransaction()
                Console.WriteLine($"OK")
                CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {.Mensaje = "Catálogo Importado.", .Catalogo = catalog_name, .Estatus = CLS_Enumeradores.eStatusStepType.COMPLETED}})

            Catch ex As Exception
                ' Transaccion is still Nothing if creating it failed, hence the check before
                ' rolling back.
                If Transaccion IsNot Nothing Then Transaccion.RollBackTransaction()
                Throw ex
            End Try

        Catch ex As Exception
            ' Errors are logged, reported as an ERROR progress event and swallowed, so the calling
            ' loop moves on to the next catalog with no exception to tell it this one failed.
            Console.WriteLine($"Error: {ex.Message}")
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {.Mensaje = $"Error: {ex.Message}", .Catalogo = catalog_name, .Estatus = CLS_Enumeradores.eStatusStepType.ERROR}})

        End Try
    End Sub
    ''' <summary>
    ''' Refreshes c_CartaPorteCatalogosVersiones inside the caller's transaction, which it never
    ''' commits or rolls back itself. Unlike DescargarCatalogo, it always downloads and never
    ''' truncates. It inserts only sheet rows whose Catalogo is not yet in the local book, so
    ''' existing rows keep their recorded version until DescargarCatalogo updates them after an
    ''' import.
    ''' </summary>
    Private Sub DescargarVersiones(CallBack As CLS_BackgroundCallBack, Transaccion As CLS_SqlCommandWithTransaction)

        Try

            Dim catalog_name = "c_CartaPorteCatalogosVersiones"
            Console.Write($"Descargando catálogo {catalog_name}... ")
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {.Mensaje = "Descargando catálogo...", .Catalogo = catalog_name, .Estatus = CLS_Enumeradores.eStatusStepType.PROCESSING}})
            Dim up_Path = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CatalogosCartaPorte")
            If Not Directory.Exists(up_Path) Then
                Directory.CreateDirectory(up_Path)
            End If

            Dim catalogopath As String = IO.Path.Combine(up_Path, $"{catalog_name}.xls")

            'Podemos apuntar hacia otro servidor con el mismo nombre de carpeta, y el mismo archivo de Excel
            Dim webClient As New WebClient()

            ' Always downloaded, replacing any cached copy; ReadExcel later reads this same file
            ' to obtain the published versions.
            webClient.DownloadFile($"https://www.catalogos.example/Downloads/CartaPorte/Catalogos20/{catalog_name}.xls", catalogopath)

            If Not File.Exists(catalogopath) Then
                Throw New Exception($"No existe el archivo: {catalogopath}")
            End If
            Console.WriteLine($"OK")

            Console.Write($"Importando catálogo {catalog_name}... ")
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {.Mensaje = "Importando catálogo...", .Catalogo = catalog_name, .Estatus = CLS_Enumeradores.eStatusStepType.PROCESSING}})

            Dim worksheet = Factory.GetWorkbook(catalogopath).Worksheets(0)


            Dim dt_excel As DataTable = Nothing
            Try
                dt_excel = worksheet.UsedRange.GetDataTable(SpreadsheetGear.Data.GetDataFlags.NoColumnTypes)
            Catch ex As Exception
                Throw ex
            End Try

            Try
                ' Opened with an empty second argument, where DescargarCatalogo passes "0>1", and
                ' bound to the caller's transaction.
                Dim mainBook As New CLS_BookDataset(catalog_name, "", Transaccion)
                If mainBook IsNot Nothing And dt_excel IsNot Nothing Then
                    If dt_excel.Rows.Count > 0 Then
                        Dim dt_version As New DataTable
                        ' Anti-join on Catalogo: it keeps each sheet row whose Catalogo equals no
                        ' local row's value. For example, local rows c_Colonia and c_Municipio
                        ' with sheet rows c_Colonia, c_Municipio and c_Localidad leave only
                        ' c_Localidad to insert.
                        Dim Rows = From r In dt_excel Where (mainBook.HeaderTable.AsEnumerable().Any(Function(w) w.Field(Of String)("Catalogo") = r.Field(Of String)("Catalogo")) = False)

                        If Rows.Any Then
                            ' CopyToDataTable throws on an empty sequence, so it is called only
                            ' when Rows.Any is True; otherwise dt_version stays the empty table
                            ' created above.
                            dt_version = Rows.CopyToDataTable
                        End If

                        ' When every sheet catalog is already known locally, no row is inserted
                        ' and Update is not called, yet COMPLETED is still reported below.
                        If dt_version IsNot Nothing AndAlso dt_version.Rows.Count > 0 Then
                            For Each dr As DataRow In dt_version.Rows
                                Dim newRow = mainBook.HeaderTable.NewRow()
                                For Each col As DataColumn In dt_version.Columns
                                    ' Same column mapping as DescargarCatalogo: upper-cased sheet
                                    ' headers must exist in the book, and positive numbers headed
                                    ' for Date columns are converted from OLE Automation serial
                                    ' values.
                                    Dim dcName = col.ColumnName.ToUpper()
                                    If mainBook.HeaderTable.Columns.Contains(dcName) Then
                                        Dim tempValue = dr(dcName)
                                        If mainBook.HeaderTable.Columns(dcName).DataType Is GetType(Date) AndAlso IsNumeric(tempValue) AndAlso Convert.ToDouble(tempValue) > 0 Then
                                            tempValue = Date.FromOADate(tempValue)
                                            Dim temp As Date = tempValue
                                        End If
                                        newRow(dcName) = tempValue
                                    Else
                                        Throw New Exception($"No existe el campo [{dcName}] en el book [{catalog_name}]")
                                    End If
                                Next
                                mainBook.HeaderTable.Rows.Add(newRow)
                            Next

                            ' Writes through the caller's transaction; the inserted rows become
                            ' permanent only when DescargarCatalogosCP commits.
                            mainBook.Update(Transaccion)
                            Console.WriteLine($"OK")
                        End If
                    End If
                End If
                CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {.Mensaje = "Catálogo Importado.", .Catalogo = catalog_name, .Estatus = CLS_Enumeradores.eStatusStepType.COMPLETED}})

            Catch ex As Exception
                Throw ex
            End Try

        Catch ex As Exception
            ' Failures are reported and swallowed, so DescargarCatalogosCP still commits and then
            ' compares against whatever versions file and table are present.
            Console.WriteLine($"Error: {ex.Message}")
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {.Mensaje = $"Error: {ex.Message}", .Catalogo = "c_CartaPorteCatalogosVersiones", .Estatus = CLS_Enumeradores.eStatusStepType.ERROR}})
        End Try

    End Sub

    ''' <summary>
    ''' Reads the first worksheet of a cached .xls from the CatalogosCartaPorte folder, without
    ''' downloading. It returns Nothing when the file is absent. In DescargarCatalogosCP that leads
    ''' to no import at all when local versions exist.
    ''' </summary>
    Private Function ReadExcel(catalog_name As String) As DataTable

        Try
            Dim up_Path = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CatalogosCartaPorte")
            Dim catalogopath As String = IO.Path.Combine(up_Path, $"{catalog_name}.xls")

            If Not File.Exists(catalogopath) Then
                Return Nothing
            End If

            Dim worksheet = Factory.GetWorkbook(catalogopath).Worksheets(0)

            Return worksheet.UsedRange.GetDataTable(SpreadsheetGear.Data.GetDataFlags.NoColumnTypes)


        Catch ex As Exception
            ' The rethrown exception keeps only the original message, prefixed with the function
            ' name.
            Throw New Exception($"ReadEcxel: {ex.Message}")
        End Try


    End Function
    ''' <summary>
    ''' Returns True only when nueva is strictly newer than actual. Both strings are split on dots
    ''' and compared part by part as integers, with a missing part counting as 0. For example,
    ''' "1.10" vs "1.9" is True at the second part (10 &gt; 9), and "2" vs "2.0" is False because
    ''' 2=2 and 0=0.
    ''' </summary>
    Private Shared Function EsVersionMayor(nueva As String, actual As String) As Boolean
        Dim a = nueva.Trim.Split("."c)
        Dim b = actual.Trim.Split("."c)
        For i = 0 To Math.Max(a.Length, b.Length) - 1
            Dim x As Integer = 0
            Dim y As Integer = 0
            ' If a non-integer part is reached before any difference, the whole strings are
            ' compared ordinally instead. For example, "1.a" vs "1.0" is True because 'a' sorts
            ' after '0'. By contrast, "2.a" vs "1.0" already returns True at the first part
            ' without parsing the second.
            If Not Integer.TryParse(If(i < a.Length, a(i), "0"), x) OrElse Not Integer.TryParse(If(i < b.Length, b(i), "0"), y) Then
                Return String.CompareOrdinal(nueva, actual) > 0
            End If
            ' The first unequal part decides; later parts are not looked at.
            If x <> y Then Return x > y
        Next
        ' Every part was equal, so equal versions never count as newer.
        Return False
    End Function
    ''' <summary>
    ''' Shorthand for the filtered overload with no filter.
    ''' </summary>
    Public Shared Function GetSimpleHelpTable(catalogo As String) As DataTable
        Return GetSimpleHelpTable(catalogo, Nothing)
    End Function
    ''' <summary>
    ''' Returns the rows a lookup list shows for a catalog or entity book. Names are matched against
    ''' the literals below, and an unlisted name returns Nothing rather than throwing. Several Carta
    ''' Porte catalogs go through their own business class, whose parameterless GetSimpleHelpTable
    ''' does not receive filter, so filter applies only to the branches that call CLS_Catalogos_DAL.
    ''' </summary>
    Public Shared Function GetSimpleHelpTable(catalogo As String, filter As String) As DataTable
        Try
            Dim objDAL As New CLS_Catalogos_DAL
            Select Case catalogo
                Case "c_CveTransporte"
                    Dim objCatalogoBAL As New CLS_CveTransporte_BAL
                    Return objCatalogoBAL.GetSimpleHelpTable
                Case "c_TipoEstacion"
                    Dim objCatalogoBAL As New CLS_TipoEstacion_BAL
                    Return objCatalogoBAL.GetSimpleHelpTable
                Case "c_Estaciones"
                    ' Carta Porte books are queried with upper-case column names, while the CFDI
                    ' and CCE books further down use mixed-case names.
                    Return objDAL.GetSimpleHelpTable("c_Estaciones", {"CLAVE", "DESCRIPCION"}, filter) 'Clave / Descripcion
                Case "c_ClaveUnidadPeso"
                    Dim objCatalogoBAL As New CLS_ClaveUnidadPeso_BAL
                    Return objCatalogoBAL.GetSimpleHelpTable
                Case "c_ClaveProdServCP"
                    Dim objCatalogoBAL As New CLS_ClaveProdServCP_BAL
                    Return objCatalogoBAL.GetSimpleHelpTable
                Case "c_MaterialPeligroso"
                    Dim objCatalogoBAL As New CLS_MaterialPeligroso_BAL
                    Return objCatalogoBAL.GetSimpleHelpTable
                Case "c_TipoEmbalaje"
                    Dim objCatalogoBAL As New CLS_TipoEmbalaje_BAL
                    Return objCatalogoBAL.GetSimpleHelpTable
                Case "c_TipoPermiso"
                    Return objDAL.GetSimpleHelpTable("c_TipoPermiso", {"CLAVE", "DESCRIPCION"}, filter) 'Clave / Descripcion
                Case "c_Colonia"
                    Return objDAL.GetSimpleHelpTable("c_Colonia", {"COLONIA", "CODIGO_POSTAL", "NOMBRE_ASENTAMIENTO"}, filter) 'Colonia / CodigoPostal / NombreAsentamiento
                Case "c_Localidad"
                    Return objDAL.GetSimpleHelpTable("c_Localidad", {"LOCALIDAD", "ESTADO", "DESCRIPCION"}, filter) 'Localidad / Estado / Descripcion
                Case "c_Municipio"
                    Return objDAL.GetSimpleHelpTable("c_Municipio", {"MUNICIPIO", "ESTADO", "DESCRIPCION"}, filter) 'Municipio / Estado / Descripcion
                Case "c_ConfigAutoTransporte"
                    Dim objCatalogoBAL As New CLS_ConfigAutoTransporte_BAL
                    Return objCatalogoBAL.GetSimpleHelpTable
                Case "c_SubTipoRem"
                    Dim objCatalogoBAL As New CLS_SubTipoRem_BAL
                    Return objCatalogoBAL.GetSimpleHelpTable
                Case "c_ConfigMaritima"
                    Dim objCatalogoBAL As New CLS_ConfigMaritima_BAL
                    Return objCatalogoBAL.GetSimpleHelpTable
                Case "c_ClaveTipoCarga"
                    Dim objCatalogoBAL As New CLS_ClaveTipoCarga_BAL
                    Return objCatalogoBAL.GetSimpleHelpTable
                Case "c_ContenedorMaritimo"
                    Dim objCatalogoBAL As New CLS_ContenedorMaritimo_BAL
                    Return objCatalogoBAL.GetSimpleHelpTable
                Case "c_NumAutorizacionNaviero"
                    Dim objCatalogoBAL As New CLS_NumAutorizacionNaviero_BAL
                    Return objCatalogoBAL.GetSimpleHelpTable
                Case "c_CodigoTransporteAereo"
                    Dim objCatalogoBAL As New CLS_CodigoTransporteAereo_BAL
                    Return objCatalogoBAL.GetSimpleHelpTable
                Case "c_ClaveProdSTCC"
                    Dim objCatalogoBAL As New CLS_ClaveProdSTCC_BAL
                    Return objCatalogoBAL.GetSimpleHelpTable
                Case "c_TipoDeServicio"
                    Dim objCatalogoBAL As New CLS_TipoDeServicio_BAL
                    Return objCatalogoBAL.GetSimpleHelpTable
                Case "c_DerechosDePaso"
                    Dim objCatalogoBAL As New CLS_DerechosDePaso_BAL
                    Return objCatalogoBAL.GetSimpleHelpTable
                Case "c_TipoCarro"
                    Dim objCatalogoBAL As New CLS_TipoCarro_BAL
                    Return objCatalogoBAL.GetSimpleHelpTable
                Case "c_Contenedor"
                    Dim objCatalogoBAL As New CLS_Contenedor_BAL
                    Return objCatalogoBAL.GetSimpleHelpTable

                Case "CFDIAduana"
                    Return objDAL.GetSimpleHelpTable("CFDIAduana", {"Clave", "Descripcion"}, filter) 'Clave / Descripcion
                Case "CFDIClaveProdServ"
                    Return objDAL.GetSimpleHelpTable("CFDIClaveProdServ", {"Clave", "Descripcion"}, filter) 'Clave / Descripcion
                Case "CFDIClaveUnidad"
                    Return objDAL.GetSimpleHelpTable("CFDIClaveUnidad", {"Clave", "Nombre"}, filter) 'Clave / Nombre
                ' Both postal-code books are queried with the same filter and merged into one
                ' table, so the lookup returns the combined list whichever of the two names was
                ' requested.
                Case "CFDICodigoPostal", "CFDICodigoPostal2"
                    Dim dtCP = objDAL.GetSimpleHelpTable("CFDICodigoPostal", {"CodigoPostal", "Estado", "Municipio", "Localidad"}, filter) 'CodigoPostal / Estado / Municipio / Localidad
                    Dim dtCP2 = objDAL.GetSimpleHelpTable("CFDICodigoPostal2", {"CodigoPostal", "Estado", "Municipio", "Localidad"}, filter) 'CodigoPostal / Estado / Municipio / Localidad
                    dtCP.Merge(dtCP2)
                    Return dtCP
                Case "CFDIFormaPago"
                    Return objDAL.GetSimpleHelpTable("CFDIFormaPago", {"Clave", "Descripcion"}, filter) 'Clave / Descripcion
                Case "CFDIImpuesto"
                    Return objDAL.GetSimpleHelpTable("CFDIImpuesto", {"Clave", "Descripcion"}, filter) 'Clave / Descripcion
                Case "CFDIMetodoPago"
                    Return objDAL.GetSimpleHelpTable("CFDIMetodoPago", {"Clave", "Descripcion"}, filter) 'Clave / Descripcion
                Case "CFDIMoneda"
                    Return objDAL.GetSimpleHelpTable("CFDIMoneda", {"Clave", "Descripcion"}, filter) 'Clave / Descripcion
                Case "CFDINumPedimentoAduana"
                    Return objDAL.GetSimpleHelpTable("CFDINumPedimentoAduana", {"Clave", "Patente", "Ejercicio", "Cantidad"}, filter) 'Clave / Patente / Ejercicio / Cantidad
                Case "CFDIPais"
                    Return objDAL.GetSimpleHelpTable("CFDIPais", {"Clave", "Descripcion"}, filter) 'Clave / Descripcion
                Case "CFDIPatenteAduanal"
                    Return objDAL.GetSimpleHelpTable("CFDIPatenteAduanal", {"Clave"}, filter) 'Clave
                Case "CFDIRegimenFiscal"
                    Return objDAL.GetSimpleHelpTable("CFDIRegimenFiscal", {"Clave", "Descripcion"}, filter) 'Clave / Descripcion
                Case "CFDITipoComprobante"
                    Return objDAL.GetSimpleHelpTable("CFDITipoComprobante", {"Clave", "Descripcion"}, filter) 'Clave / Descripcion
                Case "CFDITipoFactor"
                    Return objDAL.GetSimpleHelpTable("CFDITipoFactor", {"Clave"}, filter) 'Clave
                Case "CFDITipoRelacion"
                    Return objDAL.GetSimpleHelpTable("CFDITipoRelacion", {"Clave", "Descripcion"}, filter) 'Clave / Descripcion
                Case "CFDIUsoCfdi"
                    Return objDAL.GetSimpleHelpTable("CFDIUsoCfdi", {"Clave", "Descripcion"}, filter) 'Clave / Descripcion
                Case "CCEColonia"
                    Return objDAL.GetSimpleHelpTable("CCEColonia", {"Colonia", "CodigoPostal", "NombreAsentamiento"}, filter) 'Colonia / CodigoPostal / NombreAsentamiento
                Case "CCEEstado"
                    Return objDAL.GetSimpleHelpTable("CCEEstado", {"Clave", "Pais", "NombreEstado"}, filter) 'Clave / Pais / NombreEstado
                Case "CCEIncoterm"
                    Return objDAL.GetSimpleHelpTable("CCEIncoterm", {"Incoterm", "Descripcion"}, filter) 'Incoterm / Descripcion
                Case "CCELocalidad"
                    Return objDAL.GetSimpleHelpTable("CCELocalidad", {"Localidad", "Estado", "Descripcion"}, filter) 'Localidad / Estado / Descripcion
                Case "CCEMotivoTraslado"
                    Return objDAL.GetSimpleHelpTable("CCEMotivoTraslado", {"MotivoTraslado", "Descripcion"}, filter) 'MotivoTraslado / Descripcion
                Case "CCEMunicipio"
                    Return objDAL.GetSimpleHelpTable("CCEMunicipio", {"Municipio", "Estado", "Descripcion"}, filter) 'Municipio / Estado / Descripcion
                Case "CCEUnidadAduana"
                    Return objDAL.GetSimpleHelpTable("CCEUnidadAduana", {"UnidadAduana", "Descripcion"}, filter) 'UnidadAduana / Descripcion
                Case "CCEFraccionArancelaria"
                    Return objDAL.GetSimpleHelpTable("CCEFraccionArancelaria", {"FraccionArancelaria", "Descripcion"}, filter) 'FraccionArancelaria / Descripcion

                ' Entity books rather than downloaded catalogs; each column list fixes which
                ' fields the lookup returns and in what order.
                Case "eUbicaciones"
                    Return objDAL.GetSimpleHelpTable("eUbicaciones", {"IDUbicacion", "RFC", "Nombre", "NumRegIdTrib", "CodigoPostal", "ResidenciaFiscal", "NumEstacion", "NombreEstacion", "NavegacionTrafico", "TipoEstacion", "Calle", "NumeroExterior", "NumeroInterior", "Colonia", "Localidad", "Referencia", "Municipio", "Estado", "Pais"}, filter)
                Case "eOperadores"
                    Return objDAL.GetSimpleHelpTable("eOperadores", {"RFC", "Nombre", "NumRegIdTrib", "ResidenciaFiscal", "NumLicencia", "Calle", "NumeroExterior", "NumeroInterior", "Colonia", "Localidad", "Referencia", "Municipio", "Estado", "Pais", "CodigoPostal"}, filter)
                Case "ePropietarios"
                    Return objDAL.GetSimpleHelpTable("ePropietarios", {"RFC", "Nombre", "NumRegIdTrib", "ResidenciaFiscal", "Calle", "NumeroExterior", "NumeroInterior", "Colonia", "Localidad", "Referencia", "Municipio", "Estado", "Pais", "CodigoPostal"}, filter)
                Case "eArrendatarios"
                    Return objDAL.GetSimpleHelpTable("eArrendatarios", {"RFC", "Nombre", "NumRegIdTrib", "ResidenciaFiscal", "Calle", "NumeroExterior", "NumeroInterior", "Colonia", "Localidad", "Referencia", "Municipio", "Estado", "Pais", "CodigoPostal"}, filter)
                Case "eNotificados"
                    Return objDAL.GetSimpleHelpTable("eNotificados", {"RFC", "Nombre", "NumRegIdTrib", "ResidenciaFiscal", "Calle", "NumeroExterior", "NumeroInterior", "Colonia", "Localidad", "Referencia", "Municipio", "Estado", "Pais", "CodigoPostal"}, filter)
                Case "eAutoTransporteFederal"
                    Return objDAL.GetSimpleHelpTable("eAutoTransporteFederal", {"*"}, filter) 'Todos
                Case "eClient"
                    Return objDAL.GetSimpleHelpTable("eClient", {"RFC", "RazonSocial", "NombreComercial", "Email", "NumRegIdTrib", "UsoCFDI", "Calle", "NoExterior", "NoInterior", "Colonia", "Localidad", "Referencia", "Municipio", "Estado", "Pais", "CodigoPostal", "ResidenciaFiscal"}, filter)
                Case "eProduct"
                    Return objDAL.GetSimpleHelpTable("eProduct", {"ClaveProdServ", "Descripcion", "Descuento", "ValorUnitario", "Clave", "ClaveUnidad", "Medida"}, filter)
                Case "eFact_Sucursales"
                    Return objDAL.GetSimpleHelpTable("eFact_Sucursales", {"*"}, filter) 'Todos

            End Select
            ' Reached for any name without a case above, including c_TipoDeTrafico,
            ' c_ParteTransporte and c_FiguraTransporte, which DescargarCatalogosCP imports.
            Return Nothing
        Catch ex As Exception
            ' Wraps DAL and business-class failures with the function name and keeps the original
            ' as the inner exception.
            Throw New Exception($"GetSimpleHelpTable: {ex.Message}", ex)
        End Try
    End Function

    ''' <summary>
    ''' Both overloads delegate to the instance's CatalogosDal. The second takes a filter string in
    ''' place of a field/value pair.
    ''' </summary>
    Public Function ValueExists(bookname As String, fieldname As String, value As String) As Boolean
        Return CatalogosDal.ValueExists(bookname, fieldname, value)
    End Function
    Public Function ValueExists(bookname As String, filter As String) As Boolean
        Return CatalogosDal.ValueExists(bookname, filter)
    End Function

#Region "Descargar CFDI33"

    ''' <summary>
    ''' Fetches one catalog through its business class's GetData and saves it with the shared CFDI
    ''' 3.3 master. An unknown BookName leaves dt as Nothing, which, like an empty result, becomes
    ''' the "No se encontró..." error. Every failure, including one from SaveCatalogo, becomes an
    ''' ERROR progress event and is not rethrown, so DescargarCatalogosCfdi33 continues with the
    ''' next book.
    ''' </summary>
    Private Sub DescargarCatalogoCFDI33(CallBack As CLS_BackgroundCallBack, cfdi_master As CLS_CFDIMaster, BookName As String)
        Try

            Dim dt As DataTable = Nothing
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {.Mensaje = "Descargando catálogo...", .Catalogo = BookName, .Estatus = CLS_Enumeradores.eStatusStepType.PROCESSING}})

            Select Case BookName
                Case "CFDIAduana"
                    Dim objCatalogoBAL As New CLS_CFDIAduanaBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIClaveProdServ"
                    Dim objCatalogoBAL As New CLS_CFDIClaveProdServBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIClaveUnidad"
                    Dim objCatalogoBAL As New CLS_CFDIClaveUnidadBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDICodigoPostal"
                    Dim objCatalogoBAL As New CLS_CFDICodigoPostalBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDICodigoPostal2"
                    Dim objCatalogoBAL As New CLS_CFDICodigoPostal2BAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIFormaPago"
                    Dim objCatalogoBAL As New CLS_CFDIFormaPagoBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIImpuesto"
                    Dim objCatalogoBAL As New CLS_CFDIImpuestoBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIMetodoPago"
                    Dim objCatalogoBAL As New CLS_CFDIMetodoPagoBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIMoneda"
                    Dim objCatalogoBAL As New CLS_CFDIMonedaBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDINumPedimentoAduana"
                    Dim objCatalogoBAL As New CLS_CFDINumPedimentoAduanaBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIPais"
                    Dim objCatalogoBAL As New CLS_CFDIPaisBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIPatenteAduanal"
                    Dim objCatalogoBAL As New CLS_CFDIPatenteAduanalBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIRegimenFiscal"
                    Dim objCatalogoBAL As New CLS_CFDIRegimenFiscalBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDITipoComprobante"
                    Dim objCatalogoBAL As New CLS_CFDITipoComprobanteBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDITipoFactor"
                    Dim objCatalogoBAL As New CLS_CFDITipoFactorBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDITipoRelacion"
                    Dim objCatalogoBAL As New CLS_CFDITipoRelacionBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIUsoCfdi"
                    Dim objCatalogoBAL As New CLS_CFDIUsoCfdiBAL
                    dt = objCatalogoBAL.GetData
                Case "CCEColonia"
                    Dim objCatalogoBAL As New CLS_CCEColoniaBAL
                    dt = objCatalogoBAL.GetData
                Case "CCEEstado"
                    Dim objCatalogoBAL As New CLS_CCEEstadoBAL
                    dt = objCatalogoBAL.GetData
                Case "CCEIncoterm"
                    Dim objCatalogoBAL As New CLS_CCEIncotermBAL
                    dt = objCatalogoBAL.GetData
                Case "CCELocalidad"
                    Dim objCatalogoBAL As New CLS_CCELocalidadBAL
                    dt = objCatalogoBAL.GetData
                Case "CCEMotivoTraslado"
                    Dim objCatalogoBAL As New CLS_CCEMotivoTrasladoBAL
                    dt = objCatalogoBAL.GetData
                Case "CCEMunicipio"
                    Dim objCatalogoBAL As New CLS_CCEMunicipioBAL
                    dt = objCatalogoBAL.GetData
                Case "CCEUnidadAduana"
                    Dim objCatalogoBAL As New CLS_CCEUnidadAduanaBAL
                    dt = objCatalogoBAL.GetData
                Case "CCEFraccionArancelaria"
                    Dim objCatalogoBAL As New CLS_CCEFraccionArancelariaBAL
                    dt = objCatalogoBAL.GetData
            End Select
            ' Set before the emptiness check, so it also records books whose fetch came back
            ' empty.
            catalogo_book_name = BookName

            ' Nothing and zero rows are treated the same, so SaveCatalogo is only ever called with
            ' at least one row.
            If dt Is Nothing OrElse dt.Rows.Count <= 0 Then
                Throw New Exception("No se encontró el catálogo o no se logro descargar.")
            End If
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {.Mensaje = "Importando catálogo...", .Catalogo = BookName, .Estatus = CLS_Enumeradores.eStatusStepType.PROCESSING}})
            cfdi_master.SaveCatalogo(BookName, dt)
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {.Mensaje = "Catálogo importado.", .Catalogo = BookName, .Estatus = CLS_Enumeradores.eStatusStepType.COMPLETED}})
        Catch ex As Exception
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {.Mensaje = $"Error: {ex.Message}", .Catalogo = BookName, .Estatus = CLS_Enumeradores.eStatusStepType.ERROR}})
        End Try
    End Sub

#End Region

#Region "Descargar CFDI40"

    ''' <summary>
    ''' Same steps as DescargarCatalogoCFDI33 but saves through CLS_CFDIMaster40. CFDIRegimenFiscal,
    ''' CFDITipoRelacion and CFDIUsoCfdi are fetched with GetData40 instead of GetData. Four further
    ''' books come from classes in a separate business namespace.
    ''' </summary>
    Private Sub DescargarCatalogoCFDI40(CallBack As CLS_BackgroundCallBack, cfdi_master As CLS_CFDIMaster40, BookName As String)
        Try

            Dim dt As DataTable = Nothing
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {.Mensaje = "Descargando catálogo...", .Catalogo = BookName, .Estatus = CLS_Enumeradores.eStatusStepType.PROCESSING}})

            Select Case BookName
                Case "CFDIAduana"
                    Dim objCatalogoBAL As New CLS_CFDIAduanaBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIClaveProdServ"
                    Dim objCatalogoBAL As New CLS_CFDIClaveProdServBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIClaveUnidad"
                    Dim objCatalogoBAL As New CLS_CFDIClaveUnidadBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDICodigoPostal"
                    Dim objCatalogoBAL As New CLS_CFDICodigoPostalBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDICodigoPostal2"
                    Dim objCatalogoBAL As New CLS_CFDICodigoPostal2BAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIFormaPago"
                    Dim objCatalogoBAL As New CLS_CFDIFormaPagoBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIImpuesto"
                    Dim objCatalogoBAL As New CLS_CFDIImpuestoBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIMetodoPago"
                    Dim objCatalogoBAL As New CLS_CFDIMetodoPagoBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIMoneda"
                    Dim objCatalogoBAL As New CLS_CFDIMonedaBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDINumPedimentoAduana"
                    Dim objCatalogoBAL As New CLS_CFDINumPedimentoAduanaBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIPais"
                    Dim objCatalogoBAL As New CLS_CFDIPaisBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIPatenteAduanal"
                    Dim objCatalogoBAL As New CLS_CFDIPatenteAduanalBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDIRegimenFiscal"
                    Dim objCatalogoBAL As New CLS_CFDIRegimenFiscalBAL
                    ' GetData40 here, while DescargarCatalogoCFDI33 calls GetData on the same
                    ' class, so the two regions differ for this book and for CFDITipoRelacion and
                    ' CFDIUsoCfdi.
                    dt = objCatalogoBAL.GetData40
                Case "CFDITipoComprobante"
                    Dim objCatalogoBAL As New CLS_CFDITipoComprobanteBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDITipoFactor"
                    Dim objCatalogoBAL As New CLS_CFDITipoFactorBAL
                    dt = objCatalogoBAL.GetData
                Case "CFDITipoRelacion"
                    Dim objCatalogoBAL As New CLS_CFDITipoRelacionBAL
                    dt = objCatalogoBAL.GetData40
                Case "CFDIUsoCfdi"
                    Dim objCatalogoBAL As New CLS_CFDIUsoCfdiBAL
                    dt = objCatalogoBAL.GetData40
                Case "CCEColonia"
                    Dim objCatalogoBAL As New CLS_CCEColoniaBAL
                    dt = objCatalogoBAL.GetData
                Case "CCEEstado"
                    Dim objCatalogoBAL As New CLS_CCEEstadoBAL
                    dt = objCatalogoBAL.GetData
                Case "CCEIncoterm"
                    Dim objCatalogoBAL As New CLS_CCEIncotermBAL
                    dt = objCatalogoBAL.GetData
                Case "CCELocalidad"
                    Dim objCatalogoBAL As New CLS_CCELocalidadBAL
                    dt = objCatalogoBAL.GetData
                Case "CCEMotivoTraslado"
                    Dim objCatalogoBAL As New CLS_CCEMotivoTrasladoBAL
                    dt = objCatalogoBAL.GetData
                Case "CCEMunicipio"
                    Dim objCatalogoBAL As New CLS_CCEMunicipioBAL
                    dt = objCatalogoBAL.GetData
                Case "CCEUnidadAduana"
                    Dim objCatalogoBAL As New CLS_CCEUnidadAduanaBAL
                    dt = objCatalogoBAL.GetData
                Case "CCEFraccionArancelaria"
                    Dim objCatalogoBAL As New CLS_CCEFraccionArancelariaBAL
                    dt = objCatalogoBAL.GetData
                ' These four books exist only in this 4.0 flow. DescargarCatalogoCFDI33 has no
                ' case for them and would report them as not found.
                Case "CFDIExportacion"
                    Dim objCatalogoBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_CFDIExportacionBAL
                    dt = objCatalogoBAL.GetData()
                Case "CFDIPeriodicidad"
                    Dim objCatalogoBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_CFDIPeriodicidadBAL
                    dt = objCatalogoBAL.GetData()
                Case "CFDIMeses"
                    Dim objCatalogoBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_CDFIMesesBAL
                    dt = objCatalogoBAL.GetData()

                Case "ObjetoImpuesto"
                    Dim objCatalogoBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIObjetoImpuestoBAL
                    dt = objCatalogoBAL.GetData()
            End Select
            catalogo_book_name = BookName

            ' Also catches a BookName with no case above, since dt is then still Nothing.
            If dt Is Nothing OrElse dt.Rows.Count <= 0 Then
                Throw New Exception("No se encontró el catálogo o no se logro descargar.")
            End If
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {.Mensaje = "Importando catálogo...", .Catalogo = BookName, .Estatus = CLS_Enumeradores.eStatusStepType.PROCESSING}})
            ' Saved through the instance shared by all books in DescargarCatalogosCfdi40, after
            ' the PROCESSING import event and before COMPLETED.
            cfdi_master.SaveCatalogo(BookName, dt)
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {.Mensaje = "Catálogo importado.", .Catalogo = BookName, .Estatus = CLS_Enumeradores.eStatusStepType.COMPLETED}})
        Catch ex As Exception
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {.Mensaje = $"Error: {ex.Message}", .Catalogo = BookName, .Estatus = CLS_Enumeradores.eStatusStepType.ERROR}})
        End Try
    End Sub

#End Region

End Class
