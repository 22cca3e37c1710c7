' Builds T-SQL as text for invoice records and runs the insert scripts against Me.ConnectionString
' through SqlHelper. Insert wraps the header insert, the detail inserts, the foreign-trade script
' from GetInsertCCEScript and an optional EDICARTAPORTE row into one transaction, and returns the
' new header id. InsertPago does the same for a list of payments, each with its document rows.
' GetUpdateHeaderScript only returns an update statement for an existing FacturaEncabezado row.
' GetTotalFactura reads a stored total. The builders and insert methods check for a Nothing
' argument first, and they rethrow any failure as a plain Exception whose message starts with the
' class and method name.
#Region " using statements "

#Region " Core "
Imports System.Text
#End Region

#Region " Application "
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Imports LORVAVEX.EVRERA.SystemFramework
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports ZCitricoCFDLib.Serializers
#End Region

#End Region

Namespace DataLayer.Interfaces


#Region " Clases "
    Partial Public Class CLS_GenericSQLInterfaseDAO


#Region " Variables "

#End Region

#Region " Metodos "

#Region " Comercio Exterior "
        Function GetInsertCCEScript(ByVal CCE As CLS_ComercioExteriorInfo) As String
            Try
                If CCE IsNot Nothing Then
                    Dim SBInsert As New System.Text.StringBuilder
                    With CCE
                        ' The column list is built first and the values list second. Both hold 52
                        ' entries in the same order, so adding, removing or moving a column means
                        ' making the matching change in the values section below.
                        SBInsert.Append(String.Format("Insert into FacturaComCCE ({0}", "Version"))
                        SBInsert.Append(String.Format(",{0}", "MotivoTraslado"))

                        SBInsert.Append(String.Format(",{0}", "TipoOperacion"))
                        SBInsert.Append(String.Format(",{0}", "ClaveDePedimento"))
                        SBInsert.Append(String.Format(",{0}", "CertificadoOrigen"))
                        SBInsert.Append(String.Format(",{0}", "NumCertificadoOrigen"))
                        SBInsert.Append(String.Format(",{0}", "NumeroExportadorConfiable"))
                        SBInsert.Append(String.Format(",{0}", "Incoterm"))
                        SBInsert.Append(String.Format(",{0}", "Subdivision"))
                        SBInsert.Append(String.Format(",{0}", "Observaciones"))
                        SBInsert.Append(String.Format(",{0}", "TipoCambioUSD"))
                        SBInsert.Append(String.Format(",{0}", "TotalUSD"))

                        SBInsert.Append(String.Format(",{0}", "EmisorCurp"))
                        SBInsert.Append(String.Format(",{0}", "CalleEmisor"))
                        SBInsert.Append(String.Format(",{0}", "NumeroExteriorEmisor"))
                        SBInsert.Append(String.Format(",{0}", "NumeroInteriorEmisor"))
                        SBInsert.Append(String.Format(",{0}", "ColoniaEmisor"))
                        SBInsert.Append(String.Format(",{0}", "LocalidadEmisor"))
                        SBInsert.Append(String.Format(",{0}", "ReferenciaEmisor"))
                        SBInsert.Append(String.Format(",{0}", "MunicipioEmisor"))
                        SBInsert.Append(String.Format(",{0}", "EstadoEmisor"))
                        SBInsert.Append(String.Format(",{0}", "PaisEmisor"))
                        SBInsert.Append(String.Format(",{0}", "CodigoPostalEmisor"))
                        SBInsert.Append(String.Format(",{0}", "PropietarioNumRegIdTrib"))
                        SBInsert.Append(String.Format(",{0}", "ResidenciaFiscal"))

                        SBInsert.Append(String.Format(",{0}", "ReceptorCurp"))
                        SBInsert.Append(String.Format(",{0}", "ReceptorNumRegIdTrib"))
                        SBInsert.Append(String.Format(",{0}", "CalleReceptor"))
                        SBInsert.Append(String.Format(",{0}", "NumeroExteriorReceptor"))
                        SBInsert.Append(String.Format(",{0}", "NumeroInteriorReceptor"))
                        SBInsert.Append(String.Format(",{0}", "ColoniaReceptor"))
                        SBInsert.Append(String.Format(",{0}", "LocalidadReceptor"))
                        SBInsert.Append(String.Format(",{0}", "ReferenciaReceptor"))
                        SBInsert.Append(String.Format(",{0}", "MunicipioReceptor"))
                        SBInsert.Append(String.Format(",{0}", "EstadoReceptor"))
                        SBInsert.Append(String.Format(",{0}", "PaisReceptor"))
                        SBInsert.Append(String.Format(",{0}", "CodigoPostalReceptor"))
                        SBInsert.Append(String.Format(",{0}", "DestinatarioNumRegIdTrib"))
                        SBInsert.Append(String.Format(",{0}", "Rfc"))
                        SBInsert.Append(String.Format(",{0}", "DestinatarioCurp"))
                        SBInsert.Append(String.Format(",{0}", "Nombre"))
                        SBInsert.Append(String.Format(",{0}", "Calle"))
                        SBInsert.Append(String.Format(",{0}", "NumeroExterior"))
                        SBInsert.Append(String.Format(",{0}", "NumeroInterior"))
                        SBInsert.Append(String.Format(",{0}", "Colonia"))
                        SBInsert.Append(String.Format(",{0}", "Localidad"))
                        SBInsert.Append(String.Format(",{0}", "Referencia"))
                        SBInsert.Append(String.Format(",{0}", "Municipio"))
                        SBInsert.Append(String.Format(",{0}", "Estado"))
                        SBInsert.Append(String.Format(",{0}", "Pais"))
                        SBInsert.Append(String.Format(",{0}", "CodigoPostal"))
                        SBInsert.Append(String.Format(",{0}", "IdEncabezado"))

                        ' Each value, including the numeric TipoCambioUSD and TotalUSD, is
                        ' converted to text, passed through sqlEscape and wrapped in single
                        ' quotes, so the database receives every column as a string literal.
                        SBInsert.Append(String.Format(") values ('{0}'", sqlEscape(Convert.ToString(.Version))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.MotivoTraslado))))

                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.TipoOperacion))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.ClaveDePedimento))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.CertificadoOrigen))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.NumCertificadoOrigen))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.NumeroExportadorConfiable))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Incoterm))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Subdivision))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Observaciones))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.TipoCambioUSD))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.TotalUSD))))

                        ' The emisor values fill the EmisorCurp and *Emisor address columns, in
                        ' the same order as the column names listed above.
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Emisor.Curp))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Emisor.Domicilio.Calle))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Emisor.Domicilio.NumeroExterior))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Emisor.Domicilio.NumeroInterior))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Emisor.Domicilio.Colonia))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Emisor.Domicilio.Localidad))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Emisor.Domicilio.Referencia))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Emisor.Domicilio.Municipio))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Emisor.Domicilio.Estado))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Emisor.Domicilio.Pais))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Emisor.Domicilio.CodigoPostal))))
                        ' Propietario supplies only the PropietarioNumRegIdTrib and
                        ' ResidenciaFiscal columns.
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Propietario.NumRegIdTrib))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Propietario.ResidenciaFiscal))))


                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Receptor.Curp))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Receptor.NumRegIdTrib))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Receptor.Domicilio.Calle))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Receptor.Domicilio.NumeroExterior))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Receptor.Domicilio.NumeroInterior))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Receptor.Domicilio.Colonia))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Receptor.Domicilio.Localidad))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Receptor.Domicilio.Referencia))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Receptor.Domicilio.Municipio))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Receptor.Domicilio.Estado))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Receptor.Domicilio.Pais))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Receptor.Domicilio.CodigoPostal))))
                        ' From here the destinatario fills the unprefixed columns (Rfc, Nombre,
                        ' Calle through CodigoPostal), after DestinatarioNumRegIdTrib and
                        ' DestinatarioCurp.
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Destinatario.NumRegIdTrib))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Destinatario.Rfc))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Destinatario.Curp))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Destinatario.Nombre))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Destinatario.Domicilio.Calle))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Destinatario.Domicilio.NumeroExterior))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Destinatario.Domicilio.NumeroInterior))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Destinatario.Domicilio.Colonia))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Destinatario.Domicilio.Localidad))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Destinatario.Domicilio.Referencia))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Destinatario.Domicilio.Municipio))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Destinatario.Domicilio.Estado))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Destinatario.Domicilio.Pais))))
                        SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(.Destinatario.Domicilio.CodigoPostal))))
                        ' IdEncabezado is written as the variable name rather than a value, so SQL
                        ' Server resolves it when the whole script runs.
                        SBInsert.Append(",@IdEncabezado")
                        SBInsert.Append(")")

                        ' Each goods item adds another insert statement to the same text. They are
                        ' separated only by a leading space, which T-SQL accepts as a statement
                        ' boundary. An empty Mercancias list leaves just the header insert.
                        For Each det As CLS_Mercancia In .Mercancias
                            SBInsert.Append(String.Format(" Insert into FacturaComCCEDet ({0}", "NoIdentificacion"))
                            SBInsert.Append(String.Format(",{0}", "FraccionArancelaria"))
                            SBInsert.Append(String.Format(",{0}", "CantidadAduana"))
                            SBInsert.Append(String.Format(",{0}", "UnidadAduana"))
                            SBInsert.Append(String.Format(",{0}", "ValorUnitarioAduana"))
                            SBInsert.Append(String.Format(",{0}", "ValorDolares"))
                            SBInsert.Append(String.Format(",{0}", "Marca"))
                            SBInsert.Append(String.Format(",{0}", "Modelo"))
                            SBInsert.Append(String.Format(",{0}", "SubModelo"))
                            SBInsert.Append(String.Format(",{0}", "NumeroSerie"))
                            SBInsert.Append(String.Format(",{0}", "IdEncabezado"))
                            SBInsert.Append(String.Format(") values ('{0}'", sqlEscape(Convert.ToString(det.NoIdentificacion))))
                            SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(det.FraccionArancelaria))))
                            SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(det.CantidadAduana))))
                            SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(det.UnidadAduana))))
                            SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(det.ValorUnitarioAduana))))
                            SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(det.ValorDolares))))
                            ' Only the first entry of DescripcionesEspecificas is stored; any
                            ' further entries are not written. With no list, or an empty one, the
                            ' four brand, model, sub-model and serial columns receive the
                            ' converted form of Nothing.
                            Dim hasDesc As Boolean = det.DescripcionesEspecificas IsNot Nothing AndAlso det.DescripcionesEspecificas.Count > 0
                            SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(If(hasDesc, det.DescripcionesEspecificas(0).Marca, Nothing)))))
                            SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(If(hasDesc, det.DescripcionesEspecificas(0).Modelo, Nothing)))))
                            SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(If(hasDesc, det.DescripcionesEspecificas(0).SubModelo, Nothing)))))
                            SBInsert.Append(String.Format(",'{0}'", sqlEscape(Convert.ToString(If(hasDesc, det.DescripcionesEspecificas(0).NumeroSerie, Nothing)))))
                            SBInsert.Append(",@IdEncabezado")
                            SBInsert.Append(")")
                        Next

                    End With
                    ' Only the text is returned; running it and supplying @IdEncabezado are left
                    ' to the caller.
                    Return SBInsert.ToString


                Else
                    ' This exception is caught by the handler below in the same method, so the
                    ' caller sees "CLS_GenericSQLInterfaseDAO.GetInsertCCEScript: " followed by
                    ' this text.
                    Throw New Exception("No recibí los parámetros necesarios ejecutar esta función.")
                End If
            Catch ex As Exception
                ' Every failure is logged to the console and replaced by a new plain Exception
                ' that carries only the prefixed message, so the original exception type and inner
                ' details are not passed on.
                Dim Mensaje As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInsertCCEScript: {0}", ex.Message)
                Console.WriteLine(Mensaje)
                Throw New Exception(Mensaje)
            End Try
        End Function

