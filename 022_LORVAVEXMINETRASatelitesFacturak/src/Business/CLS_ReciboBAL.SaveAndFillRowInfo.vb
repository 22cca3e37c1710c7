' Turns payroll receipt data into rows for storage. Save loads an XML file into a DataSet and
' continues only when it finds a Nomina table that has rows and a Version column. It then reports
' version "1.1" through the ByRef argument and builds a book dataset through
' GetNominaBookDataSet2_2. It saves that dataset through the class's Transaction when one is set,
' and returns the ClaveNomina of the first header row. The three FillRowInfo variants copy a
' parsed comprobante and its payroll complement into one DataRow with a shared set of columns.
' They differ in where the subtotal and total come from, in how missing parts become DBNull, and
' in which key builder they call.
#Region "Imports"

Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.PROCNASA.DataAccess
Imports CFDLib
#End Region

Namespace Business
    Partial Public Class CLS_ReciboBAL

#Region "Public Functions"
        ''' <summary>
        ''' Returns the first header row's ClaveNomina after saving. It returns Nothing when the
        ''' file name is null or empty, when the XML has no Nomina table, or when that table has no
        ''' rows or no Version column. It also returns Nothing when the built dataset has no header
        ''' rows. versionNomina is only written on the path that passes the Version check, so on
        ''' earlier returns the caller keeps its own value.
        ''' </summary>
        Public Function Save(ByVal FileName As String, ByVal Comprobante As EntityObjects.cfdv2_2.Comprobante, ByRef versionNomina As String, ByVal UUID As String) As String
            If Not String.IsNullOrEmpty(FileName) Then

                Dim nominaRecibos As New DataSet
                ' Without a schema, ReadXml infers tables from element names and columns from
                ' attributes, so a Version attribute on Nomina elements becomes the Version column
                ' tested below. A missing or malformed file throws here, and the exception is not
                ' caught in this method.
                nominaRecibos.ReadXml(FileName)

                If nominaRecibos IsNot Nothing AndAlso nominaRecibos.Tables.Contains("Nomina") AndAlso nominaRecibos.Tables("Nomina").Rows.Count > 0 Then
                    If nominaRecibos.Tables("Nomina").Columns.Contains("Version") Then
                        ' This is set before the dataset is built, so the caller sees "1.1" even
                        ' when the build yields no header rows and Nothing is returned.
                        versionNomina = "1.1"
                        ' The dataset is built again from the file name, and nominaRecibos serves
                        ' only for the checks above.
                        Dim nominaSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetNominaBookDataSet2_2(FileName, Comprobante, UUID)
                        If nominaSet IsNot Nothing AndAlso nominaSet.HeaderTable.Rows.Count > 0 Then
                            ' The choice of Update overload is made on each call, so Transaction
                            ' must be assigned before Save for this write to go through it.
                            If Transaction Is Nothing Then
                                nominaSet.Update()
                            Else
                                nominaSet.Update(Transaction)
                            End If
                            ' Only the first header row's key is reported, even if the dataset
                            ' holds more header rows.
                            Return nominaSet.HeaderTable.Rows(0).Item(FieldName.ClaveNomina)
                        End If
                    End If
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Passes both arguments straight to m_ReciboDAL and adds no check for an empty key or
        ''' UUID.
        ''' </summary>
        Public Sub ActualizarComprobanteIdXUUID(ByVal ClaveNomina As String, ByVal uuid As String)
            m_ReciboDAL.ActualizarComprobanteIdXUUID(ClaveNomina, uuid)
        End Sub

#End Region

#Region "Shared Functions"

        ''' <summary>
        ''' Fills Row from a version 3.2 comprobante and its payroll complement, then returns the
        ''' same Row instance. Money totals come from the complement's perception and deduction
        ''' sections, not from the comprobante's own totals.
        ''' </summary>
        Private Function FillRowInfo(ByVal Comprobante As EntityObjects.cfdv3_2.Comprobante, _
                                     ByVal Nomina As CFDLib.Entities.NominaEntity, _
                                     ByVal Row As DataRow, _
                                     ByVal UUID As String) As DataRow
            ' These sums stay 0 when a section is missing, so a receipt without deductions gets a
            ' Total equal to its perceptions.
            Dim totalIngresosE As Double = 0
            Dim totalIngresosG As Double = 0

            Dim totalEgresosE As Double = 0
            Dim totalEgresosG As Double = 0
            ' Serie and folio are joined with no separator, so serie "A" and folio "123" give
            ' "A123".
            Row.Item(FieldName.Series_Folios) = Comprobante.serie + Comprobante.folio
            Row.Item(FieldName.Folio) = Comprobante.folio
            Row.Item(FieldName.Serie) = Comprobante.serie
            ' Every imported receipt is stored with Sucursal 1.
            Row.Item(FieldName.Sucursal) = 1
            Row.Item(FieldName.Moneda) = Comprobante.Moneda
            ' (x = Nothing) = True holds when x equals its type's default; for a string that
            ' includes empty text. Such a value is stored as DBNull instead of being written as
            ' is.
            Row.Item(FieldName.TipodeCambio) = IIf(Comprobante.TipoCambio = Nothing = True, DBNull.Value, Comprobante.TipoCambio)
            Row.Item(FieldName.NoControl) = DBNull.Value
            Row.Item(FieldName.MetodoPago) = Comprobante.metodoDePago
            Row.Item(FieldName.CondicionesDePago) = Comprobante.condicionesDePago
            Row.Item(FieldName.FormaPago) = Comprobante.formaDePago
            'datos del receptor
            Row.Item(FieldName.RFC) = Comprobante.Receptor.rfc
            Row.Item(FieldName.RazonSocial) = Comprobante.Receptor.nombre
            ' Domicilio is dereferenced without a check, so a receptor without an address raises
            ' NullReferenceException here.
            Row.Item(FieldName.Calle) = Comprobante.Receptor.Domicilio.calle
            Row.Item(FieldName.NoExterior) = Comprobante.Receptor.Domicilio.noExterior
            Row.Item(FieldName.NoInterior) = Comprobante.Receptor.Domicilio.noInterior
            Row.Item(FieldName.Referencia) = Comprobante.Receptor.Domicilio.referencia
            Row.Item(FieldName.Colonia) = Comprobante.Receptor.Domicilio.colonia
            Row.Item(FieldName.Localidad) = Comprobante.Receptor.Domicilio.localidad
            Row.Item(FieldName.Municipio) = Comprobante.Receptor.Domicilio.municipio
            Row.Item(FieldName.Estado) = Comprobante.Receptor.Domicilio.estado
            Row.Item(FieldName.Pais) = Comprobante.Receptor.Domicilio.pais
            Row.Item(FieldName.CodigoPostal) = Comprobante.Receptor.Domicilio.codigoPostal
            Row.Item(FieldName.Email) = DBNull.Value
            ' The subtotal adds exempt and taxed perceptions only; deductions are applied in Total
            ' below. A missing perceptions section gives 0.
            If Nomina.PercepcionesEntity IsNot Nothing Then
                Row.Item(FieldName.Subtotal) = Nomina.PercepcionesEntity.TotalExento + Nomina.PercepcionesEntity.TotalGravado
            Else
                Row.Item(FieldName.Subtotal) = 0
            End If
            Row.Item(FieldName.IVAImporte) = DBNull.Value
            ' Every row filled here is marked "Importado OK", whatever the row's content.
            Row.Item(FieldName.ErrorMessage) = "Importado OK"

            If Nomina.DeduccionesEntity IsNot Nothing Then
                ' Both amounts are converted to Double so that the arithmetic for Total uses a
                ' single numeric type.
                totalEgresosE = Convert.ToDouble(Nomina.DeduccionesEntity.TotalExento)
                totalEgresosG = Convert.ToDouble(Nomina.DeduccionesEntity.TotalGravado)
            End If

            If Nomina.PercepcionesEntity IsNot Nothing Then
                totalIngresosE = Convert.ToDouble(Nomina.PercepcionesEntity.TotalExento)
                totalIngresosG = Convert.ToDouble(Nomina.PercepcionesEntity.TotalGravado)
            End If
            ' For example, perceptions of 1000 exempt and 5000 taxed with deductions of 200 and
            ' 800 give Total 6000 − 1000 = 5000, while Subtotal shows 6000.
            Row.Item(FieldName.Total) = (totalIngresosE + totalIngresosG) - (totalEgresosE + totalEgresosG)

            ' Only the first concept's description is used, and an empty Conceptos list throws
            ' here. The value also feeds the ClaveNomina key, so it must be set before that key is
            ' built.
            Row.Item(FieldName.ConceptoPago) = Comprobante.Conceptos(0).descripcion

            Row.Item(FieldName.RegistroPatronal) = Nomina.RegistroPatronal
            Row.Item(FieldName.NumEmpleado) = Nomina.NumEmpleado
            Row.Item(FieldName.CURP) = Nomina.Curp
            Row.Item(FieldName.TipoRegimen) = Nomina.TipoRegimen
            Row.Item(FieldName.NumSeguridadSocial) = Nomina.NumSeguridadSocial
            ' Any date before 1753 becomes January 1, 1754, which keeps it inside the range the
            ' SQL Server datetime type accepts. An unset Date (year 1) is therefore stored as
            ' 1754-01-01, not as DBNull.
            Row.Item(FieldName.FechaPago) = IIf(Nomina.FechaPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaPago)

            Row.Item(FieldName.FechaInicialPago) = IIf(Nomina.FechaInicialPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaInicialPago)

            Row.Item(FieldName.FechaFinalPago) = IIf(Nomina.FechaFinalPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaFinalPago)

            Row.Item(FieldName.NumDiasPagados) = Nomina.NumDiasPagados
            Row.Item(FieldName.Departamento) = Nomina.Departamento
            Row.Item(FieldName.CLABE) = Nomina.Clabe
            Row.Item(FieldName.Banco) = Nomina.Banco
            Row.Item(FieldName.FechaInicioRelLaboral) = IIf(Nomina.FechaInicioRelLaboral.Year < 1753, New Date(1754, 1, 1), Nomina.FechaInicioRelLaboral)
            Row.Item(FieldName.Antiguedad) = Nomina.Antiguedad
            Row.Item(FieldName.Puesto) = Nomina.Puesto
            Row.Item(FieldName.TipoContrato) = Nomina.TipoContrato
            Row.Item(FieldName.TipoJornada) = Nomina.TipoJornada
            Row.Item(FieldName.PeriodicidadPago) = Nomina.PeriodicidadPago
            ' The key reads RFC, NumEmpleado and ConceptoPago back from Row, so those assignments
            ' must stay above this line. The period dates are passed raw from Nomina, not as the
            ' clamped values stored in Row.
            Row.Item(FieldName.ClaveNomina) = CreateClavenominaWithUUID(Row.Item(FieldName.RFC), Row.Item(FieldName.NumEmpleado), Nomina.FechaInicialPago, Nomina.FechaFinalPago, Row.Item(FieldName.ConceptoPago), UUID)
            Row.Item(FieldName.SalarioBaseCotApor) = Nomina.SalarioBaseCotApoor

            Row.Item(FieldName.RiesgoPuesto) = Nomina.RiesgoPuesto
            Row.Item(FieldName.SalarioDiarioIntegrado) = Nomina.SalarioDiarioIntegrado
            ' Overtime and incapacity columns are filled with the text "0" whatever the complement
            ' contains.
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
        ''' Fills Row from a version 2.2 comprobante. Subtotal and Total come from the comprobante's
        ''' own subTotal and total text rather than from the complement's sections, and the key is
        ''' built with CreateClavenomina.
        ''' </summary>
        Private Function FillRowInfo2_2(ByVal Comprobante As EntityObjects.cfdv2_2.Comprobante, _
                                      ByVal Nomina As CFDLib.Entities.NominaEntity, _
                                      ByVal Row As DataRow, _
                                      ByVal UUID As String) As DataRow

            Row.Item(FieldName.Series_Folios) = Comprobante.serie + Comprobante.folio
            Row.Item(FieldName.Folio) = Comprobante.folio
            Row.Item(FieldName.Serie) = Comprobante.serie
            Row.Item(FieldName.Sucursal) = 1
            Row.Item(FieldName.Moneda) = Comprobante.Moneda
            Row.Item(FieldName.TipodeCambio) = IIf(Comprobante.TipoCambio = Nothing = True, DBNull.Value, Comprobante.TipoCambio)
            Row.Item(FieldName.NoControl) = DBNull.Value
            Row.Item(FieldName.MetodoPago) = Comprobante.metodoDePago
            Row.Item(FieldName.CondicionesDePago) = Comprobante.condicionesDePago
            Row.Item(FieldName.FormaPago) = Comprobante.formaDePago
            'datos del receptor
            Row.Item(FieldName.RFC) = Comprobante.Receptor.rfc
            Row.Item(FieldName.RazonSocial) = Comprobante.Receptor.nombre
            Row.Item(FieldName.Calle) = Comprobante.Receptor.Domicilio.calle
            Row.Item(FieldName.NoExterior) = Comprobante.Receptor.Domicilio.noExterior
            Row.Item(FieldName.NoInterior) = Comprobante.Receptor.Domicilio.noInterior
            Row.Item(FieldName.Referencia) = Comprobante.Receptor.Domicilio.referencia
            Row.Item(FieldName.Colonia) = Comprobante.Receptor.Domicilio.colonia
            Row.Item(FieldName.Localidad) = Comprobante.Receptor.Domicilio.localidad
            Row.Item(FieldName.Municipio) = Comprobante.Receptor.Domicilio.municipio
            Row.Item(FieldName.Estado) = Comprobante.Receptor.Domicilio.estado
            Row.Item(FieldName.Pais) = Comprobante.Receptor.Domicilio.pais
            Row.Item(FieldName.CodigoPostal) = Comprobante.Receptor.Domicilio.codigoPostal
            Row.Item(FieldName.Email) = DBNull.Value
            ' Val reads leading numeric characters and stops at the first one it cannot use. For
            ' example, "1234.50" gives 1234.5, empty text gives 0, and "5,000.00" gives 5.
            Row.Item(FieldName.Subtotal) = Val(Comprobante.subTotal)
            Row.Item(FieldName.IVAImporte) = DBNull.Value
            Row.Item(FieldName.ErrorMessage) = "Importado OK"

            ' Total is taken as stated on the comprobante and is not recomputed from perceptions
            ' and deductions.
            Row.Item(FieldName.Total) = Val(Comprobante.total)
            Row.Item(FieldName.ConceptoPago) = Comprobante.Conceptos(0).descripcion


            Row.Item(FieldName.RegistroPatronal) = Nomina.RegistroPatronal
            Row.Item(FieldName.NumEmpleado) = Nomina.NumEmpleado
            Row.Item(FieldName.CURP) = Nomina.Curp
            Row.Item(FieldName.TipoRegimen) = Nomina.TipoRegimen
            Row.Item(FieldName.NumSeguridadSocial) = Nomina.NumSeguridadSocial
            Row.Item(FieldName.FechaPago) = IIf(Nomina.FechaPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaPago)

            Row.Item(FieldName.FechaInicialPago) = IIf(Nomina.FechaInicialPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaInicialPago)

            Row.Item(FieldName.FechaFinalPago) = IIf(Nomina.FechaFinalPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaFinalPago)

            Row.Item(FieldName.NumDiasPagados) = Nomina.NumDiasPagados
            Row.Item(FieldName.Departamento) = Nomina.Departamento
            Row.Item(FieldName.CLABE) = Nomina.Clabe
            Row.Item(FieldName.Banco) = Nomina.Banco
            Row.Item(FieldName.FechaInicioRelLaboral) = IIf(Nomina.FechaInicioRelLaboral.Year < 1753, New Date(1754, 1, 1), Nomina.FechaInicioRelLaboral)
            Row.Item(FieldName.Antiguedad) = Nomina.Antiguedad
            Row.Item(FieldName.Puesto) = Nomina.Puesto
            Row.Item(FieldName.TipoContrato) = Nomina.TipoContrato
            Row.Item(FieldName.TipoJornada) = Nomina.TipoJornada
            Row.Item(FieldName.PeriodicidadPago) = Nomina.PeriodicidadPago
            ' As in FillRowInfo, the RFC, employee number and concept are read back from Row, so
            ' they must be assigned before this line. UUID is passed through to CreateClavenomina.
            Row.Item(FieldName.ClaveNomina) = CreateClavenomina(Row.Item(FieldName.RFC), Row.Item(FieldName.NumEmpleado), Nomina.FechaInicialPago, Nomina.FechaFinalPago, Row.Item(FieldName.ConceptoPago), UUID)
            Row.Item(FieldName.SalarioBaseCotApor) = Nomina.SalarioBaseCotApoor

            Row.Item(FieldName.RiesgoPuesto) = Nomina.RiesgoPuesto
            Row.Item(FieldName.SalarioDiarioIntegrado) = Nomina.SalarioDiarioIntegrado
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
        ''' Fills Row from a comprobante carrying a Nomina 1.2 complement. Optional values that are
        ''' default or empty are stored as DBNull, and a missing Emisor, EntidadSNCF or Receptor
        ''' nulls the whole group it would have filled. Complement fields are written first and
        ''' comprobante fields after. Totals come from the complement, with other payments added to
        ''' perceptions.
        ''' </summary>
        Private Function FillRowInfoNomina12(ByVal Comprobante As EntityObjects.cfdv3_2.Comprobante,
                                     ByVal Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity,
                                     ByVal Row As DataRow,
                                     ByVal UUID As String) As DataRow

            ' Version and TipoNomina are written only by this variant.
            Row.Item(FieldName.Version) = Nomina.Version
            Row.Item(FieldName.TipoNomina) = Nomina.TipoNomina
            Row.Item(FieldName.FechaPago) = IIf(Nomina.FechaPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaPago)
            Row.Item(FieldName.FechaInicialPago) = IIf(Nomina.FechaInicialPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaInicialPago)
            Row.Item(FieldName.FechaFinalPago) = IIf(Nomina.FechaFinalPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaFinalPago)
            Row.Item(FieldName.NumDiasPagados) = Nomina.NumDiasPagados

            ' Without an Emisor, the emitter CURP, RegistroPatronal, RfcPatronOrigen and both
            ' resource fields are all stored as DBNull.
            If Nomina.Emisor IsNot Nothing Then
                Row.Item(FieldName.EmisorCurp) = IIf(Nomina.Emisor.Curp = Nothing = True, DBNull.Value, Nomina.Emisor.Curp)
                Row.Item(FieldName.RegistroPatronal) = IIf(Nomina.Emisor.RegistroPatronal = Nothing = True, DBNull.Value, Nomina.Emisor.RegistroPatronal)
                Row.Item(FieldName.RfcPatronOrigen) = IIf(Nomina.Emisor.RfcPatronOrigen = Nothing = True, DBNull.Value, Nomina.Emisor.RfcPatronOrigen)
                ' EntidadSNCF is optional inside Emisor, and its absence nulls only OrigenRecurso
                ' and MontoRecursoPropio.
                If Nomina.Emisor.EntidadSNCF IsNot Nothing Then
                    Row.Item(FieldName.OrigenRecurso) = IIf(Nomina.Emisor.EntidadSNCF.OrigenRecurso = Nothing = True, DBNull.Value, Nomina.Emisor.EntidadSNCF.OrigenRecurso)
                    Row.Item(FieldName.MontoRecursoPropio) = IIf(Nomina.Emisor.EntidadSNCF.MontoRecursoPropio = Nothing = True, DBNull.Value, Nomina.Emisor.EntidadSNCF.MontoRecursoPropio)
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

            If Nomina.Receptor IsNot Nothing Then
                Row.Item(FieldName.CURP) = IIf(Nomina.Receptor.Curp = Nothing = True, DBNull.Value, Nomina.Receptor.Curp)
                Row.Item(FieldName.NumSeguridadSocial) = IIf(Nomina.Receptor.NumSeguridadSocial = Nothing = True, DBNull.Value, Nomina.Receptor.NumSeguridadSocial)
                ' When a Receptor exists, an unset start date is clamped to 1754-01-01 instead of
                ' being nulled, unlike the DBNull written when there is no Receptor.
                Row.Item(FieldName.FechaInicioRelLaboral) = IIf(Nomina.Receptor.FechaInicioRelLaboral.Year < 1753, New Date(1754, 1, 1), Nomina.Receptor.FechaInicioRelLaboral)
                Row.Item(FieldName.Antiguedad) = IIf(Nomina.Receptor.Antigüedad = Nothing = True, DBNull.Value, Nomina.Receptor.Antigüedad)
                Row.Item(FieldName.TipoContrato) = IIf(Nomina.Receptor.TipoContrato = Nothing = True, DBNull.Value, Nomina.Receptor.TipoContrato)
                Row.Item(FieldName.Sindicalizado) = IIf(Nomina.Receptor.Sindicalizado = Nothing = True, DBNull.Value, Nomina.Receptor.Sindicalizado)
                Row.Item(FieldName.TipoJornada) = IIf(Nomina.Receptor.TipoJornada = Nothing = True, DBNull.Value, Nomina.Receptor.TipoJornada)
                Row.Item(FieldName.TipoRegimen) = IIf(Nomina.Receptor.TipoRegimen = Nothing = True, DBNull.Value, Nomina.Receptor.TipoRegimen)
                Row.Item(FieldName.NumEmpleado) = IIf(Nomina.Receptor.NumEmpleado = Nothing = True, DBNull.Value, Nomina.Receptor.NumEmpleado)
                Row.Item(FieldName.Departamento) = IIf(Nomina.Receptor.Departamento = Nothing = True, DBNull.Value, Nomina.Receptor.Departamento)
                ' Puesto is the only receptor value passed through sqlEscape before it is stored.
                Row.Item(FieldName.Puesto) = IIf(Nomina.Receptor.Puesto = Nothing = True, DBNull.Value, LORVAVEX.PROCNASA.Funciones.sqlEscape(Nomina.Receptor.Puesto))
                Row.Item(FieldName.RiesgoPuesto) = IIf(Nomina.Receptor.RiesgoPuesto = Nothing = True, DBNull.Value, Nomina.Receptor.RiesgoPuesto)
                Row.Item(FieldName.PeriodicidadPago) = IIf(Nomina.Receptor.PeriodicidadPago = Nothing = True, DBNull.Value, Nomina.Receptor.PeriodicidadPago)
                Row.Item(FieldName.Banco) = IIf(Nomina.Receptor.Banco = Nothing = True, DBNull.Value, Nomina.Receptor.Banco)
                Row.Item(FieldName.CuentaBancaria) = IIf(Nomina.Receptor.CuentaBancaria = Nothing = True, DBNull.Value, Nomina.Receptor.CuentaBancaria)
                Row.Item(FieldName.SalarioBaseCotApor) = IIf(Nomina.Receptor.SalarioBaseCotApor = Nothing = True, DBNull.Value, Nomina.Receptor.SalarioBaseCotApor)
                Row.Item(FieldName.SalarioDiarioIntegrado) = IIf(Nomina.Receptor.SalarioDiarioIntegrado = Nothing = True, DBNull.Value, Nomina.Receptor.SalarioDiarioIntegrado)
                Row.Item(FieldName.ClaveEntFed) = IIf(Nomina.Receptor.ClaveEntFed = Nothing = True, DBNull.Value, Nomina.Receptor.ClaveEntFed)
            Else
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
                ' SubRFCLabora and SubPorcentajeTiempo are written only on this branch. When a
                ' Receptor exists, they keep whatever value Row already held.
                Row.Item(FieldName.SubRFCLabora) = DBNull.Value
                Row.Item(FieldName.SubPorcentajeTiempo) = DBNull.Value
            End If

            Row.Item(FieldName.Series_Folios) = Comprobante.serie + Comprobante.folio
            Row.Item(FieldName.Folio) = Comprobante.folio
            Row.Item(FieldName.Serie) = Comprobante.serie
            Row.Item(FieldName.Sucursal) = 1
            Row.Item(FieldName.Moneda) = Comprobante.Moneda
            Row.Item(FieldName.TipodeCambio) = IIf(Comprobante.TipoCambio = Nothing = True, DBNull.Value, Comprobante.TipoCambio)
            Row.Item(FieldName.NoControl) = DBNull.Value
            Row.Item(FieldName.MetodoPago) = Comprobante.metodoDePago
            Row.Item(FieldName.CondicionesDePago) = Comprobante.condicionesDePago
            Row.Item(FieldName.FormaPago) = Comprobante.formaDePago
            'datos del receptor
            Row.Item(FieldName.RFC) = Comprobante.Receptor.rfc
            Row.Item(FieldName.RazonSocial) = Comprobante.Receptor.nombre
            Row.Item(FieldName.Calle) = Comprobante.Receptor.Domicilio.calle
            Row.Item(FieldName.NoExterior) = Comprobante.Receptor.Domicilio.noExterior
            Row.Item(FieldName.NoInterior) = Comprobante.Receptor.Domicilio.noInterior
            Row.Item(FieldName.Referencia) = Comprobante.Receptor.Domicilio.referencia
            Row.Item(FieldName.Colonia) = Comprobante.Receptor.Domicilio.colonia
            Row.Item(FieldName.Localidad) = Comprobante.Receptor.Domicilio.localidad
            Row.Item(FieldName.Municipio) = Comprobante.Receptor.Domicilio.municipio
            Row.Item(FieldName.Estado) = Comprobante.Receptor.Domicilio.estado
            Row.Item(FieldName.Pais) = Comprobante.Receptor.Domicilio.pais
            Row.Item(FieldName.CodigoPostal) = Comprobante.Receptor.Domicilio.codigoPostal
            Row.Item(FieldName.Email) = DBNull.Value
            ' For example, TotalPercepciones 8000 and TotalOtrosPagos 500 give a Subtotal of 8500.
            Row.Item(FieldName.Subtotal) = Nomina.TotalPercepciones + Nomina.TotalOtrosPagos
            Row.Item(FieldName.IVAImporte) = DBNull.Value
            Row.Item(FieldName.ErrorMessage) = "Importado OK"

            ' Continuing the example, TotalDeducciones 1200 gives a Total of 8500 − 1200 = 7300.
            Row.Item(FieldName.Total) = (Nomina.TotalPercepciones + Nomina.TotalOtrosPagos) - Nomina.TotalDeducciones


            Row.Item(FieldName.ConceptoPago) = Comprobante.Conceptos(0).descripcion
            ' Every part is trimmed before the key is built. DBNull.ToString yields empty text, so
            ' a missing Receptor contributes an empty employee number. The key must stay after the
            ' RFC and ConceptoPago assignments above, because it reads them from Row.
            Row.Item(FieldName.ClaveNomina) = CreateClavenominaWithUUID(Row.Item(FieldName.RFC).ToString.Trim(),
                                                                        Row.Item(FieldName.NumEmpleado).ToString.Trim(),
                                                                        Nomina.FechaInicialPago,
                                                                        Nomina.FechaFinalPago,
                                                                        Row.Item(FieldName.ConceptoPago).ToString.Trim(),
                                                                        UUID)
            ' As in the other variants, overtime and incapacity columns get the text "0".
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

#End Region

    End Class
End Namespace
