' Builds SQL Server INSERT statements as plain strings for three tables: a payment header
' (PagoEncabezado), an invoice detail line (FacturaDetalle) and a payment detail row
' (PagoDetalle). Each function writes the column list first and then the VALUES list in the same
' order, so every column and its value are matched only by position. Text values go through
' PROCNASA.Funciones.sqlEscape and are wrapped in single quotes, and most numeric values are
' written in their default string form. Both detail scripts refer to a SQL variable for the parent
' header id, which the batch that runs them must declare and set, for example after it inserts the
' header. All three functions report failure the same way: they write a message prefixed with a
' class and method name to the console and throw a new Exception.
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer.Interfaces
Partial Public Class CLS_GenericSQLInterfaseDAO


    ''' <summary>
    ''' Returns one INSERT into PagoEncabezado built from a CLS_InterphasePago, with 63 columns and
    ''' 63 values; the Facturak result columns are filled with fixed defaults and are not taken from
    ''' the entity.
    ''' </summary>
    Public Function GetInsertHeaderScriptPago(ByVal SQLOperationInfo As EntityObjects.Complementos.CLS_InterphasePago) As String
        Try
            ' A Nothing argument does not return early: the exception thrown in the Else branch is
            ' caught by this method's own Catch and rethrown with the method prefix.
            If SQLOperationInfo IsNot Nothing Then
                Dim Sql As New StringBuilder
                With SQLOperationInfo
                    ' Column names are bracketed so each is read as an identifier. Each column
                    ' added or removed here must be matched by a value at the same position in the
                    ' VALUES section below, or SQL Server rejects the statement because the counts
                    ' differ, or stores data in the wrong column.
                    Sql.Append(String.Format("insert into PagoEncabezado([{0}]", "Version"))
                    Sql.Append(String.Format(",[{0}]", "NoDeControl"))
                    Sql.Append(String.Format(",[{0}]", "CuentaPago"))
                    Sql.Append(String.Format(",[{0}]", "EmisorRFC"))
                    Sql.Append(String.Format(",[{0}]", "RFC"))
                    Sql.Append(String.Format(",[{0}]", "RazonSocial"))
                    Sql.Append(String.Format(",[{0}]", "ReceptorEmail"))

                    ' FechaPago, FormaDePagoP, MonedaP and TipoCambioP are all written as quoted,
                    ' escaped text in the VALUES section, so SQL Server converts them to the
                    ' column types.
                    Sql.Append(String.Format(",[{0}]", "FechaPago"))
                    Sql.Append(String.Format(",[{0}]", "FormaDePagoP"))
                    Sql.Append(String.Format(",[{0}]", "MonedaP"))
                    Sql.Append(String.Format(",[{0}]", "TipoCambioP"))

                    Sql.Append(String.Format(",[{0}]", "IdSucursal"))
                    Sql.Append(String.Format(",[{0}]", "NumOperacion"))
                    Sql.Append(String.Format(",[{0}]", "RfcEmisorCtaOrd"))
                    Sql.Append(String.Format(",[{0}]", "NomBancoOrdExt"))
                    Sql.Append(String.Format(",[{0}]", "CtaOrdenante"))
                    Sql.Append(String.Format(",[{0}]", "RfcEmisorCtaBen"))
                    Sql.Append(String.Format(",[{0}]", "CtaBeneficiario"))
                    Sql.Append(String.Format(",[{0}]", "TipoCadPago"))
                    Sql.Append(String.Format(",[{0}]", "CertPago"))
                    Sql.Append(String.Format(",[{0}]", "CadPago"))
                    Sql.Append(String.Format(",[{0}]", "SelloPago"))
                    Sql.Append(String.Format(",[{0}]", "Monto"))

                    ' The Facturak columns, from FacturakProcesado through FacturakFhaHoraCFD,
                    ' receive constants in the VALUES section rather than entity values, so every
                    ' new header starts out unprocessed.
                    Sql.Append(String.Format(",[{0}]", "FacturakProcesado"))

                    Sql.Append(String.Format(",[{0}]", "FacturakError"))
                    Sql.Append(String.Format(",[{0}]", "FacturakErrorMessage"))
                    Sql.Append(String.Format(",[{0}]", "FacturakFolio"))
                    Sql.Append(String.Format(",[{0}]", "FacturakSerie"))
                    Sql.Append(String.Format(",[{0}]", "FacturakSerieFolio"))
                    Sql.Append(String.Format(",[{0}]", "FacturakXml"))

                    Sql.Append(String.Format(",[{0}]", "FacturakUUID"))

                    Sql.Append(String.Format(",[{0}]", "FacturakFhaHoraCFD"))
                    Sql.Append(String.Format(",[{0}]", "FacturakFileNameTXT"))
                    Sql.Append(String.Format(",[{0}]", "Estatus"))

                    Sql.Append(String.Format(",[{0}]", "Observaciones"))
                    Sql.Append(String.Format(",[{0}]", "Observaciones2"))
                    Sql.Append(String.Format(",[{0}]", "Observaciones3"))
                    Sql.Append(String.Format(",[{0}]", "Observaciones4"))
                    Sql.Append(String.Format(",[{0}]", "Observaciones5"))
                    Sql.Append(String.Format(",[{0}]", "Observaciones6"))
                    Sql.Append(String.Format(",[{0}]", "Observaciones7"))
                    Sql.Append(String.Format(",[{0}]", "Observaciones8"))
                    Sql.Append(String.Format(",[{0}]", "Observaciones9"))
                    Sql.Append(String.Format(",[{0}]", "Observaciones10"))

                    ' The ten Extranumerico columns get unquoted values, unlike the Observaciones
                    ' columns before them, which are quoted text.
                    Sql.Append(String.Format(",[{0}]", "Extranumerico"))
                    Sql.Append(String.Format(",[{0}]", "Extranumerico2"))
                    Sql.Append(String.Format(",[{0}]", "Extranumerico3"))
                    Sql.Append(String.Format(",[{0}]", "Extranumerico4"))
                    Sql.Append(String.Format(",[{0}]", "Extranumerico5"))
                    Sql.Append(String.Format(",[{0}]", "Extranumerico6"))
                    Sql.Append(String.Format(",[{0}]", "Extranumerico7"))
                    Sql.Append(String.Format(",[{0}]", "Extranumerico8"))
                    Sql.Append(String.Format(",[{0}]", "Extranumerico9"))
                    Sql.Append(String.Format(",[{0}]", "Extranumerico10"))

                    Sql.Append(String.Format(",[{0}]", "ERPProcesado"))
                    Sql.Append(String.Format(",[{0}]", "TipoRelacionCFDIRelacionado"))
                    Sql.Append(String.Format(",[{0}]", "UUIDCFDIRelacionado"))
                    Sql.Append(String.Format(",[{0}]", "IDCliente"))
                    Sql.Append(String.Format(",[{0}]", "esEditable"))

                    ' These four columns end the list, and their values are the last four appended
                    ' before the closing parenthesis.
                    Sql.Append(String.Format(",[{0}]", "MotivoCancelacion"))
                    Sql.Append(String.Format(",[{0}]", "FolioSustitucion"))
                    Sql.Append(String.Format(",[{0}]", "RegimenFiscalReceptor"))
                    Sql.Append(String.Format(",[{0}]", "CodigoPostalReceptor"))

                    'values
                    Sql.Append(") values(")
                    ' Each text value is passed through sqlEscape before it is wrapped in quotes,
                    ' so the quote characters added by the format string are the only ones that
                    ' delimit the literal.
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Version)))
                    ' NoDeControl is passed through String.Format first so that a value of any
                    ' type becomes text before escaping; a Nothing value formats as an empty
                    ' string.
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(String.Format("{0}", .NoDeControl))))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.CuentaPago)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.EmisorRFC)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.RFC)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.RazonSocial)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.ReceptorEmail)))

                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.FechaPago)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.FormaDePagoP)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.MonedaP)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.TipoCambioP)))

                    ' CStr turns IdSucursal into text so it can be escaped and quoted like the
                    ' other fields.
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(CStr(.IdSucursal))))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.NumOperacion)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.RfcEmisorCtaOrd)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.NomBancoOrdExt)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.CtaOrdenante)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.RfcEmisorCtaBen)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.CtaBeneficiario)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.TipoCadPago)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.CertPago)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.CadPago)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.SelloPago)))
                    ' Monto is written without quotes in its default string form, so SQL reads it
                    ' as a numeric literal; for example, 1500.5 produces "1500.5, ".
                    Sql.Append(String.Format("{0}, ", .Monto))

                    ' Defaults for the nine Facturak columns, in column order: 0 for
                    ' FacturakProcesado, FacturakError and FacturakFolio, and an escaped empty
                    ' quoted string for the other six, whatever the entity holds.
                    Sql.Append(String.Format("{0}, ", 0)) 'FacturakProcesado
                    Sql.Append(String.Format("{0}, ", 0)) 'FacturakError
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(""))) 'FacturakErrorMessage
                    Sql.Append(String.Format("{0}, ", 0)) 'FacturakFolio
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(""))) 'FacturakSerie
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(""))) 'FacturakSerieFolio
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(""))) 'FacturakXml
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(""))) 'FacturakUUID
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(""))) 'FacturakFhaHoraCFD

                    ' From here on, values come from the entity again, starting with
                    ' FacturakFileNameTXT and Estatus.
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.FacturakFileNameTXT)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Estatus)))

                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones2)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones3)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones4)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones5)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones6)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones7)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones8)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones9)))
                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones10)))

                    ' The Extranumerico values are unquoted, so each must format as something SQL
                    ' can read as a number.
                    Sql.Append(String.Format("{0}, ", .Extranumerico))
                    Sql.Append(String.Format("{0}, ", .Extranumerico2))
                    Sql.Append(String.Format("{0}, ", .Extranumerico3))
                    Sql.Append(String.Format("{0}, ", .Extranumerico4))
                    Sql.Append(String.Format("{0}, ", .Extranumerico5))
                    Sql.Append(String.Format("{0}, ", .Extranumerico6))
                    Sql.Append(String.Format("{0}, ", .Extranumerico7))
                    Sql.Append(String.Format("{0}, ", .Extranumerico8))
                    Sql.Append(String.Format("{0}, ", .Extranumerico9))
                    Sql.Append(String.Format("{0}, ", .Extranumerico10))

                    ' ERPProcesado and IDCliente are written unquoted. The two CFDI relation
                    ' fields between them are escaped and quoted.
                    Sql.Append(String.Format("{0},", .ERPProcesado))
                    Sql.Append(String.Format("'{0}',", PROCNASA.Funciones.sqlEscape(.TipoRelacionCFDIRelacionado)))
                    Sql.Append(String.Format("'{0}',", PROCNASA.Funciones.sqlEscape(.UUIDCFDIRelacionado)))
                    Sql.Append(String.Format("{0}, ", .IDCliente))
                    ' esEditable is converted to 1 or 0 because a Boolean passed straight to
                    ' String.Format would come out as the text True or False.
                    Sql.Append(String.Format("{0}, ", If(.esEditable, 1, 0)))

                    Sql.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.MotivoCancelacion)))
                    ' The "' ," spacing differs from the other lines, but SQL ignores the extra
                    ' whitespace, so the output is equivalent.
                    Sql.Append(String.Format("'{0}' ,", PROCNASA.Funciones.sqlEscape(.FolioSustitucion)))
                    Sql.Append(String.Format("'{0}' ,", PROCNASA.Funciones.sqlEscape(.RegimenFiscalReceptor)))
                    ' The final value has no trailing comma, so a new last column needs a comma
                    ' added here and none on its own line.
                    Sql.Append(String.Format("'{0}' ", PROCNASA.Funciones.sqlEscape(.CodigoPostalReceptor)))

                    ' The header statement ends with ");" and includes a terminating semicolon,
                    ' unlike the two detail scripts.
                    Sql.Append(");")
                End With
                ' The result is only text. Nothing here opens a connection or runs the statement.
                Return Sql.ToString

            Else
                ' This message is the one seen when the argument is Nothing, after the Catch block
                ' below prefixes it.
                Throw New System.Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' The prefix reads GetInsertScriptPago, not this function's name, so log searches for
            ' this method must use that string.
            Dim Message As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInsertScriptPago: {0}", ex.Message)
            Console.WriteLine(Message)
            ' The new Exception carries only the message text. The original exception's type and
            ' stack trace are not attached as its inner exception.
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Obtiene una cadena de inserción SQL para el detalle de factura a partir de la orden.
    ''' </summary>
    ''' <param name="Detalle">Objeto de clase CLS_OperacionDetalleInfo.</param>
    ''' <returns>Cadena de caracteres que representa una instrucción SQL para agregación a SQL Server.</returns>
    Public Function GetInsertDetailScript(ByVal Detalle As CLS_OperacionDetalleInfo, ByVal Order As Integer, ByVal IsCFD40 As Boolean) As String
        ' Order becomes the NoPartida value, and IsCFD40 decides whether the ObjetoImpuesto column
        ' is included. The statement has 41 columns in its smallest form and 48 when ClaveProdServ
        ' is set and IsCFD40 is True.
        Try
            ' A Nothing Detalle goes to the Else branch, whose exception is caught and rewrapped
            ' below with this method's name.
            If Detalle IsNot Nothing Then
                Dim Sql As New StringBuilder
                With Detalle
                    ' Column names here are not bracketed, unlike the two payment scripts.
                    Sql.Append(String.Format("Insert into FacturaDetalle ({0}", "Cantidad"))
                    ' When ClaveProdServ is Nothing, these six columns are left out so the table's
                    ' defaults apply. The same check at the start of the VALUES section must stay
                    ' identical to this one, or the column and value counts will no longer match.
                    If .ClaveProdServ IsNot Nothing Then
                        Sql.Append(String.Format(",{0}", "ClaveProdServ"))
                        Sql.Append(String.Format(",{0}", "ClaveUnidad"))
                        Sql.Append(String.Format(",{0}", "IVARetenidoPorcentaje"))
                        Sql.Append(String.Format(",{0}", "IVARetenidoImporte"))
                        Sql.Append(String.Format(",{0}", "ISRPorcentaje"))
                        Sql.Append(String.Format(",{0}", "ISRImporte"))
                    End If
                    ' NoPartida takes the Order argument, not a property of Detalle.
                    Sql.Append(String.Format(",{0}", "NoPartida"))
                    Sql.Append(String.Format(",{0}", "Codigo"))
                    Sql.Append(String.Format(",{0}", "Descripcion"))
                    Sql.Append(String.Format(",{0}", "DescuentoImporte"))
                    Sql.Append(String.Format(",{0}", "DescuentoPorcentaje"))
                    ' IdEncabezado is the only column whose value is the SQL variable
                    ' @IdEncabezado rather than a literal.
                    Sql.Append(String.Format(",{0}", "IdEncabezado"))
                    Sql.Append(String.Format(",{0}", "Importe"))
                    Sql.Append(String.Format(",{0}", "IvaImporte"))
                    Sql.Append(String.Format(",{0}", "IvaPorcentaje"))
                    Sql.Append(String.Format(",{0}", "IepsImporte"))
                    Sql.Append(String.Format(",{0}", "IepsPorcentaje"))
                    Sql.Append(String.Format(",{0}", "NoIdentificacion"))
                    Sql.Append(String.Format(",{0}", "Observacion"))
                    Sql.Append(String.Format(",{0}", "Unidad"))
                    Sql.Append(String.Format(",{0}", "ValorUnitario"))
                    Sql.Append(String.Format(",{0}", "Observaciones2"))
                    Sql.Append(String.Format(",{0}", "Observaciones3"))
                    Sql.Append(String.Format(",{0}", "Observaciones4"))
                    Sql.Append(String.Format(",{0}", "Observaciones5"))
                    Sql.Append(String.Format(",{0}", "Observaciones6"))
                    Sql.Append(String.Format(",{0}", "Observaciones7"))
                    Sql.Append(String.Format(",{0}", "Observaciones8"))
                    Sql.Append(String.Format(",{0}", "Observaciones9"))
                    Sql.Append(String.Format(",{0}", "Observaciones10"))
                    Sql.Append(String.Format(",{0}", "ExtraNumerico1"))
                    Sql.Append(String.Format(",{0}", "ExtraNumerico2"))
                    Sql.Append(String.Format(",{0}", "ExtraNumerico3"))
                    Sql.Append(String.Format(",{0}", "ExtraNumerico4"))
                    Sql.Append(String.Format(",{0}", "ExtraNumerico5"))
                    Sql.Append(String.Format(",{0}", "ExtraNumerico6"))
                    Sql.Append(String.Format(",{0}", "ExtraNumerico7"))
                    Sql.Append(String.Format(",{0}", "ExtraNumerico8"))
                    Sql.Append(String.Format(",{0}", "ExtraNumerico9"))
                    Sql.Append(String.Format(",{0}", "ExtraNumerico10"))
                    Sql.Append(String.Format(",{0}", "Pedimento"))
                    Sql.Append(String.Format(",{0}", "FhaPedimento"))
                    Sql.Append(String.Format(",{0}", "Aduana"))
                    Sql.Append(String.Format(",{0}", "CuentaPredial"))
                    Sql.Append(String.Format(",{0}", "ExcluirDelCfd"))
                    Sql.Append(String.Format(",{0}", "ExcluirDeImpresion"))
                    ' ObjetoImpuesto is added only for CFD 4.0. Its value is appended under the
                    ' same IsCFD40 test at the end of the VALUES section.
                    If IsCFD40 Then
                        Sql.Append(String.Format(",{0}", "ObjetoImpuesto"))
                    End If
                    'values
                    Sql.Append(String.Format(") values ('{0}'", .Cantidad))
                    ' Mirrors the ClaveProdServ test in the column list, so the six optional
                    ' values are present exactly when their columns are.
                    If .ClaveProdServ IsNot Nothing Then
                        Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.ClaveProdServ)))
                        Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.ClaveUnidad)))
                        ' The property names differ from the column names (IVARetPorcentaje fills
                        ' IVARetenidoPorcentaje, ISRRetImporte fills ISRImporte), so mapping
                        ' depends on position, not on names.
                        Sql.Append(String.Format(",'{0}'", .IVARetPorcentaje))
                        Sql.Append(String.Format(",'{0}'", .IVARetImporte))
                        Sql.Append(String.Format(",'{0}'", .ISRRetPorcentaje))
                        Sql.Append(String.Format(",'{0}'", .ISRRetImporte))
                    End If
                    ' The Order argument fills NoPartida; for example, a third line passed with
                    ' Order 3 gives ",'3'".
                    Sql.Append(String.Format(",'{0}'", Order))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Codigo)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Descripcion)))
                    Sql.Append(String.Format(",'{0}'", .DescuentoImporte))
                    ' DescuentoPorciento fills the DescuentoPorcentaje column.
                    Sql.Append(String.Format(",'{0}'", .DescuentoPorciento))
                    ' Unquoted so SQL reads it as a variable. Running this script alone fails
                    ' unless the batch declares and sets @IdEncabezado or supplies it as a
                    ' parameter.
                    Sql.Append(",@IdEncabezado")
                    Sql.Append(String.Format(",'{0}'", .Importe))
                    Sql.Append(String.Format(",'{0}'", .IvaImporte))
                    ' IvaPorciento fills the IvaPorcentaje column.
                    Sql.Append(String.Format(",'{0}'", .IvaPorciento))
                    Sql.Append(String.Format(",'{0}'", .IepsImporte))
                    Sql.Append(String.Format(",'{0}'", .IepsPorcentaje))
                    ' Identificacion, Observaciones and Unidades fill NoIdentificacion,
                    ' Observacion and Unidad, in that column order.
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Identificacion)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Unidades)))
                    ' ValorUnitario is quoted like the other numbers in this method, unlike Monto
                    ' in the payment header.
                    Sql.Append(String.Format(",'{0}'", .ValorUnitario))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones2)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones3)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones4)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones5)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones6)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones7)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones8)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones9)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones10)))
                    ' The ExtraNumerico values are quoted here, whereas the payment scripts write
                    ' their Extranumerico values unquoted.
                    Sql.Append(String.Format(",'{0}'", .ExtraNumerico1))
                    Sql.Append(String.Format(",'{0}'", .ExtraNumerico2))
                    Sql.Append(String.Format(",'{0}'", .ExtraNumerico3))
                    Sql.Append(String.Format(",'{0}'", .ExtraNumerico4))
                    Sql.Append(String.Format(",'{0}'", .ExtraNumerico5))
                    Sql.Append(String.Format(",'{0}'", .ExtraNumerico6))
                    Sql.Append(String.Format(",'{0}'", .ExtraNumerico7))
                    Sql.Append(String.Format(",'{0}'", .ExtraNumerico8))
                    Sql.Append(String.Format(",'{0}'", .ExtraNumerico9))
                    Sql.Append(String.Format(",'{0}'", .ExtraNumerico10))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Pedimento)))
                    ' FhaPedimento goes through String.Format to become text before escaping, so
                    ' whatever type it has is stored in its default string form.
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(String.Format("{0}", .FhaPedimento))))
                    ' AduanaPedimento fills the Aduana column.
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.AduanaPedimento)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.CuentaPredial)))
                    ' IIf returns an Object holding 1 or 0, so each exclusion flag is stored as
                    ' '1' or '0' and not as True or False.
                    Sql.Append(String.Format(",'{0}'", IIf(.ExcluirDelCFD, 1, 0)))
                    Sql.Append(String.Format(",'{0}'", IIf(.ExcluirDeImpresion, 1, 0)))
                    If IsCFD40 Then
                        ' ObjetoImp is formatted to text and escaped. This value exists only when
                        ' IsCFD40 is True, matching the optional column above.
                        Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(String.Format("{0}", .ObjetoImp))))
                    End If
                End With
                ' Closes the VALUES list with no semicolon, so a caller that joins several detail
                ' scripts must separate them itself.
                Sql.Append(")")
                Return Sql.ToString
            Else
                Throw New System.Exception("No recibí los parámetros necesarios ejecutar esta función.")
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInsertDetailScript: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    Public Function GetInsertDetailScriptPago(ByVal Detalle As EntityObjects.Complementos.CLS_InterphaseDoctoRelacionado) As String
        Try
            ' A Nothing argument leads to the exception in the Else branch, which is caught and
            ' rewrapped with this method's name.
            If Detalle IsNot Nothing Then
                Dim Sql As New StringBuilder
                With Detalle
                    ' The first two columns are written unbracketed and the rest are bracketed.
                    ' Their values are appended together at the start of the VALUES section.
                    Sql.Append(String.Format("Insert into PagoDetalle ({0},{1}", "IDEncabezado", "IdDocumento"))
                    Sql.Append(String.Format(",[{0}]", "NoDeControl"))
                    Sql.Append(String.Format(",[{0}]", "Serie"))
                    Sql.Append(String.Format(",[{0}]", "Folio"))

                    ' The document's currency, payment method and exchange rate are quoted text.
                    ' The installment and balance amounts after them are written unquoted.
                    Sql.Append(String.Format(",[{0}]", "MonedaDR"))
                    Sql.Append(String.Format(",[{0}]", "MetodoDePagoDR"))
                    Sql.Append(String.Format(",[{0}]", "TipoCambioDR"))
                    Sql.Append(String.Format(",[{0}]", "NumParcialidad"))
                    Sql.Append(String.Format(",[{0}]", "ImpSaldoAnt"))
                    Sql.Append(String.Format(",[{0}]", "ImpPagado"))
                    Sql.Append(String.Format(",[{0}]", "ImpSaldoInsoluto"))

                    ' Ten Observaciones columns, followed by ten Extranumerico columns, in the
                    ' same order as their values below.
                    Sql.Append(String.Format(",[{0}]", "Observaciones"))
                    Sql.Append(String.Format(",[{0}]", "Observaciones2"))
                    Sql.Append(String.Format(",[{0}]", "Observaciones3"))
                    Sql.Append(String.Format(",[{0}]", "Observaciones4"))
                    Sql.Append(String.Format(",[{0}]", "Observaciones5"))
                    Sql.Append(String.Format(",[{0}]", "Observaciones6"))
                    Sql.Append(String.Format(",[{0}]", "Observaciones7"))
                    Sql.Append(String.Format(",[{0}]", "Observaciones8"))
                    Sql.Append(String.Format(",[{0}]", "Observaciones9"))
                    Sql.Append(String.Format(",[{0}]", "Observaciones10"))

                    Sql.Append(String.Format(",[{0}]", "Extranumerico"))
                    Sql.Append(String.Format(",[{0}]", "Extranumerico2"))
                    Sql.Append(String.Format(",[{0}]", "Extranumerico3"))
                    Sql.Append(String.Format(",[{0}]", "Extranumerico4"))
                    Sql.Append(String.Format(",[{0}]", "Extranumerico5"))
                    Sql.Append(String.Format(",[{0}]", "Extranumerico6"))
                    Sql.Append(String.Format(",[{0}]", "Extranumerico7"))
                    Sql.Append(String.Format(",[{0}]", "Extranumerico8"))
                    Sql.Append(String.Format(",[{0}]", "Extranumerico9"))
                    Sql.Append(String.Format(",[{0}]", "Extranumerico10"))
                    'values
                    Sql.Append(String.Format(") values ({0},'{1}'", "@IDEncabezado", PROCNASA.Funciones.sqlEscape(.IdDocumento)))
                    ' NoDeControl is formatted to text before escaping, as in the payment header.
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(String.Format("{0}", .NoDeControl))))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Serie)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Folio)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.MonedaDR)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.MetodoDePagoDR)))
                    ' TipoCambioDR is stored as quoted text, while the four amounts after it are
                    ' written in their default numeric string form.
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.TipoCambioDR)))
                    ' NumParcialidad, ImpSaldoAnt, ImpPagado and ImpSaldoInsoluto are unquoted;
                    ' for example, ImpPagado 250.75 appends ",250.75".
                    Sql.Append(String.Format(",{0}", .NumParcialidad))
                    Sql.Append(String.Format(",{0}", .ImpSaldoAnt))
                    Sql.Append(String.Format(",{0}", .ImpPagado))
                    Sql.Append(String.Format(",{0}", .ImpSaldoInsoluto))

                    ' Each Observaciones value is escaped and quoted in the same order as its
                    ' bracketed column.
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones2)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones3)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones4)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones5)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones6)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones7)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones8)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones9)))
                    Sql.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones10)))

                    ' The Extranumerico values are unquoted, so each must format as a valid SQL
                    ' number.
                    Sql.Append(String.Format(",{0}", .Extranumerico))
                    Sql.Append(String.Format(",{0}", .Extranumerico2))
                    Sql.Append(String.Format(",{0}", .Extranumerico3))
                    Sql.Append(String.Format(",{0}", .Extranumerico4))
                    Sql.Append(String.Format(",{0}", .Extranumerico5))
                    Sql.Append(String.Format(",{0}", .Extranumerico6))
                    Sql.Append(String.Format(",{0}", .Extranumerico7))
                    Sql.Append(String.Format(",{0}", .Extranumerico8))
                    Sql.Append(String.Format(",{0}", .Extranumerico9))
                    Sql.Append(String.Format(",{0}", .Extranumerico10))
                    ' Closes the statement with no semicolon, like the invoice detail script.
                    Sql.Append(")")
                End With
                ' Only the statement text is returned; running it and setting @IDEncabezado are
                ' left to the caller.
                Return Sql.ToString
            Else
                Throw New System.Exception("No recibí los parámetros necesarios ejecutar esta función.")
            End If
        Catch ex As Exception
            ' The message prefix names this method, so a failure here can be told apart from the
            ' other two builders in console output.
            Dim Message As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInsertDetailScriptPago: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function


End Class
End Namespace