#End Region


        ''' <summary>
        ''' Returns an update statement that overwrites the header columns of the FacturaEncabezado
        ''' row whose id equals SQLOperationInfo.Id. It does not run the statement. Text values go
        ''' through sqlEscape; numeric values and ids are formatted directly into quoted literals.
        ''' Three columns are written only when the m_EncabezadoSchema field is set and contains
        ''' them, so the same code serves tables with or without those columns. Receptor, EntregarA
        ''' and their DomicilioFical, Sucursal and TipoComprobante must be non-null, because they
        ''' are dereferenced directly.
        ''' </summary>
        Public Function GetUpdateHeaderScript(ByVal SQLOperationInfo As CLS_InterfaseGenericOperationInfo) As String

            Try

                If SQLOperationInfo IsNot Nothing Then

                    Dim SBInsert As New System.Text.StringBuilder

                    With SQLOperationInfo
                        SBInsert.Append("update FacturaEncabezado set ")

                        ' TipoDocumento is "F" only when the receipt type is TypeCFD.Ingreso;
                        ' every other type is stored as "CR".
                        SBInsert.Append(String.Format("{0} = '{1}', ", "TipoDocumento", IIf(.TipoComprobante.TipoCfd = TypeCFD.Ingreso, "F", "CR")))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "NoFacturaFolio", .FolioNumber))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "Serie", sqlEscape(.FolioSerie)))
                        ' ClaveSucursal takes the branch object's Id, not a name, and is not
                        ' escaped.
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ClaveSucursal", .Sucursal.Id))

                        ' The date is written month first with a 24-hour clock, so the database
                        ' must read the literal in month/day/year order to store the intended
                        ' date.
                        SBInsert.Append(String.Format("{0} = '{1}', ", "Fecha", Format(.InvoiceDate, "MM/dd/yyyy HH:mm:ss")))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "FormaDePago", sqlEscape(.FormaPago)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "CondicionesDePago", sqlEscape(.CondicionesPago)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "MetodoDePago", sqlEscape(.MetodoPago)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "MotivoDeDescuento", sqlEscape(.MotivoDescuento)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "Moneda", sqlEscape(.Moneda)))
                        ' Paridad and the amounts below are formatted by String.Format and quoted
                        ' without sqlEscape, leaving the database to convert the text to its
                        ' numeric columns.
                        SBInsert.Append(String.Format("{0} = '{1}', ", "TipoDeCambio", .Paridad))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "NoDeControl", sqlEscape(.NumeroControl)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "NoDeOrden", sqlEscape(.NumeroOrden)))
                        ' CStr turns NumeroRemision into text before escaping, because the column
                        ' is filled like the other text fields.
                        SBInsert.Append(String.Format("{0} = '{1}', ", "NoDeRemision", sqlEscape(CStr(.NumeroRemision))))

                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorClave", sqlEscape(.Receptor.ClaveProveedor)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorRFC", sqlEscape(.Receptor.Rfc)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorNombreComercial", sqlEscape(.Receptor.NombreComercial)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorRazonSocial", sqlEscape(.Receptor.RazonSocial)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorCalle", sqlEscape(.Receptor.DomicilioFical.Calle)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorNoExterior", sqlEscape(.Receptor.DomicilioFical.noExterior)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorNoInterior", sqlEscape(.Receptor.DomicilioFical.noInterior)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorReferencia", sqlEscape(.Receptor.DomicilioFical.Referencia)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorColonia", sqlEscape(.Receptor.DomicilioFical.Colonia)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorLocalidad", sqlEscape(.Receptor.DomicilioFical.Localidad)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorMunicipio", sqlEscape(.Receptor.DomicilioFical.Municipio)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorEstado", sqlEscape(.Receptor.DomicilioFical.Estado)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorPais", sqlEscape(.Receptor.DomicilioFical.Pais)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorCodigoPostal", sqlEscape(.Receptor.DomicilioFical.CodigoPostal)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorEmail", sqlEscape(.Receptor.Email)))

                        ' The delivery party contributes only four columns: name, legal name,
                        ' street as the address, and state.
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorEntregarANombre", sqlEscape(.EntregarA.NombreComercial)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorEntregarARazonSocial", sqlEscape(.EntregarA.RazonSocial)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorEntregarADireccion", sqlEscape(.EntregarA.DomicilioFical.Calle)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ReceptorEntregarAEstado", sqlEscape(.EntregarA.DomicilioFical.Estado)))

                        SBInsert.Append(String.Format("{0} = '{1}', ", "SubTotal", .Subtotal))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "DescuentoPorcentaje", .DescuentoPorciento))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "DescuentoImporte", .DescuentoImporte))

                        ' The IEPS columns are added only when the schema is known and has them.
                        ' With m_EncabezadoSchema set to Nothing they are left out entirely and
                        ' keep their stored values.
                        If m_EncabezadoSchema IsNot Nothing AndAlso m_EncabezadoSchema.Columns.Contains("IepsImporte") Then
                            SBInsert.Append(String.Format("{0} = '{1}', ", "IepsImporte", .IepsImporte))
                        End If

                        If m_EncabezadoSchema IsNot Nothing AndAlso m_EncabezadoSchema.Columns.Contains("IepsPorcentaje") Then
                            SBInsert.Append(String.Format("{0} = '{1}', ", "IepsPorcentaje", .IepsPorciento))
                        End If

                        ' These assignments come after the optional ones and before the final
                        ' column. Because every optional fragment ends in a comma, the statement
                        ' stays well formed whichever optional columns are present.
                        SBInsert.Append(String.Format("{0} = '{1}', ", "IvaRetenido", .IvaRetenido))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "IsrRetenido", .IsrRetenido))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "IvaPorcentaje", .TasaIva))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "IvaImporte", .TotalIva))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "IshImporte", .ISHImporte))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "IshPorcentaje", .ISHPorciento))

                        SBInsert.Append(String.Format("{0} = '{1}', ", "TotalFactura", .TotalImporte))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "Estatus", .Estatus))

                        ' esEditable follows the same rule as the IEPS columns: it is written only
                        ' when the loaded schema lists it.
                        If m_EncabezadoSchema IsNot Nothing AndAlso m_EncabezadoSchema.Columns.Contains("esEditable") Then
                            SBInsert.Append(String.Format("{0} = '{1}', ", "esEditable", .esEditable))
                        End If

                        SBInsert.Append(String.Format("{0} = '{1}', ", "Observaciones1", sqlEscape(.Observaciones1)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "Observaciones2", sqlEscape(.Observaciones2)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "Observaciones3", sqlEscape(.Observaciones3)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "Observaciones4", sqlEscape(.Observaciones4)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "Observaciones5", sqlEscape(.Observaciones5)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "Observaciones6", sqlEscape(.Observaciones6)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "Observaciones7", sqlEscape(.Observaciones7)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "Observaciones8", sqlEscape(.Observaciones8)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "Observaciones9", sqlEscape(.Observaciones9)))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "Observaciones10", sqlEscape(.Observaciones10)))

                        SBInsert.Append(String.Format("{0} = '{1}', ", "ExtraNumerico1", .ExtraNumerico1))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ExtraNumerico2", .ExtraNumerico2))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ExtraNumerico3", .ExtraNumerico3))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ExtraNumerico4", .ExtraNumerico4))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ExtraNumerico5", .ExtraNumerico5))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ExtraNumerico6", .ExtraNumerico6))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ExtraNumerico7", .ExtraNumerico7))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ExtraNumerico8", .ExtraNumerico8))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ExtraNumerico9", .ExtraNumerico9))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "ExtraNumerico10", .ExtraNumerico10))

                        SBInsert.Append(String.Format("{0} = '{1}', ", "NumCtaPago", sqlEscape(Convert.ToString(.NumCtaPago))))

                        SBInsert.Append(String.Format("{0} = '{1}', ", "SerieFolioFiscalOriginal", sqlEscape(Convert.ToString(.SerieFolioFiscalOriginal))))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "FolioFiscalOriginal", sqlEscape(Convert.ToString(.FolioFiscalOriginal))))
                        SBInsert.Append(String.Format("{0} = '{1}', ", "MontoFolioFiscalOriginal", sqlEscape(Convert.ToString(.MontoFolioFiscalOriginal))))
                        ' The last assignment has no trailing comma, because the where clause
                        ' follows it directly. Any column added after it must move the comma
                        ' accordingly.
                        SBInsert.Append(String.Format("{0} = '{1}' ", "FechaFolioFiscalOriginal", sqlEscape(Convert.ToString(.FechaFolioFiscalOriginal))))

                        ' The id is inserted unquoted, so the update affects only the row whose
                        ' numeric id matches, or none if no row has it.
                        SBInsert.Append(String.Format("where {0} = {1}", "id", SQLOperationInfo.Id))

                    End With

                    Return SBInsert.ToString

                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If

            Catch ex As Exception
                ' Failures are logged and rethrown as a plain Exception carrying only this
                ' prefixed message.
                Dim Mensaje As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInsertScript: {0}", ex.Message)
                Console.WriteLine(Mensaje)
                Throw New Exception(Mensaje)
            End Try


        End Function

        ''' <summary>
        ''' Inserts one invoice with its details, optional foreign-trade data and optional
        ''' EDICARTAPORTE XML, all in one server-side transaction, and returns the new header id
        ''' selected at the end of the script. The input is rejected when Detalle is Nothing, or
        ''' when Detalle is empty and EDICPXML is blank. So an invoice with no detail rows is
        ''' accepted only if it carries XML.
        ''' </summary>
        Function Insert(ByVal SQLOperationInfo As CLS_InterfaseGenericOperationInfo) As Integer
            Try
                If SQLOperationInfo IsNot Nothing Then
                    'Validar que la factura tenga detalle
                    If SQLOperationInfo.Detalle Is Nothing OrElse (SQLOperationInfo.Detalle.Count <= 0 AndAlso String.IsNullOrWhiteSpace(SQLOperationInfo.EDICPXML)) Then
                        Throw New Exception("La factura que se intenta insertar no contiene detalles.")
                    End If
                    Dim SBInsert As New System.Text.StringBuilder
                    ' With xact_abort on, a runtime error in any statement rolls back the whole
                    ' transaction and ends the batch, so a partly inserted invoice is not
                    ' committed.
                    SBInsert.AppendLine("set xact_abort on;")
                    SBInsert.AppendLine("begin tran;")
                    ' The header insert must come first, because the identity value it generates
                    ' becomes the key that every later statement in the script refers to.
                    SBInsert.AppendLine(Me.GetInsertHeaderScript(SQLOperationInfo))
                    ' @@error reflects only the statement just before it, so this check covers the
                    ' header insert alone.
                    SBInsert.AppendLine("if @@error > 0")
                    SBInsert.AppendLine("rollback tran;")
                    SBInsert.AppendLine("declare @IdEncabezado bigint;")
                    ' @@Identity holds the last identity value created in the session. It is read
                    ' immediately after the header insert, before any detail insert can generate a
                    ' newer one.
                    SBInsert.AppendLine("set @IdEncabezado = @@Identity;")

                    ' Nothing entries are skipped, but positions still come from the loop index. A
                    ' Detalle of three items with the middle one Nothing produces rows numbered 1
                    ' and 3.
                    For i As Integer = 0 To SQLOperationInfo.Detalle.Count - 1
                        If SQLOperationInfo.Detalle(i) IsNot Nothing Then
                            ' The third argument is True only when Version is exactly the string
                            ' "4.0", and that choice is passed on to the detail builder.
                            SBInsert.AppendLine(GetInsertDetailScript(SQLOperationInfo.Detalle(i), (i + 1), SQLOperationInfo.Version.Equals("4.0")))
                        End If
                    Next

                    ' Only the first element of the CCE list is written. Any further elements are
                    ' ignored, and a Nothing first element means no foreign-trade rows at all.
                    If SQLOperationInfo.CCE IsNot Nothing AndAlso SQLOperationInfo.CCE.Count > 0 AndAlso SQLOperationInfo.CCE(0) IsNot Nothing Then
                        SBInsert.AppendLine(Me.GetInsertCCEScript(SQLOperationInfo.CCE(0)))
                    End If

                    ' This check sees only the last statement emitted by the detail or CCE block;
                    ' failures earlier in those blocks are handled by the xact_abort setting.
                    SBInsert.AppendLine("if @@error > 0")
                    SBInsert.AppendLine("rollback tran;")

                    ' The XML row is linked to the same header through @IdEncabezado and stores
                    ' the control number with the trimmed XML text.
                    If Not String.IsNullOrWhiteSpace(SQLOperationInfo.EDICPXML) Then
                        SBInsert.AppendLine(String.Format("Insert Into EDICARTAPORTE(EncabezadoID,NoDeControl,EDICPXML) values (@IdEncabezado,'{0}','{1}');", sqlEscape(SQLOperationInfo.NumeroControl), sqlEscape(SQLOperationInfo.EDICPXML.Trim)))
                        SBInsert.AppendLine("if @@error > 0")
                        SBInsert.AppendLine("rollback tran;")
                    End If

                    ' The final select returns the header id as the batch's single scalar result,
                    ' and ExecuteScalar passes it back. The value is converted to this function's
                    ' Integer return type.
                    SBInsert.AppendLine("commit tran;")
                    SBInsert.AppendLine("select @IdEncabezado;")

                    Return SqlHelper.ExecuteScalar(SBInsert.ToString, Me.ConnectionString)

                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If

            Catch ex As Exception
                Dim Mensaje As String = String.Format("CLS_GenericSQLInterfaseDAO.Insert: {0}", ex.Message)
                Console.WriteLine(Mensaje)
                Throw New Exception(Mensaje)
            End Try

        End Function


        ''' <summary>
        ''' Returns TotalAPagar for the invoice with this UUID in the header table for the given
        ''' series, counting only rows marked IsGenerated = 1 with NUM_DOC above zero. It returns 0
        ''' when no such row exists, so a missing invoice and a zero total look the same to the
        ''' caller. Unlike the other methods here, errors are not wrapped and reach the caller as
        ''' thrown.
        ''' </summary>
        Function GetTotalFactura(ByVal UUID As String, ByVal serie As String) As Double
            Dim Maestra As New CLS_MAESTRA
            Maestra.ConnectionString = Me.ConnectionString
            ' The lookup key puts the series between fixed text: series "A" gives "eFact_SA09".
            ' CLS_MAESTRA.GetHeaderTableName then turns that key into the table name used in the
            ' query.
            Dim facturaGenerateCFD = String.Format("eFact_S{0}09", serie)
            Dim facturaTableName As String = Maestra.GetHeaderTableName(facturaGenerateCFD)
            Dim Sql As String = String.Format("Select TotalAPagar from {0} where UUID = '{1}' And IsGenerated = 1 and NUM_DOC > 0", facturaTableName, sqlEscape(UUID))
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Sql, ConnectionString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' Only the first matching row is read, so if several generated rows share a UUID,
                ' which total is returned depends on the row order the query yields.
                Return CDbl(dt.Rows(0).Item("TotalAPagar"))
            Else
                Return 0
            End If
        End Function

#Region " Complemento Pago "
        ''' <summary>
        ''' Inserts a batch of payments and their related documents in one transaction and returns
        ''' the header id of the last payment in the list. Every payment is validated before any SQL
        ''' is built, so one payment without documents rejects the whole batch.
        ''' </summary>
        Function InsertPago(ByVal SQLOperationInfo As List(Of CLS_InterphasePago)) As Integer
            Try
                If SQLOperationInfo IsNot Nothing Then

                    'Validar que la factura tenga detalle
                    For Each pago In SQLOperationInfo
                        ' A payment whose Documentos is Nothing or empty fails validation. A
                        ' Nothing payment in the list makes the property access itself throw;
                        ' either way the catch below wraps the error.
                        If pago.Documentos Is Nothing OrElse pago.Documentos.Count <= 0 Then
                            Throw New Exception("El pago que se intenta insertar no contiene detalles.")
                        End If
                    Next

                    Dim SBInsert As New System.Text.StringBuilder
                    ' As in Insert, xact_abort makes any runtime error roll back all payments in
                    ' the batch together.
                    SBInsert.AppendLine("set xact_abort on;")
                    SBInsert.AppendLine("begin tran;")
                    ' The variable is declared once for the whole batch and reassigned per
                    ' payment, so at any point in the script it holds the id of the most recent
                    ' payment header.
                    SBInsert.AppendLine("declare @IDEncabezado bigint;")

                    For Each pago In SQLOperationInfo
                        SBInsert.AppendLine(Me.GetInsertHeaderScriptPago(pago))
                        SBInsert.AppendLine("if @@error > 0")
                        SBInsert.AppendLine("rollback tran;")
                        ' The identity is captured right after each payment header insert, before
                        ' that payment's document rows are emitted.
                        SBInsert.AppendLine("set @IDEncabezado = @@Identity;")

                        ' Nothing documents are skipped; the rest are written in list order after
                        ' their payment header.
                        For i As Integer = 0 To pago.Documentos.Count - 1
                            If pago.Documentos(i) IsNot Nothing Then
                                SBInsert.AppendLine(GetInsertDetailScriptPago(pago.Documentos(i)))
                            End If
                        Next
                        SBInsert.AppendLine("if @@error > 0")
                        SBInsert.AppendLine("rollback tran;")
                    Next

                    ' A single commit covers every payment. An empty list passes validation and
                    ' yields a script that contains no inserts.
                    SBInsert.AppendLine("commit tran;")
                    ' Only the last payment's header id is returned. For a list of three payments
                    ' the caller receives the id of the third.
                    SBInsert.AppendLine("select @IDEncabezado;")

                    Return SqlHelper.ExecuteScalar(SBInsert.ToString, Me.ConnectionString)

                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                ' Errors are logged to the console and rethrown as a plain Exception with this
                ' method's prefix.
                Dim Mensaje As String = String.Format("CLS_GenericSQLInterfaseDAO.InsertPago: {0}", ex.Message)
                Console.WriteLine(Mensaje)
                Throw New Exception(Mensaje)
            End Try
        End Function

#End Region


#End Region

    End Class
#End Region

End Namespace
