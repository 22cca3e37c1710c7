' Builds the text of SQL INSERT statements for three tables and returns it as a string without
' running anything. PagoEncabezado receives one header row, PagoDetalle one row per related
' document, and FacturaDetalle one row per invoice line. Both detail scripts take the parent key
' from the SQL name @IdEncabezado/@IDEncabezado rather than a literal. The caller must therefore
' supply that name when the detail text is executed, for example by declaring it in the same batch
' or binding it as a parameter. Each method wraps any failure in a new Exception whose message
' begins with a class-and-method prefix.
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.V33
Imports System.Security.Cryptography
Imports LORVAVEX.MINETRA.Satelites.Facturak.Enumeraciones
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports CartaPorteCore.Complementos

Namespace DataLayer
Partial Public Class CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' Builds one INSERT for PagoEncabezado from the fields of SQLOperationInfo. The column list
    ''' and the values list are written as two separate runs of 59 entries each, and they are
    ''' matched only by position. Adding, removing or reordering a column therefore needs the same
    ''' change at the same index in the values block below.
    ''' </summary>
    Public Function GetInsertHeaderScriptPago(ByVal SQLOperationInfo As CLS_InterphasePago) As String
        ' Every exception raised inside this Try, including the one thrown here for a Nothing
        ' argument, reaches the Catch below and is replaced by a new Exception carrying a prefixed
        ' message.
        Try
            ' A Nothing argument does not produce an empty script; it goes to the Else branch,
            ' which throws.
            If SQLOperationInfo IsNot Nothing Then
                Dim sql As New System.Text.StringBuilder

                With SQLOperationInfo
                    ' Column names are written in square brackets, so names that clash with SQL
                    ' keywords still parse. The first entry has no leading comma and every later
                    ' one starts with ",".
                    sql.Append(String.Format("insert into PagoEncabezado([{0}]", "Version"))
                    sql.Append(String.Format(",[{0}]", "NoDeControl"))
                    sql.Append(String.Format(",[{0}]", "CuentaPago"))
                    sql.Append(String.Format(",[{0}]", "EmisorRFC"))
                    sql.Append(String.Format(",[{0}]", "RFC"))
                    sql.Append(String.Format(",[{0}]", "RazonSocial"))
                    sql.Append(String.Format(",[{0}]", "ReceptorEmail"))
                    sql.Append(String.Format(",[{0}]", "FechaPago"))
                    sql.Append(String.Format(",[{0}]", "FormaDePagoP"))
                    sql.Append(String.Format(",[{0}]", "MonedaP"))
                    sql.Append(String.Format(",[{0}]", "TipoCambioP"))
                    sql.Append(String.Format(",[{0}]", "IdSucursal"))
                    sql.Append(String.Format(",[{0}]", "NumOperacion"))
                    sql.Append(String.Format(",[{0}]", "RfcEmisorCtaOrd"))
                    sql.Append(String.Format(",[{0}]", "NomBancoOrdExt"))
                    sql.Append(String.Format(",[{0}]", "CtaOrdenante"))
                    sql.Append(String.Format(",[{0}]", "RfcEmisorCtaBen"))
                    sql.Append(String.Format(",[{0}]", "CtaBeneficiario"))
                    sql.Append(String.Format(",[{0}]", "TipoCadPago"))
                    sql.Append(String.Format(",[{0}]", "CertPago"))
                    sql.Append(String.Format(",[{0}]", "CadPago"))
                    sql.Append(String.Format(",[{0}]", "SelloPago"))
                    sql.Append(String.Format(",[{0}]", "Monto"))
                    ' The Facturak* columns from here to FacturakFhaHoraCFD are not read from the
                    ' input object; the values block writes fixed starting values for them.
                    sql.Append(String.Format(",[{0}]", "FacturakProcesado"))
                    sql.Append(String.Format(",[{0}]", "FacturakError"))
                    sql.Append(String.Format(",[{0}]", "FacturakErrorMessage"))
                    sql.Append(String.Format(",[{0}]", "FacturakFolio"))
                    sql.Append(String.Format(",[{0}]", "FacturakSerie"))
                    sql.Append(String.Format(",[{0}]", "FacturakSerieFolio"))
                    sql.Append(String.Format(",[{0}]", "FacturakXml"))
                    sql.Append(String.Format(",[{0}]", "FacturakUUID"))
                    sql.Append(String.Format(",[{0}]", "FacturakFhaHoraCFD"))
                    sql.Append(String.Format(",[{0}]", "FacturakFileNameTXT"))
                    sql.Append(String.Format(",[{0}]", "Estatus"))
                    sql.Append(String.Format(",[{0}]", "Observaciones"))
                    sql.Append(String.Format(",[{0}]", "Observaciones2"))
                    sql.Append(String.Format(",[{0}]", "Observaciones3"))
                    sql.Append(String.Format(",[{0}]", "Observaciones4"))
                    sql.Append(String.Format(",[{0}]", "Observaciones5"))
                    sql.Append(String.Format(",[{0}]", "Observaciones6"))
                    sql.Append(String.Format(",[{0}]", "Observaciones7"))
                    sql.Append(String.Format(",[{0}]", "Observaciones8"))
                    sql.Append(String.Format(",[{0}]", "Observaciones9"))
                    sql.Append(String.Format(",[{0}]", "Observaciones10"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico2"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico3"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico4"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico5"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico6"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico7"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico8"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico9"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico10"))
                    sql.Append(String.Format(",[{0}]", "ERPProcesado"))
                    sql.Append(String.Format(",[{0}]", "TipoRelacionCFDIRelacionado"))
                    sql.Append(String.Format(",[{0}]", "UUIDCFDIRelacionado"))
                    sql.Append(String.Format(",[{0}]", "IDCliente"))
                    sql.Append(String.Format(",[{0}]", "esEditable"))

                    ' This closes the column list; from here on each value must line up with the
                    ' column at the same position above.
                    sql.Append(") values(")

                    ' Text values are passed through Funciones.sqlEscape and then wrapped in
                    ' single quotes; each value is followed by ", " so the list stays
                    ' comma-separated.
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Version)))
                    ' NoDeControl goes through Convert.ToString first, so sqlEscape receives a
                    ' String whatever type the property has.
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(Convert.ToString(.NoDeControl))))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.CuentaPago)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.EmisorRFC)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.RFC)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.RazonSocial)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.ReceptorEmail)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.FechaPago)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.FormaDePagoP)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.MonedaP)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.TipoCambioP)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.IdSucursal)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.NumOperacion)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.RfcEmisorCtaOrd)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.NomBancoOrdExt)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.CtaOrdenante)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.RfcEmisorCtaBen)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.CtaBeneficiario)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.TipoCadPago)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.CertPago)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.CadPago)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.SelloPago)))
                    ' Monto is written without quotes, so its ToString text goes into the
                    ' statement as a numeric literal.
                    sql.Append(String.Format("{0}, ", .Monto))
                    ' A new header row always starts with FacturakProcesado, FacturakError and
                    ' FacturakFolio at 0 and the other Facturak text columns empty, whatever the
                    ' input object holds for those fields.
                    sql.Append(String.Format("{0}, ", 0))  ' FacturakProcesado
                    sql.Append(String.Format("{0}, ", 0))  ' FacturakError
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape("")))   ' FacturakErrorMessage
                    sql.Append(String.Format("{0}, ", 0))   ' FacturakFolio
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape("")))   ' FacturakSerie
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape("")))   ' FacturakSerieFolio
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape("")))   ' FacturakXml
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape("")))   ' FacturakUUID
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape("")))   ' FacturakFhaHoraCFD
                    ' FacturakFileNameTXT is the only Facturak column whose value comes from the
                    ' input object.
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.FacturakFileNameTXT)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Estatus)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones2)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones3)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones4)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones5)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones6)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones7)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones8)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones9)))
                    sql.Append(String.Format("'{0}', ", Funciones.sqlEscape(.Observaciones10)))
                    ' Extranumerico through Extranumerico10, ERPProcesado and IDCliente are
                    ' written unquoted, the same way as Monto.
                    sql.Append(String.Format("{0}, ", .Extranumerico))
                    sql.Append(String.Format("{0}, ", .Extranumerico2))
                    sql.Append(String.Format("{0}, ", .Extranumerico3))
                    sql.Append(String.Format("{0}, ", .Extranumerico4))
                    sql.Append(String.Format("{0}, ", .Extranumerico5))
                    sql.Append(String.Format("{0}, ", .Extranumerico6))
                    sql.Append(String.Format("{0}, ", .Extranumerico7))
                    sql.Append(String.Format("{0}, ", .Extranumerico8))
                    sql.Append(String.Format("{0}, ", .Extranumerico9))
                    sql.Append(String.Format("{0}, ", .Extranumerico10))
                    sql.Append(String.Format("{0},", .ERPProcesado))
                    ' These two values use "," with no trailing space. The difference has no
                    ' effect on the SQL; only the comma count matters.
                    sql.Append(String.Format("'{0}',", Funciones.sqlEscape(.TipoRelacionCFDIRelacionado)))
                    sql.Append(String.Format("'{0}',", Funciones.sqlEscape(.UUIDCFDIRelacionado)))
                    sql.Append(String.Format("{0}, ", .IDCliente))
                    ' esEditable becomes the literal 1 or 0. It is the last value, so no comma
                    ' follows; for example, True appends "1 " and the next line closes the
                    ' statement as "1 );".
                    sql.Append(String.Format("{0} ", If(.esEditable, 1, 0)))

                    ' Only the header script ends with ";"; the two detail scripts end with ")"
                    ' alone.
                    sql.Append(");")
                End With

                Return sql.ToString
            Else
                ' This is thrown inside the Try, so the caller receives it wrapped. The resulting
                ' message reads "CLS_GenericSQLInterfaseDAO.GetInsertScriptPago: No recibí los
                ' parámetros necesarios para ejecutar esta función."
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If


        Catch ex As Exception
            ' Log and exception messages from this method carry the prefix GetInsertScriptPago,
            ' not the method's declared name; search logs for that text.
            Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInsertScriptPago: {0}", ex.Message)
            Console.WriteLine(msg)
            ' The new Exception is built from the message only, so the original exception type and
            ' stack trace do not reach the caller.
            Throw New Exception(msg)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Obtiene el Insert del detalle de facturas. (CLS_OperacionDetalleInfo)
    ''' </summary>
    ''' <param name="Detalle">Objeto del cual se creará el sentencia SQL Insert</param>
    ''' <returns>String</returns>
    Public Function GetInsertDetailScript(ByVal Detalle As CLS_OperacionDetalleInfo, ByVal Order As Integer) As String
        ' Order is not read from Detalle. It is written as the NoPartida value, so the caller
        ' decides each line's position number.
        Try
            ' As in the header method, a Nothing Detalle is turned into an exception rather than
            ' an empty string.
            If Detalle IsNot Nothing Then
                Dim sql As New Text.StringBuilder

                With Detalle
                    ' Cantidad is always the first column, so every later column name in the list
                    ' begins with a comma.
                    sql.Append(String.Format("Insert into FacturaDetalle ({0}", "Cantidad"))

                    ' The same ClaveProdServ test appears again in the values block, and both must
                    ' stay identical. With ClaveProdServ set the statement has 47 columns and 47
                    ' values; with it Nothing, both lists drop the same six entries and have 41
                    ' each.
                    If .ClaveProdServ IsNot Nothing Then

                        sql.Append(String.Format(",{0}", "ClaveProdServ"))
                        sql.Append(String.Format(",{0}", "ClaveUnidad"))
                        ' The column names here differ from the property names used for their
                        ' values: IVARetenidoPorcentaje takes IVARetPorcentaje, and ISRPorcentaje
                        ' takes ISRRetPorcentaje.
                        sql.Append(String.Format(",{0}", "IVARetenidoPorcentaje"))
                        sql.Append(String.Format(",{0}", "IVARetenidoImporte"))
                        sql.Append(String.Format(",{0}", "ISRPorcentaje"))
                        sql.Append(String.Format(",{0}", "ISRImporte"))
                    End If

                    ' NoPartida is filled from the Order argument, not from a property of Detalle.
                    sql.Append(String.Format(",{0}", "NoPartida"))
                    sql.Append(String.Format(",{0}", "Codigo"))
                    sql.Append(String.Format(",{0}", "Descripcion"))
                    sql.Append(String.Format(",{0}", "DescuentoImporte"))
                    sql.Append(String.Format(",{0}", "DescuentoPorcentaje"))
                    ' IdEncabezado takes the SQL name @IdEncabezado instead of a literal value, so
                    ' this line is tied to a header key the caller provides at execution time.
                    sql.Append(String.Format(",{0}", "IdEncabezado"))
                    sql.Append(String.Format(",{0}", "Importe"))
                    sql.Append(String.Format(",{0}", "IvaImporte"))
                    ' Property names on the values side differ here too: IvaPorcentaje takes
                    ' IvaPorciento, and DescuentoPorcentaje takes DescuentoPorciento.
                    sql.Append(String.Format(",{0}", "IvaPorcentaje"))
                    sql.Append(String.Format(",{0}", "IepsImporte"))
                    sql.Append(String.Format(",{0}", "IepsPorcentaje"))
                    sql.Append(String.Format(",{0}", "NoIdentificacion"))
                    sql.Append(String.Format(",{0}", "Observacion"))
                    sql.Append(String.Format(",{0}", "Unidad"))
                    sql.Append(String.Format(",{0}", "ValorUnitario"))
                    sql.Append(String.Format(",{0}", "Observaciones2"))
                    sql.Append(String.Format(",{0}", "Observaciones3"))
                    sql.Append(String.Format(",{0}", "Observaciones4"))
                    sql.Append(String.Format(",{0}", "Observaciones5"))
                    sql.Append(String.Format(",{0}", "Observaciones6"))
                    sql.Append(String.Format(",{0}", "Observaciones7"))
                    sql.Append(String.Format(",{0}", "Observaciones8"))
                    sql.Append(String.Format(",{0}", "Observaciones9"))
                    sql.Append(String.Format(",{0}", "Observaciones10"))
                    sql.Append(String.Format(",{0}", "ExtraNumerico1"))
                    sql.Append(String.Format(",{0}", "ExtraNumerico2"))
                    sql.Append(String.Format(",{0}", "ExtraNumerico3"))
                    sql.Append(String.Format(",{0}", "ExtraNumerico4"))
                    sql.Append(String.Format(",{0}", "ExtraNumerico5"))
                    sql.Append(String.Format(",{0}", "ExtraNumerico6"))
                    sql.Append(String.Format(",{0}", "ExtraNumerico7"))
                    sql.Append(String.Format(",{0}", "ExtraNumerico8"))
                    sql.Append(String.Format(",{0}", "ExtraNumerico9"))
                    sql.Append(String.Format(",{0}", "ExtraNumerico10"))
                    sql.Append(String.Format(",{0}", "Pedimento"))
                    sql.Append(String.Format(",{0}", "FhaPedimento"))
                    sql.Append(String.Format(",{0}", "Aduana"))
                    sql.Append(String.Format(",{0}", "CuentaPredial"))
                    sql.Append(String.Format(",{0}", "ExcluirDelCfd"))
                    sql.Append(String.Format(",{0}", "ExcluirDeImpresion"))

                    ' Cantidad is placed in quotes without passing through sqlEscape; its text is
                    ' whatever String.Format gives for the property.
                    sql.Append(String.Format(") values ('{0}'", .Cantidad))

                    ' This must mirror the condition on the column list above; if only one of them
                    ' changes, the column count and value count no longer match.
                    If .ClaveProdServ IsNot Nothing Then

                        sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.ClaveProdServ)))
                        sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.ClaveUnidad)))
                        ' Numeric amounts in this method are quoted as text, for example ",'16'",
                        ' so SQL Server has to convert the string to the column's type on insert.
                        sql.Append(String.Format(",'{0}'", .IVARetPorcentaje))
                        sql.Append(String.Format(",'{0}'", .IVARetImporte))
                        sql.Append(String.Format(",'{0}'", .ISRRetPorcentaje))
                        sql.Append(String.Format(",'{0}'", .ISRRetImporte))
                    End If

                    ' For example, Order = 3 writes ",'3'" into NoPartida.
                    sql.Append(String.Format(",'{0}'", Order))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Codigo)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Descripcion)))
                    sql.Append(String.Format(",'{0}'", .DescuentoImporte))
                    sql.Append(String.Format(",'{0}'", .DescuentoPorciento))
                    ' This is the only value in the list that is neither quoted nor formatted; it
                    ' must stay at the sixth position after NoPartida to line up with
                    ' IdEncabezado.
                    sql.Append(",@IdEncabezado")
                    sql.Append(String.Format(",'{0}'", .Importe))
                    sql.Append(String.Format(",'{0}'", .IvaImporte))
                    sql.Append(String.Format(",'{0}'", .IvaPorciento))
                    sql.Append(String.Format(",'{0}'", .IepsImporte))
                    sql.Append(String.Format(",'{0}'", .IepsPorcentaje))
                    ' NoIdentificacion takes Identificacion, Observacion takes Observaciones, and
                    ' Unidad takes Unidades; the names on the two sides do not match one to one.
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Identificacion)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Unidades)))
                    sql.Append(String.Format(",'{0}'", .ValorUnitario))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones2)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones3)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones4)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones5)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones6)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones7)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones8)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones9)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones10)))
                    ' The ExtraNumerico values are quoted like the other numbers in this method,
                    ' unlike the header and PagoDetalle scripts, where they are written unquoted.
                    sql.Append(String.Format(",'{0}'", .ExtraNumerico1))
                    sql.Append(String.Format(",'{0}'", .ExtraNumerico2))
                    sql.Append(String.Format(",'{0}'", .ExtraNumerico3))
                    sql.Append(String.Format(",'{0}'", .ExtraNumerico4))
                    sql.Append(String.Format(",'{0}'", .ExtraNumerico5))
                    sql.Append(String.Format(",'{0}'", .ExtraNumerico6))
                    sql.Append(String.Format(",'{0}'", .ExtraNumerico7))
                    sql.Append(String.Format(",'{0}'", .ExtraNumerico8))
                    sql.Append(String.Format(",'{0}'", .ExtraNumerico9))
                    sql.Append(String.Format(",'{0}'", .ExtraNumerico10))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Pedimento)))
                    ' FhaPedimento is converted with Convert.ToString before escaping, so the text
                    ' stored depends on that conversion's default formatting.
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(Convert.ToString(.FhaPedimento))))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.AduanaPedimento)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.CuentaPredial)))
                    ' IIf turns each flag into 1 or 0, which is then quoted, giving ",'1'" or
                    ' ",'0'".
                    sql.Append(String.Format(",'{0}'", IIf(.ExcluirDelCFD, 1, 0)))
                    sql.Append(String.Format(",'{0}'", IIf(.ExcluirDeImpresion, 1, 0)))

                    ' No ";" is appended; a caller joining several of these statements into one
                    ' batch has to handle the separation itself.
                    sql.Append(")")
                End With

                Return sql.ToString
            Else
                Throw New Exception("No recibí los parámetros necesarios ejecutar esta función.")
            End If
        Catch ex As Exception
            ' This prefix does match the method name, so failures here are logged as
            ' GetInsertDetailScript.
            Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInsertDetailScript: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Builds one INSERT for PagoDetalle, covering one document paid by a payment header, in the
    ''' same positional column/value style. Each list has 32 entries, so any change to a column
    ''' needs the same change at the same index in both lists.
    ''' </summary>
    Public Function GetInsertDetailScriptPago(ByVal Detalle As CLS_InterphaseDoctoRelacionado) As String
        Try
            If Detalle IsNot Nothing Then
                Dim sql As New Text.StringBuilder

                With Detalle
                    ' The first two columns are written without brackets and together in one call;
                    ' the values line opens with the two values they expect, in the same order.
                    sql.Append(String.Format("Insert into PagoDetalle ({0},{1}", "IDEncabezado", "IdDocumento"))
                    ' From here on the column names are bracketed, matching the header script's
                    ' style.
                    sql.Append(String.Format(",[{0}]", "NoDeControl"))
                    sql.Append(String.Format(",[{0}]", "Serie"))
                    sql.Append(String.Format(",[{0}]", "Folio"))
                    sql.Append(String.Format(",[{0}]", "MonedaDR"))
                    sql.Append(String.Format(",[{0}]", "MetodoDePagoDR"))
                    sql.Append(String.Format(",[{0}]", "TipoCambioDR"))
                    sql.Append(String.Format(",[{0}]", "NumParcialidad"))
                    sql.Append(String.Format(",[{0}]", "ImpSaldoAnt"))
                    sql.Append(String.Format(",[{0}]", "ImpPagado"))
                    sql.Append(String.Format(",[{0}]", "ImpSaldoInsoluto"))
                    sql.Append(String.Format(",[{0}]", "Observaciones"))
                    sql.Append(String.Format(",[{0}]", "Observaciones2"))
                    sql.Append(String.Format(",[{0}]", "Observaciones3"))
                    sql.Append(String.Format(",[{0}]", "Observaciones4"))
                    sql.Append(String.Format(",[{0}]", "Observaciones5"))
                    sql.Append(String.Format(",[{0}]", "Observaciones6"))
                    sql.Append(String.Format(",[{0}]", "Observaciones7"))
                    sql.Append(String.Format(",[{0}]", "Observaciones8"))
                    sql.Append(String.Format(",[{0}]", "Observaciones9"))
                    sql.Append(String.Format(",[{0}]", "Observaciones10"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico2"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico3"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico4"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico5"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico6"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico7"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico8"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico9"))
                    sql.Append(String.Format(",[{0}]", "Extranumerico10"))


                    ' IDEncabezado takes the SQL name @IDEncabezado, and IdDocumento takes the
                    ' escaped, quoted property value. Both are emitted in one Format call to match
                    ' the paired column names above.
                    sql.Append(String.Format(") values ({0},'{1}'", "@IDEncabezado", Funciones.sqlEscape(.IdDocumento)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(Convert.ToString(.NoDeControl))))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Serie)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Folio)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.MonedaDR)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.MetodoDePagoDR)))
                    ' TipoCambioDR is written as quoted, escaped text, while the PagoEncabezado
                    ' script likewise quotes TipoCambioP.
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.TipoCambioDR)))
                    ' NumParcialidad and the three amounts ImpSaldoAnt, ImpPagado and
                    ' ImpSaldoInsoluto are written unquoted. Their ToString text becomes a literal
                    ' in the statement.
                    sql.Append(String.Format(",{0}", .NumParcialidad))
                    sql.Append(String.Format(",{0}", .ImpSaldoAnt))
                    sql.Append(String.Format(",{0}", .ImpPagado))
                    sql.Append(String.Format(",{0}", .ImpSaldoInsoluto))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones2)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones3)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones4)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones5)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones6)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones7)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones8)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones9)))
                    sql.Append(String.Format(",'{0}'", Funciones.sqlEscape(.Observaciones10)))
                    ' Extranumerico through Extranumerico10 are unquoted, and each is preceded by
                    ' a comma because the list is built with the comma first.
                    sql.Append(String.Format(",{0}", .Extranumerico))
                    sql.Append(String.Format(",{0}", .Extranumerico2))
                    sql.Append(String.Format(",{0}", .Extranumerico3))
                    sql.Append(String.Format(",{0}", .Extranumerico4))
                    sql.Append(String.Format(",{0}", .Extranumerico5))
                    sql.Append(String.Format(",{0}", .Extranumerico6))
                    sql.Append(String.Format(",{0}", .Extranumerico7))
                    sql.Append(String.Format(",{0}", .Extranumerico8))
                    sql.Append(String.Format(",{0}", .Extranumerico9))
                    sql.Append(String.Format(",{0}", .Extranumerico10))

                    ' The statement is closed without ";", the same as the FacturaDetalle script.
                    sql.Append(")")
                End With

                Return sql.ToString
            Else
                ' As in the other methods, this exception is thrown inside the Try and arrives at
                ' the caller wrapped with the method prefix.
                Throw New Exception("No recibí los parámetros necesarios ejecutar esta función.")
            End If
        Catch ex As Exception
            ' The message is written to the console before being rethrown, so the same text
            ' appears both in console output and on the exception the caller receives.
            Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInsertDetailScriptPago: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        Finally
        End Try
    End Function

End Class
End Namespace
