' Three private builders fill one payroll-receipt DataRow from a parsed CFDI document and its
' payroll complement, each for a different input shape: CFDI 4.0 with the nested Nomina 1.2
' entity, CFDI 4.0 with the flat NominaEntity, and CFDI 3.3 with the flat NominaEntity. Each
' writes the receipt header from Comprobante, payroll details from Nomina, fixed placeholders for
' address, overtime and incapacity columns, and the status text "Importado OK". Each then builds
' ClaveNomina with CreateClavenomina from values already written to the row. The caller's row is
' changed in place and the same object is returned.
Imports CFDLib.Entities.TimbreFiscalTools
Imports CFDLib.Entities
Imports CFDlibSerializer.Entities.Cfd33
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.DAO
Imports LORVAVEX.MINETRA.Reportes
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports CFDLib.DAO
Imports Oracle.ManagedDataAccess.Client
Imports CrystalDecisions.CrystalReports.Engine
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraReports.Parameters
Imports System.Windows.Forms


Namespace Business
    Partial Public Class CLS_ReciboBAL

#Region "Eventos"

        ''' <summary>
        ''' Handles the Nomina 1.2 shape, where Emisor, Receptor and EntidadSNCF are optional
        ''' sub-objects; every column in those groups is written on both branches of its null check.
        ''' Values go through IIf(x = Nothing, DBNull.Value, x), and VB's string comparison with
        ''' Nothing is true for both a null and an empty string, so "" is stored as DBNull; if a
        ''' property is numeric, the same test matches zero.
        ''' </summary>
        Private Function FillRowInfoNomina12_4_0(ByVal Comprobante As CFDlibSerializer.Entities.Cfd40.Comprobante, Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity, Row As DataRow, UUID As String) As DataRow

            Row(FieldName.Version) = Nomina.Version
            Row(FieldName.TipoNomina) = Nomina.TipoNomina
            ' Dates earlier than year 1753, including an unset DateTime (year 1), are replaced
            ' with 1 January 1754. For example, a default FechaPago of 0001-01-01 is stored as
            ' 1754-01-01, while 2024-05-15 passes through unchanged.
            Row(FieldName.FechaPago) = IIf(Nomina.FechaPago.Year < 1753, New DateTime(1754, 1, 1), Nomina.FechaPago)
            Row(FieldName.FechaInicialPago) = IIf(Nomina.FechaInicialPago.Year < 1753, New DateTime(1754, 1, 1), Nomina.FechaInicialPago)
            Row(FieldName.FechaFinalPago) = IIf(Nomina.FechaFinalPago.Year < 1753, New DateTime(1754, 1, 1), Nomina.FechaFinalPago)
            Row(FieldName.NumDiasPagados) = Nomina.NumDiasPagados
            If Not Nomina.Emisor Is Nothing Then
                Row(FieldName.EmisorCurp) = IIf(Nomina.Emisor.Curp = Nothing, DBNull.Value, Nomina.Emisor.Curp)
                Row(FieldName.RegistroPatronal) = IIf(Nomina.Emisor.RegistroPatronal = Nothing, DBNull.Value, Nomina.Emisor.RegistroPatronal)

                Row(FieldName.RfcPatronOrigen) = IIf(Nomina.Emisor.RfcPatronOrigen = Nothing, DBNull.Value, Nomina.Emisor.RfcPatronOrigen)

                ' EntidadSNCF is optional inside Emisor, so OrigenRecurso and MontoRecursoPropio
                ' get DBNull when it is absent.
                If Not Nomina.Emisor.EntidadSNCF Is Nothing Then
                    Row(FieldName.OrigenRecurso) = IIf(Nomina.Emisor.EntidadSNCF.OrigenRecurso = Nothing, DBNull.Value, Nomina.Emisor.EntidadSNCF.OrigenRecurso)
                    Row(FieldName.MontoRecursoPropio) = IIf(Nomina.Emisor.EntidadSNCF.MontoRecursoPropio = Nothing, DBNull.Value, Nomina.Emisor.EntidadSNCF.MontoRecursoPropio)
                Else
                    Row(FieldName.OrigenRecurso) = DBNull.Value
                    Row(FieldName.MontoRecursoPropio) = DBNull.Value
                End If


            Else
                ' Without an Emisor, all five emisor-derived columns are set to DBNull explicitly.
                Row(FieldName.EmisorCurp) = DBNull.Value
                Row(FieldName.RegistroPatronal) = DBNull.Value
                Row(FieldName.RfcPatronOrigen) = DBNull.Value
                Row(FieldName.OrigenRecurso) = DBNull.Value
                Row(FieldName.MontoRecursoPropio) = DBNull.Value
            End If


            ' With a Receptor present, SubRFCLabora and SubPorcentajeTiempo are not written, so
            ' they keep whatever the row already held. Only the Else branch sets them to DBNull.
            If Not Nomina.Receptor Is Nothing Then
                Row(FieldName.CURP) = IIf(Nomina.Receptor.Curp = Nothing, DBNull.Value, Nomina.Receptor.Curp)
                Row(FieldName.NumSeguridadSocial) = IIf(Nomina.Receptor.NumSeguridadSocial = Nothing, DBNull.Value, Nomina.Receptor.NumSeguridadSocial)
                ' Unlike the other receptor fields, this date is clamped rather than turned into
                ' DBNull. It becomes DBNull only when the whole Receptor is missing, in the Else
                ' branch.
                Row(FieldName.FechaInicioRelLaboral) = IIf(Nomina.Receptor.FechaInicioRelLaboral.Year < 1753, New DateTime(1754, 1, 1), Nomina.Receptor.FechaInicioRelLaboral)
                ' The source property is spelled with a diaeresis (Antigüedad) and is mapped to
                ' the Antiguedad column.
                Row(FieldName.Antiguedad) = IIf(Nomina.Receptor.Antigüedad = Nothing, DBNull.Value, Nomina.Receptor.Antigüedad)
                Row(FieldName.TipoContrato) = IIf(Nomina.Receptor.TipoContrato = Nothing, DBNull.Value, Nomina.Receptor.TipoContrato)
                Row(FieldName.Sindicalizado) = IIf(Nomina.Receptor.Sindicalizado = Nothing, DBNull.Value, Nomina.Receptor.Sindicalizado)

                Row(FieldName.TipoJornada) = IIf(Nomina.Receptor.TipoJornada = Nothing, DBNull.Value, Nomina.Receptor.TipoJornada)
                Row(FieldName.TipoRegimen) = IIf(Nomina.Receptor.TipoRegimen = Nothing, DBNull.Value, Nomina.Receptor.TipoRegimen)
                Row(FieldName.NumEmpleado) = IIf(Nomina.Receptor.NumEmpleado = Nothing, DBNull.Value, Nomina.Receptor.NumEmpleado)
                Row(FieldName.Departamento) = IIf(Nomina.Receptor.Departamento = Nothing, DBNull.Value, Nomina.Receptor.Departamento)
                Row(FieldName.Puesto) = IIf(Nomina.Receptor.Puesto = Nothing, DBNull.Value, Nomina.Receptor.Puesto)
                Row(FieldName.RiesgoPuesto) = IIf(Nomina.Receptor.RiesgoPuesto = Nothing, DBNull.Value, Nomina.Receptor.RiesgoPuesto)
                Row(FieldName.PeriodicidadPago) = IIf(Nomina.Receptor.PeriodicidadPago = Nothing, DBNull.Value, Nomina.Receptor.PeriodicidadPago)
                Row(FieldName.Banco) = IIf(Nomina.Receptor.Banco = Nothing, DBNull.Value, Nomina.Receptor.Banco)
                Row(FieldName.CuentaBancaria) = IIf(Nomina.Receptor.CuentaBancaria = Nothing, DBNull.Value, Nomina.Receptor.CuentaBancaria)
                Row(FieldName.SalarioBaseCotApor) = IIf(Nomina.Receptor.SalarioBaseCotApor = Nothing, DBNull.Value, Nomina.Receptor.SalarioBaseCotApor)
                Row(FieldName.SalarioDiarioIntegrado) = IIf(Nomina.Receptor.SalarioDiarioIntegrado = Nothing, DBNull.Value, Nomina.Receptor.SalarioDiarioIntegrado)
                Row(FieldName.ClaveEntFed) = IIf(Nomina.Receptor.ClaveEntFed = Nothing, DBNull.Value, Nomina.Receptor.ClaveEntFed)

            Else
                Row(FieldName.CURP) = DBNull.Value
                Row(FieldName.NumSeguridadSocial) = DBNull.Value
                Row(FieldName.FechaInicioRelLaboral) = DBNull.Value
                Row(FieldName.Antiguedad) = DBNull.Value
                Row(FieldName.TipoContrato) = DBNull.Value
                Row(FieldName.Sindicalizado) = DBNull.Value
                Row(FieldName.TipoJornada) = DBNull.Value
                Row(FieldName.TipoRegimen) = DBNull.Value
                Row(FieldName.NumEmpleado) = DBNull.Value
                Row(FieldName.Departamento) = DBNull.Value
                Row(FieldName.Puesto) = DBNull.Value
                Row(FieldName.RiesgoPuesto) = DBNull.Value
                Row(FieldName.PeriodicidadPago) = DBNull.Value
                Row(FieldName.Banco) = DBNull.Value
                Row(FieldName.CuentaBancaria) = DBNull.Value
                Row(FieldName.SalarioBaseCotApor) = DBNull.Value
                Row(FieldName.SalarioDiarioIntegrado) = DBNull.Value
                Row(FieldName.ClaveEntFed) = DBNull.Value

                Row(FieldName.SubRFCLabora) = DBNull.Value
                Row(FieldName.SubPorcentajeTiempo) = DBNull.Value
            End If

            ' The & operator treats a Nothing operand as an empty string. So Serie "A" and Folio
            ' "123" give "A123", and a missing Serie gives just "123".
            Row(FieldName.Series_Folios) = Comprobante.Serie & Comprobante.Folio
            Row(FieldName.Folio) = Comprobante.Folio
            Row(FieldName.Serie) = Comprobante.Serie
            ' Sucursal is always the constant 1, whatever the document contains.
            Row(FieldName.Sucursal) = 1
            Row(FieldName.Moneda) = Comprobante.Moneda
            ' A missing TipoCambio becomes DBNull. If the property is numeric, a value of zero is
            ' also stored as DBNull.
            Row(FieldName.TipodeCambio) = IIf(Comprobante.TipoCambio = Nothing, DBNull.Value, Comprobante.TipoCambio)
            Row(FieldName.NoControl) = DBNull.Value
            Row(FieldName.MetodoPago) = Comprobante.MetodoPago
            Row(FieldName.CondicionesDePago) = Comprobante.CondicionesDePago
            Row(FieldName.FormaPago) = Comprobante.FormaPago
            ' Comprobante.Receptor is dereferenced without a check, so a document without a
            ' Receptor raises NullReferenceException here.
            Row(FieldName.RFC) = Comprobante.Receptor.Rfc
            Row(FieldName.RazonSocial) = Comprobante.Receptor.Nombre
            ' The address columns are never read from the document. Each gets the placeholder ".",
            ' so they are non-empty but carry no data.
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
            ' Val reads the leading number of the text using "." as the decimal separator. For
            ' example, "1500.50" becomes 1500.5, and text with no leading digits becomes 0 instead
            ' of raising an error.
            Row(FieldName.Subtotal) = Val(Comprobante.SubTotal)
            Row(FieldName.IVAImporte) = DBNull.Value
            Row(FieldName.ErrorMessage) = "Importado OK"
            Row(FieldName.Total) = Val(Comprobante.Total)
            ' Only the first concept's description is used. A document with an empty Conceptos
            ' collection throws here.
            Row(FieldName.ConceptoPago) = Comprobante.Conceptos(0).Descripcion
            ' CreateClavenomina reads RFC, NumEmpleado and ConceptoPago back from the row, so
            ' those assignments must come before this line. ToString.Trim turns a DBNull
            ' NumEmpleado (no Receptor) into "" and removes surrounding spaces before the key is
            ' built.
            Row(FieldName.ClaveNomina) = CreateClavenomina(Row(FieldName.RFC).ToString.Trim, Row(FieldName.NumEmpleado).ToString.Trim, Nomina.FechaInicialPago, Nomina.FechaFinalPago, Row(FieldName.ConceptoPago).ToString.Trim, UUID)
            ' The overtime and incapacity columns are not taken from the complement. Each is
            ' filled with the text "0".
            Row(FieldName.DiasHorasExtra) = "0"
            Row(FieldName.HorasExtra) = "0"
            Row(FieldName.ImportePagadoHorasExtra) = "0"
            Row(FieldName.HorasExtra) = "0"
            Row(FieldName.TipoHorasExtra) = "0"
            Row(FieldName.DescuentoIncapacidad) = "0"
            Row(FieldName.DiasIncapacidad) = "0"
            Row(FieldName.TipoIncapacidad) = "0"


            ' Returns the same DataRow instance that was passed in.
            Return Row
        End Function

        ''' <summary>
        ''' Handles the flat NominaEntity under a CFDI 4.0 document. Payroll values are copied as
        ''' they are, with no Nothing-to-DBNull mapping; only the dates are clamped to 1754-01-01
        ''' when they are earlier than 1753. The header block matches the other two builders, so a
        ''' change to it must be repeated in all three.
        ''' </summary>
        Private Function FillRowInfo4_0(ByVal Comprobante As CFDlibSerializer.Entities.Cfd40.Comprobante, Nomina As CFDLib.Entities.NominaEntity, Row As DataRow, UUID As String) As DataRow
            Row(FieldName.Series_Folios) = Comprobante.Serie & Comprobante.Folio
            Row(FieldName.Folio) = Comprobante.Folio
            Row(FieldName.Serie) = Comprobante.Serie
            Row(FieldName.Sucursal) = 1
            Row(FieldName.Moneda) = Comprobante.Moneda
            Row(FieldName.TipodeCambio) = IIf(Comprobante.TipoCambio = Nothing, DBNull.Value, Comprobante.TipoCambio)
            Row(FieldName.NoControl) = DBNull.Value
            Row(FieldName.MetodoPago) = Comprobante.MetodoPago
            Row(FieldName.CondicionesDePago) = Comprobante.CondicionesDePago
            Row(FieldName.FormaPago) = Comprobante.FormaPago
            Row(FieldName.RFC) = Comprobante.Receptor.Rfc
            Row(FieldName.RazonSocial) = Comprobante.Receptor.Nombre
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
            Row(FieldName.Subtotal) = Val(Comprobante.SubTotal)
            Row(FieldName.IVAImporte) = DBNull.Value
            Row(FieldName.ErrorMessage) = "Importado OK"
            Row(FieldName.Total) = Val(Comprobante.Total)
            Row(FieldName.ConceptoPago) = Comprobante.Conceptos(0).Descripcion
            ' No null checks are made on Nomina here, so a Nothing Nomina throws on its first
            ' access.
            Row(FieldName.RegistroPatronal) = Nomina.RegistroPatronal
            Row(FieldName.NumEmpleado) = Nomina.NumEmpleado
            Row(FieldName.CURP) = Nomina.Curp
            Row(FieldName.TipoRegimen) = Nomina.TipoRegimen
            Row(FieldName.NumSeguridadSocial) = Nomina.NumSeguridadSocial
            Row(FieldName.FechaPago) = IIf(Nomina.FechaPago.Year < 1753, New DateTime(1754, 1, 1), Nomina.FechaPago)
            Row(FieldName.FechaInicialPago) = IIf(Nomina.FechaInicialPago.Year < 1753, New DateTime(1754, 1, 1), Nomina.FechaInicialPago)
            Row(FieldName.FechaFinalPago) = IIf(Nomina.FechaFinalPago.Year < 1753, New DateTime(1754, 1, 1), Nomina.FechaFinalPago)
            Row(FieldName.NumDiasPagados) = Nomina.NumDiasPagados
            Row(FieldName.Departamento) = Nomina.Departamento
            ' CLABE is filled only by the flat-entity builders. The Nomina 1.2 builder writes
            ' CuentaBancaria instead.
            Row(FieldName.CLABE) = Nomina.Clabe
            Row(FieldName.Banco) = Nomina.Banco
            Row(FieldName.FechaInicioRelLaboral) = IIf(Nomina.FechaInicioRelLaboral.Year < 1753, New DateTime(1754, 1, 1), Nomina.FechaInicioRelLaboral)
            Row(FieldName.Antiguedad) = Nomina.Antiguedad
            Row(FieldName.Puesto) = Nomina.Puesto
            Row(FieldName.TipoContrato) = Nomina.TipoContrato
            Row(FieldName.TipoJornada) = Nomina.TipoJornada
            Row(FieldName.PeriodicidadPago) = Nomina.PeriodicidadPago
            ' Unlike the Nomina 1.2 path, these values are converted with CType and are not
            ' trimmed. Any spaces in RFC, NumEmpleado or the concept description therefore reach
            ' CreateClavenomina unchanged. The call must stay after the three columns are
            ' assigned.
            Row(FieldName.ClaveNomina) = CreateClavenomina(CType(Row(FieldName.RFC), String), CType(Row(FieldName.NumEmpleado), String), Nomina.FechaInicialPago, Nomina.FechaFinalPago, CType(Row(FieldName.ConceptoPago), String), UUID)
            ' The source property name SalarioBaseCotApoor is used as it stands; it feeds the
            ' SalarioBaseCotApor column.
            Row(FieldName.SalarioBaseCotApor) = Nomina.SalarioBaseCotApoor
            Row(FieldName.RiesgoPuesto) = Nomina.RiesgoPuesto
            Row(FieldName.SalarioDiarioIntegrado) = Nomina.SalarioDiarioIntegrado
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
        ''' Same mapping as FillRowInfo4_0, except that Comprobante is the 3.3 entity type from
        ''' EntityObjects.cfdv3_3. The body matches line for line, so edits to one builder need
        ''' mirroring in the other.
        ''' </summary>
        Private Function FillRowInfo3_3(ByVal Comprobante As EntityObjects.cfdv3_3.Comprobante, Nomina As CFDLib.Entities.NominaEntity, Row As DataRow, UUID As String) As DataRow
            Row(FieldName.Series_Folios) = Comprobante.Serie & Comprobante.Folio
            Row(FieldName.Folio) = Comprobante.Folio
            Row(FieldName.Serie) = Comprobante.Serie
            Row(FieldName.Sucursal) = 1
            Row(FieldName.Moneda) = Comprobante.Moneda
            Row(FieldName.TipodeCambio) = IIf(Comprobante.TipoCambio = Nothing, DBNull.Value, Comprobante.TipoCambio)
            Row(FieldName.NoControl) = DBNull.Value
            Row(FieldName.MetodoPago) = Comprobante.MetodoPago
            Row(FieldName.CondicionesDePago) = Comprobante.CondicionesDePago
            Row(FieldName.FormaPago) = Comprobante.FormaPago
            Row(FieldName.RFC) = Comprobante.Receptor.Rfc
            Row(FieldName.RazonSocial) = Comprobante.Receptor.Nombre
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
            Row(FieldName.Subtotal) = Val(Comprobante.SubTotal)
            Row(FieldName.IVAImporte) = DBNull.Value
            Row(FieldName.ErrorMessage) = "Importado OK"
            Row(FieldName.Total) = Val(Comprobante.Total)
            ' This also relies on at least one concept being present, and only its description
            ' becomes ConceptoPago.
            Row(FieldName.ConceptoPago) = Comprobante.Conceptos(0).Descripcion
            Row(FieldName.RegistroPatronal) = Nomina.RegistroPatronal
            Row(FieldName.NumEmpleado) = Nomina.NumEmpleado
            Row(FieldName.CURP) = Nomina.Curp
            Row(FieldName.TipoRegimen) = Nomina.TipoRegimen
            Row(FieldName.NumSeguridadSocial) = Nomina.NumSeguridadSocial
            ' The same 1753 floor and 1754-01-01 substitute used by the 4.0 builders applies to
            ' all four dates in this method.
            Row(FieldName.FechaPago) = IIf(Nomina.FechaPago.Year < 1753, New DateTime(1754, 1, 1), Nomina.FechaPago)
            Row(FieldName.FechaInicialPago) = IIf(Nomina.FechaInicialPago.Year < 1753, New DateTime(1754, 1, 1), Nomina.FechaInicialPago)
            Row(FieldName.FechaFinalPago) = IIf(Nomina.FechaFinalPago.Year < 1753, New DateTime(1754, 1, 1), Nomina.FechaFinalPago)
            Row(FieldName.NumDiasPagados) = Nomina.NumDiasPagados
            Row(FieldName.Departamento) = Nomina.Departamento
            Row(FieldName.CLABE) = Nomina.Clabe
            Row(FieldName.Banco) = Nomina.Banco
            Row(FieldName.FechaInicioRelLaboral) = IIf(Nomina.FechaInicioRelLaboral.Year < 1753, New DateTime(1754, 1, 1), Nomina.FechaInicioRelLaboral)
            Row(FieldName.Antiguedad) = Nomina.Antiguedad
            Row(FieldName.Puesto) = Nomina.Puesto
            Row(FieldName.TipoContrato) = Nomina.TipoContrato
            Row(FieldName.TipoJornada) = Nomina.TipoJornada
            Row(FieldName.PeriodicidadPago) = Nomina.PeriodicidadPago
            ' The key is built from the 3.3 receptor RFC, the flat entity's employee number, the
            ' payment period dates and the UUID. As in the 4.0 flat path, the values are not
            ' trimmed.
            Row(FieldName.ClaveNomina) = CreateClavenomina(CType(Row(FieldName.RFC), String), CType(Row(FieldName.NumEmpleado), String), Nomina.FechaInicialPago, Nomina.FechaFinalPago, CType(Row(FieldName.ConceptoPago), String), UUID)
            Row(FieldName.SalarioBaseCotApor) = Nomina.SalarioBaseCotApoor
            Row(FieldName.RiesgoPuesto) = Nomina.RiesgoPuesto
            Row(FieldName.SalarioDiarioIntegrado) = Nomina.SalarioDiarioIntegrado
            Row(FieldName.DiasHorasExtra) = "0"
            Row(FieldName.HorasExtra) = "0"
            Row(FieldName.ImportePagadoHorasExtra) = "0"
            Row(FieldName.HorasExtra) = "0"
            Row(FieldName.TipoHorasExtra) = "0"
            Row(FieldName.DescuentoIncapacidad) = "0"
            Row(FieldName.DiasIncapacidad) = "0"
            Row(FieldName.TipoIncapacidad) = "0"

            ' Returns the row passed in, now fully populated for the 3.3 document.
            Return Row
        End Function


#End Region


    End Class
End Namespace
