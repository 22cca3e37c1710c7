' Two methods flatten the payroll complement of a version 4.0 receipt into rows of one
' CLS_BookDataset header table, with one row per movement. A TipoMovimiento letter (D, P, H, J, S,
' O or I) tags each row; the sub-contracting rows get no letter in this code. Each row comes from
' a fill helper that gets the receipt, the payroll object, a fresh row and the UUID, so common
' receipt data repeats on every movement row before the movement-specific columns are set.
' GetNomina12BookDataSet4_0_List works on an already parsed Nomina12 entity, while
' GetNominaBookDataSet4_0 builds its own payroll object from the file. Both return the dataset
' only when at least one row was added, return Nothing otherwise, and rethrow any failure as a
' plain Exception carrying only the message.
Imports CFDLib.Entities.Complementos.Nomina12
Imports CFDlibSerializer.Entities.Cfd40
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business
Partial Public Class CLS_ReciboBAL

    ''' <summary>
    ''' Rows are appended in a fixed order: sub-contracting, deductions, each perception followed by
    ''' its own overtime rows, then one J and one S row, other payments, and disabilities. For
    ''' example, two deductions and one perception with two overtime entries give D, D, P, H, H,
    ''' which is five rows. FileName is not read here; all data comes from Nomina, and Comprobante
    ''' and UUID are only passed to the fill helper.
    ''' </summary>
    Public Function GetNomina12BookDataSet4_0_List(FileName As String, Nomina As NominaEntity, Comprobante As Comprobante, UUID As String) As CLS_BookDataset
        Try

            ' The dataset gets the literal "1>2", an always-false comparison, and Nothing for its
            ' third argument; the header table is then filled row by row below.
            Dim oBookDataSet As CLS_BookDataset = New CLS_BookDataset(BookName, "1>2", Nothing, ConnectionString)
            Dim oNewRow As DataRow

            ' Only a Nothing list is skipped; an empty list simply adds no rows. Apart from what
            ' the fill helper sets, these rows carry only the RFC and time percentage, with no
            ' movement letter and no Procesado flag.
            If Nomina.Receptor.SubContrataciones IsNot Nothing Then
                For Each SubContratacion In Nomina.Receptor.SubContrataciones
                    oNewRow = oBookDataSet.HeaderTable.NewRow()
                    ' The fill helper's return value is the row that gets populated and added, so
                    ' the row created on the line above is replaced.
                    oNewRow = FillRowInfoNomina12_4_0(Comprobante, Nomina, oBookDataSet.HeaderTable.NewRow(), UUID)
                    oNewRow(FieldName.SubRFCLabora) = SubContratacion.RfcLabora
                    oNewRow(FieldName.SubPorcentajeTiempo) = SubContratacion.PorcentajeTiempo
                    oBookDataSet.HeaderTable.Rows.Add(oNewRow)
                Next
            End If

            ' Both a missing Deducciones node and an empty list produce no D rows.
            If Nomina.Deducciones IsNot Nothing AndAlso Nomina.Deducciones.Deducciones.Count > 0 Then
                For Each Deduccion In Nomina.Deducciones.Deducciones
                    oNewRow = oBookDataSet.HeaderTable.NewRow()
                    oNewRow = FillRowInfoNomina12_4_0(Comprobante, Nomina, oBookDataSet.HeaderTable.NewRow(), UUID)
                    oNewRow(FieldName.TipoMovimiento) = "D"
                    oNewRow(FieldName.TipoPercepcion_Deduccion) = Deduccion.TipoDeduccion
                    oNewRow(FieldName.Clave) = Deduccion.Clave
                    oNewRow(FieldName.Concepto) = Deduccion.Concepto
                    ' The deduction amount goes to DeduccionImporte, unlike
                    ' GetNominaBookDataSet4_0, which writes deductions into the exento and gravado
                    ' columns.
                    oNewRow(FieldName.DeduccionImporte) = Deduccion.Importe
                    oNewRow(FieldName.Procesado) = 1
                    oBookDataSet.HeaderTable.Rows.Add(oNewRow)
                Next
            End If

            If Nomina.Percepciones IsNot Nothing AndAlso Nomina.Percepciones.Percepciones.Count > 0 Then

                For Each Percepcion In Nomina.Percepciones.Percepciones

                    oNewRow = oBookDataSet.HeaderTable.NewRow()

                    oNewRow = FillRowInfoNomina12_4_0(Comprobante, Nomina, oBookDataSet.HeaderTable.NewRow(), UUID)
                    oNewRow(FieldName.TipoMovimiento) = "P"
                    oNewRow(FieldName.TipoPercepcion_Deduccion) = Percepcion.TipoPercepcion
                    oNewRow(FieldName.Clave) = Percepcion.Clave
                    oNewRow(FieldName.Concepto) = Percepcion.Concepto
                    oNewRow(FieldName.ImporteExento) = Percepcion.ImporteExento
                    oNewRow(FieldName.ImporteGravado) = Percepcion.ImporteGravado
                    oNewRow(FieldName.Procesado) = 1

                    ' AccionesOTitulos is optional; when it is absent, the two stock columns keep
                    ' whatever the fill helper left in them.
                    If Percepcion.AccionesOTitulos IsNot Nothing Then
                        oNewRow(FieldName.AccionValorMercado) = Percepcion.AccionesOTitulos.ValorMercado
                        oNewRow(FieldName.AccionPrecioAlOtorgarse) = Percepcion.AccionesOTitulos.PrecioAlOtorgarse
                    End If

                    oBookDataSet.HeaderTable.Rows.Add(oNewRow)

                    ' Each overtime entry adds an H row right after its parent P row and copies
                    ' the perception's type, key, concept and amounts, so every H row can stand on
                    ' its own. For example, a perception with 500 gravado and two overtime entries
                    ' writes 500 on the P row and on both H rows, so summing ImporteGravado over P
                    ' and H rows counts it three times.
                    If Percepcion.HorasExtra IsNot Nothing Then
                        For Each HoraExtra In Percepcion.HorasExtra
                            Dim NewRow1 As DataRow = oBookDataSet.HeaderTable.NewRow()
                            NewRow1 = FillRowInfoNomina12_4_0(Comprobante, Nomina, oBookDataSet.HeaderTable.NewRow(), UUID)

                            NewRow1(FieldName.TipoPercepcion_Deduccion) = Percepcion.TipoPercepcion
                            NewRow1(FieldName.Clave) = Percepcion.Clave
                            NewRow1(FieldName.Concepto) = Percepcion.Concepto
                            NewRow1(FieldName.ImporteExento) = Percepcion.ImporteExento
                            NewRow1(FieldName.ImporteGravado) = Percepcion.ImporteGravado
                            NewRow1(FieldName.Procesado) = 1

                            NewRow1(FieldName.TipoMovimiento) = "H"
                            NewRow1(FieldName.DiasHorasExtra) = HoraExtra.Dias
                            NewRow1(FieldName.TipoHorasExtra) = HoraExtra.TipoHoras
                            NewRow1(FieldName.HorasExtra) = HoraExtra.HorasExtra
                            NewRow1(FieldName.ImportePagadoHorasExtra) = HoraExtra.ImportePagado
                            oBookDataSet.HeaderTable.Rows.Add(NewRow1)
                        Next
                    End If
                Next

                ' This block sits after the perception loop, so it adds one J row per
                ' receipt, whatever the number of perceptions. J and S rows never set
                ' Procesado.
                If Nomina.Percepciones.JubilacionPensionRetiro IsNot Nothing Then
                    Dim oNewRow2 As DataRow = oBookDataSet.HeaderTable.NewRow()

                    oNewRow2 = FillRowInfoNomina12_4_0(Comprobante, Nomina, oBookDataSet.HeaderTable.NewRow(), UUID)
                    oNewRow2(FieldName.TipoMovimiento) = "J"
                    ' IIf returns Object, so a zero amount is stored as DBNull and a nonzero one
                    ' as the value. For example, TotalUnaExhibicion 0 and TotalParcialidad 1200
                    ' leave the first column null and the second at 1200.
                    oNewRow2(FieldName.JubilacionTotalPagado) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion)
                    oNewRow2(FieldName.JubilacionTotalPacialidad) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad)
                    oNewRow2(FieldName.JubilacionMontoDiario) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.MontoDiario = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.MontoDiario)
                    oNewRow2(FieldName.JubilacionIngresoAcumulable) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable)
                    oNewRow2(FieldName.JubilacionIngresoNoAcumulable) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable)

                    oBookDataSet.HeaderTable.Rows.Add(oNewRow2)
                End If

                ' Like the J block, this adds one S row per receipt.
                If Nomina.Percepciones.SeparacionIndemnizacion IsNot Nothing Then
                    Dim oNewRow3 As DataRow = oBookDataSet.HeaderTable.NewRow()

                    oNewRow3 = FillRowInfoNomina12_4_0(Comprobante, Nomina, oBookDataSet.HeaderTable.NewRow(), UUID)
                    oNewRow3(FieldName.TipoMovimiento) = "S"
                    oNewRow3(FieldName.SeparacionTotalPagado) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.TotalPagado = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.TotalPagado)
                    ' The years-of-service count follows the same rule as the amounts: zero years
                    ' is stored as null, not 0.
                    oNewRow3(FieldName.SeparacionNumAniosServicio) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio)
                    oNewRow3(FieldName.SeparacionUltimoSueldoMensOrd) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd)
                    oNewRow3(FieldName.SeparacionIngresoAcumulable) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable)
                    oNewRow3(FieldName.SeparacionIngresoNoAcumulable) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable)

                    oBookDataSet.HeaderTable.Rows.Add(oNewRow3)
                End If
            End If

            ' OtrosPagos is a list checked directly; Nothing and an empty list both add no O rows.
            If Nomina.OtrosPagos IsNot Nothing AndAlso Nomina.OtrosPagos.Count > 0 Then
                For Each OtroPago In Nomina.OtrosPagos
                    Dim oNewRow4 As DataRow = oBookDataSet.HeaderTable.NewRow()
                    oNewRow4 = FillRowInfoNomina12_4_0(Comprobante, Nomina, oBookDataSet.HeaderTable.NewRow(), UUID)
                    oNewRow4(FieldName.TipoMovimiento) = "O"
                    oNewRow4(FieldName.TipoOtroPago) = OtroPago.TipoOtroPago
                    oNewRow4(FieldName.OtroPagoClave) = OtroPago.Clave
                    oNewRow4(FieldName.OtroPagoConcepto) = OtroPago.Concepto
                    oNewRow4(FieldName.OtroPagoImporte) = OtroPago.Importe
                    oNewRow4(FieldName.Procesado) = 1

                    ' SubsidioAlEmpleo and CompensacionSaldosAFavor are checked separately, so one
                    ' O row can hold both the subsidy column and the three compensation columns.
                    If OtroPago.SubsidioAlEmpleo IsNot Nothing Then
                        oNewRow4(FieldName.OtroPagoSubsidioCausado) = OtroPago.SubsidioAlEmpleo.SubsidioCausado
                    End If

                    If OtroPago.CompensacionSaldosAFavor IsNot Nothing Then
                        oNewRow4(FieldName.CompensacionAnio) = OtroPago.CompensacionSaldosAFavor.Año
                        oNewRow4(FieldName.CompensacionRemanenteSalFav) = OtroPago.CompensacionSaldosAFavor.RemanenteSalFav
                        oNewRow4(FieldName.CompensacionSaldoAFavor) = OtroPago.CompensacionSaldosAFavor.SaldoAFavor
                    End If
                    oBookDataSet.HeaderTable.Rows.Add(oNewRow4)
                Next
            End If

            If Nomina.Incapacidades IsNot Nothing AndAlso Nomina.Incapacidades.Count > 0 Then
                For Each Incapacidad In Nomina.Incapacidades
                    Dim oNewRow5 As DataRow = oBookDataSet.HeaderTable.NewRow()
                    oNewRow5 = FillRowInfoNomina12_4_0(Comprobante, Nomina, oBookDataSet.HeaderTable.NewRow(), UUID)
                    oNewRow5(FieldName.TipoMovimiento) = "I"
                    ' Disability rows in this method carry ImporteMonetario; the other method
                    ' writes DescuentoIncapacidad instead.
                    oNewRow5(FieldName.DiasIncapacidad) = Incapacidad.DiasIncapacidad
                    oNewRow5(FieldName.TipoIncapacidad) = Incapacidad.TipoIncapacidad
                    oNewRow5(FieldName.ImporteMonetario) = Incapacidad.ImporteMonetario
                    oNewRow5(FieldName.Procesado) = 1
                    oBookDataSet.HeaderTable.Rows.Add(oNewRow5)
                Next
            End If

            ' A payroll with no movements of any kind returns Nothing rather than an empty
            ' dataset, so callers must handle Nothing.
            If oBookDataSet IsNot Nothing AndAlso oBookDataSet.HeaderTable.Rows.Count > 0 Then
                Return oBookDataSet
            End If

        Catch ex As Exception
            ' The new exception keeps only the message text; the original exception type and stack
            ' trace are not passed on.
            Throw New Exception(ex.Message)
        End Try
        ' Reached only when the header table ended up with no rows.
        Return Nothing
    End Function
    ''' <summary>
    ''' This method reads the payroll data from FileName through CreateNominaObject3_3, uses
    ''' m_ConnectionString and fills rows with FillRowInfo4_0. It has no sub-contracting, J, S or O
    ''' blocks. Overtime and disabilities come from top-level collections of the payroll object, so
    ''' all H rows come after all P rows instead of after each one.
    ''' </summary>
    Public Function GetNominaBookDataSet4_0(FileName As String, Comprobante As Comprobante, UUID As String) As CLS_BookDataset
        Try
            Dim oBookDataSet As New CLS_BookDataset(BookName, "1>2", Nothing, m_ConnectionString)
            Dim oNewRow As DataRow

            ' Every movement row below is read from this object; Comprobante and UUID reach the
            ' rows only through FillRowInfo4_0.
            Dim oNomina As CFDLib.Entities.NominaEntity = CreateNominaObject3_3(FileName)

            If oNomina.DeduccionesEntity IsNot Nothing AndAlso oNomina.DeduccionesEntity.DeduccionEntity.Count > 0 Then

                'List of Recibo (Header)
                For Each DeduccionEntity In oNomina.DeduccionesEntity.DeduccionEntity
                    oNewRow = oBookDataSet.HeaderTable.NewRow()
                    oNewRow = FillRowInfo4_0(Comprobante, oNomina, oBookDataSet.HeaderTable.NewRow(), UUID)
                    oNewRow(FieldName.TipoMovimiento) = "D"
                    oNewRow(FieldName.TipoPercepcion_Deduccion) = DeduccionEntity.TipoDeduccion
                    oNewRow(FieldName.Concepto) = DeduccionEntity.Concepto
                    oNewRow(FieldName.Clave) = DeduccionEntity.Clave
                    ' Deductions here fill the exento and gravado columns, not a single deduction
                    ' amount.
                    oNewRow(FieldName.ImporteExento) = DeduccionEntity.ImporteExento
                    oNewRow(FieldName.ImporteGravado) = DeduccionEntity.ImporteGravado
                    oNewRow(FieldName.Procesado) = 1
                    oBookDataSet.HeaderTable.Rows.Add(oNewRow)
                Next

            End If

            ' Both a missing PercepcionesEntity and an empty PersepcionEntity list skip the P
            ' rows.
            If oNomina.PercepcionesEntity IsNot Nothing AndAlso oNomina.PercepcionesEntity.PersepcionEntity.Count > 0 Then

                For Each PercepcionEntity In oNomina.PercepcionesEntity.PersepcionEntity
                    oNewRow = oBookDataSet.HeaderTable.NewRow()
                    oNewRow = FillRowInfo4_0(Comprobante, oNomina, oBookDataSet.HeaderTable.NewRow(), UUID)
                    oNewRow(FieldName.TipoMovimiento) = "P"
                    oNewRow(FieldName.TipoPercepcion_Deduccion) = PercepcionEntity.TipoPercepcion
                    oNewRow(FieldName.Concepto) = PercepcionEntity.Concepto
                    oNewRow(FieldName.Clave) = PercepcionEntity.Clave
                    oNewRow(FieldName.ImporteExento) = PercepcionEntity.ImporteExento
                    oNewRow(FieldName.ImporteGravado) = PercepcionEntity.ImporteGravado
                    oNewRow(FieldName.Procesado) = 1
                    oBookDataSet.HeaderTable.Rows.Add(oNewRow)
                Next
            End If

            ' H rows here carry only the overtime fields plus Procesado, with no perception type,
            ' key, concept or amounts; they cannot be tied to a specific perception row.
            If oNomina.HorasExtraEntity IsNot Nothing AndAlso oNomina.HorasExtraEntity.Count > 0 Then
                For Each HorasEntity In oNomina.HorasExtraEntity
                    Dim NewRow As DataRow = oBookDataSet.HeaderTable.NewRow()
                    NewRow = FillRowInfo4_0(Comprobante, oNomina, oBookDataSet.HeaderTable.NewRow(), UUID)
                    NewRow(FieldName.TipoMovimiento) = "H"
                    NewRow(FieldName.DiasHorasExtra) = HorasEntity.Dias
                    NewRow(FieldName.HorasExtra) = HorasEntity.HorasExtra
                    NewRow(FieldName.ImportePagadoHorasExtra) = HorasEntity.ImportePagado
                    NewRow(FieldName.TipoHorasExtra) = HorasEntity.TipoHoras
                    NewRow(FieldName.Procesado) = 1
                    oBookDataSet.HeaderTable.Rows.Add(NewRow)
                Next
            End If

            If oNomina.IncapacidadEntity IsNot Nothing AndAlso oNomina.IncapacidadEntity.Count > 0 Then
                For Each IncapacidadEntity In oNomina.IncapacidadEntity
                    Dim NewRow As DataRow = oBookDataSet.HeaderTable.NewRow()
                    NewRow = FillRowInfo4_0(Comprobante, oNomina, oBookDataSet.HeaderTable.NewRow(), UUID)
                    NewRow(FieldName.TipoMovimiento) = "I"
                    ' Here the disability row gets the discount value in DescuentoIncapacidad and
                    ' no ImporteMonetario.
                    NewRow(FieldName.DescuentoIncapacidad) = IncapacidadEntity.Descuento
                    NewRow(FieldName.DiasIncapacidad) = IncapacidadEntity.DiasIncapacidad
                    NewRow(FieldName.TipoIncapacidad) = IncapacidadEntity.TipoIncapacidad
                    NewRow(FieldName.Procesado) = 1
                    oBookDataSet.HeaderTable.Rows.Add(NewRow)
                Next
            End If

            ' As in the other method, Nothing is returned when none of the four collections added
            ' a row.
            If oBookDataSet IsNot Nothing AndAlso oBookDataSet.HeaderTable.Rows.Count > 0 Then
                Return oBookDataSet
            End If

        Catch ex As Exception
            ' Only the message is kept; the original exception type and stack trace are not passed
            ' on.
            Throw New Exception(ex.Message)
        End Try
        Return Nothing
    End Function
End Class
End Namespace
