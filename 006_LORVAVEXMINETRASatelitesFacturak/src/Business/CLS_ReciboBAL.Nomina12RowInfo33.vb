' Copies a CFDI 3.3 payroll complement (Nomina 1.2) and its voucher into a DataRow whose columns
' are named by FieldName, and loads such a complement from an XML file. FillRowInfoNomina12_3_3
' writes complement fields first and voucher header fields after, then builds ClaveNomina from
' values already written to the row. Absent, empty or zero source values are turned into DBNull,
' and dates too early to store are replaced. CreateNomina12Object3_3 reads the file into a DataSet
' and hands it to an overload that takes a DataSet.
Imports LORVAVEX.MINETRA.Framework
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data.Info
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Tools
Imports CFDLib.Entities.CFDI.v3_3
Imports System.Xml

Namespace Business
Partial Public Class CLS_ReciboBAL

#Region "FUNCIONES DE PARSING DE NOMINA12"
    ''' <summary>
    ''' Fills the given row in place and returns that same row. The UUID is used only to build
    ''' ClaveNomina.
    ''' </summary>
    Private Function FillRowInfoNomina12_3_3(ByVal Comprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante, ByVal Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity, ByVal Row As DataRow, ByVal UUID As String) As DataRow

        Row.Item(FieldName.Version) = Nomina.Version
        Row.Item(FieldName.TipoNomina) = Nomina.TipoNomina

        ' An unset Date has year 1, so it fails the "year before 1753" test and is stored as 1
        ' January 1754. IIf evaluates both branches, and the result is boxed as Object before it
        ' is assigned.
        Row.Item(FieldName.FechaPago) = CObj(IIf(Nomina.FechaPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaPago))
        Row.Item(FieldName.FechaInicialPago) = CObj(IIf(Nomina.FechaInicialPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaInicialPago))
        Row.Item(FieldName.FechaFinalPago) = CObj(IIf(Nomina.FechaFinalPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaFinalPago))

        Row.Item(FieldName.NumDiasPagados) = Nomina.NumDiasPagados

        ' #Comentar porque ya es opcional 18 de agosto 2017
        If Not Nomina.Emisor Is Nothing Then
            ' In VB, comparing a String to Nothing is true for both a null string and an empty
            ' string. So "" is stored as DBNull, just as a missing value is.
            Row.Item(FieldName.EmisorCurp) = IIf(Nomina.Emisor.Curp = Nothing, DBNull.Value, Nomina.Emisor.Curp)
            Row.Item(FieldName.RegistroPatronal) = IIf(Nomina.Emisor.RegistroPatronal = Nothing, DBNull.Value, Nomina.Emisor.RegistroPatronal)
            Row.Item(FieldName.RfcPatronOrigen) = IIf(Nomina.Emisor.RfcPatronOrigen = Nothing, DBNull.Value, Nomina.Emisor.RfcPatronOrigen)

            ' With an Emisor but no EntidadSNCF, both resource columns are cleared. This keeps a
            ' reused row from keeping values from an earlier voucher.
            If Not Nomina.Emisor.EntidadSNCF Is Nothing Then
                Row.Item(FieldName.OrigenRecurso) = IIf(Nomina.Emisor.EntidadSNCF.OrigenRecurso = Nothing, DBNull.Value, Nomina.Emisor.EntidadSNCF.OrigenRecurso)
                ' A zero amount counts as absent. A real 0 is therefore stored as DBNull, not 0.
                Row.Item(FieldName.MontoRecursoPropio) = IIf(Nomina.Emisor.EntidadSNCF.MontoRecursoPropio = 0, DBNull.Value, Nomina.Emisor.EntidadSNCF.MontoRecursoPropio)
            Else
                Row.Item(FieldName.OrigenRecurso) = DBNull.Value
                Row.Item(FieldName.MontoRecursoPropio) = DBNull.Value
            End If

        Else
            Row.Item(FieldName.EmisorCurp) = DBNull.Value
            Row.Item(FieldName.RegistroPatronal) = DBNull.Value
            Row.Item(FieldName.RfcPatronOrigen) = DBNull.Value
            Row.Item(FieldName.OrigenRecurso) = DBNull.Value
            Row.Item(FieldName.MontoRecursoPropio) = DBNull.Value
        End If

        ' Each receptor column gets a value on both branches, with the same null, empty and zero
        ' rules as the Emisor fields.
        If Not Nomina.Receptor Is Nothing Then
            Row.Item(FieldName.CURP) = IIf(Nomina.Receptor.Curp = Nothing, DBNull.Value, Nomina.Receptor.Curp)
            Row.Item(FieldName.NumSeguridadSocial) = IIf(Nomina.Receptor.NumSeguridadSocial = Nothing, DBNull.Value, Nomina.Receptor.NumSeguridadSocial)
            ' This column gets the same 1754 date substitution as the payment dates. Unlike the
            ' text fields, it is never DBNull while a Receptor exists.
            Row.Item(FieldName.FechaInicioRelLaboral) = IIf(Nomina.Receptor.FechaInicioRelLaboral.Year < 1753, New Date(1754, 1, 1), Nomina.Receptor.FechaInicioRelLaboral)
            Row.Item(FieldName.Antiguedad) = IIf(Nomina.Receptor.Antigüedad = Nothing, DBNull.Value, Nomina.Receptor.Antigüedad)
            Row.Item(FieldName.TipoContrato) = IIf(Nomina.Receptor.TipoContrato = Nothing, DBNull.Value, Nomina.Receptor.TipoContrato)
            Row.Item(FieldName.Sindicalizado) = IIf(Nomina.Receptor.Sindicalizado = Nothing, DBNull.Value, Nomina.Receptor.Sindicalizado)
            Row.Item(FieldName.TipoJornada) = IIf(Nomina.Receptor.TipoJornada = Nothing, DBNull.Value, Nomina.Receptor.TipoJornada)
            Row.Item(FieldName.TipoRegimen) = IIf(Nomina.Receptor.TipoRegimen = Nothing, DBNull.Value, Nomina.Receptor.TipoRegimen)
            Row.Item(FieldName.NumEmpleado) = IIf(Nomina.Receptor.NumEmpleado = Nothing, DBNull.Value, Nomina.Receptor.NumEmpleado)
            Row.Item(FieldName.Departamento) = IIf(Nomina.Receptor.Departamento = Nothing, DBNull.Value, Nomina.Receptor.Departamento)
            Row.Item(FieldName.Puesto) = IIf(Nomina.Receptor.Puesto = Nothing, DBNull.Value, Nomina.Receptor.Puesto)
            Row.Item(FieldName.RiesgoPuesto) = IIf(Nomina.Receptor.RiesgoPuesto = Nothing, DBNull.Value, Nomina.Receptor.RiesgoPuesto)
            Row.Item(FieldName.PeriodicidadPago) = IIf(Nomina.Receptor.PeriodicidadPago = Nothing, DBNull.Value, Nomina.Receptor.PeriodicidadPago)
            Row.Item(FieldName.Banco) = IIf(Nomina.Receptor.Banco = Nothing, DBNull.Value, Nomina.Receptor.Banco)
            Row.Item(FieldName.CuentaBancaria) = IIf(Nomina.Receptor.CuentaBancaria = Nothing, DBNull.Value, Nomina.Receptor.CuentaBancaria)
            ' Zero salaries are stored as DBNull, as with MontoRecursoPropio.
            Row.Item(FieldName.SalarioBaseCotApor) = IIf(Nomina.Receptor.SalarioBaseCotApor = 0, DBNull.Value, Nomina.Receptor.SalarioBaseCotApor)
            Row.Item(FieldName.SalarioDiarioIntegrado) = IIf(Nomina.Receptor.SalarioDiarioIntegrado = 0, DBNull.Value, Nomina.Receptor.SalarioDiarioIntegrado)
            Row.Item(FieldName.ClaveEntFed) = IIf(Nomina.Receptor.ClaveEntFed = Nothing, DBNull.Value, Nomina.Receptor.ClaveEntFed)
        Else
            ' The no-Receptor branch also clears SubRFCLabora and SubPorcentajeTiempo, which the
            ' other branch leaves untouched.
            Row.Item(FieldName.CURP) = DBNull.Value
            Row.Item(FieldName.NumSeguridadSocial) = DBNull.Value
            Row.Item(FieldName.FechaInicioRelLaboral) = DBNull.Value
            Row.Item(FieldName.Antiguedad) = DBNull.Value
            Row.Item(FieldName.TipoContrato) = DBNull.Value
            Row.Item(FieldName.Sindicalizado) = DBNull.Value
            Row.Item(FieldName.TipoJornada) = DBNull.Value
            Row.Item(FieldName.TipoRegimen) = DBNull.Value
            Row.Item(FieldName.NumEmpleado) = DBNull.Value
            Row.Item(FieldName.Departamento) = DBNull.Value
            Row.Item(FieldName.Puesto) = DBNull.Value
            Row.Item(FieldName.RiesgoPuesto) = DBNull.Value
            Row.Item(FieldName.PeriodicidadPago) = DBNull.Value
            Row.Item(FieldName.Banco) = DBNull.Value
            Row.Item(FieldName.CuentaBancaria) = DBNull.Value
            Row.Item(FieldName.SalarioBaseCotApor) = DBNull.Value
            Row.Item(FieldName.SalarioDiarioIntegrado) = DBNull.Value
            Row.Item(FieldName.ClaveEntFed) = DBNull.Value
            Row.Item(FieldName.SubRFCLabora) = DBNull.Value
            Row.Item(FieldName.SubPorcentajeTiempo) = DBNull.Value
        End If

        ' Serie and Folio are concatenated with no separator. For example, Serie "A" and Folio
        ' "120" give "A120".
        Row.Item(FieldName.Series_Folios) = Comprobante.Serie + Comprobante.Folio
        Row.Item(FieldName.Folio) = Comprobante.Folio
        Row.Item(FieldName.Serie) = Comprobante.Serie
        ' Sucursal is always 1, whatever the voucher contains.
        Row.Item(FieldName.Sucursal) = 1
        Row.Item(FieldName.Moneda) = Comprobante.Moneda
        Row.Item(FieldName.TipodeCambio) = IIf(Comprobante.TipoCambio = 0, DBNull.Value, Comprobante.TipoCambio)
        Row.Item(FieldName.NoControl) = DBNull.Value
        Row.Item(FieldName.MetodoPago) = Comprobante.MetodoPago
        Row.Item(FieldName.CondicionesDePago) = Comprobante.CondicionesDePago
        Row.Item(FieldName.FormaPago) = Comprobante.FormaPago

        Row.Item(FieldName.RFC) = Comprobante.Receptor.Rfc
        Row.Item(FieldName.RazonSocial) = Comprobante.Receptor.Nombre

        ' The address columns are never read from the voucher. Each one gets a single period
        ' instead of DBNull.
        Row.Item(FieldName.Calle) = "."
        Row.Item(FieldName.NoExterior) = "."
        Row.Item(FieldName.NoInterior) = "."
        Row.Item(FieldName.Referencia) = "."
        Row.Item(FieldName.Colonia) = "."
        Row.Item(FieldName.Localidad) = "."
        Row.Item(FieldName.Municipio) = "."
        Row.Item(FieldName.Estado) = "."
        Row.Item(FieldName.Pais) = "."
        Row.Item(FieldName.CodigoPostal) = "."

        Row.Item(FieldName.Email) = DBNull.Value

        ' Val reads the leading numeric part of the value's text form. Text that does not start
        ' with a number yields 0 instead of an error.
        Row.Item(FieldName.Subtotal) = Val(Comprobante.SubTotal)
        Row.Item(FieldName.IVAImporte) = DBNull.Value
        Row.Item(FieldName.ErrorMessage) = "Importado OK"
        Row.Item(FieldName.Total) = Val(Comprobante.Total)

        ' Takes the first concept's description, so the voucher must have at least one concept. If
        ' Conceptos is empty, this line throws.
        Row.Item(FieldName.ConceptoPago) = Comprobante.Conceptos(0).Descripcion

        ' Reads RFC, NumEmpleado and ConceptoPago back from the row, so those columns must be
        ' written before this line. A DBNull NumEmpleado becomes an empty string through ToString.
        ' The pay dates are passed as raw values, not the 1754-substituted ones.
        Row.Item(FieldName.ClaveNomina) = CreateClavenomina(Row.Item(FieldName.RFC).ToString.Trim(), Row.Item(FieldName.NumEmpleado).ToString.Trim(), Nomina.FechaInicialPago, Nomina.FechaFinalPago, Row.Item(FieldName.ConceptoPago).ToString.Trim(), UUID)
        ' The overtime and disability columns are given the text "0" as defaults. Nothing in this
        ' method reads them from the complement.
        Row.Item(FieldName.DiasHorasExtra) = "0"
        Row.Item(FieldName.HorasExtra) = "0"
        Row.Item(FieldName.ImportePagadoHorasExtra) = "0"
        Row.Item(FieldName.HorasExtra) = "0"
        Row.Item(FieldName.TipoHorasExtra) = "0"
        Row.Item(FieldName.DescuentoIncapacidad) = "0"
        Row.Item(FieldName.DiasIncapacidad) = "0"
        Row.Item(FieldName.TipoIncapacidad) = "0"

        Return Row
    End Function

    ''' <summary>
    ''' Opens the XML file at FileName as a DataSet and lets the DataSet overload do the parsing.
    ''' Comprobante is passed through unchanged.
    ''' </summary>
    Private Function CreateNomina12Object3_3(ByVal FileName As String, Comprobante As Object) As CFDLib.Entities.Complementos.Nomina12.NominaEntity
        Try
            Dim Nomina As New CFDLib.Entities.Complementos.Nomina12.NominaEntity
            ' A null or empty path goes straight to the exception below. Nothing is read in that
            ' case.
            If String.IsNullOrEmpty(FileName) = False Then

                Dim DataSetNomina As New DataSet
                ' DataSet.ReadXml infers tables from the file's element structure. A missing or
                ' malformed file throws here and is caught below.
                DataSetNomina.ReadXml(FileName)

                Return CreateNomina12Object3_3(DataSetNomina, Comprobante)

            Else
                Throw New Exception("No pude obtener acceso a la ruta del xml.")
            End If
        Catch ex As Exception
            ' Every failure, including the empty-path one, is rethrown as a plain Exception. Its
            ' message is the original message plus the stack trace, so callers cannot tell the
            ' original exception type.
            Throw New Exception(ex.Message + vbNewLine + ex.StackTrace)
        End Try
    End Function

#End Region


End Class
End Namespace
