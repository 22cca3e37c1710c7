' Turns database rows and invoice data into the objects and SQL text that the rest of the
' interface data layer works with. GetSQLOperationDetailPago maps one DataRow of a payment's
' related-document query onto a CLS_DoctoRelacionado. It reads the tip columns only when the
' global configuration enables client payment types. GetInsertHeaderScript builds one literal
' "insert into FacturaEncabezado" statement from a CLS_InterfaseGenericOperationInfo, adding
' columns and values in two matching passes whose extra blocks depend on the Version text. Both
' methods catch any failure, write a prefixed message to the console and rethrow it as a plain
' Exception carrying only that message.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Text
Imports LORVAVEX.PROCNASA
Namespace DataLayer.Interfaces

    Partial Public Class CLS_GenericSQLInterfaseDAO

#Region " Miembros privados "

        ''' <summary>
        ''' Builds one related-document detail from a row of the payment-detail result set. The row
        ''' must expose every column named below, because indexing a missing column throws and the
        ''' error is rewrapped by the Catch at the end.
        ''' </summary>
        Private Function GetSQLOperationDetailPago(ByVal Row As DataRow) As EntityObjects.Complementos.CLS_DoctoRelacionado
            Try

                ' A null row raises the exception in the Else branch. That exception is caught by
                ' this method's own Catch, so callers see the message with the method prefix
                ' added.
                If Not Row Is Nothing Then
                    Dim detail As New EntityObjects.Complementos.CLS_DoctoRelacionado
                    If (True) Then
                        With detail
                            .Id = Row("NUM_DOC")
                            ' Nullable text columns here and below are read through IIf with
                            ' IsDBNull, so a database NULL becomes an empty string instead of a
                            ' DBNull value on the entity.
                            .IdDocumento = IIf(Not IsDBNull(Row("IdDocumento")), Row("IdDocumento"), "")
                            ' Serie, MonedaDR and MetodoDePagoDR go through ToString.Trim.
                            ' DBNull.ToString gives an empty string, and trailing padding from
                            ' fixed-width columns is removed, so "A   " is stored as "A".
                            .Serie = Row("Serie").ToString.Trim
                            .Folio = Row("Folio")
                            .MonedaDR = Row("MonedaDR").ToString.Trim
                            .TipoCambioDR = Row("TipoCambioDR")
                            .MetodoDePagoDR = Row("MetodoDePagoDR").ToString.Trim
                            .NumParcialidad = Row("NumParcialidad")
                            .ImpSaldoAnt = Row("ImpSaldoAnt")
                            .ImpPagado = Row("ImpPagado")
                            .ImpSaldoInsoluto = Row("ImpSaldoInsoluto")
                            .NoControl = IIf(Not IsDBNull(Row("NoDeControl")), Row("NoDeControl"), "")
                            .ObjetoImpDR = IIf(Not IsDBNull(Row("ObjetoImpuesto")), Row("ObjetoImpuesto"), "")
                            ' The four tip columns are only looked up when TipoPagoClientes is
                            ' anything other than Ninguno. With Ninguno, a result set that lacks
                            ' PropinaAnt, PropinaPagada, PropinaInsoluto or GranTotal still maps
                            ' without error. With any other setting, those columns must exist.
                            If MOD_General.gGeneralConfig.TipoPagoClientes <> Facturak.EntityObjects.RelacionDeDoctoConfig.eTipoPagoClientes.Ninguno Then

                                ' As with the other guarded columns, a NULL tip value is replaced
                                ' by an empty string. The property type decides how that string is
                                ' then converted.
                                .PropinaAnt = IIf(Not IsDBNull(Row("PropinaAnt")), Row("PropinaAnt"), "")
                                .PropinaPagada = IIf(Not IsDBNull(Row("PropinaPagada")), Row("PropinaPagada"), "")
                                .PropinaInsoluto = IIf(Not IsDBNull(Row("PropinaInsoluto")), Row("PropinaInsoluto"), "")
                                .GranTotal = IIf(Not IsDBNull(Row("GranTotal")), Row("GranTotal"), "")
                            End If
                        End With
                    End If
                    ' The entity is returned with no further validation, so range checks on
                    ' amounts or NumParcialidad are left to the caller.
                    Return detail
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
                End If
            Catch exc As Exception
                ' Every failure, including the null-row case, is reported under this prefix and
                ' rethrown as a new Exception. The original exception type is not kept, so callers
                ' can only tell errors apart by message text.
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetSQLOperationDetail: {0}", exc.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


#End Region

#Region " Declaración de llaves del header "
#End Region
        ''' <summary>
        ''' Returns the full INSERT text for one invoice header row. Values are placed inline as
        ''' quoted literals, not as parameters, so the result is meant to be run as a complete
        ''' command string. A null operation info raises an exception that reaches the caller with
        ''' the method prefix added.
        ''' </summary>
        Public Function GetInsertHeaderScript(ByVal SQLOperationInfo As CLS_InterfaseGenericOperationInfo) As String
            Try
                If Not SQLOperationInfo Is Nothing Then
#Region " Declaración de estructuras "
                    ' One StringBuilder holds the column list first and then the values list. Only
                    ' position links a column to its value, so any column added, removed or moved
                    ' must be changed at the same place in both passes.
                    Dim InsertStm As New StringBuilder
#End Region
#Region " Definición de información base para la operación de inserción "
#Region " Definición de la estructura base "
                    ' Worked count: with any Version other than "3.3" or "4.0", the statement has
                    ' 99 columns and 99 values. "3.3" adds 7 to make 106, and "4.0" adds 7 plus 8
                    ' to make 114.
                    With SQLOperationInfo
                        ' TipoDocumento is always the first column, matched by the TipoComprobante
                        ' description as the first value.
                        InsertStm.Append(String.Format("insert into FacturaEncabezado({0}, ", "TipoDocumento"))
                        ' This 7-column block is written for both "3.3" and "4.0". The test is an
                        ' exact string match, so a value such as "4.00" or " 4.0" gets none of
                        ' these columns.
                        If .Version = "3.3" Or .Version = "4.0" Then
                            InsertStm.Append(String.Format("{0}, ", "Version"))
                            InsertStm.Append(String.Format("{0}, ", "TipoRelacion"))
                            InsertStm.Append(String.Format("{0}, ", "CFDIsRelacionados"))
                            InsertStm.Append(String.Format("{0}, ", "MontoCFDisRelacionados"))
                            InsertStm.Append(String.Format("{0}, ", "ReceptorResidenciaFiscal"))
                            InsertStm.Append(String.Format("{0}, ", "ReceptorNumRegIdTrib"))
                            InsertStm.Append(String.Format("{0}, ", "UsoCFDI"))
                        End If
                        ' These 8 columns are only for "4.0", and they follow the shared block in
                        ' the same order that the values pass uses.
                        If .Version = "4.0" Then
                            InsertStm.Append(String.Format("{0}, ", "Periodicidad"))
                            InsertStm.Append(String.Format("{0}, ", "Meses"))
                            InsertStm.Append(String.Format("{0}, ", "Anio"))
                            InsertStm.Append(String.Format("{0}, ", "RazonSocial"))
                            InsertStm.Append(String.Format("{0}, ", "RegimenFiscal"))
                            InsertStm.Append(String.Format("{0}, ", "FacAtrAdquirente"))
                            InsertStm.Append(String.Format("{0}, ", "RegimenFiscalReceptor"))
                            InsertStm.Append(String.Format("{0}, ", "Exportacion"))
                        End If
                        ' From here to FechaFolioFiscalOriginal, each column is written as "name,
                        ' " with a trailing comma and space. This lets the next entry start
                        ' without its own separator.
                        InsertStm.Append(String.Format("{0}, ", "NoFacturaFolio"))
                        InsertStm.Append(String.Format("{0}, ", "Serie"))
                        InsertStm.Append(String.Format("{0}, ", "ClaveSucursal"))
                        InsertStm.Append(String.Format("{0}, ", "Fecha"))
                        InsertStm.Append(String.Format("{0}, ", "FormaDePago"))
                        InsertStm.Append(String.Format("{0}, ", "CondicionesDePago"))
                        InsertStm.Append(String.Format("{0}, ", "MetodoDePago"))
                        InsertStm.Append(String.Format("{0}, ", "MotivoDeDescuento"))
                        InsertStm.Append(String.Format("{0}, ", "Moneda"))
                        InsertStm.Append(String.Format("{0}, ", "TipoDeCambio"))
                        InsertStm.Append(String.Format("{0}, ", "NoDeControl"))
                        InsertStm.Append(String.Format("{0}, ", "NoDeOrden"))
                        InsertStm.Append(String.Format("{0}, ", "NoDeRemision"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorClave"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorRFC"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorNombreComercial"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorRazonSocial"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorCalle"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorNoExterior"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorNoInterior"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorReferencia"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorColonia"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorLocalidad"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorMunicipio"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorEstado"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorPais"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorCodigoPostal"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorEmail"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorEntregarANombre"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorEntregarARazonSocial"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorEntregarADireccion"))
                        InsertStm.Append(String.Format("{0}, ", "ReceptorEntregarAEstado"))
                        InsertStm.Append(String.Format("{0}, ", "SubTotal"))
                        InsertStm.Append(String.Format("{0}, ", "DescuentoPorcentaje"))
                        InsertStm.Append(String.Format("{0}, ", "DescuentoImporte"))
                        InsertStm.Append(String.Format("{0}, ", "IvaRetenido"))
                        InsertStm.Append(String.Format("{0}, ", "IsrRetenido"))
                        InsertStm.Append(String.Format("{0}, ", "IepsPorcentaje"))
                        InsertStm.Append(String.Format("{0}, ", "IepsImporte"))
                        InsertStm.Append(String.Format("{0}, ", "IvaPorcentaje"))
                        InsertStm.Append(String.Format("{0}, ", "IvaImporte"))
                        InsertStm.Append(String.Format("{0}, ", "IshImporte"))
                        InsertStm.Append(String.Format("{0}, ", "IshPorcentaje"))
                        InsertStm.Append(String.Format("{0}, ", "TotalFactura"))
                        InsertStm.Append(String.Format("{0}, ", "Estatus"))
                        InsertStm.Append(String.Format("{0}, ", "esEditable"))
                        InsertStm.Append(String.Format("{0}, ", "Observaciones1"))
                        InsertStm.Append(String.Format("{0}, ", "Observaciones2"))
                        InsertStm.Append(String.Format("{0}, ", "Observaciones3"))
                        InsertStm.Append(String.Format("{0}, ", "Observaciones4"))
                        InsertStm.Append(String.Format("{0}, ", "Observaciones5"))
                        InsertStm.Append(String.Format("{0}, ", "Observaciones6"))
                        InsertStm.Append(String.Format("{0}, ", "Observaciones7"))
                        InsertStm.Append(String.Format("{0}, ", "Observaciones8"))
                        InsertStm.Append(String.Format("{0}, ", "Observaciones9"))
                        InsertStm.Append(String.Format("{0}, ", "Observaciones10"))
                        InsertStm.Append(String.Format("{0}, ", "ExtraNumerico1"))
                        InsertStm.Append(String.Format("{0}, ", "ExtraNumerico2"))
                        InsertStm.Append(String.Format("{0}, ", "ExtraNumerico3"))
                        InsertStm.Append(String.Format("{0}, ", "ExtraNumerico4"))
                        InsertStm.Append(String.Format("{0}, ", "ExtraNumerico5"))
                        InsertStm.Append(String.Format("{0}, ", "ExtraNumerico6"))
                        InsertStm.Append(String.Format("{0}, ", "ExtraNumerico7"))
                        InsertStm.Append(String.Format("{0}, ", "ExtraNumerico8"))
                        InsertStm.Append(String.Format("{0}, ", "ExtraNumerico9"))
                        InsertStm.Append(String.Format("{0}, ", "ExtraNumerico10"))
                        InsertStm.Append(String.Format("{0}, ", "NumCtaPago"))
                        InsertStm.Append(String.Format("{0}, ", "SerieFolioFiscalOriginal"))
                        InsertStm.Append(String.Format("{0}, ", "FolioFiscalOriginal"))
                        InsertStm.Append(String.Format("{0}, ", "MontoFolioFiscalOriginal"))
                        InsertStm.Append(String.Format("{0}, ", "FechaFolioFiscalOriginal"))
                        ' The separator style changes at this point. FacturakProcesado has no
                        ' leading comma because the line before it ended with ", ", and every
                        ' later column starts with its own comma instead. New entries after this
                        ' point must keep the leading-comma form, or the list gets a doubled or
                        ' missing comma.
                        InsertStm.Append(String.Format("[{0}]", "FacturakProcesado"))
                        InsertStm.Append(String.Format(",[{0}]", "FacturakFolio"))
                        InsertStm.Append(String.Format(",[{0}]", "FacturakSerie"))
                        InsertStm.Append(String.Format(",[{0}]", "FacturakSerieFolio"))
                        InsertStm.Append(String.Format(",[{0}]", "FacturakXml"))
                        InsertStm.Append(String.Format(",[{0}]", "FacturakUUID"))
                        InsertStm.Append(String.Format(",[{0}]", "FacturakFileNameTXT"))
                        InsertStm.Append(String.Format(",[{0}]", "RFC"))
                        InsertStm.Append(String.Format(",[{0}]", "ERPProcesado"))
                        InsertStm.Append(String.Format(",[{0}]", "PDFFile"))
                        ' Observaciones11 to ImpuestosLocales are written without brackets. They
                        ' are separated by a leading comma and a trailing space.
                        InsertStm.Append(String.Format(",{0} ", "Observaciones11"))
                        InsertStm.Append(String.Format(",{0} ", "Observaciones12"))
                        InsertStm.Append(String.Format(",{0} ", "Observaciones13"))
                        InsertStm.Append(String.Format(",{0} ", "Observaciones14"))
                        InsertStm.Append(String.Format(",{0} ", "Observaciones15"))
                        InsertStm.Append(String.Format(",{0} ", "Observaciones16"))
                        InsertStm.Append(String.Format(",{0} ", "Observaciones17"))
                        InsertStm.Append(String.Format(",{0} ", "Observaciones18"))
                        InsertStm.Append(String.Format(",{0} ", "Observaciones19"))
                        InsertStm.Append(String.Format(",{0} ", "Observaciones20"))
                        InsertStm.Append(String.Format(",{0} ", "Observaciones21"))
                        InsertStm.Append(String.Format(",{0} ", "Observaciones22"))
                        InsertStm.Append(String.Format(",{0} ", "Observaciones23"))
                        InsertStm.Append(String.Format(",{0} ", "Observaciones24"))
                        InsertStm.Append(String.Format(",{0} ", "Observaciones25"))
                        InsertStm.Append(String.Format(",{0} ", "IDCliente"))
                        InsertStm.Append(String.Format(",{0} ", "ImpuestosLocales"))
                        ' The column list closes here and the values list opens in the same
                        ' string. The values below must follow exactly the same order.
                        InsertStm.Append(") values(")
                        ' Every value is wrapped in single quotes, including numeric ones. Text
                        ' fields go through Funciones.sqlEscape first, while numbers, the version
                        ' and the branch id are formatted as-is with String.Format.
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.TipoComprobante.Descripcion)))
                        ' Mirrors the column block at the Version "3.3"/"4.0" check. Version
                        ' itself is written raw here, and MontoCFDisRelacionados is not passed
                        ' through sqlEscape.
                        If .Version = "3.3" Or .Version = "4.0" Then
                            InsertStm.Append(String.Format("'{0}', ", .Version))
                            InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.TipoRelacionCFDIRelacionado)))
                            InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.UUIDCFDIRelacionado)))
                            InsertStm.Append(String.Format("'{0}', ", .MontoCFDisRelacionados))
                            InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.ResidenciaFiscal)))
                            InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.NumRegIdTrib)))
                            InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.UsoCFDI)))
                        End If

                        ' Mirrors the "4.0"-only column block, value for value, from Periodicidad
                        ' through Exportacion.
                        If .Version = "4.0" Then
                            InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Periodicidad)))
                            InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Meses)))
                            InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Anio)))
                            InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.RazonSocial)))
                            InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.RegimenFiscal)))
                            InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.FacAtrAdquirente)))
                            InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.RegimenFiscalReceptor)))
                            InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Exportacion)))
                        End If
                        ' These three values fill NoFacturaFolio, Serie and ClaveSucursal. The
                        ' branch value reads .Sucursal.Id, so Sucursal must be set on the
                        ' operation info.
                        InsertStm.Append(String.Format("'{0}', ", .FolioNumber))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.FolioSerie)))
                        ' The next value fills the Fecha column. Its source depends on the license
                        ' serial checked just below.
                        InsertStm.Append(String.Format("'{0}', ", .Sucursal.Id))
                        ' For one specific configured license serial, Fecha is taken from
                        ' FechaFolioFiscalOriginal instead of FechaFactura. Every other
                        ' installation uses FechaFactura.
                        If [GLOBAL].CONFIG.LicenseSerial = "PIV9-2060-1SJ0-0000" Then
                            ' Comparing a Date with Nothing in VB checks against the default Date
                            ' value. An unset date therefore falls back to the current local time,
                            ' formatted with the same pattern.
                            If .FechaFolioFiscalOriginal <> Nothing Then
                                InsertStm.Append(String.Format("'{0}', ", Format(.FechaFolioFiscalOriginal, "MM/dd/yyyy HH:mm:ss")))
                            Else
                                InsertStm.Append(String.Format("'{0}', ", Format(Date.Now, "MM/dd/yyyy HH:mm:ss")))
                            End If
                        Else
                            ' Fecha uses the month-first pattern MM/dd/yyyy HH:mm:ss with a
                            ' 24-hour clock, so the database must read the literal as
                            ' month/day/year for the value to be stored correctly.
                            If .FechaFactura <> Nothing Then
                                InsertStm.Append(String.Format("'{0}', ", Format(.FechaFactura, "MM/dd/yyyy HH:mm:ss")))
                            Else
                                InsertStm.Append(String.Format("'{0}', ", Format(Date.Now, "MM/dd/yyyy HH:mm:ss")))
                            End If
                        End If

                        ' The values from FormaDePago through FechaFolioFiscalOriginal line up
                        ' one-to-one with the 67 columns listed from FormaDePago to
                        ' FechaFolioFiscalOriginal.
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.FormaPago)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.CondicionesPago)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.MetodoPago)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.MotivoDescuento)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Moneda)))
                        ' Paridad fills TipoDeCambio. Like the other numeric fields, it is turned
                        ' into text by String.Format using the current culture and then sent
                        ' inside quotes.
                        InsertStm.Append(String.Format("'{0}', ", .Paridad))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.NumeroControl)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.NumeroOrden)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.NumeroRemision)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.ClaveCliente)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.Rfc)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.NombreComercial)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.RazonSocial)))
                        ' Receptor and its DomicilioFical must both be set, because each address
                        ' field is read through them with no null check.
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.Calle)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.noExterior)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.noInterior)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.Referencia)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.Colonia)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.Localidad)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.Municipio)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.Estado)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.Pais)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.DomicilioFical.CodigoPostal)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Receptor.Email)))
                        ' Only four EntregarA values are written: NombreComercial, RazonSocial,
                        ' street as the address, and state. EntregarA and its DomicilioFical must
                        ' also be set.
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.EntregarA.NombreComercial)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.EntregarA.RazonSocial)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.EntregarA.DomicilioFical.Calle)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.EntregarA.DomicilioFical.Estado)))
                        InsertStm.Append(String.Format("'{0}', ", .Subtotal))
                        InsertStm.Append(String.Format("'{0}', ", .DescuentoPorciento))
                        InsertStm.Append(String.Format("'{0}', ", .DescuentoImporte))
                        InsertStm.Append(String.Format("'{0}', ", .IvaRetenido))
                        InsertStm.Append(String.Format("'{0}', ", .IsrRetenido))
                        InsertStm.Append(String.Format("'{0}', ", .IepsPorciento))
                        InsertStm.Append(String.Format("'{0}', ", .IepsImporte))
                        InsertStm.Append(String.Format("'{0}', ", .TasaIva))
                        InsertStm.Append(String.Format("'{0}', ", .TotalIva))
                        InsertStm.Append(String.Format("'{0}', ", .ISHImporte))
                        InsertStm.Append(String.Format("'{0}', ", .ISHPorciento))
                        InsertStm.Append(String.Format("'{0}', ", .TotalImporte))
                        InsertStm.Append(String.Format("'{0}', ", .Estatus))
                        ' The boolean esEditable is stored as the quoted digit '1' for True or '0'
                        ' for False.
                        InsertStm.Append(String.Format("'{0}', ", IIf(.esEditable, 1, 0)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones1)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones2)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones3)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones4)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones5)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones6)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones7)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones8)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones9)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones10)))
                        InsertStm.Append(String.Format("'{0}', ", .ExtraNumerico1))
                        InsertStm.Append(String.Format("'{0}', ", .ExtraNumerico2))
                        InsertStm.Append(String.Format("'{0}', ", .ExtraNumerico3))
                        InsertStm.Append(String.Format("'{0}', ", .ExtraNumerico4))
                        InsertStm.Append(String.Format("'{0}', ", .ExtraNumerico5))
                        InsertStm.Append(String.Format("'{0}', ", .ExtraNumerico6))
                        InsertStm.Append(String.Format("'{0}', ", .ExtraNumerico7))
                        InsertStm.Append(String.Format("'{0}', ", .ExtraNumerico8))
                        InsertStm.Append(String.Format("'{0}', ", .ExtraNumerico9))
                        InsertStm.Append(String.Format("'{0}', ", .ExtraNumerico10))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.NumCtaPago)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.SerieFolioFiscalOriginal)))
                        InsertStm.Append(String.Format("'{0}', ", Funciones.sqlEscape(.FolioFiscalOriginal)))
                        InsertStm.Append(String.Format("'{0}', ", .MontoFolioFiscalOriginal))
                        ' FechaFolioFiscalOriginal becomes SQL NULL unless it is later than the
                        ' fixed cutoff date in this line, so an unset default Date is stored as
                        ' NULL. This value ends with ", " like its neighbours.
                        InsertStm.Append(IIf(.FechaFolioFiscalOriginal > New Date(1950, 1, 1), String.Format("'{0}', ", Format(.FechaFolioFiscalOriginal, "MM/dd/yyyy HH:mm:ss")), "NULL, "))
                        ' These fixed values start the generated-result columns: FacturakProcesado
                        ' and FacturakFolio are set to '0', and FacturakSerie and
                        ' FacturakSerieFolio are set to empty strings.
                        InsertStm.Append(String.Format("'{0}', ", 0))
                        InsertStm.Append(String.Format("'{0}', ", 0))
                        InsertStm.Append(String.Format("'{0}', ", ""))
                        InsertStm.Append(String.Format("'{0}', ", ""))
                        ' FacturakXml gets an empty string and no trailing comma, matching the
                        ' switch to leading commas in the column list. The next value, for
                        ' FacturakUUID, is also empty.
                        InsertStm.Append(String.Format("'{0}' ", ""))
                        InsertStm.Append(String.Format(",'{0}' ", ""))
                        ' FacturakFileNameTXT and the RFC column take caller data, and RFC is
                        ' filled from the issuer's RFC, RfcEmisor.
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.FacturakFileNameTXT)))
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.RfcEmisor)))
                        ' ERPProcesado always starts at '0', so each new header is inserted as not
                        ' yet handled on the ERP side.
                        InsertStm.Append(String.Format(",'{0}'", 0))
                        InsertStm.Append(String.Format(",'{0}'", Funciones.sqlEscape(.PDFFile)))
                        ' Observaciones11 to Observaciones25, IDCliente and ImpuestosLocales close
                        ' the values in the same order as their columns.
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones11)))
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones12)))
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones13)))
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones14)))
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones15)))
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones16)))
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones17)))
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones18)))
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones19)))
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones20)))
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones21)))
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones22)))
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones23)))
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones24)))
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.Observaciones25)))
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.IDCliente)))
                        InsertStm.Append(String.Format(",'{0}' ", Funciones.sqlEscape(.ImpuestosLocales)))
                        ' The statement ends with a semicolon, so the returned text can be joined
                        ' with other statements into a single batch.
                        InsertStm.Append(");")
                    End With
#End Region
#End Region
                    ' The whole statement is returned as one string. Nothing is run against the
                    ' database here.
                    Return InsertStm.ToString()
                Else
                    ' A null operation info is rejected here. The exception is then caught below
                    ' and returned to the caller under the method prefix.
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch exc As Exception
                ' As in the detail mapper, any failure, such as a null Receptor, Sucursal or
                ' EntregarA reached through the With block, is logged to the console. It is then
                ' rethrown as a plain Exception with only this prefixed message.
                Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInsertScript: {0}", exc.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


    End Class


End Namespace
