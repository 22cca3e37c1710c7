' Turns the payroll complement of a CFDI 3.3 receipt into flat rows of a book dataset, one row per
' payroll movement, and saves those rows. Save3_3 reads the XML file to find the complement
' version. It then calls a builder: GetNomina12BookDataSet3_3 for "1.2", or
' GetNominaBookDataSet3_3 otherwise. It writes the rows with Update, inside the class's
' Transaction when one is set, and returns the ClaveNomina of the first row. Each builder starts
' every row from FillRowInfoNomina12_3_3, then sets the movement columns and a TipoMovimiento
' letter (D, P, H, J, S, O or I). GetNomina12BookDataSet3_3_List builds the same rows from an
' entity the caller has already created.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.PROCNASA.DataAccess



Namespace Business
Partial Public Class CLS_ReciboBAL

    ''' <summary>
    ''' Builds the payroll entity from the file and receipt, then adds rows in a fixed order:
    ''' subcontracting, deductions, perceptions with their overtime, retirement, severance, other
    ''' payments, disabilities. Every row repeats the receipt-level columns from
    ''' FillRowInfoNomina12_3_3, so one receipt yields many rows that share header data. Returns
    ''' Nothing when no row was produced, and wraps any failure in a new Exception.
    ''' </summary>
    Public Function GetNomina12BookDataSet3_3(FileName As String, Comprobante As EntityObjects.cfdv3_3.Comprobante, UUID As String) As CLS_BookDataset
        Try
            Dim BookDS As CLS_BookDataset
            ' The criterion "1>2" is never true, so any selection built on it matches no row. The
            ' dataset is used here only to stage new rows for a later Update.
            BookDS = New CLS_BookDataset(Me.BookName, "1>2", Nothing, Me.ConnectionString)
            Dim NewRow As DataRow
            Dim Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity
            Nomina = CreateNomina12Object3_3(FileName, Comprobante)
            ' Nomina.Receptor is read without a null check, so a complement with no receiver
            ' throws here. The catch block then rethrows it as a plain Exception.
            If Nomina.Receptor.SubContrataciones IsNot Nothing Then
                For Each Subcontratacion As CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity In Nomina.Receptor.SubContrataciones
                    NewRow = BookDS.HeaderTable.NewRow
                    ' The row kept is the one returned by FillRowInfoNomina12_3_3. Subcontracting
                    ' rows set only the two Sub columns here; TipoMovimiento and Procesado stay as
                    ' the fill step or the table leaves them.
                    NewRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, BookDS.HeaderTable.NewRow, UUID)
                    NewRow.Item(FieldName.SubRFCLabora) = Subcontratacion.RfcLabora
                    NewRow.Item(FieldName.SubPorcentajeTiempo) = Subcontratacion.PorcentajeTiempo
                    BookDS.HeaderTable.Rows.Add(NewRow)
                Next
            End If

            ' The container is checked for Nothing, but its inner Deducciones list is not, so a
            ' present container needs a list. An empty list adds no D rows.
            If Nomina.Deducciones IsNot Nothing Then
                If Nomina.Deducciones.Deducciones.Count > 0 Then
                    For Each Deduccion As CFDLib.Entities.Complementos.Nomina12.DeduccionEntity In Nomina.Deducciones.Deducciones
                        NewRow = BookDS.HeaderTable.NewRow
                        NewRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, BookDS.HeaderTable.NewRow, UUID)
                        ' D rows carry their amount in DeduccionImporte only. ImporteExento and
                        ' ImporteGravado are left to the fill step.
                        NewRow.Item(FieldName.TipoMovimiento) = "D"
                        NewRow.Item(FieldName.TipoPercepcion_Deduccion) = Deduccion.TipoDeduccion
                        NewRow.Item(FieldName.Clave) = Deduccion.Clave
                        NewRow.Item(FieldName.Concepto) = Deduccion.Concepto
                        NewRow.Item(FieldName.DeduccionImporte) = Deduccion.Importe
                        NewRow.Item(FieldName.Procesado) = 1
                        BookDS.HeaderTable.Rows.Add(NewRow)
                    Next
                End If
            End If

            If Nomina.Percepciones IsNot Nothing Then
                ' When Percepciones is present, its inner list must be non-null. An empty list
                ' also skips the retirement and severance rows, because those are added inside
                ' this If, after the perception loop.
                If Nomina.Percepciones.Percepciones.Count > 0 Then
                    For Each Percepcion As CFDLib.Entities.Complementos.Nomina12.PercepcionEntity In Nomina.Percepciones.Percepciones
                        NewRow = BookDS.HeaderTable.NewRow
                        NewRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, BookDS.HeaderTable.NewRow, UUID)
                        NewRow.Item(FieldName.TipoMovimiento) = "P"
                        NewRow.Item(FieldName.TipoPercepcion_Deduccion) = Percepcion.TipoPercepcion
                        NewRow.Item(FieldName.Clave) = Percepcion.Clave
                        NewRow.Item(FieldName.Concepto) = Percepcion.Concepto
                        ' A P row splits its amount into exempt and taxed parts, unlike the single
                        ' amount on D rows.
                        NewRow.Item(FieldName.ImporteExento) = Percepcion.ImporteExento
                        NewRow.Item(FieldName.ImporteGravado) = Percepcion.ImporteGravado
                        NewRow.Item(FieldName.Procesado) = 1
                        ' Share or title data is optional. Without it the two Accion columns keep
                        ' whatever the fill step set.
                        If Percepcion.AccionesOTitulos IsNot Nothing Then
                            NewRow.Item(FieldName.AccionValorMercado) = Percepcion.AccionesOTitulos.ValorMercado
                            NewRow.Item(FieldName.AccionPrecioAlOtorgarse) = Percepcion.AccionesOTitulos.PrecioAlOtorgarse
                        End If
                        ' The P row is added before its overtime rows, so each perception's H rows
                        ' come right after it. Example: one perception with two HorasExtra entries
                        ' gives rows P, H, H.
                        BookDS.HeaderTable.Rows.Add(NewRow)
                        If Percepcion.HorasExtra IsNot Nothing Then
                            ' Each H row copies the parent perception's type, key, concept and
                            ' both amounts. A sum of ImporteGravado over all rows counts one
                            ' perception once for its P row and once more for each of its H rows,
                            ' so totals should filter on TipoMovimiento.
                            For Each Hora As CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity In Percepcion.HorasExtra
                                NewRow = BookDS.HeaderTable.NewRow
                                NewRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, BookDS.HeaderTable.NewRow, UUID)
                                NewRow.Item(FieldName.TipoPercepcion_Deduccion) = Percepcion.TipoPercepcion
                                NewRow.Item(FieldName.Clave) = Percepcion.Clave
                                NewRow.Item(FieldName.Concepto) = Percepcion.Concepto
                                NewRow.Item(FieldName.ImporteExento) = Percepcion.ImporteExento
                                NewRow.Item(FieldName.ImporteGravado) = Percepcion.ImporteGravado
                                NewRow.Item(FieldName.Procesado) = 1


                                NewRow.Item(FieldName.TipoMovimiento) = "H"
                                NewRow.Item(FieldName.DiasHorasExtra) = Hora.Dias
                                NewRow.Item(FieldName.TipoHorasExtra) = Hora.TipoHoras
                                NewRow.Item(FieldName.HorasExtra) = Hora.HorasExtra
                                NewRow.Item(FieldName.ImportePagadoHorasExtra) = Hora.ImportePagado

                                BookDS.HeaderTable.Rows.Add(NewRow)
                            Next
                        End If
                    Next
                    ' At most one J row per receipt. It comes after every P and H row, and only
                    ' when at least one perception exists.
                    If Nomina.Percepciones.JubilacionPensionRetiro IsNot Nothing Then
                        NewRow = BookDS.HeaderTable.NewRow
                        NewRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, BookDS.HeaderTable.NewRow, UUID)
                        NewRow.Item(FieldName.TipoMovimiento) = "J"


                        ' VB's IIf is a function, so both branches are evaluated and the result is
                        ' an Object. A zero amount is stored as DBNull: TotalUnaExhibicion 0 gives
                        ' NULL, and 1500.50 is stored as is. A true zero therefore can't be told
                        ' apart from a missing value.
                        NewRow.Item(FieldName.JubilacionTotalPagado) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion)
                        NewRow.Item(FieldName.JubilacionTotalPacialidad) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad)
                        NewRow.Item(FieldName.JubilacionMontoDiario) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.MontoDiario = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.MontoDiario)
                        NewRow.Item(FieldName.JubilacionIngresoAcumulable) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable)
                        NewRow.Item(FieldName.JubilacionIngresoNoAcumulable) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable)
                        BookDS.HeaderTable.Rows.Add(NewRow)
                    End If
                    ' At most one S row, added after the J row when both exist.
                    If Nomina.Percepciones.SeparacionIndemnizacion IsNot Nothing Then
                        NewRow = BookDS.HeaderTable.NewRow
                        NewRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, BookDS.HeaderTable.NewRow, UUID)
                        NewRow.Item(FieldName.TipoMovimiento) = "S"


                        ' The same zero-to-NULL rule applies here. For example, NumAñosServicio 0
                        ' becomes NULL, so a worker with under a year of service shows no service
                        ' years.
                        NewRow.Item(FieldName.SeparacionTotalPagado) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.TotalPagado = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.TotalPagado)
                        NewRow.Item(FieldName.SeparacionNumAniosServicio) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio)
                        NewRow.Item(FieldName.SeparacionUltimoSueldoMensOrd) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd)
                        NewRow.Item(FieldName.SeparacionIngresoAcumulable) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable)
                        NewRow.Item(FieldName.SeparacionIngresoNoAcumulable) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable)
                        BookDS.HeaderTable.Rows.Add(NewRow)
                    End If
                End If
            End If

            ' A null list and an empty list both give no O rows. O rows use their own
            ' OtroPagoClave and OtroPagoConcepto columns, not Clave and Concepto.
            If Nomina.OtrosPagos IsNot Nothing AndAlso Nomina.OtrosPagos.Count > 0 Then
                For Each OtroPago As CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity In Nomina.OtrosPagos
                    NewRow = BookDS.HeaderTable.NewRow
                    NewRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, BookDS.HeaderTable.NewRow, UUID)
                    NewRow.Item(FieldName.TipoMovimiento) = "O"
                    NewRow.Item(FieldName.TipoOtroPago) = OtroPago.TipoOtroPago
                    NewRow.Item(FieldName.OtroPagoClave) = OtroPago.Clave
                    NewRow.Item(FieldName.OtroPagoConcepto) = OtroPago.Concepto
                    NewRow.Item(FieldName.OtroPagoImporte) = OtroPago.Importe
                    NewRow.Item(FieldName.Procesado) = 1
                    ' The subsidy and compensation parts are optional and independent. A single O
                    ' row can carry either, both or neither.
                    If OtroPago.SubsidioAlEmpleo IsNot Nothing Then
                        NewRow.Item(FieldName.OtroPagoSubsidioCausado) = OtroPago.SubsidioAlEmpleo.SubsidioCausado
                    End If
                    If OtroPago.CompensacionSaldosAFavor IsNot Nothing Then
                        NewRow.Item(FieldName.CompensacionAnio) = OtroPago.CompensacionSaldosAFavor.Año
                        NewRow.Item(FieldName.CompensacionRemanenteSalFav) = OtroPago.CompensacionSaldosAFavor.RemanenteSalFav
                        NewRow.Item(FieldName.CompensacionSaldoAFavor) = OtroPago.CompensacionSaldosAFavor.SaldoAFavor
                    End If

                    BookDS.HeaderTable.Rows.Add(NewRow)
                Next
            End If

            If Nomina.Incapacidades IsNot Nothing AndAlso Nomina.Incapacidades.Count > 0 Then
                For Each Incapacidad As CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity In Nomina.Incapacidades
                    NewRow = BookDS.HeaderTable.NewRow
                    NewRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, BookDS.HeaderTable.NewRow, UUID)
                    NewRow.Item(FieldName.TipoMovimiento) = "I"
                    NewRow.Item(FieldName.DiasIncapacidad) = Incapacidad.DiasIncapacidad
                    NewRow.Item(FieldName.TipoIncapacidad) = Incapacidad.TipoIncapacidad
                    NewRow.Item(FieldName.ImporteMonetario) = Incapacidad.ImporteMonetario
                    NewRow.Item(FieldName.Procesado) = 1
                    BookDS.HeaderTable.Rows.Add(NewRow)
                Next
            End If

            ' BookDS was created above, so the row count is the check that matters. A receipt with
            ' no movements returns Nothing, and callers must test for it before using HeaderTable.
            If BookDS IsNot Nothing AndAlso BookDS.HeaderTable.Rows.Count > 0 Then
                Return BookDS
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' Only the message is carried over. The original exception type, stack trace and inner
            ' exception are lost to callers.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the ClaveNomina of the first saved row, or Nothing when nothing was saved.
    ''' versionNomina is an output: it is set to "1.2" or "1.1" once the version is read, even if no
    ''' rows are saved afterwards. UUID defaults to "" and is passed unchanged to the builder.
    ''' </summary>
    Public Function Save3_3(FileName As String, Comprobante As EntityObjects.cfdv3_3.Comprobante, ByRef versionNomina As String,  Optional UUID As String = "") As String
        If Not String.IsNullOrEmpty(FileName) Then
            Dim DS As New DataSet
            ' ReadXml infers tables from element names, so a Nomina element becomes a "Nomina"
            ' table with its attributes as columns. The version is then read from that table's
            ' first row.
            DS.ReadXml(FileName)
            If DS IsNot Nothing AndAlso DS.Tables.Contains("Nomina") AndAlso DS.Tables("Nomina").Rows.Count > 0 Then
                ' Without a Version column nothing is saved, the method returns Nothing, and
                ' versionNomina stays as the caller passed it.
                If DS.Tables("Nomina").Columns.Contains("Version") Then
                    ' Only the exact text "1.2" selects the 1.2 builder. Any other value, such as
                    ' "1.1" or an empty string, takes the else branch and is reported as "1.1".
                    If DS.Tables("Nomina").Rows(0)("Version").ToString = "1.2" Then
                        versionNomina = "1.2"
                        Dim NominaBookDS As CLS_BookDataset = GetNomina12BookDataSet3_3(FileName, Comprobante, UUID)
                        If NominaBookDS IsNot Nothing AndAlso NominaBookDS.HeaderTable.Rows.Count > 0 Then
                            ' With no Transaction, Update runs on its own. Otherwise the rows join
                            ' the class's transaction, and commit or rollback is left to whoever
                            ' holds it.
                            If Transaction Is Nothing Then
                                NominaBookDS.Update()
                            Else
                                NominaBookDS.Update(Transaction)
                            End If
                            ' Rows(0) is the first row added, in the builder's order:
                            ' subcontracting rows, then deductions, then perceptions with their H
                            ' rows, then the J and S rows, then other payments, then disabilities.
                            ' The key is read from whichever of these kinds comes first on this
                            ' receipt.
                            Return NominaBookDS.HeaderTable.Rows(0).Item(FieldName.ClaveNomina)
                        End If

                    Else
                        ' Every version other than "1.2" is labelled "1.1" and sent to
                        ' GetNominaBookDataSet3_3.
                        versionNomina = "1.1"
                        Dim NominaBookDS As CLS_BookDataset = GetNominaBookDataSet3_3(FileName, Comprobante, UUID)
                        If NominaBookDS IsNot Nothing AndAlso NominaBookDS.HeaderTable.Rows.Count > 0 Then
                            If Transaction Is Nothing Then
                                NominaBookDS.Update()
                            Else
                                NominaBookDS.Update(Transaction)
                            End If
                            ' Same key lookup as in the 1.2 branch: ClaveNomina of the first
                            ' staged row.
                            Return NominaBookDS.HeaderTable.Rows(0).Item(FieldName.ClaveNomina)
                        End If
                    End If
                End If
            End If
        End If
        ' Reached for an empty FileName, a missing or empty Nomina table, a missing Version
        ' column, or a builder that returned no rows.
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the same rows, in the same order, as GetNomina12BookDataSet3_3, but from the Nomina
    ''' entity given by the caller instead of calling CreateNomina12Object3_3. Nomina and its
    ''' Receptor must not be Nothing. Returns Nothing when no movement produced a row.
    ''' </summary>
    Public Function GetNomina12BookDataSet3_3_List(FileName As String, Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity, Comprobante As EntityObjects.cfdv3_3.Comprobante, UUID As String) As CLS_BookDataset
        Try
            Dim BookDS As CLS_BookDataset
            BookDS = New CLS_BookDataset(Me.BookName, "1>2", Nothing, Me.ConnectionString)
            Dim NewRow As DataRow

            ' Subcontracting rows come first, so on a receipt with subcontracting, Rows(0) is one
            ' of them.
            If Nomina.Receptor.SubContrataciones IsNot Nothing Then
                For Each Subcontratacion As CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity In Nomina.Receptor.SubContrataciones
                    NewRow = BookDS.HeaderTable.NewRow
                    NewRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, BookDS.HeaderTable.NewRow, UUID)
                    NewRow.Item(FieldName.SubRFCLabora) = Subcontratacion.RfcLabora
                    NewRow.Item(FieldName.SubPorcentajeTiempo) = Subcontratacion.PorcentajeTiempo
                    BookDS.HeaderTable.Rows.Add(NewRow)
                Next
            End If

            If Nomina.Deducciones IsNot Nothing Then
                ' An empty deduction list adds no rows, but the inner list itself must exist
                ' whenever the container does.
                If Nomina.Deducciones.Deducciones.Count > 0 Then
                    For Each Deduccion As CFDLib.Entities.Complementos.Nomina12.DeduccionEntity In Nomina.Deducciones.Deducciones
                        NewRow = BookDS.HeaderTable.NewRow
                        NewRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, BookDS.HeaderTable.NewRow, UUID)
                        NewRow.Item(FieldName.TipoMovimiento) = "D"
                        NewRow.Item(FieldName.TipoPercepcion_Deduccion) = Deduccion.TipoDeduccion
                        NewRow.Item(FieldName.Clave) = Deduccion.Clave
                        NewRow.Item(FieldName.Concepto) = Deduccion.Concepto
                        NewRow.Item(FieldName.DeduccionImporte) = Deduccion.Importe
                        NewRow.Item(FieldName.Procesado) = 1
                        BookDS.HeaderTable.Rows.Add(NewRow)
                    Next
                End If
            End If

            If Nomina.Percepciones IsNot Nothing Then
                ' As in the other builder, an empty perception list also skips the J and S rows,
                ' because they sit inside this If.
                If Nomina.Percepciones.Percepciones.Count > 0 Then
                    For Each Percepcion As CFDLib.Entities.Complementos.Nomina12.PercepcionEntity In Nomina.Percepciones.Percepciones
                        NewRow = BookDS.HeaderTable.NewRow
                        NewRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, BookDS.HeaderTable.NewRow, UUID)
                        NewRow.Item(FieldName.TipoMovimiento) = "P"
                        NewRow.Item(FieldName.TipoPercepcion_Deduccion) = Percepcion.TipoPercepcion
                        NewRow.Item(FieldName.Clave) = Percepcion.Clave
                        NewRow.Item(FieldName.Concepto) = Percepcion.Concepto
                        NewRow.Item(FieldName.ImporteExento) = Percepcion.ImporteExento
                        NewRow.Item(FieldName.ImporteGravado) = Percepcion.ImporteGravado
                        NewRow.Item(FieldName.Procesado) = 1
                        If Percepcion.AccionesOTitulos IsNot Nothing Then
                            NewRow.Item(FieldName.AccionValorMercado) = Percepcion.AccionesOTitulos.ValorMercado
                            NewRow.Item(FieldName.AccionPrecioAlOtorgarse) = Percepcion.AccionesOTitulos.PrecioAlOtorgarse
                        End If
                        BookDS.HeaderTable.Rows.Add(NewRow)
                        If Percepcion.HorasExtra IsNot Nothing Then
                            ' Overtime rows copy the parent perception's columns and follow its P
                            ' row directly.
                            For Each Hora As CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity In Percepcion.HorasExtra
                                NewRow = BookDS.HeaderTable.NewRow
                                NewRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, BookDS.HeaderTable.NewRow, UUID)
                                NewRow.Item(FieldName.TipoPercepcion_Deduccion) = Percepcion.TipoPercepcion
                                NewRow.Item(FieldName.Clave) = Percepcion.Clave
                                NewRow.Item(FieldName.Concepto) = Percepcion.Concepto
                                NewRow.Item(FieldName.ImporteExento) = Percepcion.ImporteExento
                                NewRow.Item(FieldName.ImporteGravado) = Percepcion.ImporteGravado
                                NewRow.Item(FieldName.Procesado) = 1


                                NewRow.Item(FieldName.TipoMovimiento) = "H"
                                NewRow.Item(FieldName.DiasHorasExtra) = Hora.Dias
                                NewRow.Item(FieldName.TipoHorasExtra) = Hora.TipoHoras
                                NewRow.Item(FieldName.HorasExtra) = Hora.HorasExtra
                                NewRow.Item(FieldName.ImportePagadoHorasExtra) = Hora.ImportePagado

                                BookDS.HeaderTable.Rows.Add(NewRow)
                            Next
                        End If
                    Next
                    If Nomina.Percepciones.JubilacionPensionRetiro IsNot Nothing Then
                        NewRow = BookDS.HeaderTable.NewRow
                        NewRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, BookDS.HeaderTable.NewRow, UUID)
                        NewRow.Item(FieldName.TipoMovimiento) = "J"


                        ' A zero amount is written as DBNull through IIf, the same as in the
                        ' file-based builder.
                        NewRow.Item(FieldName.JubilacionTotalPagado) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion)
                        NewRow.Item(FieldName.JubilacionTotalPacialidad) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad)
                        NewRow.Item(FieldName.JubilacionMontoDiario) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.MontoDiario = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.MontoDiario)
                        NewRow.Item(FieldName.JubilacionIngresoAcumulable) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable)
                        NewRow.Item(FieldName.JubilacionIngresoNoAcumulable) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable)
                        BookDS.HeaderTable.Rows.Add(NewRow)
                    End If
                    If Nomina.Percepciones.SeparacionIndemnizacion IsNot Nothing Then
                        NewRow = BookDS.HeaderTable.NewRow
                        NewRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, BookDS.HeaderTable.NewRow, UUID)
                        NewRow.Item(FieldName.TipoMovimiento) = "S"


                        ' The severance fields use the same zero-to-NULL rule.
                        NewRow.Item(FieldName.SeparacionTotalPagado) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.TotalPagado = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.TotalPagado)
                        NewRow.Item(FieldName.SeparacionNumAniosServicio) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio)
                        NewRow.Item(FieldName.SeparacionUltimoSueldoMensOrd) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd)
                        NewRow.Item(FieldName.SeparacionIngresoAcumulable) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable)
                        NewRow.Item(FieldName.SeparacionIngresoNoAcumulable) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable)
                        BookDS.HeaderTable.Rows.Add(NewRow)
                    End If
                End If
            End If

            ' Other-payment rows follow all perception-related rows. They use the OtroPago key and
            ' concept columns.
            If Nomina.OtrosPagos IsNot Nothing AndAlso Nomina.OtrosPagos.Count > 0 Then
                For Each OtroPago As CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity In Nomina.OtrosPagos
                    NewRow = BookDS.HeaderTable.NewRow
                    NewRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, BookDS.HeaderTable.NewRow, UUID)
                    NewRow.Item(FieldName.TipoMovimiento) = "O"
                    NewRow.Item(FieldName.TipoOtroPago) = OtroPago.TipoOtroPago
                    NewRow.Item(FieldName.OtroPagoClave) = OtroPago.Clave
                    NewRow.Item(FieldName.OtroPagoConcepto) = OtroPago.Concepto
                    NewRow.Item(FieldName.OtroPagoImporte) = OtroPago.Importe
                    NewRow.Item(FieldName.Procesado) = 1
                    If OtroPago.SubsidioAlEmpleo IsNot Nothing Then
                        NewRow.Item(FieldName.OtroPagoSubsidioCausado) = OtroPago.SubsidioAlEmpleo.SubsidioCausado
                    End If
                    If OtroPago.CompensacionSaldosAFavor IsNot Nothing Then
                        NewRow.Item(FieldName.CompensacionAnio) = OtroPago.CompensacionSaldosAFavor.Año
                        NewRow.Item(FieldName.CompensacionRemanenteSalFav) = OtroPago.CompensacionSaldosAFavor.RemanenteSalFav
                        NewRow.Item(FieldName.CompensacionSaldoAFavor) = OtroPago.CompensacionSaldosAFavor.SaldoAFavor
                    End If

                    BookDS.HeaderTable.Rows.Add(NewRow)
                Next
            End If

            ' Disability rows are added last, so they are Rows(0) only when no other movement
            ' exists.
            If Nomina.Incapacidades IsNot Nothing AndAlso Nomina.Incapacidades.Count > 0 Then
                For Each Incapacidad As CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity In Nomina.Incapacidades
                    NewRow = BookDS.HeaderTable.NewRow
                    NewRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, BookDS.HeaderTable.NewRow, UUID)
                    NewRow.Item(FieldName.TipoMovimiento) = "I"
                    NewRow.Item(FieldName.DiasIncapacidad) = Incapacidad.DiasIncapacidad
                    NewRow.Item(FieldName.TipoIncapacidad) = Incapacidad.TipoIncapacidad
                    NewRow.Item(FieldName.ImporteMonetario) = Incapacidad.ImporteMonetario
                    NewRow.Item(FieldName.Procesado) = 1
                    BookDS.HeaderTable.Rows.Add(NewRow)
                Next
            End If

            ' The row count decides the result: Nothing when the entity had no movements.
            If BookDS IsNot Nothing AndAlso BookDS.HeaderTable.Rows.Count > 0 Then
                Return BookDS
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' Failures are rethrown with their message only, as in GetNomina12BookDataSet3_3.
            Throw New Exception(ex.Message)
        End Try
    End Function


End Class
End Namespace
