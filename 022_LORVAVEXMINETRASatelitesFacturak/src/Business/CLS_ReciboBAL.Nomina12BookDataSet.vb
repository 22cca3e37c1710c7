' Turns a payroll receipt into CLS_BookDataset rows and stores them; the receipt is a Comprobante
' plus the Nomina complement read from FileName. The two builders walk the Nomina 1.2 entity's
' collections in a fixed order and add one HeaderTable row per item: subcontracting, deductions,
' perceptions with their overtime, retirement, severance, other payments, then disabilities. Each
' row is first filled by FillRowInfoNomina12 with the receipt-wide columns, and most are then
' tagged with a TipoMovimiento letter. Save reads the XML to find the version and builds the
' single-receipt dataset for 1.2, or calls GetNominaBookDataSet otherwise. It then writes through
' Update, inside Transaction when one is set, and returns the ClaveNomina of the first row. The
' class members BookName, ConnectionString and Transaction carry the state these methods share.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2

Namespace Business
    Partial Public Class CLS_ReciboBAL

#Region "Nomina 1.2"

        ''' <summary>
        ''' Builds one dataset from the entity that CreateNomina12Object returns. It returns Nothing
        ''' when no row was produced, so a complement with no subcontracting, deduction, perception,
        ''' other-payment or disability items yields Nothing rather than an empty dataset.
        ''' </summary>
        Public Function GetNomina12BookDataSet(ByVal FileName As String,
         ByVal Comprobante As Comprobante, ByVal UUID As String) As CLS_BookDataset
            Try

                ' Each call gets a fresh dataset bound to the class's BookName and
                ' ConnectionString. Rows added below reach the database only when a caller such as
                ' Save calls Update on it.
                Dim m_Dataset As New CLS_BookDataset(BookName, "1>2", , ConnectionString)

                ' Receptor on this entity is read below without a Nothing check, so both the
                ' entity and its Receptor must be present.
                Dim mNominaEntity = CreateNomina12Object(FileName, Comprobante)
                ' The duplicate lookup runs only for the gRecibosSAT book; every other book skips
                ' it.
                If BookName = "gRecibosSAT" Then

                    Dim reciboDAL As New CLS_ReciboDAL()
                    ' The key combines the receiver RFC, employee number, pay period start and
                    ' end, the first concept's description and the UUID. Conceptos(0) needs at
                    ' least one concept; with none, the index throws and the Catch below rewraps
                    ' it. Any value ChkIfIsInDB returns is not used here.
                    reciboDAL.ChkIfIsInDB(CreateClavenomina12(Comprobante.Receptor.rfc, mNominaEntity.Receptor.NumEmpleado, mNominaEntity.FechaInicialPago, mNominaEntity.FechaFinalPago, Comprobante.Conceptos(0).descripcion, UUID))

                End If

                ' Each subcontracting entry gives one row with the RFC where the work is done and
                ' the time percentage. This block sets neither TipoMovimiento nor Procesado, so
                ' those columns keep whatever FillRowInfoNomina12 put in them.
                If Not mNominaEntity.Receptor.SubContrataciones Is Nothing Then
                    For Each m_SubContratacion As CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity In mNominaEntity.Receptor.SubContrataciones
                        Dim m_HeaderRow As DataRow = m_Dataset.HeaderTable.NewRow()
                        m_HeaderRow = FillRowInfoNomina12(Comprobante, mNominaEntity, m_Dataset.HeaderTable.NewRow(), UUID)

                        m_HeaderRow(FieldName.SubRFCLabora) = m_SubContratacion.RfcLabora
                        m_HeaderRow(FieldName.SubPorcentajeTiempo) = m_SubContratacion.PorcentajeTiempo


                        m_Dataset.HeaderTable.Rows.Add(m_HeaderRow)
                    Next
                End If

                ' Guards against both a missing Deducciones node and an empty list, so the loop
                ' never runs on Nothing.
                If Not mNominaEntity.Deducciones Is Nothing AndAlso
                    mNominaEntity.Deducciones.Deducciones.Count > 0 Then
                    For Each mDeduccionEntity As CFDLib.Entities.Complementos.Nomina12.DeduccionEntity In mNominaEntity.Deducciones.Deducciones
                        Dim m_HeaderRow As DataRow = m_Dataset.HeaderTable.NewRow()
                        m_HeaderRow = FillRowInfoNomina12(Comprobante, mNominaEntity, m_Dataset.HeaderTable.NewRow(), UUID)

                        ' The deduction type goes into the same TipoPercepcion_Deduccion, Clave
                        ' and Concepto columns that perception rows use; the "D" letter is what
                        ' tells them apart.
                        m_HeaderRow(FieldName.TipoMovimiento) = "D"
                        m_HeaderRow(FieldName.TipoPercepcion_Deduccion) = mDeduccionEntity.TipoDeduccion
                        m_HeaderRow(FieldName.Clave) = mDeduccionEntity.Clave
                        m_HeaderRow(FieldName.Concepto) = mDeduccionEntity.Concepto
                        m_HeaderRow(FieldName.DeduccionImporte) = mDeduccionEntity.Importe
                        m_HeaderRow(FieldName.Procesado) = 1


                        m_Dataset.HeaderTable.Rows.Add(m_HeaderRow)
                    Next
                End If

                ' Retirement and severance rows are written only inside this block, after the
                ' perception loop. A receipt with no perceptions therefore writes no J or S row,
                ' even if those nodes exist.
                If Not mNominaEntity.Percepciones Is Nothing AndAlso
                    mNominaEntity.Percepciones.Percepciones.Count > 0 Then
                    ' Each perception adds its "P" row and then its "H" rows right away. Two
                    ' perceptions with two and zero overtime entries therefore appear in the table
                    ' as P, H, H, P.
                    For Each mPercepcionEntity As CFDLib.Entities.Complementos.Nomina12.PercepcionEntity In mNominaEntity.Percepciones.Percepciones
                        Dim m_HeaderRow As DataRow = m_Dataset.HeaderTable.NewRow()
                        m_HeaderRow = FillRowInfoNomina12(Comprobante, mNominaEntity, m_Dataset.HeaderTable.NewRow(), UUID)

                        m_HeaderRow(FieldName.TipoMovimiento) = "P"
                        m_HeaderRow(FieldName.TipoPercepcion_Deduccion) = mPercepcionEntity.TipoPercepcion
                        m_HeaderRow(FieldName.Clave) = mPercepcionEntity.Clave
                        m_HeaderRow(FieldName.Concepto) = mPercepcionEntity.Concepto
                        m_HeaderRow(FieldName.ImporteExento) = mPercepcionEntity.ImporteExento
                        m_HeaderRow(FieldName.ImporteGravado) = mPercepcionEntity.ImporteGravado
                        m_HeaderRow(FieldName.Procesado) = 1
                        ' Share-grant values are written only when the perception carries
                        ' AccionesOTitulos; otherwise these two columns keep the new row's
                        ' default.
                        If Not mPercepcionEntity.AccionesOTitulos Is Nothing Then
                            m_HeaderRow(FieldName.AccionValorMercado) = mPercepcionEntity.AccionesOTitulos.ValorMercado
                            m_HeaderRow(FieldName.AccionPrecioAlOtorgarse) = mPercepcionEntity.AccionesOTitulos.PrecioAlOtorgarse
                        End If

                        m_Dataset.HeaderTable.Rows.Add(m_HeaderRow)

                        ' Every "H" row repeats the parent perception's type, key, concept and
                        ' exempt and taxed amounts. A perception with 1000 taxed and two overtime
                        ' entries puts 1000 in ImporteGravado on three rows, so sums over that
                        ' column must filter by TipoMovimiento.
                        If Not mPercepcionEntity.HorasExtra Is Nothing Then
                            For Each mHorasExtraEntity As CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity In mPercepcionEntity.HorasExtra
                                Dim m_HeaderHoras As DataRow = m_Dataset.HeaderTable.NewRow()
                                m_HeaderHoras = FillRowInfoNomina12(Comprobante, mNominaEntity, m_Dataset.HeaderTable.NewRow(), UUID)
                                m_HeaderHoras(FieldName.TipoPercepcion_Deduccion) = mPercepcionEntity.TipoPercepcion
                                m_HeaderHoras(FieldName.Clave) = mPercepcionEntity.Clave
                                m_HeaderHoras(FieldName.Concepto) = mPercepcionEntity.Concepto
                                m_HeaderHoras(FieldName.ImporteExento) = mPercepcionEntity.ImporteExento
                                m_HeaderHoras(FieldName.ImporteGravado) = mPercepcionEntity.ImporteGravado
                                m_HeaderHoras(FieldName.Procesado) = 1

                                ' The letter is set after the copied perception fields. The
                                ' remaining columns (days, hours type, hours and amount paid) come
                                ' from the current HorasExtra entry only.
                                m_HeaderHoras(FieldName.TipoMovimiento) = "H"
                                m_HeaderHoras(FieldName.DiasHorasExtra) = mHorasExtraEntity.Dias
                                m_HeaderHoras(FieldName.TipoHorasExtra) = mHorasExtraEntity.TipoHoras
                                m_HeaderHoras(FieldName.HorasExtra) = mHorasExtraEntity.HorasExtra
                                m_HeaderHoras(FieldName.ImportePagadoHorasExtra) = mHorasExtraEntity.ImportePagado
                                m_Dataset.HeaderTable.Rows.Add(m_HeaderHoras)
                            Next
                        End If
                    Next

                    ' This block sits after the perception loop, so a receipt with a retirement
                    ' node gets one J row, after all the P and H rows. The same holds for the S
                    ' row below.
                    If Not mNominaEntity.Percepciones.JubilacionPensionRetiro Is Nothing Then
                        Dim m_HeaderJubilacion As DataRow = m_Dataset.HeaderTable.NewRow()
                        m_HeaderJubilacion = FillRowInfoNomina12(Comprobante, mNominaEntity, m_Dataset.HeaderTable.NewRow(), UUID)

                        m_HeaderJubilacion(FieldName.TipoMovimiento) = "J"
                        ' IIf evaluates both branches and returns Object. A zero amount is stored
                        ' as DBNull, so the column is empty rather than 0. For TotalUnaExhibicion
                        ' 0 and TotalParcialidad 2500, the row gets DBNull in
                        ' JubilacionTotalPagado and 2500 in JubilacionTotalPacialidad.
                        m_HeaderJubilacion(FieldName.JubilacionTotalPagado) = IIf(mNominaEntity.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion = 0, DBNull.Value, mNominaEntity.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion)
                        m_HeaderJubilacion(FieldName.JubilacionTotalPacialidad) = IIf(mNominaEntity.Percepciones.JubilacionPensionRetiro.TotalParcialidad = 0, DBNull.Value, mNominaEntity.Percepciones.JubilacionPensionRetiro.TotalParcialidad)
                        m_HeaderJubilacion(FieldName.JubilacionMontoDiario) = IIf(mNominaEntity.Percepciones.JubilacionPensionRetiro.MontoDiario = 0, DBNull.Value, mNominaEntity.Percepciones.JubilacionPensionRetiro.MontoDiario)
                        m_HeaderJubilacion(FieldName.JubilacionIngresoAcumulable) = IIf(mNominaEntity.Percepciones.JubilacionPensionRetiro.IngresoAcumulable = 0, DBNull.Value, mNominaEntity.Percepciones.JubilacionPensionRetiro.IngresoAcumulable)
                        m_HeaderJubilacion(FieldName.JubilacionIngresoNoAcumulable) = IIf(mNominaEntity.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable = 0, DBNull.Value, mNominaEntity.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable)

                        m_Dataset.HeaderTable.Rows.Add(m_HeaderJubilacion)
                    End If

                    ' Severance follows the same pattern as retirement: one row when the node
                    ' exists, with no Procesado value set.
                    If Not mNominaEntity.Percepciones.SeparacionIndemnizacion Is Nothing Then
                        Dim m_HeaderSeparacion As DataRow = m_Dataset.HeaderTable.NewRow()
                        m_HeaderSeparacion = FillRowInfoNomina12(Comprobante, mNominaEntity, m_Dataset.HeaderTable.NewRow(), UUID)

                        m_HeaderSeparacion(FieldName.TipoMovimiento) = "S"
                        m_HeaderSeparacion(FieldName.SeparacionTotalPagado) = IIf(mNominaEntity.Percepciones.SeparacionIndemnizacion.TotalPagado = 0, DBNull.Value, mNominaEntity.Percepciones.SeparacionIndemnizacion.TotalPagado)
                        ' Years of service follow the same zero-to-DBNull rule, so a stored empty
                        ' value cannot be told apart from an actual 0 years.
                        m_HeaderSeparacion(FieldName.SeparacionNumAniosServicio) = IIf(mNominaEntity.Percepciones.SeparacionIndemnizacion.NumAñosServicio = 0, DBNull.Value, mNominaEntity.Percepciones.SeparacionIndemnizacion.NumAñosServicio)
                        m_HeaderSeparacion(FieldName.SeparacionUltimoSueldoMensOrd) = IIf(mNominaEntity.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd = 0, DBNull.Value, mNominaEntity.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd)
                        m_HeaderSeparacion(FieldName.SeparacionIngresoAcumulable) = IIf(mNominaEntity.Percepciones.SeparacionIndemnizacion.IngresoAcumulable = 0, DBNull.Value, mNominaEntity.Percepciones.SeparacionIndemnizacion.IngresoAcumulable)
                        m_HeaderSeparacion(FieldName.SeparacionIngresoNoAcumulable) = IIf(mNominaEntity.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable = 0, DBNull.Value, mNominaEntity.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable)

                        m_Dataset.HeaderTable.Rows.Add(m_HeaderSeparacion)
                    End If

                End If


                ' This block does not depend on perceptions, so "O" rows appear even on a receipt
                ' with none.
                If Not mNominaEntity.OtrosPagos Is Nothing AndAlso
                 mNominaEntity.OtrosPagos.Count > 0 Then
                    For Each mOtroPagoEntity As CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity In mNominaEntity.OtrosPagos
                        Dim m_HeaderOtroPago As DataRow = m_Dataset.HeaderTable.NewRow()
                        m_HeaderOtroPago = FillRowInfoNomina12(Comprobante, mNominaEntity, m_Dataset.HeaderTable.NewRow(), UUID)

                        ' Other payments write into their own OtroPago columns, not the shared
                        ' Clave, Concepto and amount columns used by D and P rows.
                        m_HeaderOtroPago(FieldName.TipoMovimiento) = "O"
                        m_HeaderOtroPago(FieldName.TipoOtroPago) = mOtroPagoEntity.TipoOtroPago
                        m_HeaderOtroPago(FieldName.OtroPagoClave) = mOtroPagoEntity.Clave
                        m_HeaderOtroPago(FieldName.OtroPagoConcepto) = mOtroPagoEntity.Concepto
                        m_HeaderOtroPago(FieldName.OtroPagoImporte) = mOtroPagoEntity.Importe
                        m_HeaderOtroPago(FieldName.Procesado) = 1


                        ' The subsidy and balance-compensation sub-nodes are optional; when one is
                        ' absent, its columns stay unset on this row.
                        If Not mOtroPagoEntity.SubsidioAlEmpleo Is Nothing Then
                            m_HeaderOtroPago(FieldName.OtroPagoSubsidioCausado) = mOtroPagoEntity.SubsidioAlEmpleo.SubsidioCausado
                        End If

                        If Not mOtroPagoEntity.CompensacionSaldosAFavor Is Nothing Then
                            m_HeaderOtroPago(FieldName.CompensacionAnio) = mOtroPagoEntity.CompensacionSaldosAFavor.Año
                            m_HeaderOtroPago(FieldName.CompensacionRemanenteSalFav) = mOtroPagoEntity.CompensacionSaldosAFavor.RemanenteSalFav
                            m_HeaderOtroPago(FieldName.CompensacionSaldoAFavor) = mOtroPagoEntity.CompensacionSaldosAFavor.SaldoAFavor
                        End If

                        ' Each other-payment row is added only after both optional sub-nodes have
                        ' been checked, so a row never enters the table half-filled.
                        m_Dataset.HeaderTable.Rows.Add(m_HeaderOtroPago)

                    Next
                End If

                ' Each disability gives one "I" row with its days, type and monetary amount.
                If Not mNominaEntity.Incapacidades Is Nothing AndAlso
                    mNominaEntity.Incapacidades.Count > 0 Then
                    For Each mIncapacidadesEntity As CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity In mNominaEntity.Incapacidades
                        Dim m_HeaderIncapacidades As DataRow = m_Dataset.HeaderTable.NewRow()
                        m_HeaderIncapacidades = FillRowInfoNomina12(Comprobante, mNominaEntity, m_Dataset.HeaderTable.NewRow(), UUID)

                        m_HeaderIncapacidades(FieldName.TipoMovimiento) = "I"

                        m_HeaderIncapacidades(FieldName.DiasIncapacidad) = mIncapacidadesEntity.DiasIncapacidad
                        m_HeaderIncapacidades(FieldName.TipoIncapacidad) = mIncapacidadesEntity.TipoIncapacidad
                        m_HeaderIncapacidades(FieldName.ImporteMonetario) = mIncapacidadesEntity.ImporteMonetario
                        m_HeaderIncapacidades(FieldName.Procesado) = 1

                        m_Dataset.HeaderTable.Rows.Add(m_HeaderIncapacidades)
                    Next
                End If


                ' The row count decides between returning the dataset and falling through to
                ' Return Nothing.
                If Not m_Dataset Is Nothing AndAlso m_Dataset.HeaderTable.Rows.Count > 0 Then
                    Return m_Dataset
                End If
            Catch ex As Exception
                ' Any failure reaches the caller as a plain Exception carrying only the message,
                ' without the original type or inner exception. This includes failures from
                ' CreateNomina12Object, the duplicate check or a column write.
                Throw New Exception(ex.Message)
            End Try
            ' Reached only when no row at all was added.
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds datasets with the same row layout as GetNomina12BookDataSet, one per entity that
        ''' CreateNomina12Object_List returns for the receipt. All entities share one Comprobante
        ''' and UUID, so their keys share the RFC and first concept; only the employee number and
        ''' pay dates vary per entity. Entities that produce no row are dropped, so the list may be
        ''' empty, and Nothing comes back only through an exception.
        ''' </summary>
        Public Function GetNomina12BookDataSet_List(ByVal FileName As String,
         ByVal Comprobante As Comprobante, ByVal UUID As String) As List(Of CLS_BookDataset)
            Try

                Dim lst As New List(Of CLS_BookDataset)

                ' The loop handles the entities in the order this call returns them.
                Dim lst_nomina = CreateNomina12Object_List(FileName, Comprobante)

                For Each mNominaEntity In lst_nomina

                    ' A new dataset per entity keeps rows of different entities from mixing.
                    ' Nothing is written to the database here; callers must call Update on each
                    ' dataset.
                    Dim m_Dataset As New CLS_BookDataset(BookName, "1>2", , ConnectionString)

                    ' As in the single version, the duplicate lookup runs only for the gRecibosSAT
                    ' book, once per entity.
                    If BookName = "gRecibosSAT" Then

                        Dim reciboDAL As New CLS_ReciboDAL()
                        ' The key comes from CreateClavenominaWithUUID rather than
                        ' CreateClavenomina12, built from the same kinds of inputs but with this
                        ' entity's own employee number and dates.
                        reciboDAL.ChkIfIsInDB(CreateClavenominaWithUUID(Comprobante.Receptor.rfc, mNominaEntity.Receptor.NumEmpleado, mNominaEntity.FechaInicialPago, mNominaEntity.FechaFinalPago, Comprobante.Conceptos(0).descripcion, UUID))

                    End If

                    ' From here the blocks match the single-entity method row for row, in the same
                    ' order: subcontracting, D, P with H, J, S, O, I.
                    If Not mNominaEntity.Receptor.SubContrataciones Is Nothing Then
                        For Each m_SubContratacion As CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity In mNominaEntity.Receptor.SubContrataciones
                            Dim m_HeaderRow As DataRow = m_Dataset.HeaderTable.NewRow()
                            m_HeaderRow = FillRowInfoNomina12(Comprobante, mNominaEntity, m_Dataset.HeaderTable.NewRow(), UUID)

                            m_HeaderRow(FieldName.SubRFCLabora) = m_SubContratacion.RfcLabora
                            m_HeaderRow(FieldName.SubPorcentajeTiempo) = m_SubContratacion.PorcentajeTiempo


                            m_Dataset.HeaderTable.Rows.Add(m_HeaderRow)
                        Next
                    End If

                    If Not mNominaEntity.Deducciones Is Nothing AndAlso
                    mNominaEntity.Deducciones.Deducciones.Count > 0 Then
                        For Each mDeduccionEntity As CFDLib.Entities.Complementos.Nomina12.DeduccionEntity In mNominaEntity.Deducciones.Deducciones
                            Dim m_HeaderRow As DataRow = m_Dataset.HeaderTable.NewRow()
                            m_HeaderRow = FillRowInfoNomina12(Comprobante, mNominaEntity, m_Dataset.HeaderTable.NewRow(), UUID)

                            m_HeaderRow(FieldName.TipoMovimiento) = "D"
                            m_HeaderRow(FieldName.TipoPercepcion_Deduccion) = mDeduccionEntity.TipoDeduccion
                            m_HeaderRow(FieldName.Clave) = mDeduccionEntity.Clave
                            m_HeaderRow(FieldName.Concepto) = mDeduccionEntity.Concepto
                            m_HeaderRow(FieldName.DeduccionImporte) = mDeduccionEntity.Importe
                            m_HeaderRow(FieldName.Procesado) = 1


                            m_Dataset.HeaderTable.Rows.Add(m_HeaderRow)
                        Next
                    End If

                    ' As in the single version, J and S rows depend on this block, so an entity
                    ' with no perceptions writes neither.
                    If Not mNominaEntity.Percepciones Is Nothing AndAlso
                    mNominaEntity.Percepciones.Percepciones.Count > 0 Then
                        For Each mPercepcionEntity As CFDLib.Entities.Complementos.Nomina12.PercepcionEntity In mNominaEntity.Percepciones.Percepciones
                            Dim m_HeaderRow As DataRow = m_Dataset.HeaderTable.NewRow()
                            m_HeaderRow = FillRowInfoNomina12(Comprobante, mNominaEntity, m_Dataset.HeaderTable.NewRow(), UUID)

                            m_HeaderRow(FieldName.TipoMovimiento) = "P"
                            m_HeaderRow(FieldName.TipoPercepcion_Deduccion) = mPercepcionEntity.TipoPercepcion
                            m_HeaderRow(FieldName.Clave) = mPercepcionEntity.Clave
                            m_HeaderRow(FieldName.Concepto) = mPercepcionEntity.Concepto
                            m_HeaderRow(FieldName.ImporteExento) = mPercepcionEntity.ImporteExento
                            m_HeaderRow(FieldName.ImporteGravado) = mPercepcionEntity.ImporteGravado
                            m_HeaderRow(FieldName.Procesado) = 1
                            If Not mPercepcionEntity.AccionesOTitulos Is Nothing Then
                                m_HeaderRow(FieldName.AccionValorMercado) = mPercepcionEntity.AccionesOTitulos.ValorMercado
                                m_HeaderRow(FieldName.AccionPrecioAlOtorgarse) = mPercepcionEntity.AccionesOTitulos.PrecioAlOtorgarse
                            End If

                            m_Dataset.HeaderTable.Rows.Add(m_HeaderRow)

                            If Not mPercepcionEntity.HorasExtra Is Nothing Then
                                For Each mHorasExtraEntity As CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity In mPercepcionEntity.HorasExtra
                                    Dim m_HeaderHoras As DataRow = m_Dataset.HeaderTable.NewRow()
                                    m_HeaderHoras = FillRowInfoNomina12(Comprobante, mNominaEntity, m_Dataset.HeaderTable.NewRow(), UUID)
                                    m_HeaderHoras(FieldName.TipoPercepcion_Deduccion) = mPercepcionEntity.TipoPercepcion
                                    m_HeaderHoras(FieldName.Clave) = mPercepcionEntity.Clave
                                    m_HeaderHoras(FieldName.Concepto) = mPercepcionEntity.Concepto
                                    m_HeaderHoras(FieldName.ImporteExento) = mPercepcionEntity.ImporteExento
                                    m_HeaderHoras(FieldName.ImporteGravado) = mPercepcionEntity.ImporteGravado
                                    m_HeaderHoras(FieldName.Procesado) = 1

                                    m_HeaderHoras(FieldName.TipoMovimiento) = "H"
                                    m_HeaderHoras(FieldName.DiasHorasExtra) = mHorasExtraEntity.Dias
                                    m_HeaderHoras(FieldName.TipoHorasExtra) = mHorasExtraEntity.TipoHoras
                                    m_HeaderHoras(FieldName.HorasExtra) = mHorasExtraEntity.HorasExtra
                                    m_HeaderHoras(FieldName.ImportePagadoHorasExtra) = mHorasExtraEntity.ImportePagado
                                    m_Dataset.HeaderTable.Rows.Add(m_HeaderHoras)
                                Next
                            End If
                        Next

                        ' After the perception loop, so one J row is added per receipt. Zero
                        ' amounts become DBNull, as in the single-receipt version.
                        If Not mNominaEntity.Percepciones.JubilacionPensionRetiro Is Nothing Then
                            Dim m_HeaderJubilacion As DataRow = m_Dataset.HeaderTable.NewRow()
                            m_HeaderJubilacion = FillRowInfoNomina12(Comprobante, mNominaEntity, m_Dataset.HeaderTable.NewRow(), UUID)

                            m_HeaderJubilacion(FieldName.TipoMovimiento) = "J"
                            m_HeaderJubilacion(FieldName.JubilacionTotalPagado) = IIf(mNominaEntity.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion = 0, DBNull.Value, mNominaEntity.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion)
                            m_HeaderJubilacion(FieldName.JubilacionTotalPacialidad) = IIf(mNominaEntity.Percepciones.JubilacionPensionRetiro.TotalParcialidad = 0, DBNull.Value, mNominaEntity.Percepciones.JubilacionPensionRetiro.TotalParcialidad)
                            m_HeaderJubilacion(FieldName.JubilacionMontoDiario) = IIf(mNominaEntity.Percepciones.JubilacionPensionRetiro.MontoDiario = 0, DBNull.Value, mNominaEntity.Percepciones.JubilacionPensionRetiro.MontoDiario)
                            m_HeaderJubilacion(FieldName.JubilacionIngresoAcumulable) = IIf(mNominaEntity.Percepciones.JubilacionPensionRetiro.IngresoAcumulable = 0, DBNull.Value, mNominaEntity.Percepciones.JubilacionPensionRetiro.IngresoAcumulable)
                            m_HeaderJubilacion(FieldName.JubilacionIngresoNoAcumulable) = IIf(mNominaEntity.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable = 0, DBNull.Value, mNominaEntity.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable)

                            m_Dataset.HeaderTable.Rows.Add(m_HeaderJubilacion)
                        End If

                        ' Zero severance amounts become DBNull. One S row is added per receipt.
                        If Not mNominaEntity.Percepciones.SeparacionIndemnizacion Is Nothing Then
                            Dim m_HeaderSeparacion As DataRow = m_Dataset.HeaderTable.NewRow()
                            m_HeaderSeparacion = FillRowInfoNomina12(Comprobante, mNominaEntity, m_Dataset.HeaderTable.NewRow(), UUID)

                            m_HeaderSeparacion(FieldName.TipoMovimiento) = "S"
                            m_HeaderSeparacion(FieldName.SeparacionTotalPagado) = IIf(mNominaEntity.Percepciones.SeparacionIndemnizacion.TotalPagado = 0, DBNull.Value, mNominaEntity.Percepciones.SeparacionIndemnizacion.TotalPagado)
                            m_HeaderSeparacion(FieldName.SeparacionNumAniosServicio) = IIf(mNominaEntity.Percepciones.SeparacionIndemnizacion.NumAñosServicio = 0, DBNull.Value, mNominaEntity.Percepciones.SeparacionIndemnizacion.NumAñosServicio)
                            m_HeaderSeparacion(FieldName.SeparacionUltimoSueldoMensOrd) = IIf(mNominaEntity.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd = 0, DBNull.Value, mNominaEntity.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd)
                            m_HeaderSeparacion(FieldName.SeparacionIngresoAcumulable) = IIf(mNominaEntity.Percepciones.SeparacionIndemnizacion.IngresoAcumulable = 0, DBNull.Value, mNominaEntity.Percepciones.SeparacionIndemnizacion.IngresoAcumulable)
                            m_HeaderSeparacion(FieldName.SeparacionIngresoNoAcumulable) = IIf(mNominaEntity.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable = 0, DBNull.Value, mNominaEntity.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable)

                            m_Dataset.HeaderTable.Rows.Add(m_HeaderSeparacion)
                        End If

                    End If


                    ' Other payments and disabilities again do not depend on perceptions.
                    If Not mNominaEntity.OtrosPagos Is Nothing AndAlso
                     mNominaEntity.OtrosPagos.Count > 0 Then
                        For Each mOtroPagoEntity As CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity In mNominaEntity.OtrosPagos
                            Dim m_HeaderOtroPago As DataRow = m_Dataset.HeaderTable.NewRow()
                            m_HeaderOtroPago = FillRowInfoNomina12(Comprobante, mNominaEntity, m_Dataset.HeaderTable.NewRow(), UUID)

                            m_HeaderOtroPago(FieldName.TipoMovimiento) = "O"
                            m_HeaderOtroPago(FieldName.TipoOtroPago) = mOtroPagoEntity.TipoOtroPago
                            m_HeaderOtroPago(FieldName.OtroPagoClave) = mOtroPagoEntity.Clave
                            m_HeaderOtroPago(FieldName.OtroPagoConcepto) = mOtroPagoEntity.Concepto
                            m_HeaderOtroPago(FieldName.OtroPagoImporte) = mOtroPagoEntity.Importe
                            m_HeaderOtroPago(FieldName.Procesado) = 1


                            If Not mOtroPagoEntity.SubsidioAlEmpleo Is Nothing Then
                                m_HeaderOtroPago(FieldName.OtroPagoSubsidioCausado) = mOtroPagoEntity.SubsidioAlEmpleo.SubsidioCausado
                            End If

                            If Not mOtroPagoEntity.CompensacionSaldosAFavor Is Nothing Then
                                m_HeaderOtroPago(FieldName.CompensacionAnio) = mOtroPagoEntity.CompensacionSaldosAFavor.Año
                                m_HeaderOtroPago(FieldName.CompensacionRemanenteSalFav) = mOtroPagoEntity.CompensacionSaldosAFavor.RemanenteSalFav
                                m_HeaderOtroPago(FieldName.CompensacionSaldoAFavor) = mOtroPagoEntity.CompensacionSaldosAFavor.SaldoAFavor
                            End If

                            m_Dataset.HeaderTable.Rows.Add(m_HeaderOtroPago)

                        Next
                    End If

                    If Not mNominaEntity.Incapacidades Is Nothing AndAlso
                        mNominaEntity.Incapacidades.Count > 0 Then
                        For Each mIncapacidadesEntity As CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity In mNominaEntity.Incapacidades
                            Dim m_HeaderIncapacidades As DataRow = m_Dataset.HeaderTable.NewRow()
                            m_HeaderIncapacidades = FillRowInfoNomina12(Comprobante, mNominaEntity, m_Dataset.HeaderTable.NewRow(), UUID)

                            m_HeaderIncapacidades(FieldName.TipoMovimiento) = "I"

                            m_HeaderIncapacidades(FieldName.DiasIncapacidad) = mIncapacidadesEntity.DiasIncapacidad
                            m_HeaderIncapacidades(FieldName.TipoIncapacidad) = mIncapacidadesEntity.TipoIncapacidad
                            m_HeaderIncapacidades(FieldName.ImporteMonetario) = mIncapacidadesEntity.ImporteMonetario
                            m_HeaderIncapacidades(FieldName.Procesado) = 1
                            m_Dataset.HeaderTable.Rows.Add(m_HeaderIncapacidades)
                        Next
                    End If


                    ' Only non-empty datasets are kept; an entity with no items adds nothing to
                    ' the list.
                    If Not m_Dataset Is Nothing AndAlso m_Dataset.HeaderTable.Rows.Count > 0 Then
                        lst.Add(m_Dataset)
                    End If

                Next


                ' The list keeps the order of the entities that produced rows.
                Return lst
            Catch ex As Exception
                ' The same message-only rewrap as the single version, so the original exception
                ' type is lost.
                Throw New Exception(ex.Message)
            End Try
        End Function


        ''' <summary>
        ''' Reads FileName as XML to find the Nomina version, stores the matching dataset and
        ''' returns its ClaveNomina. versionNomina is ByRef and is set only when a Version column
        ''' exists: "1.2" for the exact text "1.2", and "1.1" for any other text. Returns Nothing
        ''' for an empty FileName, no Nomina table or rows, no Version column, or a dataset with no
        ''' rows. Exceptions from ReadXml or Update are not caught here.
        ''' </summary>
        Public Function Save(ByVal FileName As String, ByVal Comprobante As Comprobante, ByRef versionNomina As String,
                       ByVal UUID As String) As String
            If Not String.IsNullOrEmpty(FileName) Then
                Dim mDataset As New DataSet()
                ' DataSet.ReadXml infers tables from element names, so the Nomina element becomes
                ' a table named "Nomina" whose attributes, such as Version, become columns.
                mDataset.ReadXml(FileName)
                If Not mDataset Is Nothing AndAlso
                        mDataset.Tables.Contains("Nomina") AndAlso mDataset.Tables("Nomina").Rows.Count > 0 Then
                    If mDataset.Tables("Nomina").Columns.Contains("Version") Then
                        ' Only the first Nomina row's Version decides the path. The 1.2 path
                        ' stores the single dataset from GetNomina12BookDataSet, not the
                        ' per-entity list. Text such as "1.1", "1.20" or an empty string falls
                        ' into the else branch.
                        If mDataset.Tables("Nomina").Rows(0)("Version").ToString() = "1.2" Then
                            versionNomina = "1.2"

                            ' FileName is passed on unchanged, so the builder works from the same
                            ' file read here.
                            Dim mDateset As CLS_BookDataset = GetNomina12BookDataSet(FileName, Comprobante, UUID)
                            If Not mDateset Is Nothing AndAlso mDateset.HeaderTable.Rows.Count > 0 Then

                                ' When Transaction is set, the insert joins it, so the caller's
                                ' commit or rollback covers these rows. When it is Nothing, Update
                                ' runs on its own.
                                If Transaction Is Nothing Then
                                    mDateset.Update()
                                Else
                                    mDateset.Update(Transaction)
                                End If

                                ' Row 0 is the first row added: a subcontracting row if any exist,
                                ' else the first deduction, else the first perception, and so on.
                                ' Its ClaveNomina value is returned as an Object and converted to
                                ' String on return.
                                Return mDateset.HeaderTable.Rows(0).Item(FieldName.ClaveNomina)
                            End If
                        Else
                            ' Any Version text other than "1.2" is treated as 1.1.
                            versionNomina = "1.1"

                            ' The non-1.2 builder's result is saved and returned exactly as in the
                            ' 1.2 branch.
                            Dim mDateset As CLS_BookDataset = GetNominaBookDataSet(FileName, Comprobante, UUID)
                            If Not mDateset Is Nothing AndAlso mDateset.HeaderTable.Rows.Count > 0 Then

                                If Transaction Is Nothing Then
                                    mDateset.Update()
                                Else
                                    mDateset.Update(Transaction)
                                End If

                                Return mDateset.HeaderTable.Rows(0).Item(FieldName.ClaveNomina)
                            End If

                        End If
                    End If
                End If

            End If
            ' Every path that stored nothing ends here, so callers see Nothing rather than an
            ' exception.
            Return Nothing
        End Function

#End Region

    End Class
End Namespace
