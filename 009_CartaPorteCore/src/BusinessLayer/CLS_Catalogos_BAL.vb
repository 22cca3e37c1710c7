' Refreshes two families of catalog tables and answers lookups over them. DescargarCatalogos runs
' two passes in order. The CFDI 4.0 pass fetches each book through its own business class and
' saves it with one shared master object. The freight pass downloads published spreadsheets,
' compares their versions with the stored versions table and replaces each table that is outdated
' or empty. Progress goes to one background callback as PROGRESS events carrying a
' DescargaCatalogoResult, and most per-catalog failures are reported there rather than thrown, so
' one bad catalog does not stop the others. The freight pass hands its state to DescargarCatalogo
' through the fields version_excel and Actualizar_campo_version, which must be set before each
' import.
Imports System.IO
Imports System.Net
Imports CartaPorteCore.General.CLS_Enumeradores
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports LORVAVEX.PROCNASA.DataAccess
Imports SpreadsheetGear

Namespace BusinessLayer
    ''' <summary>
    ''' Per-run state lives in instance fields, so two downloads running at the same time on one
    ''' instance would overwrite each other's version_excel. The shared GetSimpleHelpTable overloads
    ''' and EsVersionMayor use no instance state.
    ''' </summary>
    Public Class CLS_Catalogos_BAL

        ''' <summary>
        ''' Set to each CFDI book name right after its data is fetched and before the empty-table
        ''' check, so it holds the last book attempted even when that book failed.
        ''' </summary>
        Private catalogo_book_name As String

        ''' <summary>
        ''' Published version of the freight catalog being compared, read from the cached versions
        ''' spreadsheet. DescargarCatalogosCP writes it just before calling DescargarCatalogo, which
        ''' stores it as the catalog's new version, so the two steps must stay in that order.
        ''' </summary>
        Private version_excel As String
        ''' <summary>
        ''' Turned on by DescargarCatalogosCP only when both the stored and the published version
        ''' tables have rows. No code in this class turns it off, so it stays True for later runs on
        ''' the same instance. While False, DescargarCatalogo imports data without touching the
        ''' versions table.
        ''' </summary>
        Private Actualizar_campo_version As Boolean = False

        ''' <summary>
        ''' Data-layer instance used only by the two ValueExists overloads.
        ''' </summary>
        Private CatalogosDal As New DataLayer.CLS_Catalogos_DAL


        ''' <summary>
        ''' Entry point for the full refresh. SHOWLOADING and HIDELOADING bracket the run, and
        ''' HIDELOADING sits in Finally so it fires after an error too. The CFDI 4.0 pass runs
        ''' first. If it throws, the freight pass is skipped and one ERROR event carries the
        ''' message. Per-catalog import failures are reported as PROGRESS events by the per-catalog
        ''' methods, so this catch sees only errors outside them, such as a failed save of the
        ''' versions rows.
        ''' </summary>
        Public Sub DescargarCatalogos(CallBack As CLS_BackgroundCallBack)
            Try
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWLOADING"})

                ' Descargar los catalogos del CFDI
                DescargarCatalogosCfdi40(CallBack)


                ' Descargar los catalogos de la carta porte
                DescargarCatalogosCP(CallBack)


                ' FINISHED fires only when both passes return without throwing, so a run ends with
                ' either FINISHED or ERROR, never both.
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED", .StrValue = "Proceso finalizado"})


            Catch ex As Exception
                ' The passes add their own prefixes, so a failure in the freight pass reaches the
                ' callback as "DescargarCatalogos: DescargarCatalogos: " followed by the original
                ' message.
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .StrValue = $"DescargarCatalogos: {ex.Message}"})
            Finally
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "HIDELOADING"})
            End Try
        End Sub

        ''' <summary>
        ''' Imports the CFDI 3.3 catalog set one book at a time through a single CLS_CFDIMaster
        ''' shared by every call. Each DescargarCatalogoCFDI33 call reports its own error and
        ''' returns, so a failing book does not stop the list. The catch here covers failures
        ''' outside those calls, such as creating the master, and rethrows them wrapped with the
        ''' original as inner exception.
        ''' </summary>
        Public Sub DescargarCatalogosCfdi33(CallBack As CLS_BackgroundCallBack)

            Try
                Dim cfdi = New CLS_CFDIMaster

                DescargarCatalogoCFDI33(CallBack, cfdi, "CFDIAduana")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CFDIClaveProdServ")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CFDIClaveUnidad")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CFDICodigoPostal")
                ' CFDICodigoPostal and CFDICodigoPostal2 are imported as separate books, and
                ' GetSimpleHelpTable merges them back into one lookup.
                DescargarCatalogoCFDI33(CallBack, cfdi, "CFDICodigoPostal2")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CFDIFormaPago")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CFDIImpuesto")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CFDIMetodoPago")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CFDIMoneda")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CFDINumPedimentoAduana")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CFDIPais")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CFDIPatenteAduanal")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CFDIRegimenFiscal")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CFDITipoComprobante")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CFDITipoFactor")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CFDITipoRelacion")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CFDIUsoCfdi")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CCEColonia")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CCEEstado")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CCEIncoterm")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CCELocalidad")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CCEMotivoTraslado")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CCEMunicipio")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CCEUnidadAduana")
                DescargarCatalogoCFDI33(CallBack, cfdi, "CCEFraccionArancelaria")

            Catch ex As Exception
                Console.WriteLine($"Error: {ex.Message}")
                Throw New Exception($"DescargarCatalogosCfdi33: {ex.Message}", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Same flow as the 3.3 pass, but with CLS_CFDIMaster40 and a longer list.
        ''' DescargarCatalogoCFDI40 fetches some books with GetData40 instead of GetData, and four
        ''' books at the end of the list exist only in this pass.
        ''' </summary>
        Public Sub DescargarCatalogosCfdi40(CallBack As CLS_BackgroundCallBack)

            Try
                Dim cfdi = New CLS_CFDIMaster40

                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDIAduana")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDIClaveProdServ")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDIClaveUnidad")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDICodigoPostal")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDICodigoPostal2")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDIFormaPago")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDIImpuesto")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDIMetodoPago")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDIMoneda")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDINumPedimentoAduana")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDIPais")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDIPatenteAduanal")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDIRegimenFiscal")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDITipoComprobante")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDITipoFactor")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDITipoRelacion")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDIUsoCfdi")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CCEColonia")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CCEEstado")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CCEIncoterm")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CCELocalidad")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CCEMotivoTraslado")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CCEMunicipio")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CCEUnidadAduana")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CCEFraccionArancelaria")
                ' DescargarCatalogoCFDI33 has no case for CFDIExportacion, CFDIPeriodicidad,
                ' CFDIMeses or ObjetoImpuesto, so these four books can only be imported through
                ' the 4.0 pass.
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDIExportacion")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDIPeriodicidad")
                DescargarCatalogoCFDI40(CallBack, cfdi, "CFDIMeses")
                DescargarCatalogoCFDI40(CallBack, cfdi, "ObjetoImpuesto")


            Catch ex As Exception
                ' Writes the message to the console before rethrowing, so it appears both there
                ' and in the ERROR event raised by DescargarCatalogos.
                Console.WriteLine($"Error: {ex.Message}")
                Throw New Exception($"DescargarCatalogosCfdi40: {ex.Message}", ex)
            End Try

        End Sub


        ''' <summary>
        ''' Freight catalog pass in two phases. The first phase runs inside its own transaction: it
        ''' snapshots the stored versions table and lets DescargarVersiones register newly published
        ''' catalogs. The second phase reads the cached versions spreadsheet and imports each
        ''' catalog that needs it, and every import gets its own transaction inside
        ''' DescargarCatalogo. Errors leave wrapped with a method-name prefix.
        ''' </summary>
        Public Sub DescargarCatalogosCP(CallBack As CLS_BackgroundCallBack)


            Try

                ' This transaction covers only the versions book, and it is committed or rolled
                ' back before any catalog import starts.
                Dim CT As New CLS_SqlCommandWithTransaction(LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)

                Dim Br As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim headerTable_Versiones As DataTable = Nothing

                Try

                    ' The book is loaded with no filter expression. Its header table is captured
                    ' here, before DescargarVersiones runs, and DescargarVersiones adds its rows
                    ' through a dataset of its own.
                    Br = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("c_CartaPorteCatalogosVersiones", "", CT)

                    If Br Is Nothing Then Throw New Exception($"No se encontró el book para el catálogo: c_CartaPorteCatalogosVersiones")

                    headerTable_Versiones = Br.HeaderTable

                    ' DescargarVersiones reports its own failures as an ERROR progress event. It
                    ' throws only when saving the version rows fails, so the rollback below runs;
                    ' otherwise the commit below still runs. The comparison then works from
                    ' whatever versions file is cached locally, if there is one.
                    DescargarVersiones(CallBack, CT)

                    CT.CommitTransaction()

                Catch ex As Exception

                    ' Reached when loading the versions book or saving new version rows fails. The
                    ' versions phase is undone and the exception leaves the method, so no catalog
                    ' is imported.
                    CT.RollBackTransaction()

                    Throw ex
                End Try


                ' Reads the spreadsheet DescargarVersiones just downloaded, or an older cached
                ' copy if that download failed. When the file has never been cached this is
                ' Nothing, and with a populated stored table nothing is imported.
                Dim cet_Versiones As DataTable = ReadExcel("c_CartaPorteCatalogosVersiones")


                ' Two branches follow. A stored versions table with rows drives the comparison
                ' loop. Otherwise every known freight catalog is sent to DescargarCatalogo
                ' unconditionally.
                If headerTable_Versiones IsNot Nothing And headerTable_Versiones.Rows.Count > 0 Then

                    ' With no published versions to compare against, nothing is imported and no
                    ' event fires for any catalog.
                    If cet_Versiones IsNot Nothing AndAlso cet_Versiones.Rows.Count > 0 Then

                        ' Set before the loop, so each import below also writes the published
                        ' version in the same transaction as the catalog data.
                        Actualizar_campo_version = True

                        ' The loop walks the stored rows, not the spreadsheet rows, so a catalog
                        ' listed only in the spreadsheet is not visited here.
                        For Each row As DataRow In headerTable_Versiones.Rows

                            ' The stored name is trimmed and upper-cased so it matches the Select
                            ' Case labels below, which are upper-cased the same way, whatever case
                            ' the table holds.
                            Dim nombre_catalogo As String = row("CATALOGO").ToString.Trim.ToUpper
                            Dim version_sistema As String = row("VERSION").ToString.Trim.ToUpper

                            Dim version_excel_row As DataRow

                            ' DataTable.Select compares strings case-insensitively unless
                            ' CaseSensitive is set, so the upper-cased name still finds a
                            ' mixed-case entry such as c_Colonia. If a name appears twice, the
                            ' first match wins.
                            version_excel_row = cet_Versiones.Select($"CATALOGO = '{nombre_catalogo}'").FirstOrDefault

                            ' A catalog with no published row is skipped silently, with no
                            ' progress event.
                            If version_excel_row IsNot Nothing Then

                                ' Verifica con la tabla que posee en el sistema.
                                Dim catPeso_Dal As New CartaPorteCore.DataLayer.CLS_Catalogos_DAL

                                Dim catDatatable As DataTable = Nothing
                                ' The data layer receives the upper-cased name here, while the
                                ' import below uses the mixed-case name from the matching case.
                                catDatatable = catPeso_Dal.GetBookDataTable(nombre_catalogo)
                                ' Stored in the field rather than a local variable because
                                ' DescargarCatalogo reads it when it records the version.
                                version_excel = version_excel_row("VERSION").ToString

                                ' Versions are compared by EsVersionMayor: dotted numbers part by
                                ' part, anything else as strings. The
                                ' stored value is trimmed and upper-cased; the spreadsheet value
                                ' is not. A catalog is reimported when GetBookDataTable returns
                                ' Nothing or no rows, or when the published version sorts after
                                ' the stored one. For example, "2.0" against a stored "1.9"
                                ' triggers an import, while equal values do not.
                                If catDatatable Is Nothing OrElse catDatatable.Rows.Count <= 0 OrElse EsVersionMayor(version_excel, version_sistema) Then

                                    ' Case labels are computed at run time with Trim and ToUpper
                                    ' so they match nombre_catalogo. A name with no label falls
                                    ' through, and nothing happens for it, not even a progress
                                    ' event. Each branch passes the mixed-case name, which
                                    ' DescargarCatalogo also uses as the cached file name and in
                                    ' the download URL.
                                    Select Case nombre_catalogo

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

                                            ', para la version 02-2021

                                        Case "c_Municipio".Trim.ToUpper

                                            DescargarCatalogo(CallBack, "c_Municipio")

                                        ' The c_Colonia spreadsheet spans several worksheets.
                                        ' DescargarCatalogo merges all of them, and it does so for
                                        ' this name only.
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

                                    ' Reached when the published version does not sort after the
                                    ' stored one and the table already has rows. Only a COMPLETED
                                    ' event fires, carrying the upper-cased name, and neither the
                                    ' table nor its stored version changes.
                                    CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {
                                    .Mensaje = $"Ultima versión.",
                                    .Catalogo = nombre_catalogo,
                                    .Estatus = eStatusStepType.COMPLETED
                                    }})

                                End If

                            End If

                        Next

                    End If

                Else

                    ' Si no existe el catalogo de versiones en el sistema. Agregamos todos los catalogos hasta el momento.
                    DescargarCatalogo(CallBack, "c_CveTransporte")
                    ' In this branch the current call has not set Actualizar_campo_version, so on
                    ' a fresh instance these imports leave the versions rows as DescargarVersiones
                    ' wrote them.
                    DescargarCatalogo(CallBack, "c_TipoEstacion")
                    DescargarCatalogo(CallBack, "c_Estaciones")
                    DescargarCatalogo(CallBack, "c_ClaveUnidadPeso")
                    DescargarCatalogo(CallBack, "c_ClaveProdServCP")
                    DescargarCatalogo(CallBack, "c_MaterialPeligroso")
                    DescargarCatalogo(CallBack, "c_TipoEmbalaje")
                    DescargarCatalogo(CallBack, "c_TipoPermiso")
                    ', para la version 02-2021
                    DescargarCatalogo(CallBack, "c_Colonia")
                    DescargarCatalogo(CallBack, "c_Localidad")
                    DescargarCatalogo(CallBack, "c_Municipio")
                    ', para la version 03-2022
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
                    ', para la version 09-2022
                    DescargarCatalogo(CallBack, "c_TipoDeTrafico")
                    DescargarCatalogo(CallBack, "c_ParteTransporte")
                    DescargarCatalogo(CallBack, "c_FiguraTransporte")

                End If

            Catch ex As Exception
                ' A failure in the versions phase arrives here and leaves with this prefix.
                ' Catalog import errors do not reach this catch, because DescargarCatalogo reports
                ' them itself.
                Throw New Exception($"DescargarCatalogos: {ex.Message}", ex)

            End Try

        End Sub

        ''' <summary>
        ''' Downloads one freight catalog spreadsheet and replaces the
        ''' table content. When Actualizar_campo_version is set, it also records version_excel for
        ''' the catalog. Errors are reported as an ERROR progress event and never thrown.
        ''' </summary>
        Private Sub DescargarCatalogo(CallBack As CLS_BackgroundCallBack, catalog_name As String)
            Try

                Console.Write($"Descargando catálogo {catalog_name}... ")
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {
                                    .Mensaje = $"Descargando catálogo...",
                                    .Catalogo = catalog_name,
                                    .Estatus = eStatusStepType.PROCESSING
                                    }})

                ' Spreadsheets are cached in a folder under the application's base directory, the
                ' same folder DescargarVersiones and ReadExcel use. The folder is created on first
                ' use.
                Dim folder_catalogos As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CatalogosCartaPorte")

                If (Not System.IO.Directory.Exists(folder_catalogos)) Then
                    System.IO.Directory.CreateDirectory(folder_catalogos)
                End If

                ' The cached file name and the URL both use catalog_name exactly as given, which
                ' is why callers pass the mixed-case name.
                Dim filePath As String = System.IO.Path.Combine(folder_catalogos, $"{catalog_name}.xls")

                ' Using disposes the WebClient once the file is written. DownloadFile replaces any
                ' existing file at filePath and throws on network or HTTP errors, which end up as
                ' an ERROR event.
                Using webRequest As New WebClient

                    ' Downloaded on every import, as the versions file is, so a newer published
                    ' catalog replaces the cached copy.
                    webRequest.DownloadFile($"https://www.catalogs.example/Downloads/CartaPorte/Catalogos20/{catalog_name}.xls", filePath)
                End Using

                If Not File.Exists(filePath) Then
                    Throw New Exception($"No existe el archivo: {filePath}")
                End If

                Console.WriteLine("OK")

                Console.Write($"Importando catálogo {catalog_name}... ")
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {
                                    .Mensaje = $"Importando catálogo...",
                                    .Catalogo = catalog_name,
                                    .Estatus = eStatusStepType.PROCESSING
                                    }})

                ' The workbook is opened from the cached file. Every GetDataTable call in this
                ' class passes the same flags value, so all sheets are read the same way.
                Dim excel As IWorkbook = SpreadsheetGear.Factory.GetWorkbook(filePath)

                Dim worksheet As IWorksheet
                Dim dimtable As DataTable = Nothing
                Try
                    ' For c_Colonia each worksheet is read and merged into one table. The first
                    ' Merge copies that sheet's columns into the empty table, and later sheets
                    ' append their rows because no primary key is set. Every other catalog is read
                    ' from the first sheet only.
                    If catalog_name.Equals("c_Colonia", StringComparison.OrdinalIgnoreCase) Then
                        dimtable = New DataTable
                        For Each rowsheet As IWorksheet In excel.Worksheets
                            Dim dt As DataTable = rowsheet.UsedRange.GetDataTable(CType(4, SpreadsheetGear.Data.GetDataFlags))
                            dimtable.Merge(dt)
                        Next
                    Else
                        worksheet = excel.Worksheets(0)
                        dimtable = worksheet.UsedRange.GetDataTable(CType(4, SpreadsheetGear.Data.GetDataFlags))
                    End If
                Catch ex As Exception
                    Throw ex
                End Try

                ' Declared outside the Try so the catch rolls back only when the transaction was
                ' actually created.
                Dim CT As CLS_SqlCommandWithTransaction = Nothing

                Try


                    CT = New CLS_SqlCommandWithTransaction(LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)

                    Dim CD As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

                    ' The truncate runs on the same transaction as the inserts and the version
                    ' update, and the catch below rolls that transaction back on any failure that
                    ' follows.
                    CT.ExecuteNonQuery($"TRUNCATE TABLE {CD.GetHeaderTableName(catalog_name, CT)};")

                    ' The filter 0>1 is never true, so the book loads with no rows. That gives an
                    ' empty header table with the book's schema, to which the spreadsheet rows are
                    ' added as new rows.
                    Dim Br As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(catalog_name, "0>1", CT)

                    If Br Is Nothing Then Throw New Exception($"No se encontró el book para el catálogo: {catalog_name}")

                    ' When no table was read, no rows are added and the truncated table is
                    ' committed empty.
                    If dimtable IsNot Nothing Then

                        For Each ExcelRow As DataRow In dimtable.Rows
                            Dim newRow As DataRow = Br.HeaderTable.NewRow

                            ' Every spreadsheet column must exist in the book, compared
                            ' upper-cased. A single unknown column aborts the whole catalog and
                            ' rolls back the truncate. Book columns missing from the spreadsheet
                            ' keep the defaults NewRow gave them.
                            For Each Column As DataColumn In dimtable.Columns

                                Dim ColName As String = Column.ColumnName.ToUpper


                                If Br.HeaderTable.Columns.Contains(ColName) Then

                                    ' A DataRow lookup by name falls back to a case-insensitive
                                    ' match, so the upper-cased name still finds the spreadsheet's
                                    ' original column.
                                    Dim Val As Object = ExcelRow(ColName)

                                    If Br.HeaderTable.Columns(ColName).DataType Is GetType(Date) Then

                                        ' In a date column a positive number is read as an OLE
                                        ' Automation serial, so 1.5 becomes noon of the day after
                                        ' the base date. Text, zero, negative numbers and DBNull
                                        ' are stored unchanged, and the DataRow assignment then
                                        ' converts them or throws.
                                        If IsNumeric(Val) AndAlso Convert.ToDouble(Val) > 0 Then

                                            Val = Date.FromOADate(Val)

                                            Dim fecha As Date = CDate(Val)

                                        End If


                                    End If

                                    newRow(ColName) = Val

                                Else

                                    Throw New Exception($"No existe el campo [{ColName}] en el book [{catalog_name}]")

                                End If

                            Next

                            Br.HeaderTable.Rows.Add(newRow)

                        Next

                    End If

                    ' Saves the added rows through the transaction, ahead of the version update,
                    ' so both are committed together.
                    Br.Update(CT)

                    If Actualizar_campo_version Then
                        CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {
                                    .Mensaje = $"Actualizando versión del catálogo...",
                                    .Catalogo = catalog_name,
                                    .Estatus = eStatusStepType.PROCESSING
                                    }})

                        Dim version_catalogo_bal As New BusinessLayer.Catalogos.CLS_CartaPorteCatalogosVersiones_BAL

                        ' The published version read by the comparison loop is stored for
                        ' catalog_name in the same transaction as the data. A failed import
                        ' therefore keeps the old version, and the catalog still compares as
                        ' outdated on the next run.
                        version_catalogo_bal.UpdateVersionCatalogo(catalog_name, version_excel, CT)
                    End If

                    CT.CommitTransaction()

                    Console.WriteLine("OK")
                    CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {
                                    .Mensaje = $"Catálogo Importado.",
                                    .Catalogo = catalog_name,
                                    .Estatus = eStatusStepType.COMPLETED
                                    }})

                Catch ex As Exception
                    ' Undoes the truncate and any inserted rows, then rethrows to the outer catch,
                    ' which turns the error into an ERROR progress event.
                    If CT IsNot Nothing Then CT.RollBackTransaction()
                    Throw ex

                End Try

            Catch ex As Exception
                Console.WriteLine($"Error: {ex.Message}")
                ' The error is not rethrown, so DescargarCatalogosCP goes on with the next
                ' catalog.
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {
                                    .Mensaje = $"Error: {ex.Message}",
                                    .Catalogo = catalog_name,
                                    .Estatus = eStatusStepType.ERROR
                                    }})
            End Try

        End Sub

        ''' <summary>
        ''' Downloads the versions spreadsheet and adds rows for catalogs not registered yet, on the
        ''' caller's transaction; the caller commits. Existing rows are left untouched, and their
        ''' version is raised by DescargarCatalogo after a successful import. Errors are reported,
        ''' and thrown only when saving the rows fails.
        ''' </summary>
        Private Sub DescargarVersiones(CallBack As CLS_BackgroundCallBack, Transaccion As CLS_SqlCommandWithTransaction)

            Dim catalog_name As String = "c_CartaPorteCatalogosVersiones"
            ' Flips to True just before br.Update, and the catch tests it to decide between only
            ' reporting the error and also rethrowing it.
            Dim guardando_versiones As Boolean = False

            Try

                Console.Write($"Descargando catálogo {catalog_name}... ")
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {
                                    .Mensaje = $"Descargando catálogo...",
                                    .Catalogo = catalog_name,
                                    .Estatus = eStatusStepType.PROCESSING
                                    }})

                Dim folder_catalogos As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CatalogosCartaPorte")

                If (Not System.IO.Directory.Exists(folder_catalogos)) Then
                    System.IO.Directory.CreateDirectory(folder_catalogos)
                End If

                Dim filePath As String = System.IO.Path.Combine(folder_catalogos, $"{catalog_name}.xls")

                Dim webRequest As New WebClient

                ' Downloaded on every run so newly published versions are detected.
                webRequest.DownloadFile($"https://www.catalogs.example/Downloads/CartaPorte/Catalogos20/{catalog_name}.xls", filePath)

                If Not File.Exists(filePath) Then
                    Throw New Exception($"No existe el archivo: {filePath}")
                End If

                Console.WriteLine("OK")

                Console.Write($"Importando catálogo {catalog_name}... ")
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {
                                    .Mensaje = $"Importando catálogo...",
                                    .Catalogo = catalog_name,
                                    .Estatus = eStatusStepType.PROCESSING
                                    }})

                Dim excel As IWorkbook = SpreadsheetGear.Factory.GetWorkbook(filePath)

                Dim worksheet As IWorksheet = excel.Worksheets(0)
                Dim dt_catalogo As DataTable = Nothing
                Try
                    dt_catalogo = worksheet.UsedRange.GetDataTable(CType(4, SpreadsheetGear.Data.GetDataFlags))
                Catch ex As Exception
                    Throw ex
                End Try


                Try

                    ' Loads with the caller's transaction and no filter expression, so HeaderTable
                    ' starts with the catalogs already registered.
                    Dim br As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(catalog_name, "", Transaccion)

                    If br IsNot Nothing Then

                        If dt_catalogo IsNot Nothing AndAlso dt_catalogo.Rows.Count > 0 Then

                            Dim dt As New DataTable

                            ' Solo los catálogos que aún no existen en el sistema.
                            Dim nuevos_rows = dt_catalogo.AsEnumerable.Where(Function(excel_row) Not br.HeaderTable.AsEnumerable.Any(Function(sistema_row) sistema_row.Field(Of String)("Catalogo") = excel_row.Field(Of String)("Catalogo")))

                            ' A spreadsheet row counts as new when no stored row has an equal
                            ' Catalogo value, and each spreadsheet row is checked against every
                            ' stored row. CopyToDataTable throws on an empty sequence, hence the
                            ' Any check. With no new rows, dt stays an empty table and nothing is
                            ' saved.
                            If nuevos_rows.Any Then dt = nuevos_rows.CopyToDataTable

                            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                                For Each versionCatalogo_row As DataRow In dt.Rows
                                    Dim newRow As DataRow = br.HeaderTable.NewRow

                                    ' Same column mapping as in DescargarCatalogo: upper-cased
                                    ' names must exist in the book, and positive numbers in date
                                    ' columns become OLE Automation dates. A missing column throws
                                    ' before guardando_versiones is set, so that error is only
                                    ' reported.
                                    For Each Column As DataColumn In dt.Columns

                                        Dim col_name As String = Column.ColumnName.ToUpper

                                        If br.HeaderTable.Columns.Contains(col_name) Then

                                            Dim val As Object = versionCatalogo_row(col_name)

                                            If br.HeaderTable.Columns(col_name).DataType Is GetType(Date) Then

                                                If IsNumeric(val) AndAlso Convert.ToDouble(val) > 0 Then

                                                    val = Date.FromOADate(val)

                                                    Dim fecha As Date = CDate(val)

                                                End If


                                            End If

                                            newRow(col_name) = val

                                        Else

                                            Throw New Exception($"No existe el campo [{col_name}] en el book [{catalog_name}]")

                                        End If

                                    Next

                                    br.HeaderTable.Rows.Add(newRow)

                                Next

                                guardando_versiones = True
                                br.Update(Transaccion)

                                Console.WriteLine("OK")

                            End If


                        End If

                    End If

                    ' COMPLETED also fires when no row was new or the spreadsheet had no rows.
                    CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {
                                    .Mensaje = $"Catálogo Importado.",
                                    .Catalogo = catalog_name,
                                    .Estatus = eStatusStepType.COMPLETED
                                    }})

                Catch ex As Exception
                    Throw ex
                End Try

            Catch ex As Exception
                Console.WriteLine($"Error: {ex.Message}")
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {
                                    .Mensaje = $"Error: {ex.Message}",
                                    .Catalogo = catalog_name,
                                    .Estatus = eStatusStepType.ERROR
                                    }})
                ' Throw with no operand rethrows the caught exception as it is, so
                ' DescargarCatalogosCP's catch rolls back Transaccion.
                If guardando_versiones Then Throw
            End Try

        End Sub

        ''' <summary>
        ''' Reads the first worksheet of a cached spreadsheet without downloading it. Returns
        ''' Nothing when the file is not cached. Any read error becomes a new exception carrying
        ''' only the message, prefixed with the method name.
        ''' </summary>
        Private Function ReadExcel(catalog_name As String) As DataTable
            Try

                Dim folder_catalogos As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CatalogosCartaPorte")

                Dim filePath As String = System.IO.Path.Combine(folder_catalogos, $"{catalog_name}.xls")

                If Not File.Exists(filePath) Then
                    Return Nothing
                End If

                Dim excel As IWorkbook = SpreadsheetGear.Factory.GetWorkbook(filePath)
                Dim worksheet As IWorksheet = excel.Worksheets(0)
                Dim dt As DataTable = worksheet.UsedRange.GetDataTable(CType(4, SpreadsheetGear.Data.GetDataFlags))

                Return dt


            Catch ex As Exception
                Throw New Exception($"ReadEcxel: {ex.Message}")
            End Try

        End Function

        ''' <summary>
        ''' True when the published version is newer than the stored one. Dotted numeric versions
        ''' are compared part by part; any other value is compared as a string.
        ''' </summary>
        Private Shared Function EsVersionMayor(publicada As String, sistema As String) As Boolean
            Dim partes_publicada As String() = publicada.Trim.Split("."c)
            Dim partes_sistema As String() = sistema.Trim.Split("."c)
            ' Runs over the longer list of parts, and a part missing on one side stays 0. So "2"
            ' and "2.0" compare equal, and "2.0.1" counts as newer than "2.0".
            For i As Integer = 0 To Math.Max(partes_publicada.Length, partes_sistema.Length) - 1
                Dim numero_publicada As Long = 0
                Dim numero_sistema As Long = 0
                ' A part that is not a whole number on either side switches to comparing the whole
                ' strings. For example, "1.0a" against "1.0" sorts after it as text, so the result
                ' is True. An empty version splits into one empty part, which fails to parse and
                ' also falls back to text.
                If (i < partes_publicada.Length AndAlso Not Long.TryParse(partes_publicada(i), numero_publicada)) OrElse
                   (i < partes_sistema.Length AndAlso Not Long.TryParse(partes_sistema(i), numero_sistema)) Then
                    Return publicada > sistema
                End If
                ' The first differing part decides. "1.10" against "1.9" compares 10 with 9 and
                ' returns True, where a plain string comparison would return False.
                If numero_publicada <> numero_sistema Then Return numero_publicada > numero_sistema
            Next
            ' All parts are equal, so the version alone triggers no import.
            Return False
        End Function

        ''' <summary>
        ''' Payload placed in .Obj of every PROGRESS event raised by this class: the catalog name, a
        ''' message for display and a step status of PROCESSING, COMPLETED or ERROR.
        ''' </summary>
        Public Class DescargaCatalogoResult

            Public Property Catalogo As String
            Public Property Mensaje As String
            Public Property Estatus As eStatusStepType

        End Class

        ''' <summary>
        ''' Lookup without a filter, which passes Nothing as the filter to the two-argument
        ''' overload.
        ''' </summary>
        Public Shared Function GetSimpleHelpTable(catalogo As String) As DataTable

            Return GetSimpleHelpTable(catalogo, Nothing)

        End Function

        ''' <summary>
        ''' Routes a catalog name to a lookup table. Names with a business class are answered by
        ''' that class's parameterless GetSimpleHelpTable, so filter has no effect for them. The
        ''' other names go to the data layer with the column list chosen here plus filter. Errors
        ''' come back wrapped with the method name and the original as inner exception.
        ''' </summary>
        Public Shared Function GetSimpleHelpTable(catalogo As String, filter As String) As DataTable

            Try

                Dim Dal As New DataLayer.CLS_Catalogos_DAL

                Select Case catalogo

                    Case "c_CveTransporte"

                        Dim Bal As New Catalogos.CLS_CveTransporte_BAL
                        Return Bal.GetSimpleHelpTable()

                    Case "c_TipoEstacion"

                        Dim Bal = New Catalogos.CLS_TipoEstacion_BAL

                        Return Bal.GetSimpleHelpTable()

                    ' c_Estaciones and c_TipoPermiso have no business class here and are read
                    ' straight from the data layer with a fixed key-and-description column list.
                    Case "c_Estaciones"
                        Dim columns = {"CLAVE", "DESCRIPCION"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)


                    Case "c_ClaveUnidadPeso"

                        Dim Bal = New Catalogos.CLS_ClaveUnidadPeso_BAL

                        Return Bal.GetSimpleHelpTable()

                    Case "c_ClaveProdServCP"

                        Dim Bal = New Catalogos.CLS_ClaveProdServCP_BAL

                        Return Bal.GetSimpleHelpTable()

                    Case "c_MaterialPeligroso"

                        Dim Bal = New Catalogos.CLS_MaterialPeligroso_BAL

                        Return Bal.GetSimpleHelpTable()


                    Case "c_TipoEmbalaje"

                        Dim Bal = New Catalogos.CLS_TipoEmbalaje_BAL

                        Return Bal.GetSimpleHelpTable()

                    Case "c_TipoPermiso"

                        Dim columns = {"CLAVE", "DESCRIPCION"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)


                    ' The freight address catalogs use upper-case column names with underscores,
                    ' while the CCE address catalogs further down use mixed-case names without
                    ' them.
                    Case "c_Colonia"

                        Dim columns = {"COLONIA", "CODIGO_POSTAL", "NOMBRE_ASENTAMIENTO"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "c_Localidad"

                        Dim columns = {"LOCALIDAD", "ESTADO", "DESCRIPCION"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "c_Municipio"

                        Dim columns = {"MUNICIPIO", "ESTADO", "DESCRIPCION"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)


                    Case "c_ConfigAutoTransporte"

                        Dim Bal = New Catalogos.CLS_ConfigAutoTransporte_BAL
                        Return Bal.GetSimpleHelpTable()

                    Case "c_SubTipoRem"

                        Dim Bal = New Catalogos.CLS_SubTipoRem_BAL
                        Return Bal.GetSimpleHelpTable()

                    Case "c_ConfigMaritima"

                        Dim Bal = New Catalogos.CLS_ConfigMaritima_BAL
                        Return Bal.GetSimpleHelpTable()

                    Case "c_ClaveTipoCarga"

                        Dim Bal = New Catalogos.CLS_ClaveTipoCarga_BAL
                        Return Bal.GetSimpleHelpTable()

                    Case "c_ContenedorMaritimo"

                        Dim Bal = New Catalogos.CLS_ContenedorMaritimo_BAL

                        Return Bal.GetSimpleHelpTable()

                    Case "c_NumAutorizacionNaviero"

                        Dim Bal = New Catalogos.CLS_NumAutorizacionNaviero_BAL

                        Return Bal.GetSimpleHelpTable()

                    Case "c_CodigoTransporteAereo"

                        Dim Bal = New Catalogos.CLS_CodigoTransporteAereo_BAL

                        Return Bal.GetSimpleHelpTable()

                    Case "c_ClaveProdSTCC"

                        Dim Bal = New Catalogos.CLS_ClaveProdSTCC_BAL

                        Return Bal.GetSimpleHelpTable()

                    Case "c_TipoDeServicio"

                        Dim Bal = New Catalogos.CLS_TipoDeServicio_BAL

                        Return Bal.GetSimpleHelpTable()

                    Case "c_DerechosDePaso"

                        Dim Bal = New Catalogos.CLS_DerechosDePaso_BAL

                        Return Bal.GetSimpleHelpTable()

                    Case "c_TipoCarro"

                        Dim Bal = New Catalogos.CLS_TipoCarro_BAL

                        Return Bal.GetSimpleHelpTable()

                    Case "c_Contenedor"

                        Dim Bal = New Catalogos.CLS_Contenedor_BAL

                        Return Bal.GetSimpleHelpTable()

                    ' All CFDI catalogs go to the data layer, and most of them expose only a key
                    ' and a description.
                    Case "CFDIAduana"

                        Dim columns = {"Clave", "Descripcion"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CFDIClaveProdServ"

                        Dim columns = {"Clave", "Descripcion"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CFDIClaveUnidad"

                        Dim columns = {"Clave", "Nombre"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    ' Either postal-code name returns both books. Each book is queried with the
                    ' same columns and filter, and the second is merged into the first, so rows
                    ' from CFDICodigoPostal come first even when CFDICodigoPostal2 was asked for.
                    Case "CFDICodigoPostal", "CFDICodigoPostal2"

                        Dim columns = {"CodigoPostal", "Estado", "Municipio", "Localidad"}
                        Dim dt As DataTable = Dal.GetSimpleHelpTable("CFDICodigoPostal", columns, filter)
                        Dim dt1 As DataTable = Dal.GetSimpleHelpTable("CFDICodigoPostal2", columns, filter)
                        dt.Merge(dt1)
                        Return dt


                    Case "CFDIFormaPago"

                        Dim columns = {"Clave", "Descripcion"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CFDIImpuesto"

                        Dim columns = {"Clave", "Descripcion"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CFDIMetodoPago"

                        Dim columns = {"Clave", "Descripcion"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CFDIMoneda"

                        Dim columns = {"Clave", "Descripcion"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CFDINumPedimentoAduana"

                        Dim columns = {"Clave", "Patente", "Ejercicio", "Cantidad"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CFDIPais"

                        Dim columns = {"Clave", "Descripcion"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CFDIPatenteAduanal"

                        Dim columns = {"Clave"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CFDIRegimenFiscal"

                        Dim columns = {"Clave", "Descripcion"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CFDITipoComprobante"

                        Dim columns = {"Clave", "Descripcion"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CFDITipoFactor"

                        Dim columns = {"Clave"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CFDITipoRelacion"

                        Dim columns = {"Clave", "Descripcion"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CFDIUsoCfdi"

                        Dim columns = {"Clave", "Descripcion"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CCEColonia"

                        Dim columns = {"Colonia", "CodigoPostal", "NombreAsentamiento"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CCEEstado"

                        Dim columns = {"Clave", "Pais", "NombreEstado"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CCEIncoterm"

                        Dim columns = {"Incoterm", "Descripcion"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CCELocalidad"

                        Dim columns = {"Localidad", "Estado", "Descripcion"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CCEMotivoTraslado"

                        Dim columns = {"MotivoTraslado", "Descripcion"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CCEMunicipio"

                        Dim columns = {"Municipio", "Estado", "Descripcion"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CCEUnidadAduana"

                        Dim columns = {"UnidadAduana", "Descripcion"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    Case "CCEFraccionArancelaria"

                        Dim columns = {"FraccionArancelaria", "Descripcion"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns, filter)

                    ' The remaining names are not downloaded anywhere in this class and are served
                    ' only through the data layer with their own column lists.
                    Case "eUbicaciones"

                        Dim columns_eUbicaciones = {"IDUbicacion", "RFC",
                                                    "Nombre", "NumRegIdTrib", "CodigoPostal", "ResidenciaFiscal", "NumEstacion", "NombreEstacion", "NavegacionTrafico", "TipoEstacion", "Calle", "NumeroExterior", "NumeroInterior", "Colonia", "Localidad", "Referencia", "Municipio", "Estado", "Pais"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns_eUbicaciones, filter)

                    Case "eOperadores"

                        Dim columns_eOperadores = {"RFC", "Nombre",
                                           "NumRegIdTrib", "ResidenciaFiscal", "NumLicencia", "Calle", "NumeroExterior", "NumeroInterior", "Colonia", "Localidad", "Referencia", "Municipio", "Estado", "Pais", "CodigoPostal"}

                        Return Dal.GetSimpleHelpTable(catalogo, columns_eOperadores, filter)

                    Case "ePropietarios"

                        Dim columns_ePropietarios = {"RFC", "Nombre",
                                                 "NumRegIdTrib", "ResidenciaFiscal", "Calle", "NumeroExterior", "NumeroInterior", "Colonia", "Localidad", "Referencia", "Municipio", "Estado", "Pais", "CodigoPostal"}

                        Return Dal.GetSimpleHelpTable(catalogo, columns_ePropietarios, filter)

                    Case "eArrendatarios"

                        Dim columns_eArrendatarios = {"RFC", "Nombre",
                                                     "NumRegIdTrib", "ResidenciaFiscal", "Calle", "NumeroExterior", "NumeroInterior", "Colonia", "Localidad", "Referencia", "Municipio", "Estado", "Pais", "CodigoPostal"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns_eArrendatarios, filter)

                    Case "eNotificados"

                        Dim columns_eNotificados = {"RFC", "Nombre",
                                                     "NumRegIdTrib", "ResidenciaFiscal", "Calle", "NumeroExterior", "NumeroInterior", "Colonia", "Localidad", "Referencia", "Municipio", "Estado", "Pais", "CodigoPostal"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns_eNotificados, filter)


                    Case "eAutoTransporteFederal"

                        ' A column list of "*" is passed through as it is, leaving the choice of
                        ' columns to the data layer.
                        Dim columns_eAutoTransporteFederal = {"*"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns_eAutoTransporteFederal, filter)

                    Case "eClient"

                        Dim client_columns = {"RFC", "RazonSocial",
                                              "NombreComercial", "Email",
                                              "NumRegIdTrib", "UsoCFDI",
                                              "Calle", "NoExterior",
                                              "NoInterior", "Colonia",
                                              "Localidad", "Referencia",
                                              "Municipio", "Estado",
                                              "Pais", "CodigoPostal",
                                              "ResidenciaFiscal"
                        }

                        Return Dal.GetSimpleHelpTable(catalogo, client_columns, filter)

                    Case "eProduct"

                        Dim product_columns = {"ClaveProdServ", "Descripcion",
                                               "Descuento",
                                               "ValorUnitario", "Clave",
                                               "ClaveUnidad",
                                               "Medida"
                        }

                        Return Dal.GetSimpleHelpTable(catalogo, product_columns, filter)

                    Case "eFact_Sucursales"

                        Dim columns_sucursales = {"*"}
                        Return Dal.GetSimpleHelpTable(catalogo, columns_sucursales, filter)

                End Select

                ' An unknown name falls out of the Select Case and returns Nothing instead of
                ' throwing, so callers must check for Nothing.
                Return Nothing

            Catch ex As Exception
                Throw New Exception($"GetSimpleHelpTable: {ex.Message}", ex)
            End Try

        End Function

        ''' <summary>
        ''' Checks whether a value exists in one field of a book, delegated to the data layer.
        ''' </summary>
        Public Function ValueExists(bookname As String, fieldname As String, value As String) As Boolean

            Return CatalogosDal.ValueExists(bookname, fieldname, value)

        End Function

        ''' <summary>
        ''' Checks existence with a filter expression built by the caller, delegated to the data
        ''' layer.
        ''' </summary>
        Public Function ValueExists(bookname As String, filter As String) As Boolean

            Return CatalogosDal.ValueExists(bookname, filter)

        End Function

#Region "Download CFDI Master Table"

        ''' <summary>
        ''' Imports one CFDI 3.3 book. It fetches the rows through the business class chosen by
        ''' BookName, then saves them with the shared master's SaveCatalogo. An unknown name leaves
        ''' dt as Nothing and fails the same way as an empty fetch. Every failure becomes an ERROR
        ''' event and nothing is rethrown.
        ''' </summary>
        Private Sub DescargarCatalogoCFDI33(CallBack As CLS_BackgroundCallBack, cfdi_master As CLS_CFDIMaster, BookName As String)

            Try

                Dim dt As DataTable = Nothing

                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {
                                    .Mensaje = $"Descargando catálogo...",
                                    .Catalogo = BookName,
                                    .Estatus = eStatusStepType.PROCESSING
                                    }})

                Select Case BookName
                    Case "CFDIAduana"

                        Dim aduanamaster As New CLS_CFDIAduanaBAL
                        dt = aduanamaster.GetData

                    Case "CFDIClaveProdServ"

                        Dim prodservmaster As New CLS_CFDIClaveProdServBAL

                        dt = prodservmaster.GetData

                    Case "CFDIClaveUnidad"

                        Dim claveunidadmaster As New CLS_CFDIClaveUnidadBAL
                        dt = claveunidadmaster.GetData

                    Case "CFDICodigoPostal"

                        Dim masterCP As New CLS_CFDICodigoPostalBAL
                        dt = masterCP.GetData

                    Case "CFDICodigoPostal2"

                        Dim masterCP2 As New CLS_CFDICodigoPostal2BAL
                        dt = masterCP2.GetData

                    Case "CFDIFormaPago"

                        Dim FormaPagoMaster As New CLS_CFDIFormaPagoBAL
                        dt = FormaPagoMaster.GetData

                    Case "CFDIImpuesto"

                        Dim masterimpuesto As New CLS_CFDIImpuestoBAL
                        dt = masterimpuesto.GetData

                    Case "CFDIMetodoPago"

                        Dim MetodoPagoMaster As New CLS_CFDIMetodoPagoBAL
                        dt = MetodoPagoMaster.GetData

                    Case "CFDIMoneda"

                        Dim masterMoneda As New CLS_CFDIMonedaBAL
                        dt = masterMoneda.GetData

                    Case "CFDINumPedimentoAduana"

                        Dim masterNumAduana As New CLS_CFDINumPedimentoAduanaBAL
                        dt = masterNumAduana.GetData

                    Case "CFDIPais"

                        Dim masterPais As New CLS_CFDIPaisBAL
                        dt = masterPais.GetData

                    Case "CFDIPatenteAduanal"

                        Dim PatenteMaster As New CLS_CFDIPatenteAduanalBAL
                        dt = PatenteMaster.GetData

                    Case "CFDIRegimenFiscal"

                        Dim masterRegimen As New CLS_CFDIRegimenFiscalBAL
                        dt = masterRegimen.GetData

                    Case "CFDITipoComprobante"

                        Dim tipocomprobanteMaster As New CLS_CFDITipoComprobanteBAL
                        dt = tipocomprobanteMaster.GetData

                    Case "CFDITipoFactor"

                        Dim tipofactorMaster As New CLS_CFDITipoFactorBAL
                        dt = tipofactorMaster.GetData

                    Case "CFDITipoRelacion"

                        Dim tiporelacionMaster As New CLS_CFDITipoRelacionBAL
                        dt = tiporelacionMaster.GetData

                    Case "CFDIUsoCfdi"

                        Dim UsoCFDIMaster As New CLS_CFDIUsoCfdiBAL
                        dt = UsoCFDIMaster.GetData

                    Case "CCEColonia"

                        Dim masterColonia As New CLS_CCEColoniaBAL
                        dt = masterColonia.GetData

                    Case "CCEEstado"

                        Dim masterEstado As New CLS_CCEEstadoBAL
                        dt = masterEstado.GetData

                    Case "CCEIncoterm"

                        Dim masterIncoterm As New CLS_CCEIncotermBAL
                        dt = masterIncoterm.GetData

                    Case "CCELocalidad"

                        Dim masterLocalidad As New CLS_CCELocalidadBAL
                        dt = masterLocalidad.GetData

                    Case "CCEMotivoTraslado"

                        Dim masterMotivoTraslado As New CLS_CCEMotivoTrasladoBAL
                        dt = masterMotivoTraslado.GetData

                    Case "CCEMunicipio"

                        Dim masterMunicipio As New CLS_CCEMunicipioBAL
                        dt = masterMunicipio.GetData

                    Case "CCEUnidadAduana"

                        Dim masterUnidadAduana As New CLS_CCEUnidadAduanaBAL
                        dt = masterUnidadAduana.GetData

                    Case "CCEFraccionArancelaria"

                        Dim masterFraccionArancelaria As New CLS_CCEFraccionArancelariaBAL
                        dt = masterFraccionArancelaria.GetData

                End Select

                catalogo_book_name = BookName


                ' Stops before saving, so SaveCatalogo is never called with a missing or empty
                ' table.
                If dt Is Nothing OrElse dt.Rows.Count <= 0 Then Throw New Exception("No se encontró el catálogo o no se logro descargar.")

                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {
                                    .Mensaje = $"Importando catálogo...",
                                    .Catalogo = BookName,
                                    .Estatus = eStatusStepType.PROCESSING
                                    }})

                ' Saves through the master created once by DescargarCatalogosCfdi33 and shared by
                ' all books of the pass.
                cfdi_master.SaveCatalogo(BookName, dt)

                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {
                                    .Mensaje = $"Catálogo importado.",
                                    .Catalogo = BookName,
                                    .Estatus = eStatusStepType.COMPLETED
                                    }})

            Catch ex As Exception

                ' The failure ends here for this book, and the caller moves on to the next one.
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {
                                    .Mensaje = $"Error: {ex.Message}",
                                    .Catalogo = BookName,
                                    .Estatus = eStatusStepType.ERROR
                                    }})
            End Try

        End Sub

        ''' <summary>
        ''' Same steps as DescargarCatalogoCFDI33, but with the CLS_CFDIMaster40 master, a different
        ''' fetch method for three books and four extra books.
        ''' </summary>
        Private Sub DescargarCatalogoCFDI40(CallBack As CLS_BackgroundCallBack, cfdi_master As CLS_CFDIMaster40, BookName As String)

            Try

                Dim dt As DataTable = Nothing

                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {
                                    .Mensaje = $"Descargando catálogo...",
                                    .Catalogo = BookName,
                                    .Estatus = eStatusStepType.PROCESSING
                                    }})

                Select Case BookName
                    Case "CFDIAduana"

                        Dim aduanamaster As New CLS_CFDIAduanaBAL
                        dt = aduanamaster.GetData

                    Case "CFDIClaveProdServ"

                        Dim prodservmaster As New CLS_CFDIClaveProdServBAL

                        dt = prodservmaster.GetData

                    Case "CFDIClaveUnidad"

                        Dim claveunidadmaster As New CLS_CFDIClaveUnidadBAL
                        dt = claveunidadmaster.GetData

                    Case "CFDICodigoPostal"

                        Dim masterCP As New CLS_CFDICodigoPostalBAL
                        dt = masterCP.GetData

                    Case "CFDICodigoPostal2"

                        Dim masterCP2 As New CLS_CFDICodigoPostal2BAL
                        dt = masterCP2.GetData

                    Case "CFDIFormaPago"

                        Dim FormaPagoMaster As New CLS_CFDIFormaPagoBAL
                        dt = FormaPagoMaster.GetData

                    Case "CFDIImpuesto"

                        Dim masterimpuesto As New CLS_CFDIImpuestoBAL
                        dt = masterimpuesto.GetData

                    Case "CFDIMetodoPago"

                        Dim MetodoPagoMaster As New CLS_CFDIMetodoPagoBAL
                        dt = MetodoPagoMaster.GetData

                    Case "CFDIMoneda"

                        Dim masterMoneda As New CLS_CFDIMonedaBAL
                        dt = masterMoneda.GetData

                    Case "CFDINumPedimentoAduana"

                        Dim masterNumAduana As New CLS_CFDINumPedimentoAduanaBAL
                        dt = masterNumAduana.GetData

                    Case "CFDIPais"

                        Dim masterPais As New CLS_CFDIPaisBAL
                        dt = masterPais.GetData

                    Case "CFDIPatenteAduanal"

                        Dim PatenteMaster As New CLS_CFDIPatenteAduanalBAL
                        dt = PatenteMaster.GetData

                    Case "CFDIRegimenFiscal"

                        Dim masterRegimen As New CLS_CFDIRegimenFiscalBAL
                        ' Uses GetData40, as CFDITipoRelacion and CFDIUsoCfdi do. Every other book
                        ' is fetched with the same GetData call as in the 3.3 pass.
                        dt = masterRegimen.GetData40

                    Case "CFDITipoComprobante"

                        Dim tipocomprobanteMaster As New CLS_CFDITipoComprobanteBAL
                        dt = tipocomprobanteMaster.GetData

                    Case "CFDITipoFactor"

                        Dim tipofactorMaster As New CLS_CFDITipoFactorBAL
                        dt = tipofactorMaster.GetData

                    Case "CFDITipoRelacion"

                        Dim tiporelacionMaster As New CLS_CFDITipoRelacionBAL
                        dt = tiporelacionMaster.GetData40

                    Case "CFDIUsoCfdi"

                        Dim UsoCFDIMaster As New CLS_CFDIUsoCfdiBAL
                        dt = UsoCFDIMaster.GetData40

                    Case "CCEColonia"

                        Dim masterColonia As New CLS_CCEColoniaBAL
                        dt = masterColonia.GetData

                    Case "CCEEstado"

                        Dim masterEstado As New CLS_CCEEstadoBAL
                        dt = masterEstado.GetData

                    Case "CCEIncoterm"

                        Dim masterIncoterm As New CLS_CCEIncotermBAL
                        dt = masterIncoterm.GetData

                    Case "CCELocalidad"

                        Dim masterLocalidad As New CLS_CCELocalidadBAL
                        dt = masterLocalidad.GetData

                    Case "CCEMotivoTraslado"

                        Dim masterMotivoTraslado As New CLS_CCEMotivoTrasladoBAL
                        dt = masterMotivoTraslado.GetData

                    Case "CCEMunicipio"

                        Dim masterMunicipio As New CLS_CCEMunicipioBAL
                        dt = masterMunicipio.GetData

                    Case "CCEUnidadAduana"

                        Dim masterUnidadAduana As New CLS_CCEUnidadAduanaBAL
                        dt = masterUnidadAduana.GetData

                    Case "CCEFraccionArancelaria"

                        Dim masterFraccionArancelaria As New CLS_CCEFraccionArancelariaBAL
                        dt = masterFraccionArancelaria.GetData

                    ' Books that only this 4.0 path can fetch start here, and the last of them
                    ' ends the list.
                    Case "CFDIExportacion"

                        Dim masterExportacion As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_CFDIExportacionBAL
                        dt = masterExportacion.GetData

                    Case "CFDIPeriodicidad"

                        Dim masterPeriodicidad As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_CFDIPeriodicidadBAL
                        dt = masterPeriodicidad.GetData

                    Case "CFDIMeses"

                        Dim masterMeses As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_CDFIMesesBAL
                        dt = masterMeses.GetData

                    Case "ObjetoImpuesto"

                        Dim masterObjetoImpuesto As New CLS_CFDIObjetoImpuestoBAL
                        dt = masterObjetoImpuesto.GetData

                End Select

                catalogo_book_name = BookName


                ' Any unmatched BookName also stops here with dt still Nothing and is reported as
                ' an ERROR event.
                If dt Is Nothing OrElse dt.Rows.Count <= 0 Then Throw New Exception("No se encontró el catálogo o no se logro descargar.")

                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {
                                    .Mensaje = $"Importando catálogo...",
                                    .Catalogo = BookName,
                                    .Estatus = eStatusStepType.PROCESSING
                                    }})

                ' Saves through the 4.0 master created once by DescargarCatalogosCfdi40 and shared
                ' by every book of that pass.
                cfdi_master.SaveCatalogo(BookName, dt)

                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {
                                    .Mensaje = $"Catálogo importado.",
                                    .Catalogo = BookName,
                                    .Estatus = eStatusStepType.COMPLETED
                                    }})

            Catch ex As Exception

                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .Obj = New DescargaCatalogoResult With {
                                    .Mensaje = $"Error: {ex.Message}",
                                    .Catalogo = BookName,
                                    .Estatus = eStatusStepType.ERROR
                                    }})
            End Try

        End Sub
#End Region


    End Class

End Namespace
