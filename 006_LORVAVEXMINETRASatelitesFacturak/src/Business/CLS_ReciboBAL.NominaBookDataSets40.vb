' Turns a CFDI 4.0 payroll receipt into a CLS_BookDataset whose HeaderTable holds one row per
' payroll movement, each tagged by a TipoMovimiento letter. GetNomina12BookDataSet4_0_List takes
' an already parsed payroll 1.2 complement. GetNominaBookDataSet4_0 reads the payroll from
' FileName through CreateNominaObject3_3 and uses the older entity types. In both methods a fill
' helper first copies the receipt's common data into a fresh HeaderTable row, then the movement's
' own fields are set and the row is added. Each method returns Nothing when no row was produced
' and rethrows any failure as a plain Exception carrying only the original message.
Imports System.Data.OleDb

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset

Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_ReciboInfo
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ReciboBAL.TipoRecibo

Namespace Business
    Partial Public Class CLS_ReciboBAL

        ''' <summary>
        ''' Builds one report row per movement of a 4.0 receipt with a payroll 1.2 complement. Every
        ''' row starts from FillRowInfoNomina12_4_0, so each one repeats the receipt's common data.
        ''' Rows are added in this order: subcontracts, then deductions, then each perception
        ''' followed by its H rows, then the J and S rows, then other payments, then disabilities.
        ''' </summary>
        Public Function GetNomina12BookDataSet4_0_List(FileName As String, Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity, Comprobante As CFDlibSerializer.Entities.Cfd40.Comprobante, UUID As String) As CLS_BookDataset
            Try
                ' Every row built below is added to this dataset's HeaderTable, so the row count
                ' at the end decides whether the dataset or Nothing is returned.
                Dim myDataset As CLS_BookDataset = New CLS_BookDataset(BookName, "1>2", , ConnectionString)

                ' Subcontract rows set no TipoMovimiento and no Procesado value. Apart from the
                ' common data they carry only the two subcontract columns, so anything reading the
                ' table cannot pick them out by movement letter.
                If Nomina.Receptor.SubContrataciones IsNot Nothing Then
                    For Each subcontrato As CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity In Nomina.Receptor.SubContrataciones

                        Dim nRowOrderInfo As DataRow = myDataset.HeaderTable.NewRow
                        ' The helper fills a second fresh row, and its return value replaces the
                        ' row created on the line above, so only the filled row reaches the table.
                        nRowOrderInfo = FillRowInfoNomina12_4_0(Comprobante, Nomina, myDataset.HeaderTable.NewRow, UUID)

                        nRowOrderInfo(FieldName.SubRFCLabora) = subcontrato.RfcLabora
                        nRowOrderInfo(FieldName.SubPorcentajeTiempo) = subcontrato.PorcentajeTiempo
                        myDataset.HeaderTable.Rows.Add(nRowOrderInfo)

                    Next
                End If

                ' When the deductions container is missing or its list is empty, no D rows are
                ' added and the method goes on to perceptions.
                If Nomina.Deducciones IsNot Nothing AndAlso Nomina.Deducciones.Deducciones.Count > 0 Then
                    For Each Deduccion As CFDLib.Entities.Complementos.Nomina12.DeduccionEntity In Nomina.Deducciones.Deducciones

                        Dim nRowOrderInfo As DataRow = myDataset.HeaderTable.NewRow
                        nRowOrderInfo = FillRowInfoNomina12_4_0(Comprobante, Nomina, myDataset.HeaderTable.NewRow, UUID)

                        nRowOrderInfo(FieldName.TipoMovimiento) = "D"

                        nRowOrderInfo(FieldName.TipoPercepcion_Deduccion) = Deduccion.TipoDeduccion
                        nRowOrderInfo(FieldName.Clave) = Deduccion.Clave
                        nRowOrderInfo(FieldName.Concepto) = Deduccion.Concepto
                        ' A deduction has a single amount and it goes to DeduccionImporte.
                        ' Perception rows instead split their amount into ImporteExento and
                        ' ImporteGravado.
                        nRowOrderInfo(FieldName.DeduccionImporte) = Deduccion.Importe
                        nRowOrderInfo(FieldName.Procesado) = 1

                        myDataset.HeaderTable.Rows.Add(nRowOrderInfo)

                    Next


                End If


                If Nomina.Percepciones IsNot Nothing AndAlso Nomina.Percepciones.Percepciones.Count > 0 Then
                    For Each Percepcion As CFDLib.Entities.Complementos.Nomina12.PercepcionEntity In Nomina.Percepciones.Percepciones

                        Dim nRowOrderInfo As DataRow = myDataset.HeaderTable.NewRow
                        nRowOrderInfo = FillRowInfoNomina12_4_0(Comprobante, Nomina, myDataset.HeaderTable.NewRow, UUID)

                        nRowOrderInfo(FieldName.TipoMovimiento) = "P"

                        nRowOrderInfo(FieldName.TipoPercepcion_Deduccion) = Percepcion.TipoPercepcion
                        nRowOrderInfo(FieldName.Clave) = Percepcion.Clave
                        nRowOrderInfo(FieldName.Concepto) = Percepcion.Concepto
                        nRowOrderInfo(FieldName.ImporteExento) = Percepcion.ImporteExento
                        nRowOrderInfo(FieldName.ImporteGravado) = Percepcion.ImporteGravado
                        nRowOrderInfo(FieldName.Procesado) = 1

                        ' The share columns are written only when the perception has an
                        ' AccionesOTitulos element. Otherwise they keep the values left by
                        ' FillRowInfoNomina12_4_0.
                        If Percepcion.AccionesOTitulos IsNot Nothing Then
                            nRowOrderInfo(FieldName.AccionValorMercado) = Percepcion.AccionesOTitulos.ValorMercado
                            nRowOrderInfo(FieldName.AccionPrecioAlOtorgarse) = Percepcion.AccionesOTitulos.PrecioAlOtorgarse
                        End If

                        ' The P row is added before its overtime loop, so in table order each
                        ' perception is directly followed by its own H rows.
                        myDataset.HeaderTable.Rows.Add(nRowOrderInfo)

                        If Percepcion.HorasExtra IsNot Nothing Then
                            For Each HoraExtra As CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity In Percepcion.HorasExtra
                                ' Each H row repeats its parent perception's type, key, concept
                                ' and amounts. For example, a perception with ImporteGravado 1000
                                ' and two overtime entries yields one P row and two H rows, each
                                ' holding 1000. Totals over the table must therefore filter on
                                ' TipoMovimiento to avoid counting the same amount three times.
                                nRowOrderInfo = myDataset.HeaderTable.NewRow
                                nRowOrderInfo = FillRowInfoNomina12_4_0(Comprobante, Nomina, myDataset.HeaderTable.NewRow, UUID)
                                nRowOrderInfo(FieldName.TipoPercepcion_Deduccion) = Percepcion.TipoPercepcion
                                nRowOrderInfo(FieldName.Clave) = Percepcion.Clave
                                nRowOrderInfo(FieldName.Concepto) = Percepcion.Concepto
                                nRowOrderInfo(FieldName.ImporteExento) = Percepcion.ImporteExento
                                nRowOrderInfo(FieldName.ImporteGravado) = Percepcion.ImporteGravado
                                nRowOrderInfo(FieldName.Procesado) = 1

                                ' Because TipoMovimiento is written after the perception fields,
                                ' "H" is the final value on these rows. The order of the other
                                ' assignments does not matter, since they touch different columns.
                                nRowOrderInfo(FieldName.TipoMovimiento) = "H"
                                nRowOrderInfo(FieldName.DiasHorasExtra) = HoraExtra.Dias
                                nRowOrderInfo(FieldName.TipoHorasExtra) = HoraExtra.TipoHoras
                                nRowOrderInfo(FieldName.HorasExtra) = HoraExtra.HorasExtra
                                nRowOrderInfo(FieldName.ImportePagadoHorasExtra) = HoraExtra.ImportePagado

                                myDataset.HeaderTable.Rows.Add(nRowOrderInfo)

                            Next
                        End If
                    Next


                    ' After the perception loop, so one J row is added per receipt, whatever the
                    ' number of perceptions.
                    If Nomina.Percepciones.JubilacionPensionRetiro IsNot Nothing Then
                        Dim nRowPercJubilac As DataRow = myDataset.HeaderTable.NewRow
                        nRowPercJubilac = FillRowInfoNomina12_4_0(Comprobante, Nomina, myDataset.HeaderTable.NewRow, UUID)
                        nRowPercJubilac(FieldName.TipoMovimiento) = "J"
                        ' Each IIf turns a zero amount into DBNull, so the column is left empty
                        ' instead of holding 0. For example, TotalUnaExhibicion 0 stores null and
                        ' 1500.50 stores 1500.50. A real zero therefore cannot be told apart from
                        ' an absent value. IIf evaluates both branches, which only reads the same
                        ' property twice here.
                        nRowPercJubilac(FieldName.JubilacionTotalPagado) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion)
                        nRowPercJubilac(FieldName.JubilacionTotalPacialidad) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad)
                        nRowPercJubilac(FieldName.JubilacionMontoDiario) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.MontoDiario = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.MontoDiario)
                        nRowPercJubilac(FieldName.JubilacionIngresoAcumulable) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable)
                        nRowPercJubilac(FieldName.JubilacionIngresoNoAcumulable) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable)
                        myDataset.HeaderTable.Rows.Add(nRowPercJubilac)
                    End If


                    ' Like the J row, this adds one S row per receipt.
                    If Nomina.Percepciones.SeparacionIndemnizacion IsNot Nothing Then
                        Dim nRowPerSalida As DataRow = myDataset.HeaderTable.NewRow
                        nRowPerSalida = FillRowInfoNomina12_4_0(Comprobante, Nomina, myDataset.HeaderTable.NewRow, UUID)
                        nRowPerSalida(FieldName.TipoMovimiento) = "S"
                        ' Uses the same zero-to-DBNull rule as the J row, including for
                        ' NumAñosServicio, so zero years of service is stored as null.
                        nRowPerSalida(FieldName.SeparacionTotalPagado) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.TotalPagado = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.TotalPagado)
                        nRowPerSalida(FieldName.SeparacionNumAniosServicio) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio)
                        nRowPerSalida(FieldName.SeparacionUltimoSueldoMensOrd) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd)
                        nRowPerSalida(FieldName.SeparacionIngresoAcumulable) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable)
                        nRowPerSalida(FieldName.SeparacionIngresoNoAcumulable) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable)
                        myDataset.HeaderTable.Rows.Add(nRowPerSalida)
                    End If
                End If

                ' Other payments use their own columns (TipoOtroPago, OtroPagoClave,
                ' OtroPagoConcepto, OtroPagoImporte) and not the shared Clave and Concepto columns
                ' that D, P and H rows use.
                If Nomina.OtrosPagos IsNot Nothing AndAlso Nomina.OtrosPagos.Count > 0 Then
                    For Each OtroPago As CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity In Nomina.OtrosPagos
                        Dim nRowOrderInfo As DataRow = myDataset.HeaderTable.NewRow
                        nRowOrderInfo = FillRowInfoNomina12_4_0(Comprobante, Nomina, myDataset.HeaderTable.NewRow, UUID)
                        nRowOrderInfo(FieldName.TipoMovimiento) = "O"
                        nRowOrderInfo(FieldName.TipoOtroPago) = OtroPago.TipoOtroPago
                        nRowOrderInfo(FieldName.OtroPagoClave) = OtroPago.Clave
                        nRowOrderInfo(FieldName.OtroPagoConcepto) = OtroPago.Concepto
                        nRowOrderInfo(FieldName.OtroPagoImporte) = OtroPago.Importe
                        nRowOrderInfo(FieldName.Procesado) = 1

                        ' The employment subsidy and balance compensation sub-elements are
                        ' optional and independent, so a single O row may carry either one, both
                        ' or neither.
                        If OtroPago.SubsidioAlEmpleo IsNot Nothing Then
                            nRowOrderInfo(FieldName.OtroPagoSubsidioCausado) = OtroPago.SubsidioAlEmpleo.SubsidioCausado
                        End If

                        If OtroPago.CompensacionSaldosAFavor IsNot Nothing Then
                            nRowOrderInfo(FieldName.CompensacionAnio) = OtroPago.CompensacionSaldosAFavor.Año
                            nRowOrderInfo(FieldName.CompensacionRemanenteSalFav) = OtroPago.CompensacionSaldosAFavor.RemanenteSalFav
                            nRowOrderInfo(FieldName.CompensacionSaldoAFavor) = OtroPago.CompensacionSaldosAFavor.SaldoAFavor
                        End If

                        myDataset.HeaderTable.Rows.Add(nRowOrderInfo)
                    Next
                End If

                ' Disability rows record ImporteMonetario. The older method in this class records
                ' Descuento for disabilities instead.
                If Nomina.Incapacidades IsNot Nothing AndAlso Nomina.Incapacidades.Count > 0 Then
                    For Each Incapacidad As CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity In Nomina.Incapacidades
                        Dim nRowOrderInfo As DataRow = myDataset.HeaderTable.NewRow
                        nRowOrderInfo = FillRowInfoNomina12_4_0(Comprobante, Nomina, myDataset.HeaderTable.NewRow, UUID)
                        nRowOrderInfo(FieldName.TipoMovimiento) = "I"
                        nRowOrderInfo(FieldName.DiasIncapacidad) = Incapacidad.DiasIncapacidad
                        nRowOrderInfo(FieldName.TipoIncapacidad) = Incapacidad.TipoIncapacidad
                        nRowOrderInfo(FieldName.ImporteMonetario) = Incapacidad.ImporteMonetario
                        nRowOrderInfo(FieldName.Procesado) = 1
                        myDataset.HeaderTable.Rows.Add(nRowOrderInfo)

                    Next
                End If
                ' The dataset is always constructed by this point, so the result depends on the
                ' row count. For example, a receipt with no subcontracts, deductions, perceptions,
                ' other payments or disabilities adds no rows and the method returns Nothing.
                If myDataset IsNot Nothing Then
                    If myDataset.HeaderTable.Rows.Count > 0 Then
                        Return myDataset
                    End If
                End If
            Catch ex As Exception
                ' Any failure while building rows, including a missing inner collection or a
                ' failing fill helper, surfaces here as a new Exception holding only the message.
                ' Callers cannot catch by the original exception type.
                Throw New Exception(ex.Message)
            End Try
            ' Reached only when no row was added.
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds the same kind of movement table for a 4.0 receipt, but the payroll comes from
        ''' parsing FileName with the older payroll entity types, and the common data is filled by
        ''' FillRowInfo4_0. Rows are added in the order deductions, perceptions, overtime,
        ''' disabilities. This method produces no subcontract, J, S or O rows.
        ''' </summary>
        Public Function GetNominaBookDataSet4_0(FileName As String, Comprobante As CFDlibSerializer.Entities.Cfd40.Comprobante, UUID As String) As CLS_BookDataset
            Try
                Dim myDataset As CLS_BookDataset = New CLS_BookDataset(BookName, "1>2", , m_ConnectionString)

                ' The payroll is read from the file while the receipt arrives as an already built
                ' Comprobante, so both must describe the same document. A parsing failure goes to
                ' the catch block below.
                Dim Nomina As CFDLib.Entities.NominaEntity = CreateNominaObject3_3(FileName)

                ' Here deductions carry exempt and taxed amounts in ImporteExento and
                ' ImporteGravado, the same columns perceptions use, and not in DeduccionImporte as
                ' in the 1.2 method.
                If Nomina.DeduccionesEntity IsNot Nothing AndAlso Nomina.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                    For Each Deduccion As CFDLib.Entities.DeduccionEntity In Nomina.DeduccionesEntity.DeduccionEntity
                        Dim nRowOrderInfo As DataRow = myDataset.HeaderTable.NewRow
                        nRowOrderInfo = FillRowInfo4_0(Comprobante, Nomina, myDataset.HeaderTable.NewRow, UUID)
                        nRowOrderInfo(FieldName.TipoMovimiento) = "D"
                        nRowOrderInfo(FieldName.TipoPercepcion_Deduccion) = Deduccion.TipoDeduccion
                        nRowOrderInfo(FieldName.Concepto) = Deduccion.Concepto
                        nRowOrderInfo(FieldName.Clave) = Deduccion.Clave
                        nRowOrderInfo(FieldName.ImporteExento) = Deduccion.ImporteExento
                        nRowOrderInfo(FieldName.ImporteGravado) = Deduccion.ImporteGravado
                        nRowOrderInfo(FieldName.Procesado) = 1

                        myDataset.HeaderTable.Rows.Add(nRowOrderInfo)

                    Next
                End If

                ' Perception rows carry no share data in this method, and no overtime rows are
                ' nested under them.
                If Nomina.PercepcionesEntity IsNot Nothing AndAlso Nomina.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                    For Each Percepcion As CFDLib.Entities.PercepcionEntity In Nomina.PercepcionesEntity.PersepcionEntity

                        Dim nRowOrderInfo As DataRow = myDataset.HeaderTable.NewRow
                        nRowOrderInfo = FillRowInfo4_0(Comprobante, Nomina, myDataset.HeaderTable.NewRow, UUID)
                        nRowOrderInfo(FieldName.TipoMovimiento) = "P"

                        nRowOrderInfo(FieldName.TipoPercepcion_Deduccion) = Percepcion.TipoPercepcion
                        nRowOrderInfo(FieldName.Concepto) = Percepcion.Concepto
                        nRowOrderInfo(FieldName.Clave) = Percepcion.Clave
                        nRowOrderInfo(FieldName.ImporteExento) = Percepcion.ImporteExento
                        nRowOrderInfo(FieldName.ImporteGravado) = Percepcion.ImporteGravado
                        nRowOrderInfo(FieldName.Procesado) = 1

                        myDataset.HeaderTable.Rows.Add(nRowOrderInfo)
                    Next
                End If


                ' Overtime entries come from a payroll-level collection, not from a perception.
                ' These H rows hold only overtime columns plus common data, without the perception
                ' type, key or amounts that the 1.2 method copies in.
                If Nomina.HorasExtraEntity IsNot Nothing AndAlso Nomina.HorasExtraEntity.Count > 0 Then
                    For Each HoraExtra As CFDLib.Entities.HoraExtraEntity In Nomina.HorasExtraEntity
                        Dim nRowOrderInfo As DataRow = myDataset.HeaderTable.NewRow
                        nRowOrderInfo = FillRowInfo4_0(Comprobante, Nomina, myDataset.HeaderTable.NewRow, UUID)
                        nRowOrderInfo(FieldName.TipoMovimiento) = "H"

                        nRowOrderInfo(FieldName.DiasHorasExtra) = HoraExtra.Dias
                        nRowOrderInfo(FieldName.HorasExtra) = HoraExtra.HorasExtra
                        nRowOrderInfo(FieldName.ImportePagadoHorasExtra) = HoraExtra.ImportePagado
                        nRowOrderInfo(FieldName.TipoHorasExtra) = HoraExtra.TipoHoras
                        nRowOrderInfo(FieldName.Procesado) = 1

                        myDataset.HeaderTable.Rows.Add(nRowOrderInfo)
                    Next
                End If

                ' Disability rows store Descuento in DescuentoIncapacidad, and ImporteMonetario is
                ' never written.
                If Nomina.IncapacidadEntity IsNot Nothing AndAlso Nomina.IncapacidadEntity.Count > 0 Then
                    For Each Incapacidad As CFDLib.Entities.IncapacidadEntity In Nomina.IncapacidadEntity
                        Dim nRowOrderInfo As DataRow = myDataset.HeaderTable.NewRow
                        nRowOrderInfo = FillRowInfo4_0(Comprobante, Nomina, myDataset.HeaderTable.NewRow, UUID)
                        nRowOrderInfo(FieldName.TipoMovimiento) = "I"
                        nRowOrderInfo(FieldName.DescuentoIncapacidad) = Incapacidad.Descuento
                        nRowOrderInfo(FieldName.DiasIncapacidad) = Incapacidad.DiasIncapacidad
                        nRowOrderInfo(FieldName.TipoIncapacidad) = Incapacidad.TipoIncapacidad
                        nRowOrderInfo(FieldName.Procesado) = 1
                        myDataset.HeaderTable.Rows.Add(nRowOrderInfo)

                    Next
                End If

                If myDataset IsNot Nothing Then
                    If myDataset.HeaderTable.Rows.Count > 0 Then
                        Return myDataset
                    End If
                End If
            Catch ex As Exception
                ' Rethrows with only the original message, so callers lose the original exception
                ' type and stack trace.
                Throw New Exception(ex.Message)
            End Try
            ' Reached when the payroll has no deductions, perceptions, overtime or disabilities.
            Return Nothing
        End Function
    End Class


End Namespace
