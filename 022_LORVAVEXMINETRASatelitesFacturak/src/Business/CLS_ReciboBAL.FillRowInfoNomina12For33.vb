' Maps a CFDI 3.3 comprobante and its payroll (Nomina 1.2) complement onto a DataRow, and loads
' that complement from an XML file. FillRowInfoNomina12_3_3 writes the payroll header, emisor and
' receptor data, then comprobante-level values, placeholder address fields and totals. It then
' derives ClaveNomina from values it has already written to the row. CreateNomina12Object3_3 reads
' the XML into a DataSet and hands it to the overload that accepts a DataSet.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccess
Imports LORVAVEX.cnsCore.Kernel
Imports System.Security.Cryptography.X509Certificates
Imports Cryptography
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace Business
    Partial Public Class CLS_ReciboBAL
        Inherits BaseModule

        ''' <summary>
        ''' Writes into the Row it receives and returns that same instance, so the caller's row is
        ''' changed. Row must already contain a column for every FieldName used here.
        ''' </summary>
        Private Function FillRowInfoNomina12_3_3(Comprobante As cfdv3_3.Comprobante, Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity, Row As DataRow, UUID As String) As DataRow

            Row(FieldName.Version) = Nomina.Version
            Row(FieldName.TipoNomina) = Nomina.TipoNomina
            ' A date whose year is before 1753 is stored as the start of 1754. This includes an
            ' unset Date, whose year is 1. For example, a FechaPago of Date.MinValue becomes the
            ' 1754 value, while any later date is kept unchanged.
            Row(FieldName.FechaPago) = IIf(Nomina.FechaPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaPago)
            Row(FieldName.FechaInicialPago) = IIf(Nomina.FechaInicialPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaInicialPago)
            Row(FieldName.FechaFinalPago) = IIf(Nomina.FechaFinalPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaFinalPago)
            Row(FieldName.NumDiasPagados) = Nomina.NumDiasPagados

            If Nomina.Emisor IsNot Nothing Then
                ' For a String, "= Nothing" in VB is true for both Nothing and an empty string, so
                ' either becomes DBNull. For a numeric value the same test is true for zero.
                Row(FieldName.EmisorCurp) = IIf(Nomina.Emisor.Curp = Nothing, System.DBNull.Value, Nomina.Emisor.Curp)
                Row(FieldName.RegistroPatronal) = IIf(Nomina.Emisor.RegistroPatronal = Nothing, System.DBNull.Value, Nomina.Emisor.RegistroPatronal)
                Row(FieldName.RfcPatronOrigen) = IIf(Nomina.Emisor.RfcPatronOrigen = Nothing, System.DBNull.Value, Nomina.Emisor.RfcPatronOrigen)

                If Nomina.Emisor.EntidadSNCF IsNot Nothing Then
                    Row(FieldName.OrigenRecurso) = IIf(Nomina.Emisor.EntidadSNCF.OrigenRecurso = Nothing, System.DBNull.Value, Nomina.Emisor.EntidadSNCF.OrigenRecurso)
                    Row(FieldName.MontoRecursoPropio) = IIf(Nomina.Emisor.EntidadSNCF.MontoRecursoPropio = Nothing, System.DBNull.Value, Nomina.Emisor.EntidadSNCF.MontoRecursoPropio)
                Else
                    Row(FieldName.OrigenRecurso) = System.DBNull.Value
                    Row(FieldName.MontoRecursoPropio) = System.DBNull.Value
                End If
            Else
                Row(FieldName.EmisorCurp) = System.DBNull.Value
                Row(FieldName.RegistroPatronal) = System.DBNull.Value
                Row(FieldName.RfcPatronOrigen) = System.DBNull.Value
                Row(FieldName.OrigenRecurso) = System.DBNull.Value
                Row(FieldName.MontoRecursoPropio) = System.DBNull.Value
            End If

            If Nomina.Receptor IsNot Nothing Then
                Row(FieldName.CURP) = IIf(Nomina.Receptor.Curp = Nothing, System.DBNull.Value, Nomina.Receptor.Curp)
                Row(FieldName.NumSeguridadSocial) = IIf(Nomina.Receptor.NumSeguridadSocial = Nothing, System.DBNull.Value, Nomina.Receptor.NumSeguridadSocial)
                ' Uses the same pre-1753 substitution as the payment dates. When there is no
                ' receptor, this column gets DBNull instead of the substitute date.
                Row(FieldName.FechaInicioRelLaboral) = IIf(Nomina.Receptor.FechaInicioRelLaboral.Year < 1753, New Date(1754, 1, 1), Nomina.Receptor.FechaInicioRelLaboral)
                Row(FieldName.Antiguedad) = IIf(Nomina.Receptor.Antigüedad = Nothing, System.DBNull.Value, Nomina.Receptor.Antigüedad)
                Row(FieldName.TipoContrato) = IIf(Nomina.Receptor.TipoContrato = Nothing, System.DBNull.Value, Nomina.Receptor.TipoContrato)
                Row(FieldName.Sindicalizado) = IIf(Nomina.Receptor.Sindicalizado = Nothing, System.DBNull.Value, Nomina.Receptor.Sindicalizado)
                Row(FieldName.TipoJornada) = IIf(Nomina.Receptor.TipoJornada = Nothing, System.DBNull.Value, Nomina.Receptor.TipoJornada)
                Row(FieldName.TipoRegimen) = IIf(Nomina.Receptor.TipoRegimen = Nothing, System.DBNull.Value, Nomina.Receptor.TipoRegimen)
                Row(FieldName.NumEmpleado) = IIf(Nomina.Receptor.NumEmpleado = Nothing, System.DBNull.Value, Nomina.Receptor.NumEmpleado)
                Row(FieldName.Departamento) = IIf(Nomina.Receptor.Departamento = Nothing, System.DBNull.Value, Nomina.Receptor.Departamento)
                Row(FieldName.Puesto) = IIf(Nomina.Receptor.Puesto = Nothing, System.DBNull.Value, Nomina.Receptor.Puesto)
                Row(FieldName.RiesgoPuesto) = IIf(Nomina.Receptor.RiesgoPuesto = Nothing, System.DBNull.Value, Nomina.Receptor.RiesgoPuesto)
                Row(FieldName.PeriodicidadPago) = IIf(Nomina.Receptor.PeriodicidadPago = Nothing, System.DBNull.Value, Nomina.Receptor.PeriodicidadPago)
                Row(FieldName.Banco) = IIf(Nomina.Receptor.Banco = Nothing, System.DBNull.Value, Nomina.Receptor.Banco)
                Row(FieldName.CuentaBancaria) = IIf(Nomina.Receptor.CuentaBancaria = Nothing, System.DBNull.Value, Nomina.Receptor.CuentaBancaria)
                Row(FieldName.SalarioBaseCotApor) = IIf(Nomina.Receptor.SalarioBaseCotApor = Nothing, System.DBNull.Value, Nomina.Receptor.SalarioBaseCotApor)
                Row(FieldName.SalarioDiarioIntegrado) = IIf(Nomina.Receptor.SalarioDiarioIntegrado = Nothing, System.DBNull.Value, Nomina.Receptor.SalarioDiarioIntegrado)
                Row(FieldName.ClaveEntFed) = IIf(Nomina.Receptor.ClaveEntFed = Nothing, System.DBNull.Value, Nomina.Receptor.ClaveEntFed)
            Else
                Row(FieldName.CURP) = System.DBNull.Value
                Row(FieldName.NumSeguridadSocial) = System.DBNull.Value
                Row(FieldName.FechaInicioRelLaboral) = System.DBNull.Value
                Row(FieldName.Antiguedad) = System.DBNull.Value
                Row(FieldName.TipoContrato) = System.DBNull.Value
                Row(FieldName.Sindicalizado) = System.DBNull.Value
                Row(FieldName.TipoJornada) = System.DBNull.Value
                Row(FieldName.TipoRegimen) = System.DBNull.Value
                Row(FieldName.NumEmpleado) = System.DBNull.Value
                Row(FieldName.Departamento) = System.DBNull.Value
                Row(FieldName.Puesto) = System.DBNull.Value
                Row(FieldName.RiesgoPuesto) = System.DBNull.Value
                Row(FieldName.PeriodicidadPago) = System.DBNull.Value
                Row(FieldName.Banco) = System.DBNull.Value
                Row(FieldName.CuentaBancaria) = System.DBNull.Value
                Row(FieldName.SalarioBaseCotApor) = System.DBNull.Value
                Row(FieldName.SalarioDiarioIntegrado) = System.DBNull.Value
                Row(FieldName.ClaveEntFed) = System.DBNull.Value
                Row(FieldName.SubRFCLabora) = System.DBNull.Value
                Row(FieldName.SubPorcentajeTiempo) = System.DBNull.Value
            End If

            ' Plain concatenation with no separator: Serie "A" and Folio "100" give "A100". A
            ' Nothing part contributes an empty string.
            Row(FieldName.Series_Folios) = Comprobante.Serie & Comprobante.Folio
            Row(FieldName.Folio) = Comprobante.Folio
            Row(FieldName.Serie) = Comprobante.Serie
            ' Sucursal is always 1, whatever the comprobante contains.
            Row(FieldName.Sucursal) = 1
            Row(FieldName.Moneda) = Comprobante.Moneda
            ' A TipoCambio of zero is stored as DBNull rather than 0.
            Row(FieldName.TipodeCambio) = IIf(Comprobante.TipoCambio = 0, System.DBNull.Value, Comprobante.TipoCambio)
            Row(FieldName.NoControl) = System.DBNull.Value
            Row(FieldName.MetodoPago) = Comprobante.MetodoPago
            Row(FieldName.CondicionesDePago) = Comprobante.CondicionesDePago
            Row(FieldName.FormaPago) = Comprobante.FormaPago

            ' Comprobante.Receptor is dereferenced without a check, so a comprobante without a
            ' receptor raises NullReferenceException here.
            Row(FieldName.RFC) = Comprobante.Receptor.Rfc
            Row(FieldName.RazonSocial) = Comprobante.Receptor.Nombre

            ' Every address column gets the literal "." and Email gets DBNull. The comprobante
            ' supplies none of these values.
            Row(FieldName.Calle) = "."
            Row(FieldName.NoExterior) = "."
            Row(FieldName.NoInterior) = "."
            Row(FieldName.Referencia) = "."
            Row(FieldName.Colonia) = "."
            Row(FieldName.Localidad) = "."
            Row(FieldName.Municipio) = "."
            Row(FieldName.Estado) = "."
            Row(FieldName.Pais) = "."
            Row(FieldName.CodigoPostal) = "."
            Row(FieldName.Email) = DBNull.Value

            ' Val returns a Double, so Subtotal and Total are stored as Double values.
            Row(FieldName.Subtotal) = Val(Comprobante.SubTotal)
            Row(FieldName.IVAImporte) = System.DBNull.Value
            ' Every row built here is marked with the success text. Nothing in this method records
            ' a failure.
            Row(FieldName.ErrorMessage) = "Importado OK"
            Row(FieldName.Total) = Val(Comprobante.Total)
            ' Reads the first concept's description, so Conceptos must contain at least one
            ' element or an index exception is raised.
            Row(FieldName.ConceptoPago) = Comprobante.Conceptos(0).Descripcion
            ' Builds the key from values already in the row, so this call must stay after RFC,
            ' NumEmpleado and ConceptoPago are set. With no receptor, NumEmpleado is DBNull and
            ' ToString gives an empty string. The dates passed are the raw Nomina values, not the
            ' substituted 1754 ones.
            Row(FieldName.ClaveNomina) = CreateClavenomina(Row(FieldName.RFC).ToString.Trim, Row(FieldName.NumEmpleado).ToString.Trim, Nomina.FechaInicialPago, Nomina.FechaFinalPago, Row(FieldName.ConceptoPago).ToString.Trim, UUID)
            ' The overtime and incapacity columns are filled with the string "0", not taken from
            ' the complement.
            Row(FieldName.DiasHorasExtra) = "0"
            Row(FieldName.HorasExtra) = "0"
            Row(FieldName.ImportePagadoHorasExtra) = "0"
            Row(FieldName.HorasExtra) = "0"
            Row(FieldName.TipoHorasExtra) = "0"

            Row(FieldName.DescuentoIncapacidad) = "0"
            Row(FieldName.DiasIncapacidad) = "0"
            Row(FieldName.TipoIncapacidad) = "0"

            Return Row
        End Function

        ''' <summary>
        ''' Parses the XML file at FileName into a DataSet, with the schema inferred from the file,
        ''' and returns the entity built by the DataSet overload.
        ''' </summary>
        Private Function CreateNomina12Object3_3(ByVal FileName As String, Comprobante As Object) As CFDLib.Entities.Complementos.Nomina12.NominaEntity
            Try
                Dim LOGRecibo As New CFDLib.Entities.Complementos.Nomina12.NominaEntity
                If Not (String.IsNullOrEmpty(FileName)) Then

                    Dim MemStream As New DataSet
                    MemStream.ReadXml(FileName)
                    Return CreateNomina12Object3_3(MemStream, Comprobante)
                Else
                    ' A Nothing or empty FileName is rejected before any file access.
                    Throw New Exception("No pude obtener acceso a la ruta del xml.")
                End If
            Catch ex As Exception
                ' Every failure is rethrown as a plain Exception whose message is the original
                ' message plus its stack trace. The original exception type is lost, and the
                ' empty-path error also passes through here.
                Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
            End Try
        End Function
    End Class
End Namespace
