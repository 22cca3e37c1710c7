' Imports CFDI payroll receipts into the book dataset and stores them. Each Save overload reads
' the XML file into a DataSet only to check for a Nomina table with a Version column. It then
' picks a version-specific builder (GetNomina12BookDataSet, GetNominaBookDataSet or
' GetNominaBookDataSet2_2) and updates the resulting dataset, passing the class's Transaction when
' one is set. Save returns the ClaveNomina of the first header row. FillRowInfo and FillRowInfo2_2
' copy a Comprobante and its NominaEntity into a header DataRow, computing totals and the
' ClaveNomina key column.
Imports Com.Minetra.Business
Imports Com.Minetra.Data
Imports Com.Minetra.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports System.Linq
Imports CFDLib.Structures

Namespace Business

    Partial Public Class CLS_ReciboBAL

#Region "Field Declarations"
#End Region

        ''' <summary>
        ''' Handles CFDI 3.2 comprobantes. Returns Nothing when FileName is empty, when the XML has
        ''' no Nomina table with at least one row and a Version column, when the builder returns
        ''' Nothing, or when its header table is empty. versionNomina is written as soon as the
        ''' version is checked, so it can be set even when Nothing is returned.
        ''' </summary>
        Public Function Save(ByVal FileName As String, _
                             ByVal Comprobante As EntityObjects.cfdv3_2.Comprobante, _
                             ByRef versionNomina As String, _
                             ByVal UUID As String) As String

            If Not String.IsNullOrEmpty(FileName) Then

                Dim DatasetNomina As New DataSet()
                ' The file is parsed here only to inspect the first Nomina row's Version; this
                ' dataset is not passed to the builders.
                DatasetNomina.ReadXml(FileName)

                If DatasetNomina IsNot Nothing AndAlso DatasetNomina.Tables.Contains("Nomina") AndAlso DatasetNomina.Tables("Nomina").Rows.Count > 0 AndAlso DatasetNomina.Tables("Nomina").Columns.Contains("Version") Then

                    ' Only the exact text "1.2" selects the 1.2 builder; any other value, such as
                    ' "1.1" or "1.2" with a trailing space, takes the 1.1 path.
                    If DatasetNomina.Tables("Nomina").Rows(0)("Version").ToString = "1.2" Then

                        versionNomina = "1.2"

                        Dim BookDataSet As CLS_BookDataset = GetNomina12BookDataSet(FileName, Comprobante, UUID)
                        If BookDataSet IsNot Nothing Then

                            If BookDataSet.HeaderTable.Rows.Count > 0 Then

                                ' When the class's Transaction is set, the update is given it;
                                ' otherwise the parameterless Update is used.
                                If Transaction Is Nothing Then

                                    BookDataSet.Update()

                                Else

                                    BookDataSet.Update(Transaction)

                                End If

                                ' Only the first header row's key is returned, even if the builder
                                ' produced more rows; the Object value is converted to String
                                ' implicitly.
                                Return BookDataSet.HeaderTable.Rows(0)(FieldName.ClaveNomina)

                            End If

                        End If

                    Else

                        ' Any Version other than "1.2" is recorded as "1.1".
                        versionNomina = "1.1"

                        Dim BookDataSet As CLS_BookDataset = GetNominaBookDataSet(FileName, Comprobante, UUID)
                        If BookDataSet IsNot Nothing Then

                            If BookDataSet.HeaderTable.Rows.Count > 0 Then

                                If Transaction Is Nothing Then

                                    BookDataSet.Update()

                                Else

                                    BookDataSet.Update(Transaction)

                                End If

                                Return BookDataSet.HeaderTable.Rows(0)(FieldName.ClaveNomina)

                            End If

                        End If


                    End If

                End If

            End If

            Return Nothing

        End Function


        ''' <summary>
        ''' CFDI 2.2 overload: the Version column must still exist, but its value is ignored and
        ''' versionNomina is always "1.1". Returns Nothing under the same conditions as the 3.2
        ''' overload.
        ''' </summary>
        Public Function Save(ByVal FileName As String,
                             ByVal Comprobante As EntityObjects.cfdv2_2.Comprobante,
                             ByRef versionNomina As String,
                             ByVal UUID As String) As String

            If Not String.IsNullOrEmpty(FileName) Then

                Dim DatasetNomina As New DataSet()
                DatasetNomina.ReadXml(FileName)

                If DatasetNomina IsNot Nothing AndAlso DatasetNomina.Tables.Contains("Nomina") AndAlso DatasetNomina.Tables("Nomina").Rows.Count > 0 AndAlso DatasetNomina.Tables("Nomina").Columns.Contains("Version") Then

                    versionNomina = "1.1"

                    Dim BookDataSet As CLS_BookDataset = GetNominaBookDataSet2_2(FileName, Comprobante, UUID)
                    If BookDataSet IsNot Nothing Then

                        If BookDataSet.HeaderTable.Rows.Count > 0 Then

                            ' Same update-then-return-first-key steps as the 3.2 branches, here
                            ' for the 2.2 builder's dataset.
                            If Transaction Is Nothing Then

                                BookDataSet.Update()

                            Else

                                BookDataSet.Update(Transaction)

                            End If

                            Return BookDataSet.HeaderTable.Rows(0)(FieldName.ClaveNomina)

                        End If

                    End If


                End If

            End If

            Return Nothing

        End Function

        ''' <summary>
        ''' Passes the key and UUID straight to m_ReciboDAL with no checks; neither Save overload
        ''' calls it.
        ''' </summary>
        Public Sub ActualizarComprobanteIdXUUID(ClaveNomina As String, uuid As String)

            m_ReciboDAL.ActualizarComprobanteIdXUUID(ClaveNomina, uuid)

        End Sub


        ''' <summary>
        ''' Fills one header row from a 3.2 comprobante and its payroll entity and returns that same
        ''' row. Receptor, its Domicilio and Conceptos are dereferenced without checks, so they must
        ''' be non-null, and Conceptos must hold at least one item.
        ''' </summary>
        Private Function FillRowInfo(ByVal Comprobante As EntityObjects.cfdv3_2.Comprobante, _
                                     ByVal Nomina As CFDLib.Entities.NominaEntity, _
                                     ByVal Row As DataRow, _
                                     ByVal UUID As String) As DataRow


            ' Running totals start at 0 so a missing deductions or perceptions section contributes
            ' nothing to Total.
            Dim dPercepciones As Double = 0
            Dim dPercepcionesG As Double = 0
            Dim dDeducciones As Double = 0
            Dim dDeduccionesG As Double = 0

            ' Series_Folios joins serie then folio with no separator, e.g. serie "A" and folio
            ' "15" give "A15".
            Row(FieldName.Series_Folios) = Comprobante.serie & Comprobante.folio
            Row(FieldName.Folio) = Comprobante.folio
            Row(FieldName.Serie) = Comprobante.serie
            ' Sucursal is always 1 here.
            Row(FieldName.Sucursal) = 1
            Row(FieldName.Moneda) = Comprobante.Moneda
            ' IIf evaluates both arguments; when TipoCambio equals its type's default, the column
            ' gets DBNull instead.
            Row(FieldName.TipodeCambio) = IIf(Comprobante.TipoCambio = Nothing, DBNull.Value, Comprobante.TipoCambio)
            Row(FieldName.NoControl) = DBNull.Value

            Row(FieldName.MetodoPago) = Comprobante.metodoDePago
            Row(FieldName.CondicionesDePago) = Comprobante.condicionesDePago
            Row(FieldName.FormaPago) = Comprobante.formaDePago

            Row(FieldName.RFC) = Comprobante.Receptor.rfc
            Row(FieldName.RazonSocial) = Comprobante.Receptor.nombre
            Row(FieldName.Calle) = Comprobante.Receptor.Domicilio.calle
            Row(FieldName.NoExterior) = Comprobante.Receptor.Domicilio.noExterior
            Row(FieldName.NoInterior) = Comprobante.Receptor.Domicilio.noInterior
            Row(FieldName.Referencia) = Comprobante.Receptor.Domicilio.referencia
            Row(FieldName.Colonia) = Comprobante.Receptor.Domicilio.colonia
            Row(FieldName.Localidad) = Comprobante.Receptor.Domicilio.localidad
            Row(FieldName.Municipio) = Comprobante.Receptor.Domicilio.municipio
            Row(FieldName.Estado) = Comprobante.Receptor.Domicilio.estado
            Row(FieldName.Pais) = Comprobante.Receptor.Domicilio.pais
            Row(FieldName.CodigoPostal) = Comprobante.Receptor.Domicilio.codigoPostal

            ' Email, like NoControl and IVAImporte, is never taken from the comprobante and is
            ' stored as DBNull.
            Row(FieldName.Email) = DBNull.Value

            ' Subtotal is exempt plus taxed perceptions, e.g. 1,000 + 9,000 = 10,000. A missing
            ' perceptions section gives 0.
            If Nomina.PercepcionesEntity IsNot Nothing Then
                Row(FieldName.Subtotal) = Nomina.PercepcionesEntity.TotalExento + Nomina.PercepcionesEntity.TotalGravado
            Else
                Row(FieldName.Subtotal) = 0
            End If
            Row(FieldName.IVAImporte) = DBNull.Value

            ' Every row filled here is marked as imported; nothing in this method writes a
            ' different message.
            Row(FieldName.ErrorMessage) = "Importado OK"

            If Nomina.DeduccionesEntity IsNot Nothing Then
                dDeducciones = Convert.ToDouble(Nomina.DeduccionesEntity.TotalExento)
                dDeduccionesG = Convert.ToDouble(Nomina.DeduccionesEntity.TotalGravado)
            End If
            If Nomina.PercepcionesEntity IsNot Nothing Then
                dPercepciones = Convert.ToDouble(Nomina.PercepcionesEntity.TotalExento)
                dPercepcionesG = Convert.ToDouble(Nomina.PercepcionesEntity.TotalGravado)
            End If
            ' Total is perceptions minus deductions. For example, 1,000 exempt + 9,000 taxed
            ' perceptions and 500 + 1,500 deductions give 10,000 - 2,000 = 8,000. It is recomputed
            ' from the payroll rather than read from the comprobante total.
            Row(FieldName.Total) = dPercepciones + dPercepcionesG - (dDeducciones + dDeduccionesG)
            ' The first concepto's description becomes ConceptoPago and is read back from the row
            ' to build the key.
            Row(FieldName.ConceptoPago) = Comprobante.Conceptos(0).descripcion
            Row(FieldName.RegistroPatronal) = Nomina.RegistroPatronal
            Row(FieldName.NumEmpleado) = Nomina.NumEmpleado
            Row(FieldName.CURP) = Nomina.Curp
            Row(FieldName.TipoRegimen) = Nomina.TipoRegimen
            Row(FieldName.NumSeguridadSocial) = Nomina.NumSeguridadSocial
            ' Dates whose year is before 1753, such as an unset Date (year 1), are replaced with 1
            ' January 1754; later dates pass through unchanged.
            Row(FieldName.FechaPago) = IIf(Nomina.FechaPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaPago)
            Row(FieldName.FechaInicialPago) = IIf(Nomina.FechaInicialPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaInicialPago)
            Row(FieldName.FechaFinalPago) = IIf(Nomina.FechaFinalPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaFinalPago)
            Row(FieldName.NumDiasPagados) = Nomina.NumDiasPagados
            Row(FieldName.Departamento) = Nomina.Departamento
            Row(FieldName.CLABE) = Nomina.Clabe
            Row(FieldName.Banco) = Nomina.Banco
            Row(FieldName.FechaInicioRelLaboral) = IIf(Nomina.FechaInicioRelLaboral.Year < 1753, New Date(1754, 1, 1), Nomina.FechaInicioRelLaboral)
            Row(FieldName.Antiguedad) = Nomina.Antiguedad
            Row(FieldName.Puesto) = Nomina.Puesto
            Row(FieldName.TipoContrato) = Nomina.TipoContrato
            Row(FieldName.TipoJornada) = Nomina.TipoJornada
            Row(FieldName.PeriodicidadPago) = Nomina.PeriodicidadPago
            ' Must run after RFC, NumEmpleado and ConceptoPago are set, because it reads them back
            ' from Row. The pay period dates are passed unadjusted, so an unset date reaches the
            ' key as year 1 rather than 1754.
            Row(FieldName.ClaveNomina) = CreateClavenominaWithUUID(Row(FieldName.RFC), Row(FieldName.NumEmpleado), Nomina.FechaInicialPago, Nomina.FechaFinalPago, Row(FieldName.ConceptoPago), UUID)

            Row(FieldName.SalarioBaseCotApor) = Nomina.SalarioBaseCotApoor
            Row(FieldName.RiesgoPuesto) = Nomina.RiesgoPuesto
            Row(FieldName.SalarioDiarioIntegrado) = Nomina.SalarioDiarioIntegrado
            ' Overtime and incapacity columns are filled with the text "0" rather than values from
            ' the payroll entity.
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
        ''' 2.2 variant with the same column mapping, except that Subtotal and Total come from the
        ''' comprobante's own subTotal and total, and the key comes from CreateClavenomina. It has
        ''' the same requirements for non-null Receptor and Domicilio and a non-empty Conceptos.
        ''' </summary>
        Private Function FillRowInfo2_2(ByVal Comprobante As EntityObjects.cfdv2_2.Comprobante,
                            ByVal Nomina As CFDLib.Entities.NominaEntity,
                            ByVal Row As DataRow,
                            ByVal UUID As String) As DataRow

            Row(FieldName.Series_Folios) = Comprobante.serie & Comprobante.folio
            Row(FieldName.Folio) = Comprobante.folio
            Row(FieldName.Serie) = Comprobante.serie
            Row(FieldName.Sucursal) = 1
            Row(FieldName.Moneda) = Comprobante.Moneda
            Row(FieldName.TipodeCambio) = IIf(Comprobante.TipoCambio = Nothing, DBNull.Value, Comprobante.TipoCambio)
            Row(FieldName.NoControl) = DBNull.Value

            Row(FieldName.MetodoPago) = Comprobante.metodoDePago
            Row(FieldName.CondicionesDePago) = Comprobante.condicionesDePago
            Row(FieldName.FormaPago) = Comprobante.formaDePago

            Row(FieldName.RFC) = Comprobante.Receptor.rfc
            Row(FieldName.RazonSocial) = Comprobante.Receptor.nombre
            Row(FieldName.Calle) = Comprobante.Receptor.Domicilio.calle
            Row(FieldName.NoExterior) = Comprobante.Receptor.Domicilio.noExterior
            Row(FieldName.NoInterior) = Comprobante.Receptor.Domicilio.noInterior
            Row(FieldName.Referencia) = Comprobante.Receptor.Domicilio.referencia
            Row(FieldName.Colonia) = Comprobante.Receptor.Domicilio.colonia
            Row(FieldName.Localidad) = Comprobante.Receptor.Domicilio.localidad
            Row(FieldName.Municipio) = Comprobante.Receptor.Domicilio.municipio
            Row(FieldName.Estado) = Comprobante.Receptor.Domicilio.estado
            Row(FieldName.Pais) = Comprobante.Receptor.Domicilio.pais
            Row(FieldName.CodigoPostal) = Comprobante.Receptor.Domicilio.codigoPostal

            Row(FieldName.Email) = DBNull.Value

            ' Val reads the leading numeric text, so "1500.00" gives 1500 and a value with no
            ' leading digits gives 0.
            Row(FieldName.Subtotal) = Val(Comprobante.subTotal)
            Row(FieldName.IVAImporte) = DBNull.Value

            Row(FieldName.ErrorMessage) = "Importado OK"

            Row(FieldName.Total) = Val(Comprobante.total)


            Row(FieldName.ConceptoPago) = Comprobante.Conceptos(0).descripcion
            Row(FieldName.RegistroPatronal) = Nomina.RegistroPatronal

            Row(FieldName.NumEmpleado) = Nomina.NumEmpleado

            Row(FieldName.CURP) = Nomina.Curp

            Row(FieldName.TipoRegimen) = Nomina.TipoRegimen
            Row(FieldName.NumSeguridadSocial) = Nomina.NumSeguridadSocial
            ' Same replacement of pre-1753 years with 1 January 1754 as in the 3.2 mapping.
            Row(FieldName.FechaPago) = IIf(Nomina.FechaPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaPago)
            Row(FieldName.FechaInicialPago) = IIf(Nomina.FechaInicialPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaInicialPago)
            Row(FieldName.FechaFinalPago) = IIf(Nomina.FechaFinalPago.Year < 1753, New Date(1754, 1, 1), Nomina.FechaFinalPago)
            Row(FieldName.NumDiasPagados) = Nomina.NumDiasPagados
            Row(FieldName.Departamento) = Nomina.Departamento
            Row(FieldName.CLABE) = Nomina.Clabe
            Row(FieldName.Banco) = Nomina.Banco
            Row(FieldName.FechaInicioRelLaboral) = IIf(Nomina.FechaInicioRelLaboral.Year < 1753, New Date(1754, 1, 1), Nomina.FechaInicioRelLaboral)
            Row(FieldName.Antiguedad) = Nomina.Antiguedad
            Row(FieldName.Puesto) = Nomina.Puesto
            Row(FieldName.TipoContrato) = Nomina.TipoContrato
            Row(FieldName.TipoJornada) = Nomina.TipoJornada
            Row(FieldName.PeriodicidadPago) = Nomina.PeriodicidadPago
            ' Reads RFC, NumEmpleado and ConceptoPago back from Row, so it must stay after those
            ' assignments. UUID is passed here too, but the key is built by CreateClavenomina
            ' rather than CreateClavenominaWithUUID.
            Row(FieldName.ClaveNomina) = CreateClavenomina(Row(FieldName.RFC), Row(FieldName.NumEmpleado), Nomina.FechaInicialPago, Nomina.FechaFinalPago, Row(FieldName.ConceptoPago), UUID)

            Row(FieldName.SalarioBaseCotApor) = Nomina.SalarioBaseCotApoor
            Row(FieldName.RiesgoPuesto) = Nomina.RiesgoPuesto
            Row(FieldName.SalarioDiarioIntegrado) = Nomina.SalarioDiarioIntegrado
            ' Overtime and incapacity columns are fixed at "0", as in the 3.2 mapping.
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

    End Class

End Namespace
