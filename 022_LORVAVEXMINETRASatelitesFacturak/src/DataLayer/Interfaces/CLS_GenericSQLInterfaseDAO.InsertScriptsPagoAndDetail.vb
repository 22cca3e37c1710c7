' Builds the text of SQL insert statements for three tables from entity objects: a payment header
' row in PagoEncabezado, an invoice detail row in FacturaDetalle, and a payment related-document
' row in PagoDetalle. Each method writes a column list and then a values list, and the two lists
' are matched only by position. Text values are put in single quotes after passing through
' PROCNASA.Funciones.sqlEscape or VB Replace, which doubles apostrophes. Both detail scripts refer
' to a SQL variable for the header id that they never declare, so the caller must declare and
' assign it in the same batch before running them. Each method throws when its argument is
' Nothing, and on any failure writes a prefixed message to the console and rethrows it.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA
Imports System.Text

Namespace DataLayer.Interfaces
Partial Public Class CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' The column list is written in full first, and the values list then follows in the same
    ''' order, 61 entries in each; a new column needs its name and its value added at the same
    ''' position, or the database rejects the statement.
    ''' </summary>
    Public Function GetInsertHeaderScriptPago(ByVal SQLOperationInfo As Complementos.CLS_InterphasePago) As String
        '**************************************************************
        'Nombre de Procedimiento: GetInsertHeaderScriptPago (FUNCTION)
        '
        'Objetivo:
        '   Recuperar el script para Pago, que se usa para generar la inserción de Header de Pago en la Interfase.
        '
        'Parámetros de Entrada: {SQLOperationInfo} [CLS_InterphasePago]
        '
        '   *Value to parse
        '   @SQLOperationInfo.Propertie.
        '
        'Parámetros de Salida: [String]
        '
        '   *SQL Cadena de inserción de Pago (header)
        '**************************************************************
        Try
            ' A Nothing argument throws here; the Catch below turns that into the prefixed message
            ' that the caller receives.
            If Not SQLOperationInfo Is Nothing Then
                Dim StrSQL As New System.Text.StringBuilder
                With SQLOperationInfo
                    ' The column names are bracketed, which lets names such as Version appear as
                    ' plain identifiers in the statement.
                    StrSQL.Append(String.Format("insert into PagoEncabezado([{0}]", "Version"))
                    StrSQL.Append(String.Format(",[{0}]", "NoDeControl"))
                    StrSQL.Append(String.Format(",[{0}]", "CuentaPago"))
                    StrSQL.Append(String.Format(",[{0}]", "EmisorRFC"))
                    StrSQL.Append(String.Format(",[{0}]", "RFC"))
                    StrSQL.Append(String.Format(",[{0}]", "RazonSocial"))
                    StrSQL.Append(String.Format(",[{0}]", "ReceptorEmail"))
                    StrSQL.Append(String.Format(",[{0}]", "FechaPago"))
                    StrSQL.Append(String.Format(",[{0}]", "FormaDePagoP"))
                    StrSQL.Append(String.Format(",[{0}]", "MonedaP"))
                    StrSQL.Append(String.Format(",[{0}]", "TipoCambioP"))
                    StrSQL.Append(String.Format(",[{0}]", "IdSucursal"))
                    StrSQL.Append(String.Format(",[{0}]", "NumOperacion"))
                    StrSQL.Append(String.Format(",[{0}]", "RfcEmisorCtaOrd"))
                    StrSQL.Append(String.Format(",[{0}]", "NomBancoOrdExt"))
                    StrSQL.Append(String.Format(",[{0}]", "CtaOrdenante"))
                    StrSQL.Append(String.Format(",[{0}]", "RfcEmisorCtaBen"))
                    StrSQL.Append(String.Format(",[{0}]", "CtaBeneficiario"))
                    StrSQL.Append(String.Format(",[{0}]", "TipoCadPago"))
                    StrSQL.Append(String.Format(",[{0}]", "CertPago"))
                    StrSQL.Append(String.Format(",[{0}]", "CadPago"))
                    StrSQL.Append(String.Format(",[{0}]", "SelloPago"))
                    StrSQL.Append(String.Format(",[{0}]", "Monto"))
                    StrSQL.Append(String.Format(",[{0}]", "FacturakProcesado"))
                    StrSQL.Append(String.Format(",[{0}]", "FacturakError"))
                    StrSQL.Append(String.Format(",[{0}]", "FacturakErrorMessage"))
                    StrSQL.Append(String.Format(",[{0}]", "FacturakFolio"))
                    StrSQL.Append(String.Format(",[{0}]", "FacturakSerie"))
                    StrSQL.Append(String.Format(",[{0}]", "FacturakSerieFolio"))
                    StrSQL.Append(String.Format(",[{0}]", "FacturakXml"))
                    StrSQL.Append(String.Format(",[{0}]", "FacturakUUID"))
                    StrSQL.Append(String.Format(",[{0}]", "FacturakFhaHoraCFD"))
                    StrSQL.Append(String.Format(",[{0}]", "FacturakFileNameTXT"))
                    StrSQL.Append(String.Format(",[{0}]", "Estatus"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones2"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones3"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones4"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones5"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones6"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones7"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones8"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones9"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones10"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico2"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico3"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico4"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico5"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico6"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico7"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico8"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico9"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico10"))
                    StrSQL.Append(String.Format(",[{0}]", "ERPProcesado"))
                    StrSQL.Append(String.Format(",[{0}]", "TipoRelacionCFDIRelacionado"))
                    StrSQL.Append(String.Format(",[{0}]", "UUIDCFDIRelacionado"))
                    StrSQL.Append(String.Format(",[{0}]", "IDCliente"))
                    StrSQL.Append(String.Format(",[{0}]", "esEditable"))
                    StrSQL.Append(String.Format(",[{0}]", "MotivoCancelacion"))
                    StrSQL.Append(String.Format(",[{0}]", "FolioSustitucion"))
                    StrSQL.Append(") values(")
                    ' String values are escaped and wrapped in quotes one by one. NoDeControl goes
                    ' through String.Format first, so its value is turned into text, and a Nothing
                    ' becomes an empty string before it is escaped.
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Version)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(String.Format("{0}", .NoDeControl))))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.CuentaPago)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.EmisorRFC)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.RFC)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.RazonSocial)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.ReceptorEmail)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.FechaPago)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.FormaDePagoP)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.MonedaP)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.TipoCambioP)))
                    ' IdSucursal is converted with CStr and then quoted and escaped like any other
                    ' text value.
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(CStr(.IdSucursal))))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.NumOperacion)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.RfcEmisorCtaOrd)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.NomBancoOrdExt)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.CtaOrdenante)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.RfcEmisorCtaBen)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.CtaBeneficiario)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.TipoCadPago)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.CertPago)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.CadPago)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.SelloPago)))
                    ' Monto is written with no quotes, so its default string form becomes a SQL
                    ' literal; a Monto of 1500.5 is written as 1500.5.
                    StrSQL.Append(String.Format("{0}, ", .Monto))
                    ' None of the Facturak result columns take values from the input.
                    ' FacturakProcesado, FacturakError and FacturakFolio get 0, and
                    ' FacturakErrorMessage, FacturakSerie, FacturakSerieFolio, FacturakXml,
                    ' FacturakUUID and FacturakFhaHoraCFD get empty strings. Anything the object
                    ' holds for those properties is ignored.
                    StrSQL.Append(String.Format("{0}, ", 0))
                    StrSQL.Append(String.Format("{0}, ", 0))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape("")))
                    StrSQL.Append(String.Format("{0}, ", 0))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape("")))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape("")))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape("")))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape("")))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape("")))
                    ' FacturakFileNameTXT is the only Facturak column filled from the input
                    ' object.
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.FacturakFileNameTXT)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Estatus)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones2)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones3)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones4)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones5)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones6)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones7)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones8)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones9)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.Observaciones10)))
                    ' The ten Extranumerico values are written with no quotes, so each one must
                    ' format as a valid numeric literal.
                    StrSQL.Append(String.Format("{0}, ", .Extranumerico))
                    StrSQL.Append(String.Format("{0}, ", .Extranumerico2))
                    StrSQL.Append(String.Format("{0}, ", .Extranumerico3))
                    StrSQL.Append(String.Format("{0}, ", .Extranumerico4))
                    StrSQL.Append(String.Format("{0}, ", .Extranumerico5))
                    StrSQL.Append(String.Format("{0}, ", .Extranumerico6))
                    StrSQL.Append(String.Format("{0}, ", .Extranumerico7))
                    StrSQL.Append(String.Format("{0}, ", .Extranumerico8))
                    StrSQL.Append(String.Format("{0}, ", .Extranumerico9))
                    StrSQL.Append(String.Format("{0}, ", .Extranumerico10))
                    ' ERPProcesado is also written with no quotes. From here on the separator has
                    ' no trailing space, which makes no difference to the SQL.
                    StrSQL.Append(String.Format("{0},", .ERPProcesado))
                    ' These two related-CFDI fields escape apostrophes with VB Replace instead of
                    ' sqlEscape; O'Brien is written as 'O''Brien'.
                    StrSQL.Append(String.Format("'{0}',", Replace(.TipoRelacionCFDIRelacionado, "'", "''")))
                    StrSQL.Append(String.Format("'{0}',", Replace(.UUIDCFDIRelacionado, "'", "''")))
                    StrSQL.Append(String.Format("{0}, ", .IDCliente))
                    ' The Boolean esEditable becomes 1 or 0, so a True value is written as 1.
                    StrSQL.Append(String.Format("{0}, ", If(.esEditable, 1, 0)))
                    StrSQL.Append(String.Format("'{0}', ", PROCNASA.Funciones.sqlEscape(.MotivoCancelacion)))
                    ' This is the last value, so its format has no trailing comma. Anything
                    ' appended after it must add the comma itself.
                    StrSQL.Append(String.Format("'{0}' ", PROCNASA.Funciones.sqlEscape(.FolioSustitucion)))
                    ' Only the header script ends with a semicolon, so it can be followed by other
                    ' statements in the same batch.
                    StrSQL.Append(");")
                End With
                Return StrSQL.ToString()
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' The message starts with a class and method prefix. It is printed, then rethrown as a
            ' new Exception that carries only the text, so the original exception type and stack
            ' trace are not attached.
            Dim StrErr As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInsertScriptPago: {0}", ex.Message)
            Console.WriteLine(StrErr)
            Throw New Exception(StrErr)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Recuperar el script para el detalle que se usa para generar la inserción de detalle de Factura.
    ''' </summary>
    ''' <param name="Detalle">La instancia que representa un detalle de Factura: CLS_OperacionDetalleInfo.</param>
    ''' <returns>SQL Cadena de inserción de detalle de Facturas.</returns>
    Public Function GetInsertDetailScript(ByVal Detalle As CLS_OperacionDetalleInfo, ByVal Order As Integer, ByVal IsCFD40 As Boolean) As String
        ' Builds one FacturaDetalle insert. Order is written into NoPartida, and IsCFD40 decides
        ' whether an ObjectoImpuesto column and value are added. The header id comes from the
        ' @IdEncabezado variable, so this script can only run in a batch that declares and sets
        ' it.
        Try
            ' A Nothing detail throws here, and the Catch below prefixes the message with this
            ' method's name.
            If Not Detalle Is Nothing Then
                Dim StrSQL As New System.Text.StringBuilder
                With Detalle
                    ' Unlike the two payment scripts, the column names here are not bracketed.
                    StrSQL.Append(String.Format("Insert into FacturaDetalle ({0}", "Cantidad"))
                    'Campos para Integración CFDI 3.3
                    If .ClaveProdServ IsNot Nothing Then
                        StrSQL.Append(String.Format(",{0}", "ClaveProdServ"))
                        StrSQL.Append(String.Format(",{0}", "ClaveUnidad"))
                        StrSQL.Append(String.Format(",{0}", "IVARetenidoPorcentaje"))
                        StrSQL.Append(String.Format(",{0}", "IVARetenidoImporte"))
                        StrSQL.Append(String.Format(",{0}", "ISRPorcentaje"))
                        StrSQL.Append(String.Format(",{0}", "ISRImporte"))
                    End If
                    StrSQL.Append(String.Format(",{0}", "NoPartida"))
                    StrSQL.Append(String.Format(",{0}", "Codigo"))
                    StrSQL.Append(String.Format(",{0}", "Descripcion"))
                    StrSQL.Append(String.Format(",{0}", "DescuentoImporte"))
                    StrSQL.Append(String.Format(",{0}", "DescuentoPorcentaje"))
                    StrSQL.Append(String.Format(",{0}", "IdEncabezado"))
                    StrSQL.Append(String.Format(",{0}", "Importe"))
                    StrSQL.Append(String.Format(",{0}", "IvaImporte"))
                    StrSQL.Append(String.Format(",{0}", "IvaPorcentaje"))
                    StrSQL.Append(String.Format(",{0}", "IepsImporte"))
                    StrSQL.Append(String.Format(",{0}", "IepsPorcentaje"))
                    StrSQL.Append(String.Format(",{0}", "NoIdentificacion"))
                    StrSQL.Append(String.Format(",{0}", "Observacion"))
                    StrSQL.Append(String.Format(",{0}", "Unidad"))
                    StrSQL.Append(String.Format(",{0}", "ValorUnitario"))
                    StrSQL.Append(String.Format(",{0}", "Observaciones2"))
                    StrSQL.Append(String.Format(",{0}", "Observaciones3"))
                    StrSQL.Append(String.Format(",{0}", "Observaciones4"))
                    StrSQL.Append(String.Format(",{0}", "Observaciones5"))
                    StrSQL.Append(String.Format(",{0}", "Observaciones6"))
                    StrSQL.Append(String.Format(",{0}", "Observaciones7"))
                    StrSQL.Append(String.Format(",{0}", "Observaciones8"))
                    StrSQL.Append(String.Format(",{0}", "Observaciones9"))
                    StrSQL.Append(String.Format(",{0}", "Observaciones10"))
                    StrSQL.Append(String.Format(",{0}", "ExtraNumerico1"))
                    StrSQL.Append(String.Format(",{0}", "ExtraNumerico2"))
                    StrSQL.Append(String.Format(",{0}", "ExtraNumerico3"))
                    StrSQL.Append(String.Format(",{0}", "ExtraNumerico4"))
                    StrSQL.Append(String.Format(",{0}", "ExtraNumerico5"))
                    StrSQL.Append(String.Format(",{0}", "ExtraNumerico6"))
                    StrSQL.Append(String.Format(",{0}", "ExtraNumerico7"))
                    StrSQL.Append(String.Format(",{0}", "ExtraNumerico8"))
                    StrSQL.Append(String.Format(",{0}", "ExtraNumerico9"))
                    StrSQL.Append(String.Format(",{0}", "ExtraNumerico10"))
                    StrSQL.Append(String.Format(",{0}", "Pedimento"))
                    StrSQL.Append(String.Format(",{0}", "FhaPedimento"))
                    StrSQL.Append(String.Format(",{0}", "Aduana"))
                    StrSQL.Append(String.Format(",{0}", "CuentaPredial"))
                    StrSQL.Append(String.Format(",{0}", "ExcluirDelCfd"))
                    StrSQL.Append(String.Format(",{0}", "ExcluirDeImpresion"))
                    'Campo para CFDI 4.0
                    If IsCFD40 = True Then
                        StrSQL.Append(String.Format(",{0}", "ObjectoImpuesto"))
                    End If
                    ' Every value in this method is quoted, numbers included, so the database must
                    ' convert the text to each column's type; a Cantidad of 2.5 is written as
                    ' '2.5'.
                    StrSQL.Append(String.Format(") values ('{0}'", .Cantidad))
                    'Campos para Integración CFDI 3.3
                    If .ClaveProdServ IsNot Nothing Then
                        ' These six values match the six optional columns above and are written
                        ' only under the same ClaveProdServ condition. The tax amounts are quoted
                        ' but not escaped.
                        StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.ClaveProdServ)))
                        StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.ClaveUnidad)))
                        StrSQL.Append(String.Format(",'{0}'", .IVARetPorcentaje))
                        StrSQL.Append(String.Format(",'{0}'", .IVARetImporte))
                        StrSQL.Append(String.Format(",'{0}'", .ISRRetPorcentaje))
                        StrSQL.Append(String.Format(",'{0}'", .ISRRetImporte))
                    End If
                    ' The caller's Order becomes NoPartida; passing 3 writes '3'.
                    StrSQL.Append(String.Format(",'{0}'", Order))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Codigo)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Descripcion)))
                    StrSQL.Append(String.Format(",'{0}'", .DescuentoImporte))
                    StrSQL.Append(String.Format(",'{0}'", .DescuentoPorciento))
                    ' The header id is a bare variable reference, not a literal, so it is resolved
                    ' when the batch runs.
                    StrSQL.Append(",@IdEncabezado")
                    StrSQL.Append(String.Format(",'{0}'", .Importe))
                    StrSQL.Append(String.Format(",'{0}'", .IvaImporte))
                    StrSQL.Append(String.Format(",'{0}'", .IvaPorciento))
                    StrSQL.Append(String.Format(",'{0}'", .IepsImporte))
                    StrSQL.Append(String.Format(",'{0}'", .IepsPorcentaje))
                    ' Identificacion, Observaciones and Unidades are written into the
                    ' NoIdentificacion, Observacion and Unidad columns, matched by their position
                    ' in the lists.
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Identificacion)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Unidades)))
                    StrSQL.Append(String.Format(",'{0}'", .ValorUnitario))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones2)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones3)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones4)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones5)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones6)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones7)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones8)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones9)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones10)))
                    ' The ExtraNumerico values are quoted without escaping, so the database must
                    ' accept their string form for these columns.
                    StrSQL.Append(String.Format(",'{0}'", .ExtraNumerico1))
                    StrSQL.Append(String.Format(",'{0}'", .ExtraNumerico2))
                    StrSQL.Append(String.Format(",'{0}'", .ExtraNumerico3))
                    StrSQL.Append(String.Format(",'{0}'", .ExtraNumerico4))
                    StrSQL.Append(String.Format(",'{0}'", .ExtraNumerico5))
                    StrSQL.Append(String.Format(",'{0}'", .ExtraNumerico6))
                    StrSQL.Append(String.Format(",'{0}'", .ExtraNumerico7))
                    StrSQL.Append(String.Format(",'{0}'", .ExtraNumerico8))
                    StrSQL.Append(String.Format(",'{0}'", .ExtraNumerico9))
                    StrSQL.Append(String.Format(",'{0}'", .ExtraNumerico10))
                    ' Pedimento, AduanaPedimento and CuentaPredial have their apostrophes doubled
                    ' with Replace instead of sqlEscape.
                    StrSQL.Append(String.Format(",'{0}'", Replace(.Pedimento, "'", "''")))
                    ' FhaPedimento is turned into text with String.Format before it is escaped, so
                    ' it is stored as that default string form, and a Nothing becomes an empty
                    ' string.
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(String.Format("{0}", .FhaPedimento))))
                    StrSQL.Append(String.Format(",'{0}'", Replace(.AduanaPedimento, "'", "''")))
                    StrSQL.Append(String.Format(",'{0}'", Replace(.CuentaPredial, "'", "''")))
                    ' IIf returns 1 or 0 for each exclusion flag, and the result is quoted, so
                    ' True is written as '1'.
                    StrSQL.Append(String.Format(",'{0}'", IIf(.ExcluirDelCFD, 1, 0)))
                    StrSQL.Append(String.Format(",'{0}'", IIf(.ExcluirDeImpresion, 1, 0)))
                    'Campo para CFDI 4.0
                    If IsCFD40 = True Then
                        ' A True IsCFD40 adds ObjetoImp as one value, converted to text and
                        ' escaped, to match the extra column.
                        StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(String.Format("{0}", .ObjetoImp))))
                    End If
                    ' The statement closes with no semicolon, so the caller must add a separator
                    ' when it joins several statements in one batch.
                    StrSQL.Append(")")
                End With
                Return StrSQL.ToString()
            Else
                Throw New Exception("No recibí los parámetros necesarios ejecutar esta función.")
            End If
        Catch ex As Exception
            ' The same wrapping as the header method: the message is printed, then rethrown as a
            ' plain Exception with this method's prefix.
            Dim StrErr As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInsertDetailScript: {0}", ex.Message)
            Console.WriteLine(StrErr)
            Throw New Exception(StrErr)
        End Try
    End Function


    Public Function GetInsertDetailScriptPago(ByVal Detalle As Complementos.CLS_InterphaseDoctoRelacionado) As String
        '**************************************************************
        'Nombre de Procedimiento: GetInsertDetailScriptPago (FUNCTION)
        '
        'Objetivo:
        '   Recuperar el script para el detalle que se usa para generar la inserción de detalle (documento relacionado) de Pago.
        '
        'Parámetros de Entrada: {Detalle} [CLS_InterphaseDoctoRelacionado]
        '
        '   *Value to parse
        '   @Detalle.Propertie.
        '
        'Parámetros de Salida: [String]
        '
        '   *SQL Cadena de inserción de detalle de Pago
        '**************************************************************
        Try
            ' A Nothing detail throws here and reaches the caller as this method's prefixed
            ' message.
            If Not Detalle Is Nothing Then
                Dim StrSQL As New System.Text.StringBuilder
                With Detalle
                    ' IDEncabezado and IdDocumento are written unbracketed in the opening clause,
                    ' and every column after them is bracketed.
                    StrSQL.Append(String.Format("Insert into PagoDetalle ({0},{1}", "IDEncabezado", "IdDocumento"))
                    StrSQL.Append(String.Format(",[{0}]", "NoDeControl"))
                    StrSQL.Append(String.Format(",[{0}]", "Serie"))
                    StrSQL.Append(String.Format(",[{0}]", "Folio"))
                    StrSQL.Append(String.Format(",[{0}]", "MonedaDR"))
                    StrSQL.Append(String.Format(",[{0}]", "MetodoDePagoDR"))
                    StrSQL.Append(String.Format(",[{0}]", "TipoCambioDR"))
                    StrSQL.Append(String.Format(",[{0}]", "NumParcialidad"))
                    StrSQL.Append(String.Format(",[{0}]", "ImpSaldoAnt"))
                    StrSQL.Append(String.Format(",[{0}]", "ImpPagado"))
                    StrSQL.Append(String.Format(",[{0}]", "ImpSaldoInsoluto"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones2"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones3"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones4"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones5"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones6"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones7"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones8"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones9"))
                    StrSQL.Append(String.Format(",[{0}]", "Observaciones10"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico2"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico3"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico4"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico5"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico6"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico7"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico8"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico9"))
                    StrSQL.Append(String.Format(",[{0}]", "Extranumerico10"))
                    ' The values list opens with the unquoted header variable, followed by the
                    ' escaped and quoted IdDocumento.
                    StrSQL.Append(String.Format(") values ({0},'{1}'", "@IDEncabezado", PROCNASA.Funciones.sqlEscape(.IdDocumento)))
                    ' NoDeControl is turned into text with String.Format before it is escaped, so
                    ' a Nothing becomes an empty string.
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(String.Format("{0}", .NoDeControl))))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Serie)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Folio)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.MonedaDR)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.MetodoDePagoDR)))
                    ' TipoCambioDR is treated as text and quoted, even though the payment header's
                    ' amount is written unquoted.
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.TipoCambioDR)))
                    ' The partial number and the three amounts are copied as given, with no quotes
                    ' and no check between them. Values of 1000, 400 and 600 are written as
                    ' ,1000,400,600.
                    StrSQL.Append(String.Format(",{0}", .NumParcialidad))
                    StrSQL.Append(String.Format(",{0}", .ImpSaldoAnt))
                    StrSQL.Append(String.Format(",{0}", .ImpPagado))
                    StrSQL.Append(String.Format(",{0}", .ImpSaldoInsoluto))
                    ' The ten Observaciones fields are escaped and quoted in the same order as
                    ' their columns.
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones2)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones3)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones4)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones5)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones6)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones7)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones8)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones9)))
                    StrSQL.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(.Observaciones10)))
                    ' The ten Extranumerico values are written raw and must each format as a valid
                    ' numeric literal.
                    StrSQL.Append(String.Format(",{0}", .Extranumerico))
                    StrSQL.Append(String.Format(",{0}", .Extranumerico2))
                    StrSQL.Append(String.Format(",{0}", .Extranumerico3))
                    StrSQL.Append(String.Format(",{0}", .Extranumerico4))
                    StrSQL.Append(String.Format(",{0}", .Extranumerico5))
                    StrSQL.Append(String.Format(",{0}", .Extranumerico6))
                    StrSQL.Append(String.Format(",{0}", .Extranumerico7))
                    StrSQL.Append(String.Format(",{0}", .Extranumerico8))
                    StrSQL.Append(String.Format(",{0}", .Extranumerico9))
                    StrSQL.Append(String.Format(",{0}", .Extranumerico10))
                    ' The statement closes with no semicolon, like the invoice detail script.
                    StrSQL.Append(")")
                End With
                Return StrSQL.ToString()
            Else
                Throw New Exception("No recibí los parámetros necesarios ejecutar esta función.")
            End If
        Catch ex As Exception
            ' The original exception is reduced to its message, printed, and rethrown with this
            ' method's prefix.
            Dim StrErr As String = String.Format("CLS_GenericSQLInterfaseDAO.GetInsertDetailScriptPago: {0}", ex.Message)
            Console.WriteLine(StrErr)
            Throw New Exception(StrErr)
        Finally

        End Try
    End Function

End Class
End Namespace
