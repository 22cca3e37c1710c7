' Builds the text of one SQL insert statement that writes an invoice header row into
' FacturaEncabezado, taking every value from a single CLS_InterfaseGenericOperationInfo object and
' its nested receptor, delivery, branch and document-type objects. The statement is assembled in
' two passes over the same StringBuilder: first the column list, then the values list, and each
' value must sit at the same position as its column. The Version string decides whether two
' optional column groups appear, and each group is added to both passes under the same condition.
' String values go through Funciones.sqlEscape before being quoted, while numbers and dates are
' written with invariant-culture formatting. Any failure is logged to the console and rethrown
' with a prefixed message, so callers receive either a complete statement or an exception.
Imports System.Data.Common
Imports System.Globalization
Imports LORVAVEX.MINETRA.Algoritmos
Imports LORVAVEX.MINETRA.Satelites.Facturak.Algoritmos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.ClassFactory
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DAO
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace DataLayer.Interfaces

    Partial Public Class CLS_GenericSQLInterfaseDAO
        ''' <summary>
        ''' Returns the statement as text and does not execute it. The column count depends only on
        ''' Version: 101 columns for any value other than "3.3" or "4.0", 108 for "3.3" (base plus
        ''' 7), and 116 for "4.0" (base plus 7 plus 8). The values pass produces the same counts,
        ''' which is what keeps the statement valid.
        ''' </summary>
        Public Function GetInsertHeaderScript(ByVal SQLOperationInfo As CLS_InterfaseGenericOperationInfo) As String
            Try
                ' A Nothing argument skips to the Throw in the Else branch. That exception is
                ' caught by the handler below and comes back to the caller with the method prefix
                ' added to its message.
                If Not (IsNothing(SQLOperationInfo)) Then
                    ' One builder holds both the column list and the values list, so the order of
                    ' the Append calls is the order of the final SQL.
                    Dim InsertScript As New System.Text.StringBuilder
                    With SQLOperationInfo
                        ' The TipoDocumento column and its value, TipoComprobante.Descripcion,
                        ' open both lists. The optional groups are inserted directly after this
                        ' first entry.
                        InsertScript.Append(String.Format("insert into FacturaEncabezado({0}, ", "TipoDocumento"))
                        ' Version is compared as an exact string. "3.3" and "4.0" both add these
                        ' seven columns. Any other text, such as "3.30" or "4", adds neither
                        ' optional group. The values pass repeats this exact test, so the two
                        ' lists stay the same length.
                        If .Version = "3.3" OrElse .Version = "4.0" Then
                            InsertScript.Append(String.Format("{0}, ", "Version"))
                            InsertScript.Append(String.Format("{0}, ", "TipoRelacion"))
                            InsertScript.Append(String.Format("{0}, ", "CFDIsRelacionados"))
                            InsertScript.Append(String.Format("{0}, ", "MontoCFDisRelacionados"))
                            InsertScript.Append(String.Format("{0}, ", "ReceptorResidenciaFiscal"))
                            InsertScript.Append(String.Format("{0}, ", "ReceptorNumRegIdTrib"))
                            InsertScript.Append(String.Format("{0}, ", "UsoCFDI"))
                        End If
                        ' Only "4.0" adds these eight further columns, which come after the
                        ' seven-column group. The block of values that starts with Periodicidad
                        ' mirrors both the condition and the order.
                        If .Version = "4.0" Then
                            InsertScript.Append(String.Format("{0}, ", "Periodicidad"))
                            InsertScript.Append(String.Format("{0}, ", "Meses"))
                            InsertScript.Append(String.Format("{0}, ", "Anio"))
                            InsertScript.Append(String.Format("{0}, ", "RazonSocial"))
                            InsertScript.Append(String.Format("{0}, ", "RegimenFiscal"))
                            InsertScript.Append(String.Format("{0}, ", "FacAtrAdquirente"))
                            InsertScript.Append(String.Format("{0}, ", "RegimenFiscalReceptor"))
                            InsertScript.Append(String.Format("{0}, ", "Exportacion"))
                        End If
                        ' From here on, the columns are written for every version. Each entry in
                        ' this run ends with a comma and a space, so the next entry needs no
                        ' leading separator.
                        InsertScript.Append(String.Format("{0}, ", "NoFacturaFolio"))
                        InsertScript.Append(String.Format("{0}, ", "Serie"))
                        InsertScript.Append(String.Format("{0}, ", "ClaveSucursal"))
                        InsertScript.Append(String.Format("{0}, ", "Fecha"))
                        InsertScript.Append(String.Format("{0}, ", "FormaDePago"))
                        InsertScript.Append(String.Format("{0}, ", "CondicionesDePago"))
                        InsertScript.Append(String.Format("{0}, ", "MetodoDePago"))
                        InsertScript.Append(String.Format("{0}, ", "MotivoDeDescuento"))

                        InsertScript.Append(String.Format("{0}, ", "Moneda"))
                        InsertScript.Append(String.Format("{0}, ", "TipoDeCambio"))
                        InsertScript.Append(String.Format("{0}, ", "NoDeControl"))
                        InsertScript.Append(String.Format("{0}, ", "NoDeOrden"))
                        InsertScript.Append(String.Format("{0}, ", "NoDeRemision"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorClave"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorRFC"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorNombreComercial"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorRazonSocial"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorCalle"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorNoExterior"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorNoInterior"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorReferencia"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorColonia"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorLocalidad"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorMunicipio"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorEstado"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorPais"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorCodigoPostal"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorEmail"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorEntregarANombre"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorEntregarARazonSocial"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorEntregarADireccion"))
                        InsertScript.Append(String.Format("{0}, ", "ReceptorEntregarAEstado"))
                        InsertScript.Append(String.Format("{0}, ", "SubTotal"))
                        InsertScript.Append(String.Format("{0}, ", "DescuentoPorcentaje"))
                        InsertScript.Append(String.Format("{0}, ", "DescuentoImporte"))
                        InsertScript.Append(String.Format("{0}, ", "IvaRetenido"))
                        InsertScript.Append(String.Format("{0}, ", "IsrRetenido"))
                        InsertScript.Append(String.Format("{0}, ", "IepsPorcentaje"))
                        InsertScript.Append(String.Format("{0}, ", "IepsImporte"))
                        InsertScript.Append(String.Format("{0}, ", "IvaPorcentaje"))
                        InsertScript.Append(String.Format("{0}, ", "IvaImporte"))
                        InsertScript.Append(String.Format("{0}, ", "IshImporte"))
                        InsertScript.Append(String.Format("{0}, ", "IshPorcentaje"))
                        InsertScript.Append(String.Format("{0}, ", "TotalFactura"))
                        InsertScript.Append(String.Format("{0}, ", "Estatus"))
                        InsertScript.Append(String.Format("{0}, ", "MotivoCancelacion"))
                        InsertScript.Append(String.Format("{0}, ", "FolioSustitucion"))
                        InsertScript.Append(String.Format("{0}, ", "esEditable"))

                        InsertScript.Append(String.Format("{0}, ", "Observaciones1"))
                        InsertScript.Append(String.Format("{0}, ", "Observaciones2"))
                        InsertScript.Append(String.Format("{0}, ", "Observaciones3"))
                        InsertScript.Append(String.Format("{0}, ", "Observaciones4"))
                        InsertScript.Append(String.Format("{0}, ", "Observaciones5"))
                        InsertScript.Append(String.Format("{0}, ", "Observaciones6"))
                        InsertScript.Append(String.Format("{0}, ", "Observaciones7"))
                        InsertScript.Append(String.Format("{0}, ", "Observaciones8"))
                        InsertScript.Append(String.Format("{0}, ", "Observaciones9"))
                        InsertScript.Append(String.Format("{0}, ", "Observaciones10"))

                        InsertScript.Append(String.Format("{0}, ", "ExtraNumerico1"))
                        InsertScript.Append(String.Format("{0}, ", "ExtraNumerico2"))
                        InsertScript.Append(String.Format("{0}, ", "ExtraNumerico3"))
                        InsertScript.Append(String.Format("{0}, ", "ExtraNumerico4"))
                        InsertScript.Append(String.Format("{0}, ", "ExtraNumerico5"))
                        InsertScript.Append(String.Format("{0}, ", "ExtraNumerico6"))
                        InsertScript.Append(String.Format("{0}, ", "ExtraNumerico7"))
                        InsertScript.Append(String.Format("{0}, ", "ExtraNumerico8"))
                        InsertScript.Append(String.Format("{0}, ", "ExtraNumerico9"))
                        InsertScript.Append(String.Format("{0}, ", "ExtraNumerico10"))

                        InsertScript.Append(String.Format("{0}, ", "NumCtaPago"))
                        InsertScript.Append(String.Format("{0}, ", "SerieFolioFiscalOriginal"))
                        InsertScript.Append(String.Format("{0}, ", "FolioFiscalOriginal"))
                        InsertScript.Append(String.Format("{0}, ", "MontoFolioFiscalOriginal"))
                        InsertScript.Append(String.Format("{0}, ", "FechaFolioFiscalOriginal"))
                        ' The separator style switches here. This first bracketed name has no
                        ' leading comma because the previous entry already ended with ", ", and
                        ' every later column starts with its own comma. Any new column added at
                        ' this boundary has to follow the same switch, or the list gains a doubled
                        ' or missing comma.
                        InsertScript.Append(String.Format("[{0}]", "FacturakProcesado"))
                        InsertScript.Append(String.Format(",[{0}]", "FacturakFolio"))
                        InsertScript.Append(String.Format(",[{0}]", "FacturakSerie"))
                        InsertScript.Append(String.Format(",[{0}]", "FacturakSerieFolio"))
                        InsertScript.Append(String.Format(",[{0}]", "FacturakXml"))
                        InsertScript.Append(String.Format(",[{0}]", "FacturakUUID"))
                        InsertScript.Append(String.Format(",[{0}]", "FacturakFileNameTXT"))
                        InsertScript.Append(String.Format(",[{0}]", "RFC"))
                        InsertScript.Append(String.Format(",[{0}]", "ERPProcesado"))
                        InsertScript.Append(String.Format(",[{0}]", "PDFFile"))

                        ' These seventeen trailing columns, Observaciones11 to 25 plus IDCliente
                        ' and ImpuestosLocales, pair one-to-one, in order, with the last seventeen
                        ' values appended before the closing parenthesis.
                        InsertScript.Append(String.Format(",{0} ", "Observaciones11"))
                        InsertScript.Append(String.Format(",{0} ", "Observaciones12"))
                        InsertScript.Append(String.Format(",{0} ", "Observaciones13"))
                        InsertScript.Append(String.Format(",{0} ", "Observaciones14"))
                        InsertScript.Append(String.Format(",{0} ", "Observaciones15"))
                        InsertScript.Append(String.Format(",{0} ", "Observaciones16"))
                        InsertScript.Append(String.Format(",{0} ", "Observaciones17"))
                        InsertScript.Append(String.Format(",{0} ", "Observaciones18"))
                        InsertScript.Append(String.Format(",{0} ", "Observaciones19"))
                        InsertScript.Append(String.Format(",{0} ", "Observaciones20"))
                        InsertScript.Append(String.Format(",{0} ", "Observaciones21"))
                        InsertScript.Append(String.Format(",{0} ", "Observaciones22"))
                        InsertScript.Append(String.Format(",{0} ", "Observaciones23"))
                        InsertScript.Append(String.Format(",{0} ", "Observaciones24"))
                        InsertScript.Append(String.Format(",{0} ", "Observaciones25"))
                        InsertScript.Append(String.Format(",{0} ", "IDCliente"))
                        InsertScript.Append(String.Format(",{0} ", "ImpuestosLocales"))
                        ' Closes the column list and opens the values list. Every value after this
                        ' point is matched to its column by position alone.
                        InsertScript.Append(") values(")
                        ' The first value pairs with TipoDocumento. It dereferences
                        ' TipoComprobante, so if that object is Nothing, a NullReferenceException
                        ' is raised and then rewrapped by the handler below.
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.TipoComprobante.Descripcion)))
                        ' This repeats the column-pass condition so that the seven values line up
                        ' with the seven columns added for "3.3" and "4.0". Every value in the
                        ' block, including Version itself, is written as quoted text.
                        If .Version = "3.3" OrElse .Version = "4.0" Then
                            InsertScript.Append(String.Format("'{0}', ", .Version))
                            InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(Convert.ToString(.TipoRelacionCFDIRelacionado))))
                            InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(Convert.ToString(.UUIDCFDIRelacionado))))
                            ' The amount is converted with the invariant culture before escaping,
                            ' so the decimal point is always a period. For example, 1500.75
                            ' becomes '1500.75' even on a machine whose culture writes 1500,75.
                            InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(Convert.ToString(.MontoCFDisRelacionados, CultureInfo.InvariantCulture))))
                            InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(Convert.ToString(.ResidenciaFiscal))))
                            InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.NumRegIdTrib)))
                            InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(Convert.ToString(.UsoCFDI))))
                        End If

                        ' These are the "4.0" values in the same order as the Periodicidad through
                        ' Exportacion columns. Non-string fields are turned into text with
                        ' Convert.ToString before escaping.
                        If .Version = "4.0" Then
                            InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(Convert.ToString(.Periodicidad))))
                            InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(Convert.ToString(.Meses))))
                            InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(Convert.ToString(.Anio))))
                            InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.RazonSocial)))
                            InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(Convert.ToString(.RegimenFiscal))))
                            InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(Convert.ToString(.FacAtrAdquirente))))
                            InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(Convert.ToString(.RegimenFiscalReceptor))))
                            InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(Convert.ToString(.Exportacion))))
                        End If

                        ' These three values fill NoFacturaFolio, Serie and ClaveSucursal.
                        ' FolioNumber and Sucursal.Id are formatted directly, without sqlEscape.
                        InsertScript.Append(String.Format("'{0}', ", .FolioNumber))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.FolioSerie)))
                        InsertScript.Append(String.Format("'{0}', ", .Sucursal.Id))

                        ' This single value fills the Fecha column, and the configured license
                        ' serial decides its source. When the serial equals the literal shown,
                        ' Fecha takes FechaFolioFiscalOriginal. Otherwise it takes FechaFactura.
                        ' In either case, an unset date falls back to the current local time.
                        If CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-XXXX" Then
                            If Not (.FechaFolioFiscalOriginal = Nothing) Then
                                ' Dates are written as invariant ISO 8601 text, which the
                                ' database reads the same way whatever its date settings.
                                InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0:yyyy-MM-ddTHH:mm:ss}', ", .FechaFolioFiscalOriginal))
                            Else
                                InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0:yyyy-MM-ddTHH:mm:ss}', ", Date.Now))
                            End If
                        Else
                            ' Comparing a Date to Nothing in Visual Basic tests for the type's
                            ' default value, so an unset FechaFactura (0001-01-01 00:00:00) is
                            ' replaced by Date.Now rather than written as year 1.
                            If Not (.FechaFactura = Nothing) Then
                                InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0:yyyy-MM-ddTHH:mm:ss}', ", .FechaFactura))
                            Else
                                InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0:yyyy-MM-ddTHH:mm:ss}', ", Date.Now))
                            End If

                        End If
                        ' These four escaped strings fill FormaDePago, CondicionesDePago,
                        ' MetodoDePago and MotivoDeDescuento, in that order.
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.FormaPago)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.CondicionesPago)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.MetodoPago)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.MotivoDescuento)))

                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Moneda)))
                        ' The exchange rate is formatted with the invariant culture inside quotes.
                        ' For example, a Paridad of 17.25 is written as '17.25' regardless of the
                        ' machine's regional settings.
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .Paridad))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.NumeroControl)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.NumeroOrden)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.NumeroRemision)))
                        ' The receptor and delivery values below read through Receptor,
                        ' Receptor.DomicilioFical, EntregarA and EntregarA.DomicilioFical. If any
                        ' of these is Nothing, the build stops with an exception that the handler
                        ' rewraps.
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.ClaveCliente)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.Rfc)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.NombreComercial)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.RazonSocial)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.Calle)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.noExterior)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.noInterior)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.Referencia)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.Colonia)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.Localidad)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.Municipio)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.Estado)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.Pais)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.CodigoPostal)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.Email)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.EntregarA.NombreComercial)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.EntregarA.RazonSocial)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.EntregarA.DomicilioFical.Calle)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.EntregarA.DomicilioFical.Estado)))
                        ' These twelve amounts and rates are quoted but formatted with the
                        ' invariant culture, so each uses a period as its decimal separator. They
                        ' map in order from SubTotal through TotalFactura. Note the order here:
                        ' IshImporte comes before IshPorcentaje, matching the column list.
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .Subtotal))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .DescuentoPorciento))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .DescuentoImporte))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .IvaRetenido))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .IsrRetenido))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .IepsPorciento))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .IepsImporte))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .TasaIva))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .TotalIva))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ISHImporte))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ISHPorciento))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .TotalImporte))
                        ' Estatus is converted to text with Convert.ToString, so whatever string
                        ' form that produces is what gets stored in the column.
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(Convert.ToString(.Estatus))))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.MotivoCancelacion)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.FolioSustitucion)))
                        ' esEditable is stored as the quoted digit '1' when True and '0'
                        ' otherwise. IIf returns an Object here, and String.Format writes it as
                        ' the plain number.
                        InsertScript.Append(String.Format("'{0}', ", IIf(.esEditable = True, 1, 0)))

                        ' Observaciones1 to 10 are escaped free-text values matching the ten
                        ' columns of the same names.
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones1)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones2)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones3)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones4)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones5)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones6)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones7)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones8)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones9)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones10)))

                        ' ExtraNumerico1 to 10 use invariant formatting like the amounts above.
                        ' For example, 0.5 is written as '0.5'.
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico1))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico2))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico3))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico4))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico5))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico6))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico7))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico8))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico9))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .ExtraNumerico10))

                        ' These five values fill NumCtaPago through FechaFolioFiscalOriginal. Only
                        ' the last of them can be emitted as an unquoted NULL.
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.NumCtaPago)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.SerieFolioFiscalOriginal)))
                        InsertScript.Append(String.Format("'{0}', ", Funciones.sqlEscape(.FolioFiscalOriginal)))
                        InsertScript.Append(String.Format(CultureInfo.InvariantCulture, "'{0}', ", .MontoFolioFiscalOriginal))
                        ' A FechaFolioFiscalOriginal on or before 1 January 1950 is written as
                        ' NULL; a later date is written as ISO text. An unset date, which holds
                        ' the default 0001-01-01, therefore becomes NULL. IIf evaluates both
                        ' branches, so the date is formatted even when NULL is chosen.
                        InsertScript.Append(IIf(.FechaFolioFiscalOriginal > #1/1/1950#, String.Format(CultureInfo.InvariantCulture, "'{0:yyyy-MM-ddTHH:mm:ss}', ", .FechaFolioFiscalOriginal), "NULL, "))

                        ' These are fixed initial values for the bracketed columns.
                        ' FacturakProcesado and FacturakFolio get '0', and FacturakSerie,
                        ' FacturakSerieFolio, FacturakXml and FacturakUUID get empty strings. Only
                        ' FacturakFileNameTXT, RFC and PDFFile take values from the input, and
                        ' ERPProcesado also gets '0'.
                        InsertScript.Append(String.Format("'{0}', ", 0))
                        InsertScript.Append(String.Format("'{0}', ", 0))
                        InsertScript.Append(String.Format("'{0}', ", ""))
                        InsertScript.Append(String.Format("'{0}', ", ""))
                        ' This value mirrors the separator switch in the column list. It ends
                        ' without a comma, and every later value begins with its own comma, so
                        ' FacturakXml's '' is followed directly by ",''" for FacturakUUID.
                        InsertScript.Append(String.Format("'{0}' ", ""))
                        InsertScript.Append(String.Format(",'{0}' ", ""))
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.FacturakFileNameTXT)))
                        ' The RFC column is filled from RfcEmisor, the issuer's RFC. It is not
                        ' filled from the receptor's Rfc, which went into ReceptorRFC earlier.
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.RfcEmisor)))
                        InsertScript.Append(String.Format(",'{0}'", 0))
                        InsertScript.Append(String.Format(",'{0}'", Funciones.sqlEscape(.PDFFile)))

                        ' These seventeen values pair in order with the seventeen trailing
                        ' columns. IDCliente and ImpuestosLocales are converted to text before
                        ' escaping, just like the optional-group fields.
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones11)))
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones12)))
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones13)))
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones14)))
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones15)))
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones16)))
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones17)))
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones18)))
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones19)))
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones20)))
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones21)))
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones22)))
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones23)))
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones24)))
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones25)))
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(Convert.ToString(.IDCliente))))
                        InsertScript.Append(String.Format(",'{0}' ", Funciones.sqlEscape(Convert.ToString(.ImpuestosLocales))))
                        ' The statement ends with a semicolon and is returned as one piece of SQL
                        ' text. Nothing in this method opens a connection or executes it.
                        InsertScript.Append(");")
                    End With
                    Return InsertScript.ToString
                Else
                    ' This message is what the caller sees, with the method prefix added, when the
                    ' operation info argument is Nothing.
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                ' Every exception raised while building the statement arrives here, including null
                ' references on nested objects and the missing-argument case. The message is
                ' written to the console and rethrown with a fixed prefix. The new exception
                ' carries only the message text.
                Dim msg As String
                msg = String.Format("CLS_GenericSQLInterfaseDAO.GetInsertScript: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

    End Class
End Namespace
