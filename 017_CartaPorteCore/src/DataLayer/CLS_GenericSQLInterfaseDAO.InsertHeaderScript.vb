' Builds, but does not run, the text of one SQL INSERT statement that writes an invoice header row
' into FacturaEncabezado from the fields of a CLS_InterfaseGenericOperationInfo.
' GetInsertHeaderScript appends the column list and then the matching values list to a single
' StringBuilder, so the two lists must stay in the same order and be switched by the same
' conditions. Text values go through sqlEscape before they are placed between single quotes.
' Amounts and dates are formatted under the invariant culture. Any failure comes back to the
' caller as a new exception with a prefixed message.
#Region "Imports"

Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessLayer
Imports LORVAVEX.DAL
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.Funciones
Imports System.Globalization

#End Region

Namespace DataLayer

    Partial Public Class CLS_GenericSQLInterfaseDAO

#Region "Métodos "

        ''' <summary>
        ''' Returns a complete "insert into FacturaEncabezado(...) values(...);" string for the
        ''' given operation. The statement has 99 columns, or 106 when Version is exactly "3.3".
        ''' Column k of the first list receives value k of the second list. Adding, removing or
        ''' moving a column therefore needs the same change at the same place in the values section.
        ''' The caller is left to execute the string.
        ''' </summary>
        Public Function GetInsertHeaderScript(SQLOperationInfo As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo) As String
            ' Every exception raised below, including the one for a missing argument and any
            ' NullReferenceException from a missing nested object, ends up in the Catch block at
            ' the end.
            Try
                If SQLOperationInfo IsNot Nothing Then
                    ' A single builder holds the whole statement. The column list is written
                    ' first, then " values(", then the values, and finally ");".
                    Dim script As New Text.StringBuilder()
                    ' Inside this block, every leading-dot member is read from SQLOperationInfo.
                    ' If Receptor, EntregarA, Sucursal, TipoComprobante or a DomicilioFical is
                    ' Nothing, the member access throws before anything is returned.
                    With SQLOperationInfo

                        '---------------------------------------------------------------------------------
                        '   ENCABEZADO DE LA FACTURA
                        '---------------------------------------------------------------------------------
                        'Inserción en la tabla de encabezado
                        script.Append(String.Format("insert into FacturaEncabezado({0}, ", "TipoDocumento"))
                        ' This is an exact string comparison: only "3.3" adds these seven columns,
                        ' and "3.30" or Nothing does not. The values section checks the same
                        ' condition at the same position, right after the TipoDocumento value, so
                        ' the two lists keep the same length.
                        If .Version = "3.3" Then
                            script.Append(String.Format("{0}, ", "Version"))

                            script.Append(String.Format("{0}, ", "TipoRelacion"))
                            script.Append(String.Format("{0}, ", "CFDIsRelacionados"))
                            script.Append(String.Format("{0}, ", "MontoCFDisRelacionados"))
                            script.Append(String.Format("{0}, ", "ReceptorResidenciaFiscal"))
                            script.Append(String.Format("{0}, ", "ReceptorNumRegIdTrib"))
                            script.Append(String.Format("{0}, ", "UsoCFDI"))

                        End If

                        ' The first four of these columns take the folio number, serie, branch id
                        ' and the chosen date. From FormaDePago on, each column maps one to one
                        ' onto the values appended in the same order.
                        script.Append(String.Format("{0}, ", "NoFacturaFolio"))
                        script.Append(String.Format("{0}, ", "Serie"))
                        script.Append(String.Format("{0}, ", "ClaveSucursal"))
                        script.Append(String.Format("{0}, ", "Fecha"))
                        script.Append(String.Format("{0}, ", "FormaDePago"))
                        script.Append(String.Format("{0}, ", "CondicionesDePago"))
                        script.Append(String.Format("{0}, ", "MetodoDePago"))
                        script.Append(String.Format("{0}, ", "MotivoDeDescuento"))
                        script.Append(String.Format("{0}, ", "Moneda"))
                        script.Append(String.Format("{0}, ", "TipoDeCambio"))
                        script.Append(String.Format("{0}, ", "NoDeControl"))
                        script.Append(String.Format("{0}, ", "NoDeOrden"))
                        script.Append(String.Format("{0}, ", "NoDeRemision"))
                        script.Append(String.Format("{0}, ", "ReceptorClave"))
                        script.Append(String.Format("{0}, ", "ReceptorRFC"))
                        script.Append(String.Format("{0}, ", "ReceptorNombreComercial"))
                        script.Append(String.Format("{0}, ", "ReceptorRazonSocial"))
                        script.Append(String.Format("{0}, ", "ReceptorCalle"))
                        script.Append(String.Format("{0}, ", "ReceptorNoExterior"))
                        script.Append(String.Format("{0}, ", "ReceptorNoInterior"))
                        script.Append(String.Format("{0}, ", "ReceptorReferencia"))
                        script.Append(String.Format("{0}, ", "ReceptorColonia"))
                        script.Append(String.Format("{0}, ", "ReceptorLocalidad"))
                        script.Append(String.Format("{0}, ", "ReceptorMunicipio"))
                        script.Append(String.Format("{0}, ", "ReceptorEstado"))
                        script.Append(String.Format("{0}, ", "ReceptorPais"))
                        script.Append(String.Format("{0}, ", "ReceptorCodigoPostal"))
                        script.Append(String.Format("{0}, ", "ReceptorEmail"))
                        script.Append(String.Format("{0}, ", "ReceptorEntregarANombre"))
                        script.Append(String.Format("{0}, ", "ReceptorEntregarARazonSocial"))
                        ' This single address column is filled only with EntregarA's street
                        ' (Calle). EntregarAEstado, on the next line, takes the state.
                        script.Append(String.Format("{0}, ", "ReceptorEntregarADireccion"))
                        script.Append(String.Format("{0}, ", "ReceptorEntregarAEstado"))
                        script.Append(String.Format("{0}, ", "SubTotal"))
                        script.Append(String.Format("{0}, ", "DescuentoPorcentaje"))
                        script.Append(String.Format("{0}, ", "DescuentoImporte"))
                        script.Append(String.Format("{0}, ", "IvaRetenido"))
                        script.Append(String.Format("{0}, ", "IsrRetenido"))
                        script.Append(String.Format("{0}, ", "IepsPorcentaje"))
                        script.Append(String.Format("{0}, ", "IepsImporte"))
                        script.Append(String.Format("{0}, ", "IvaPorcentaje"))
                        script.Append(String.Format("{0}, ", "IvaImporte"))
                        script.Append(String.Format("{0}, ", "IshImporte"))
                        script.Append(String.Format("{0}, ", "IshPorcentaje"))
                        script.Append(String.Format("{0}, ", "TotalFactura"))
                        script.Append(String.Format("{0}, ", "Estatus"))
                        ' esEditable receives '1' or '0', produced from a Boolean in the values
                        ' section.
                        script.Append(String.Format("{0}, ", "esEditable"))

                        ' Observaciones1 to 10 and ExtraNumerico1 to 10 are text and numeric slots
                        ' that are filled straight from the like-named properties.
                        script.Append(String.Format("{0}, ", "Observaciones1"))
                        script.Append(String.Format("{0}, ", "Observaciones2"))
                        script.Append(String.Format("{0}, ", "Observaciones3"))
                        script.Append(String.Format("{0}, ", "Observaciones4"))
                        script.Append(String.Format("{0}, ", "Observaciones5"))
                        script.Append(String.Format("{0}, ", "Observaciones6"))
                        script.Append(String.Format("{0}, ", "Observaciones7"))
                        script.Append(String.Format("{0}, ", "Observaciones8"))
                        script.Append(String.Format("{0}, ", "Observaciones9"))
                        script.Append(String.Format("{0}, ", "Observaciones10"))
                        script.Append(String.Format("{0}, ", "ExtraNumerico1"))
                        script.Append(String.Format("{0}, ", "ExtraNumerico2"))
                        script.Append(String.Format("{0}, ", "ExtraNumerico3"))
                        script.Append(String.Format("{0}, ", "ExtraNumerico4"))
                        script.Append(String.Format("{0}, ", "ExtraNumerico5"))
                        script.Append(String.Format("{0}, ", "ExtraNumerico6"))
                        script.Append(String.Format("{0}, ", "ExtraNumerico7"))
                        script.Append(String.Format("{0}, ", "ExtraNumerico8"))
                        script.Append(String.Format("{0}, ", "ExtraNumerico9"))
                        script.Append(String.Format("{0}, ", "ExtraNumerico10"))
                        ' These five columns describe an original fiscal folio. Of them, only
                        ' FechaFolioFiscalOriginal can receive an unquoted NULL.
                        script.Append(String.Format("{0}, ", "NumCtaPago"))
                        script.Append(String.Format("{0}, ", "SerieFolioFiscalOriginal"))
                        script.Append(String.Format("{0}, ", "FolioFiscalOriginal"))
                        script.Append(String.Format("{0}, ", "MontoFolioFiscalOriginal"))
                        script.Append(String.Format("{0}, ", "FechaFolioFiscalOriginal"))
                        ' The separator style changes here. Every earlier column ends with ", ",
                        ' so this bracketed column starts with no comma, and every later column
                        ' starts with a leading comma instead. Moving a column across this
                        ' boundary means its comma has to move as well.
                        script.Append(String.Format("[{0}]", "FacturakProcesado"))
                        script.Append(String.Format(",[{0}]", "FacturakFolio"))
                        script.Append(String.Format(",[{0}]", "FacturakSerie"))
                        script.Append(String.Format(",[{0}]", "FacturakSerieFolio"))
                        script.Append(String.Format(",[{0}]", "FacturakXml"))
                        script.Append(String.Format(",[{0}]", "FacturakUUID"))
                        script.Append(String.Format(",[{0}]", "FacturakFileNameTXT"))
                        script.Append(String.Format(",[{0}]", "RFC"))
                        script.Append(String.Format(",[{0}]", "ERPProcesado"))
                        script.Append(String.Format(",[{0}]", "PDFFile"))

                        ' From here on, each column starts with a comma and ends with a space. The
                        ' trailing spaces only pad the text and do not change the statement.
                        script.Append(String.Format(",{0} ", "Observaciones11"))
                        script.Append(String.Format(",{0} ", "Observaciones12"))
                        script.Append(String.Format(",{0} ", "Observaciones13"))
                        script.Append(String.Format(",{0} ", "Observaciones14"))
                        script.Append(String.Format(",{0} ", "Observaciones15"))
                        script.Append(String.Format(",{0} ", "Observaciones16"))
                        script.Append(String.Format(",{0} ", "Observaciones17"))
                        script.Append(String.Format(",{0} ", "Observaciones18"))
                        script.Append(String.Format(",{0} ", "Observaciones19"))
                        script.Append(String.Format(",{0} ", "Observaciones20"))
                        script.Append(String.Format(",{0} ", "Observaciones21"))
                        script.Append(String.Format(",{0} ", "Observaciones22"))
                        script.Append(String.Format(",{0} ", "Observaciones23"))
                        script.Append(String.Format(",{0} ", "Observaciones24"))
                        script.Append(String.Format(",{0} ", "Observaciones25"))
                        script.Append(String.Format(",{0} ", "IDCliente"))

                        ' This is the last column. No comma follows it, and the next line closes
                        ' the column list.
                        script.Append(String.Format(",{0} ", "ImpuestosLocales"))

                        ' The values below must follow the column order above exactly:
                        ' TipoDocumento, then the optional "3.3" block, then the common columns.
                        script.Append(") values(")

                        '-------------------------------------------------------------------------------------
                        '   ENCABEZADO DE LA FACTURA
                        '-------------------------------------------------------------------------------------
                        script.Append(String.Format("'{0}', ", Funciones.sqlEscape(.TipoComprobante.Descripcion)))
                        ' This must stay in step with the matching check in the column list. If
                        ' only one of them changes, every later value shifts by seven positions.
                        If .Version = "3.3" Then
                            script.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Version)))
                            script.Append(String.Format("'{0}', ", Funciones.sqlEscape(.TipoRelacionCFDIRelacionado)))
                            script.Append(String.Format("'{0}', ", Funciones.sqlEscape(.UUIDCFDIRelacionado)))
                            ' The invariant culture keeps a decimal point here. For example,
                            ' 1500.75 is written as '1500.75' even under a culture that uses a
                            ' comma.
                            script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .MontoCFDisRelacionados))
                            script.Append(String.Format("'{0}', ", Funciones.sqlEscape(.ResidenciaFiscal)))
                            script.Append(String.Format("'{0}', ", Funciones.sqlEscape(.NumRegIdTrib)))
                            script.Append(String.Format("'{0}', ", Funciones.sqlEscape(.UsoCFDI)))

                        End If

                        script.Append(String.Format("'{0}', ", .FolioNumber))
                        script.Append(String.Format("'{0}', ", Funciones.sqlEscape(.FolioSerie)))
                        script.Append(String.Format("'{0}', ", .Sucursal.Id))

                        ' The source of the Fecha column depends on the configured license serial.
                        ' When it equals the literal compared here, the invoice date comes from
                        ' FechaFolioFiscalOriginal. Otherwise it comes from FechaFactura. Either
                        ' way, exactly one value is appended for the Fecha column.
                        If [GLOBAL].CONFIG.LicenseSerial = "LICENSE-SERIAL-PLACEHOLDER" Then
                            ' For a Date, "<> Nothing" compares against the default Date value. An
                            ' unset date therefore falls back to the current time below.
                            If .FechaFolioFiscalOriginal <> Nothing Then
                                ' Dates are written as invariant ISO 8601 text, which the server
                                ' reads the same way whatever its own date settings.
                                script.Append(String.Format(CultureInfo.InvariantCulture, "'{0:yyyy-MM-ddTHH:mm:ss}', ", .FechaFolioFiscalOriginal))
                            Else
                                ' Date.Now is the machine's local clock time, written to the
                                ' second with no time zone offset.
                                script.Append(String.Format(CultureInfo.InvariantCulture, "'{0:yyyy-MM-ddTHH:mm:ss}', ", Date.Now))
                            End If
                        Else
                            ' This branch follows the same fallback rule, but the date comes from
                            ' FechaFactura.
                            If .FechaFactura <> Nothing Then
                                script.Append(String.Format(CultureInfo.InvariantCulture, "'{0:yyyy-MM-ddTHH:mm:ss}', ", .FechaFactura))
                            Else
                                script.Append(String.Format(CultureInfo.InvariantCulture, "'{0:yyyy-MM-ddTHH:mm:ss}', ", Date.Now))
                            End If


                        End If


                        ' These text values use sqlEscape without the Funciones prefix, through
                        ' the imported module. Each one is placed between single quotes.
                        script.Append(String.Format("'{0}', ", sqlEscape(.FormaPago)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.CondicionesPago)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.MetodoPago)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.MotivoDescuento)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Moneda)))
                        ' Paridad fills the TipoDeCambio column. Under the invariant culture, an
                        ' exchange rate of 17.25 is written as '17.25' rather than '17,25'.
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .Paridad))
                        script.Append(String.Format("'{0}', ", sqlEscape(.NumeroControl)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.NumeroOrden)))
                        ' CStr turns NumeroRemision into text before escaping, because sqlEscape
                        ' is given a string here.
                        script.Append(String.Format("'{0}', ", sqlEscape(CStr(.NumeroRemision))))
                        ' Receptor fields fill the Receptor* columns in order, from the client key
                        ' through the fiscal address to the email.
                        script.Append(String.Format("'{0}', ", sqlEscape(.Receptor.ClaveCliente)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Receptor.Rfc)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Receptor.NombreComercial)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Receptor.RazonSocial)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Receptor.DomicilioFical.Calle)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Receptor.DomicilioFical.noExterior)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Receptor.DomicilioFical.noInterior)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Receptor.DomicilioFical.Referencia)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Receptor.DomicilioFical.Colonia)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Receptor.DomicilioFical.Localidad)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Receptor.DomicilioFical.Municipio)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Receptor.DomicilioFical.Estado)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Receptor.DomicilioFical.Pais)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Receptor.DomicilioFical.CodigoPostal)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Receptor.Email)))
                        ' EntregarA supplies only four values: the trade name, the legal name, the
                        ' street and the state.
                        script.Append(String.Format("'{0}', ", sqlEscape(.EntregarA.NombreComercial)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.EntregarA.RazonSocial)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.EntregarA.DomicilioFical.Calle)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.EntregarA.DomicilioFical.Estado)))
                        ' These amounts are formatted with String.Format under the invariant
                        ' culture and sent as quoted text. For example, 1234.5 always becomes
                        ' '1234.5', whatever the current culture.
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .Subtotal))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .DescuentoPorciento))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .DescuentoImporte))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .IvaRetenido))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .IsrRetenido))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .IepsPorciento))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .IepsImporte))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .TasaIva))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .TotalIva))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ISHImporte))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ISHPorciento))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .TotalImporte))
                        ' Estatus is first turned into text with String.Format. A Nothing status
                        ' becomes an empty string, so the column receives ''.
                        script.Append(String.Format("'{0}', ", sqlEscape(String.Format("{0}", .Estatus))))
                        ' IIf returns 1 or 0, so the column receives '1' when esEditable is True
                        ' and '0' otherwise.
                        script.Append(String.Format("'{0}', ", IIf(.esEditable, 1, 0)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Observaciones1)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Observaciones2)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Observaciones3)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Observaciones4)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Observaciones5)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Observaciones6)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Observaciones7)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Observaciones8)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Observaciones9)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.Observaciones10)))
                        ' The numeric extras use the invariant culture, so decimals always use a
                        ' point inside the quotes.
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico1))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico2))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico3))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico4))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico5))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico6))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico7))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico8))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico9))
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico10))
                        script.Append(String.Format("'{0}', ", sqlEscape(.NumCtaPago)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.SerieFolioFiscalOriginal)))
                        script.Append(String.Format("'{0}', ", sqlEscape(.FolioFiscalOriginal)))
                        ' The original folio amount follows the same invariant formatting as the
                        ' other amounts.
                        script.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .MontoFolioFiscalOriginal))
                        ' This value is the only one that can be emitted unquoted: NULL is written
                        ' when the date is not later than the cutoff literal, which includes an
                        ' unset default Date. IIf evaluates both branches, so the format call
                        ' always runs, but only the chosen text is appended.
                        script.Append(IIf(.FechaFolioFiscalOriginal > #1/1/1950#, String.Format(CultureInfo.InvariantCulture, "'{0:yyyy-MM-ddTHH:mm:ss}', ", .FechaFolioFiscalOriginal), "NULL, "))
                        ' These five fixed values fill FacturakProcesado ('0'), FacturakFolio
                        ' ('0'), FacturakSerie (''), FacturakSerieFolio ('') and FacturakXml ('').
                        ' The caller's data is not used for them.
                        script.Append(String.Format("'{0}', ", 0))
                        script.Append(String.Format("'{0}', ", 0))
                        script.Append(String.Format("'{0}', ", ""))
                        script.Append(String.Format("'{0}', ", ""))
                        ' This value has no trailing comma because the next value starts with one.
                        ' It matches the separator change in the column list.
                        script.Append(String.Format("'{0}' ", ""))
                        ' FacturakUUID always receives an empty string at insert time.
                        script.Append(String.Format(",'{0}' ", ""))
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.FacturakFileNameTXT)))
                        ' RfcEmisor fills the column named RFC, and ERPProcesado on the next line
                        ' always starts at '0'.
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.RfcEmisor)))
                        script.Append(String.Format(",'{0}'", 0))
                        script.Append(String.Format(",'{0}'", Funciones.sqlEscape(.PDFFile)))
                        ' Observaciones11 to 25 follow in the same order as their columns, each
                        ' one escaped and quoted with a leading comma.
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones11)))
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones12)))
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones13)))
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones14)))
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones15)))
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones16)))
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones17)))
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones18)))
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones19)))
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones20)))
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones21)))
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones22)))
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones23)))
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones24)))
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones25)))
                        ' IDCliente and ImpuestosLocales are converted to text with String.Format,
                        ' so Nothing becomes '' before escaping.
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(String.Format("{0}", .IDCliente))))
                        script.Append(String.Format(",'{0}' ", Funciones.sqlEscape(String.Format("{0}", .ImpuestosLocales))))
                        ' This closes the values list and ends the statement with a semicolon, so
                        ' the string can be joined with other statements.
                        script.Append(");")
                    End With
                    ' The returned text is only the SQL string. Nothing is sent to the database
                    ' here.
                    Return script.ToString()
                Else
                    ' A missing argument is reported by throwing, not by returning Nothing or an
                    ' empty string. The Catch block below then wraps this message as well.
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If

            Catch Ex As Exception
                ' Every failure gets the same prefix. For example, a missing argument yields
                ' "CLS_GenericSQLInterfaseDAO.GetInsertScript: No recibí los parámetros necesarios
                ' para ejecutar esta función.".
                Dim exMessage As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInsertScript: {0}", Ex.Message)
                Console.WriteLine(exMessage)
                ' The message is written to the console and then rethrown as a new plain
                ' Exception. Only the text is carried over: the original exception type and stack
                ' trace are not attached.
                Throw New Exception(exMessage)
            End Try
        End Function
#End Region


    End Class
End Namespace
