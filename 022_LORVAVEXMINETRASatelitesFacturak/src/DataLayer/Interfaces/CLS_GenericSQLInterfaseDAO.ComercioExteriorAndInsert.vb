' Builds T-SQL text for the generic interface tables, with values embedded as quoted literals
' after their single quotes are doubled. Insert assembles one transaction from several pieces: the
' header insert from GetInsertHeaderScript, @IdEncabezado taken from @@Identity, one detail insert
' per line, the foreign-trade (CCE) header and goods rows, and an optional carta porte XML row. It
' then returns the new header id. InsertPago builds the same kind of batch for a list of payments.
' GetUpdateHeaderScript only returns an update script, and its optional columns depend on
' m_EncabezadoSchema. GetTotalFactura reads a total from a header book named after the series.
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Empresarial
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Funciones


Namespace DataLayer.Interfaces
Partial Public Class CLS_GenericSQLInterfaseDAO

#Region "Funciones miembro de Comercio Exterior"
    ''' <summary>
    ''' Genera el script required para la inserción de la parte de CCE
    ''' </summary>
    Public Function GetInsertCCEScript(ByVal CCE As CLS_ComercioExteriorInfo) As String
        ' Any exception, including the null-argument one below, is written to the console and
        ' rethrown as a plain Exception whose message starts with the method name.
        Try
            ' A null CCE goes straight to the throw in the Else branch.
            If CCE Is Nothing = False Then
                Dim sb As New System.Text.StringBuilder()
                With CCE
                    ' The column list is written first, in the same order as the values below.
                    ' Adding a column therefore means adding its value at the same position.
                    sb.Append(String.Format("Insert into FacturaComCCE ({0}", "Version"))
                    sb.Append(String.Format(",{0}", "MotivoTraslado"))
                    sb.Append(String.Format(",{0}", "TipoOperacion"))
                    sb.Append(String.Format(",{0}", "ClaveDePedimento"))
                    sb.Append(String.Format(",{0}", "CertificadoOrigen"))
                    sb.Append(String.Format(",{0}", "NumCertificadoOrigen"))
                    sb.Append(String.Format(",{0}", "NumeroExportadorConfiable"))
                    sb.Append(String.Format(",{0}", "Incoterm"))
                    sb.Append(String.Format(",{0}", "Subdivision"))
                    sb.Append(String.Format(",{0}", "Observaciones"))
                    sb.Append(String.Format(",{0}", "TipoCambioUSD"))
                    sb.Append(String.Format(",{0}", "TotalUSD"))

                    sb.Append(String.Format(",{0}", "EmisorCurp"))
                    sb.Append(String.Format(",{0}", "CalleEmisor"))
                    sb.Append(String.Format(",{0}", "NumeroExteriorEmisor"))
                    sb.Append(String.Format(",{0}", "NumeroInteriorEmisor"))
                    sb.Append(String.Format(",{0}", "ColoniaEmisor"))
                    sb.Append(String.Format(",{0}", "LocalidadEmisor"))
                    sb.Append(String.Format(",{0}", "ReferenciaEmisor"))
                    sb.Append(String.Format(",{0}", "MunicipioEmisor"))
                    sb.Append(String.Format(",{0}", "EstadoEmisor"))
                    sb.Append(String.Format(",{0}", "PaisEmisor"))
                    sb.Append(String.Format(",{0}", "CodigoPostalEmisor"))

                    sb.Append(String.Format(",{0}", "PropietarioNumRegIdTrib"))
                    sb.Append(String.Format(",{0}", "ResidenciaFiscal"))

                    sb.Append(String.Format(",{0}", "ReceptorCurp"))
                    sb.Append(String.Format(",{0}", "ReceptorNumRegIdTrib"))
                    sb.Append(String.Format(",{0}", "CalleReceptor"))
                    sb.Append(String.Format(",{0}", "NumeroExteriorReceptor"))
                    sb.Append(String.Format(",{0}", "NumeroInteriorReceptor"))
                    sb.Append(String.Format(",{0}", "ColoniaReceptor"))
                    sb.Append(String.Format(",{0}", "LocalidadReceptor"))
                    sb.Append(String.Format(",{0}", "ReferenciaReceptor"))
                    sb.Append(String.Format(",{0}", "MunicipioReceptor"))
                    sb.Append(String.Format(",{0}", "EstadoReceptor"))
                    sb.Append(String.Format(",{0}", "PaisReceptor"))
                    sb.Append(String.Format(",{0}", "CodigoPostalReceptor"))

                    sb.Append(String.Format(",{0}", "DestinatarioNumRegIdTrib"))
                    sb.Append(String.Format(",{0}", "Rfc"))
                    sb.Append(String.Format(",{0}", "DestinatarioCurp"))
                    sb.Append(String.Format(",{0}", "Nombre"))
                    sb.Append(String.Format(",{0}", "Calle"))
                    sb.Append(String.Format(",{0}", "NumeroExterior"))
                    sb.Append(String.Format(",{0}", "NumeroInterior"))
                    sb.Append(String.Format(",{0}", "Colonia"))
                    sb.Append(String.Format(",{0}", "Localidad"))
                    sb.Append(String.Format(",{0}", "Referencia"))
                    sb.Append(String.Format(",{0}", "Municipio"))
                    sb.Append(String.Format(",{0}", "Estado"))
                    sb.Append(String.Format(",{0}", "Pais"))
                    sb.Append(String.Format(",{0}", "CodigoPostal"))

                    ' IdEncabezado is the last column, and it receives @IdEncabezado.
                    sb.Append(String.Format(",{0}", "IdEncabezado"))

                    ' Every value is quoted as text, including TipoCambioUSD and TotalUSD, so SQL
                    ' Server converts them to the column types. Through SqlLiteral, a null value
                    ' becomes '' and a number is written in the current culture's format.
                    sb.Append(String.Format(") values ('{0}'", SqlLiteral(.Version)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.MotivoTraslado)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.TipoOperacion)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.ClaveDePedimento)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.CertificadoOrigen)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.NumCertificadoOrigen)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.NumeroExportadorConfiable)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Incoterm)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Subdivision)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Observaciones)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.TipoCambioUSD)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.TotalUSD)))

                    ' Emisor and its Domicilio must not be Nothing, because reading their members
                    ' would throw and land in the catch block.
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Emisor.Curp)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Emisor.Domicilio.Calle)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Emisor.Domicilio.NumeroExterior)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Emisor.Domicilio.NumeroInterior)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Emisor.Domicilio.Colonia)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Emisor.Domicilio.Localidad)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Emisor.Domicilio.Referencia)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Emisor.Domicilio.Municipio)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Emisor.Domicilio.Estado)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Emisor.Domicilio.Pais)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Emisor.Domicilio.CodigoPostal)))

                    ' The same holds for Propietario, Receptor and Destinatario with their
                    ' Domicilio objects.
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Propietario.NumRegIdTrib)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Propietario.ResidenciaFiscal)))

                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Receptor.Curp)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Receptor.NumRegIdTrib)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Receptor.Domicilio.Calle)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Receptor.Domicilio.NumeroExterior)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Receptor.Domicilio.NumeroInterior)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Receptor.Domicilio.Colonia)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Receptor.Domicilio.Localidad)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Receptor.Domicilio.Referencia)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Receptor.Domicilio.Municipio)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Receptor.Domicilio.Estado)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Receptor.Domicilio.Pais)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Receptor.Domicilio.CodigoPostal)))

                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Destinatario.NumRegIdTrib)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Destinatario.Rfc)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Destinatario.Curp)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Destinatario.Nombre)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Destinatario.Domicilio.Calle)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Destinatario.Domicilio.NumeroExterior)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Destinatario.Domicilio.NumeroInterior)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Destinatario.Domicilio.Colonia)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Destinatario.Domicilio.Localidad)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Destinatario.Domicilio.Referencia)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Destinatario.Domicilio.Municipio)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Destinatario.Domicilio.Estado)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Destinatario.Domicilio.Pais)))
                    sb.Append(String.Format(",'{0}'", SqlLiteral(.Destinatario.Domicilio.CodigoPostal)))

                    ' @IdEncabezado is not declared in this script, so it only runs inside a batch
                    ' that declares and sets it, as Insert does.
                    sb.Append(",@IdEncabezado")
                    sb.Append(")")

                    ' One FacturaComCCEDet insert per goods line, all tied to the same header id.
                    ' Each statement starts with a space so that it is separated from the previous
                    ' one.
                    For Each m As CLS_Mercancia In .Mercancias
                        sb.Append(String.Format(" Insert into FacturaComCCEDet ({0}", "NoIdentificacion"))
                        sb.Append(String.Format(",{0}", "FraccionArancelaria"))
                        sb.Append(String.Format(",{0}", "CantidadAduana"))
                        sb.Append(String.Format(",{0}", "UnidadAduana"))
                        sb.Append(String.Format(",{0}", "ValorUnitarioAduana"))
                        sb.Append(String.Format(",{0}", "ValorDolares"))
                        sb.Append(String.Format(",{0}", "Marca"))
                        sb.Append(String.Format(",{0}", "Modelo"))
                        sb.Append(String.Format(",{0}", "SubModelo"))
                        sb.Append(String.Format(",{0}", "NumeroSerie"))

                        sb.Append(String.Format(",{0}", "IdEncabezado"))
                        sb.Append(String.Format(") values ('{0}'", SqlLiteral(m.NoIdentificacion)))
                        sb.Append(String.Format(",'{0}'", SqlLiteral(m.FraccionArancelaria)))
                        sb.Append(String.Format(",'{0}'", SqlLiteral(m.CantidadAduana)))
                        sb.Append(String.Format(",'{0}'", SqlLiteral(m.UnidadAduana)))
                        sb.Append(String.Format(",'{0}'", SqlLiteral(m.ValorUnitarioAduana)))
                        sb.Append(String.Format(",'{0}'", SqlLiteral(m.ValorDolares)))
                        ' Only the first DescripcionesEspecificas entry is stored. For example,
                        ' goods with two descriptions keep only the first one's Marca, Modelo,
                        ' SubModelo and NumeroSerie. With no entries, the four columns get ''.
                        sb.Append(String.Format(",'{0}'", SqlLiteral(If(m.DescripcionesEspecificas IsNot Nothing AndAlso m.DescripcionesEspecificas.Count > 0, m.DescripcionesEspecificas.Item(0).Marca, Nothing))))
                        sb.Append(String.Format(",'{0}'", SqlLiteral(If(m.DescripcionesEspecificas IsNot Nothing AndAlso m.DescripcionesEspecificas.Count > 0, m.DescripcionesEspecificas.Item(0).Modelo, Nothing))))
                        sb.Append(String.Format(",'{0}'", SqlLiteral(If(m.DescripcionesEspecificas IsNot Nothing AndAlso m.DescripcionesEspecificas.Count > 0, m.DescripcionesEspecificas.Item(0).SubModelo, Nothing))))
                        sb.Append(String.Format(",'{0}'", SqlLiteral(If(m.DescripcionesEspecificas IsNot Nothing AndAlso m.DescripcionesEspecificas.Count > 0, m.DescripcionesEspecificas.Item(0).NumeroSerie, Nothing))))
                        sb.Append(",@IdEncabezado")
                        sb.Append(")")
                    Next
                End With
                ' The script is only returned; Insert runs it as part of its own batch.
                Return sb.ToString()
            Else
                Throw New System.Exception("No recibí los parámetros necesarios ejecutar esta función.")
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInsertCCEScript: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New System.Exception(Message)
        End Try

    End Function

    ''' <summary>
    ''' Doubles single quotes so that the value can sit inside a quoted literal; it's becomes it''s.
    ''' A null value gives "", because Convert.ToString returns an empty string for a null object.
    ''' </summary>
    Private Function SqlLiteral(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

#End Region


    ''' <summary>
    ''' Builds a single update of FacturaEncabezado for the row whose id is SQLOperationInfo.Id,
    ''' without running it. Errors are rethrown like the other script builders, with the prefix
    ''' GetInsertScript.
    ''' </summary>
    Public Overloads Function GetUpdateHeaderScript(ByVal SQLOperationInfo As CLS_InterfaseGenericOperationInfo) As String
        Try
            If SQLOperationInfo Is Nothing = False Then
                Dim sb As New System.Text.StringBuilder()
                With SQLOperationInfo
                    sb.Append("update FacturaEncabezado set ")
                    ' An Ingreso document gets "F", and every other type gets "CR". IIf evaluates
                    ' both branches before choosing.
                    sb.Append(String.Format("{0} = '{1}', ", "TipoDocumento", IIf(.TipoComprobante.TipoCfd = TypeCFD.Ingreso, "F", "CR")))
                    ' FolioNumber, Sucursal.Id and the numeric amounts further down are written
                    ' through String.Format inside quotes, so decimals follow the current
                    ' culture's format.
                    sb.Append(String.Format("{0} = '{1}', ", "NoFacturaFolio", .FolioNumber))
                    sb.Append(String.Format("{0} = '{1}', ", "Serie", sqlEscape(.FolioSerie)))
                    sb.Append(String.Format("{0} = '{1}', ", "ClaveSucursal", .Sucursal.Id))

                    ' The date is sent as MM/dd/yyyy HH:mm:ss text, and SQL Server reads it with
                    ' the session's date settings.
                    sb.Append(String.Format("{0} = '{1}', ", "Fecha", Format(.InvoiceDate, "MM/dd/yyyy HH:mm:ss")))

                    sb.Append(String.Format("{0} = '{1}', ", "FormaDePago", sqlEscape(.FormaPago)))
                    sb.Append(String.Format("{0} = '{1}', ", "CondicionesDePago", sqlEscape(.CondicionesPago)))
                    sb.Append(String.Format("{0} = '{1}', ", "MetodoDePago", sqlEscape(.MetodoPago)))
                    sb.Append(String.Format("{0} = '{1}', ", "MotivoDeDescuento", sqlEscape(.MotivoDescuento)))


                    sb.Append(String.Format("{0} = '{1}', ", "Moneda", sqlEscape(.Moneda)))
                    sb.Append(String.Format("{0} = '{1}', ", "TipoDeCambio", .Paridad))

                    sb.Append(String.Format("{0} = '{1}', ", "NoDeControl", sqlEscape(.NumeroControl)))
                    sb.Append(String.Format("{0} = '{1}', ", "NoDeOrden", sqlEscape(.NumeroOrden)))
                    sb.Append(String.Format("{0} = '{1}', ", "NoDeRemision", sqlEscape(CStr(.NumeroRemision))))

                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorClave", sqlEscape(.Receptor.ClaveProveedor)))
                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorRFC", sqlEscape(.Receptor.Rfc)))
                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorNombreComercial", sqlEscape(.Receptor.NombreComercial)))
                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorRazonSocial", sqlEscape(.Receptor.RazonSocial)))
                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorCalle", sqlEscape(.Receptor.DomicilioFical.Calle)))
                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorNoExterior", sqlEscape(.Receptor.DomicilioFical.noExterior)))
                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorNoInterior", sqlEscape(.Receptor.DomicilioFical.noInterior)))
                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorReferencia", sqlEscape(.Receptor.DomicilioFical.Referencia)))
                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorColonia", sqlEscape(.Receptor.DomicilioFical.Colonia)))
                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorLocalidad", sqlEscape(.Receptor.DomicilioFical.Localidad)))
                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorMunicipio", sqlEscape(.Receptor.DomicilioFical.Municipio)))
                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorEstado", sqlEscape(.Receptor.DomicilioFical.Estado)))
                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorPais", sqlEscape(.Receptor.DomicilioFical.Pais)))
                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorCodigoPostal", sqlEscape(.Receptor.DomicilioFical.CodigoPostal)))
                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorEmail", sqlEscape(.Receptor.Email)))

                    'Agregado 11/02/2016
                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorEntregarANombre", sqlEscape(.EntregarA.NombreComercial)))
                    ' EntregarA and its DomicilioFical must not be Nothing, otherwise reading them
                    ' throws and the script is not built.
                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorEntregarARazonSocial", sqlEscape(.EntregarA.RazonSocial)))
                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorEntregarADireccion", sqlEscape(.EntregarA.DomicilioFical.Calle)))
                    sb.Append(String.Format("{0} = '{1}', ", "ReceptorEntregarAEstado", sqlEscape(.EntregarA.DomicilioFical.Estado)))

                    sb.Append(String.Format("{0} = '{1}', ", "SubTotal", .Subtotal))

                    sb.Append(String.Format("{0} = '{1}', ", "DescuentoPorcentaje", .DescuentoPorciento))
                    sb.Append(String.Format("{0} = '{1}', ", "DescuentoImporte", .DescuentoImporte))
                    ' IepsImporte is set only when the cached schema exists and has the column, so
                    ' tables without it still accept the update. When m_EncabezadoSchema is
                    ' Nothing, the column is simply left out.
                    If Me.m_EncabezadoSchema IsNot Nothing AndAlso Me.m_EncabezadoSchema.Columns.Contains("IepsImporte") Then
                        sb.Append(String.Format("{0} = '{1}', ", "IepsImporte", .IepsImporte))
                    End If
                    ' IepsPorcentaje is set under the same condition as IepsImporte, one column at
                    ' a time.
                    If Me.m_EncabezadoSchema IsNot Nothing AndAlso Me.m_EncabezadoSchema.Columns.Contains("IepsPorcentaje") Then
                        sb.Append(String.Format("{0} = '{1}', ", "IepsPorcentaje", .IepsPorciento))
                    End If
                    sb.Append(String.Format("{0} = '{1}', ", "IvaRetenido", .IvaRetenido))
                    sb.Append(String.Format("{0} = '{1}', ", "IsrRetenido", .IsrRetenido))
                    sb.Append(String.Format("{0} = '{1}', ", "IvaPorcentaje", .TasaIva))
                    sb.Append(String.Format("{0} = '{1}', ", "IvaImporte", .TotalIva))
                    sb.Append(String.Format("{0} = '{1}', ", "IshImporte", .ISHImporte))
                    sb.Append(String.Format("{0} = '{1}', ", "IshPorcentaje", .ISHPorciento))
                    sb.Append(String.Format("{0} = '{1}', ", "TotalFactura", .TotalImporte))
                    sb.Append(String.Format("{0} = '{1}', ", "Estatus", .Estatus))
                    'Se agrega editable
                    If Me.m_EncabezadoSchema IsNot Nothing AndAlso Me.m_EncabezadoSchema.Columns.Contains("esEditable") Then
                        sb.Append(String.Format("{0} = '{1}', ", "esEditable", .esEditable))
                    End If
                    sb.Append(String.Format("{0} = '{1}', ", "Observaciones1", sqlEscape(.Observaciones1)))
                    sb.Append(String.Format("{0} = '{1}', ", "Observaciones2", sqlEscape(.Observaciones2)))
                    sb.Append(String.Format("{0} = '{1}', ", "Observaciones3", sqlEscape(.Observaciones3)))
                    sb.Append(String.Format("{0} = '{1}', ", "Observaciones4", sqlEscape(.Observaciones4)))
                    sb.Append(String.Format("{0} = '{1}', ", "Observaciones5", sqlEscape(.Observaciones5)))

                    'agregados 29/02/2016
                    sb.Append(String.Format("{0} = '{1}', ", "Observaciones6", sqlEscape(.Observaciones6)))
                    sb.Append(String.Format("{0} = '{1}', ", "Observaciones7", sqlEscape(.Observaciones7)))
                    sb.Append(String.Format("{0} = '{1}', ", "Observaciones8", sqlEscape(.Observaciones8)))
                    sb.Append(String.Format("{0} = '{1}', ", "Observaciones9", sqlEscape(.Observaciones9)))
                    sb.Append(String.Format("{0} = '{1}', ", "Observaciones10", sqlEscape(.Observaciones10)))

                    sb.Append(String.Format("{0} = '{1}', ", "ExtraNumerico1", .ExtraNumerico1))
                    sb.Append(String.Format("{0} = '{1}', ", "ExtraNumerico2", .ExtraNumerico2))
                    sb.Append(String.Format("{0} = '{1}', ", "ExtraNumerico3", .ExtraNumerico3))
                    sb.Append(String.Format("{0} = '{1}', ", "ExtraNumerico4", .ExtraNumerico4))
                    sb.Append(String.Format("{0} = '{1}', ", "ExtraNumerico5", .ExtraNumerico5))
                    sb.Append(String.Format("{0} = '{1}', ", "ExtraNumerico6", .ExtraNumerico6))
                    sb.Append(String.Format("{0} = '{1}', ", "ExtraNumerico7", .ExtraNumerico7))
                    sb.Append(String.Format("{0} = '{1}', ", "ExtraNumerico8", .ExtraNumerico8))
                    sb.Append(String.Format("{0} = '{1}', ", "ExtraNumerico9", .ExtraNumerico9))
                    sb.Append(String.Format("{0} = '{1}', ", "ExtraNumerico10", .ExtraNumerico10))
                    ' These three text fields go through SqlLiteral, the rest through sqlEscape;
                    ' both are used to quote values inside literals.
                    sb.Append(String.Format("{0} = '{1}', ", "NumCtaPago", SqlLiteral(.NumCtaPago)))
                    sb.Append(String.Format("{0} = '{1}', ", "SerieFolioFiscalOriginal", SqlLiteral(.SerieFolioFiscalOriginal)))
                    sb.Append(String.Format("{0} = '{1}', ", "FolioFiscalOriginal", SqlLiteral(.FolioFiscalOriginal)))
                    sb.Append(String.Format("{0} = '{1}', ", "MontoFolioFiscalOriginal", .MontoFolioFiscalOriginal))
                    ' This is the last assignment, the only one without a trailing comma. A column
                    ' appended after it needs that comma moved.
                    sb.Append(String.Format("{0} = '{1}' ", "FechaFolioFiscalOriginal", .FechaFolioFiscalOriginal))
                    ' The id goes into the where clause unquoted, as a number.
                    sb.Append(String.Format("where {0} = {1}", "id", SQLOperationInfo.Id))
                End With
                Return sb.ToString()
            Else
                Throw New System.Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInsertScript: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New System.Exception(Message)
        End Try

    End Function

    ''' <summary>
    ''' Runs the whole invoice insert as one batch and returns the new FacturaEncabezado id.
    ''' </summary>
    Public Overloads Function Insert(ByVal SQLOperationInfo As CLS_InterfaseGenericOperationInfo) As Integer
        Try
            If SQLOperationInfo Is Nothing = False Then
                ' Detalle must exist. An empty Detalle is accepted only when EDICPXML has text: 0
                ' lines plus carta porte XML proceeds, and 0 lines without it throws.
                If SQLOperationInfo.Detalle Is Nothing OrElse (SQLOperationInfo.Detalle.Count <= 0 AndAlso String.IsNullOrWhiteSpace(SQLOperationInfo.EDICPXML)) Then
                    Throw New System.Exception("La factura que se intenta insertar no contiene detalles.")
                End If
                Dim sb As New System.Text.StringBuilder()

                ' With xact_abort on, a run-time error in any statement rolls back the transaction
                ' and stops the batch.
                sb.AppendLine("set xact_abort on;")
                sb.AppendLine("begin tran;")
                sb.AppendLine(GetInsertHeaderScript(SQLOperationInfo))
                sb.AppendLine("if @@error > 0")
                sb.AppendLine("rollback tran;")

                ' The header id is declared after the header insert and used by every later insert
                ' of the batch.
                sb.AppendLine("declare @IdEncabezado bigint;")
                ' @@Identity gives the last identity value generated in the session, which is the
                ' header row's as long as nothing in between generates another one.
                sb.AppendLine("set @IdEncabezado = @@Identity;")

                For i As Integer = 0 To SQLOperationInfo.Detalle.Count - 1
                    If SQLOperationInfo.Detalle(i) Is Nothing = False Then
                        sb.AppendLine(GetInsertDetailScript(SQLOperationInfo.Detalle(i), i + 1, SQLOperationInfo.Version.Equals("4.0")))
                    End If
                Next

                ' Only the first CCE entry is scripted, and only when it is not Nothing.
                If SQLOperationInfo.CCE IsNot Nothing AndAlso SQLOperationInfo.CCE.Count > 0 AndAlso SQLOperationInfo.CCE(0) IsNot Nothing Then
                    sb.AppendLine(GetInsertCCEScript(SQLOperationInfo.CCE(0)))
                End If

                sb.AppendLine("if @@error > 0")
                sb.AppendLine("rollback tran;")

                If Not String.IsNullOrWhiteSpace(SQLOperationInfo.EDICPXML) Then
                    ' The carta porte XML is trimmed, its quotes are doubled, and it is stored
                    ' with the header id and the escaped NoDeControl.
                    sb.AppendLine($"Insert Into EDICARTAPORTE(EncabezadoID,NoDeControl,EDICPXML) values (@IdEncabezado,'{sqlEscape(SQLOperationInfo.NumeroControl)}','{SQLOperationInfo.EDICPXML.Trim.Replace("'", "''")}');")
                    sb.AppendLine("if @@error > 0")
                    sb.AppendLine("rollback tran;")
                End If

                ' The commit comes before the final select, so the id returned belongs to
                ' committed rows.
                sb.AppendLine("commit tran;")
                sb.AppendLine("select @IdEncabezado;")
                ' The batch ends with select @IdEncabezado, so the scalar result is the new header
                ' id, converted from bigint with CInt.
                Return CInt(SqlHelper.ExecuteScalar(sb.ToString(), Me.ConnectionString))
            Else
                Throw New System.Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_GenericSQLInterfaseDAO.Insert: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New System.Exception(Message)
        End Try
    End Function


    ''' <summary>
    ''' Returns the TotalAPagar of a generated, live invoice with the UUID in the given series. If
    ''' no such row exists, the method returns 0.
    ''' </summary>
    Public Function GetTotalFactura(ByVal UUID As String, ByVal serie As String) As Double

        Dim total As Double
        'Obtengo el nombre de la tabla del encabezado a consultar
        Dim mLayer As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
        ' The book name is built from the series: serie "A" gives "eFact_SA09", which CLS_MAESTRA
        ' then maps to its header table.
        Dim headerSchema As String = String.Format("eFact_S{0}09", serie)
        Dim EncabezadoTableName As String = mLayer.GetHeaderTableName(headerSchema)

        ' The UUID is embedded with its quotes doubled, and a null UUID becomes "".
        Dim sql As String = String.Format("Select TotalAPagar from {0} where UUID = '{1}' And IsGenerated = 1 and NUM_DOC > 0", EncabezadoTableName, If(UUID, "").Replace("'", "''"))

        Dim DT As DataTable = SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)

        If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
            ' Only the first matching row is read.
            total = CDbl(DT.Rows(0)("TotalAPagar"))
        End If

        Return total

    End Function

    ''' <summary>
    ''' Inserts every payment header with its documents in one transaction, and returns the header
    ''' id of the last payment.
    ''' </summary>
    Public Function InsertPago(ByVal SQLOperationInfo As List(Of CLS_InterphasePago)) As Integer

        Try
            If SQLOperationInfo IsNot Nothing Then
                ' All payments are checked before any SQL is built, so one payment without
                ' documents stops the whole list and nothing is inserted.
                For Each info As CLS_InterphasePago In SQLOperationInfo
                    If info.Documentos Is Nothing OrElse info.Documentos.Count <= 0 Then
                        Throw New System.Exception("El pago que se intenta insertar no contiene detalles.")
                    End If
                Next

                Dim sb As New System.Text.StringBuilder
                sb.AppendLine("set xact_abort on;")
                sb.AppendLine("begin tran;")

                ' A single variable is declared once and reused for each payment in turn.
                sb.AppendLine("declare @IDEncabezado bigint;")


                'Se genera un insert por cada Pago
                For Each oms As CLS_InterphasePago In SQLOperationInfo
                    ' Each payment adds its header insert followed by the inserts of its
                    ' documents.
                    sb.AppendLine(GetInsertHeaderScriptPago(oms))

                    sb.AppendLine("if @@error > 0")
                    sb.AppendLine("rollback tran;")

                    ' Set right after each header insert, so the document inserts that follow use
                    ' that payment's id.
                    sb.AppendLine("set @IDEncabezado = @@Identity;")
                    For i As Integer = 0 To oms.Documentos.Count - 1
                        ' Null documents are skipped without an error.
                        If oms.Documentos(i) Is Nothing = False Then
                            sb.AppendLine(GetInsertDetailScriptPago(oms.Documentos(i)))
                        End If
                    Next
                    sb.AppendLine("if @@error > 0")
                    sb.AppendLine("rollback tran;")
                Next

                sb.AppendLine("commit tran;")
                ' Returns the id of the last payment only. With an empty list the batch inserts
                ' nothing and selects a NULL id.
                sb.AppendLine("select @IDEncabezado;")

                ' The script runs through SqlHelper.ExecuteScalar on this DAO's connection string,
                ' and the result is converted with CInt.
                Return CInt(SqlHelper.ExecuteScalar(sb.ToString(), Me.ConnectionString))
            Else
                Throw New System.Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_GenericSQLInterfaseDAO.InsertPago: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New System.Exception(Message)
        End Try

    End Function
End Class
End Namespace
