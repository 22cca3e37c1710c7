' Turns the payroll complement of a CFDI 3.2 receipt into rows of a book dataset's header table,
' with one row per subcontracting, deduction, perception, overtime, retirement, severance,
' other-payment and disability entry. Every row is first filled with the receipt-wide data by
' FillRowInfoNomina12, then gets the columns for its own kind of entry. Most kinds also get a
' one-letter movement type in TipoMovimiento. GetNomina12BookDataSet maps the single payroll
' entity from CreateNomina12Object, while GetNomina12BookDataSet_List repeats the same mapping for
' each entity from CreateNomina12Object_List and builds one dataset per entity. For the
' gRecibosSAT book both build a lookup key and call ChkIfIsInDB before any row is built.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Business
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity


Namespace Business
  Partial Public Class CLS_ReciboBAL
    ''' <summary>
    ''' Builds one dataset for the payroll complement in the receipt. Row order is subcontracting,
    ''' deductions, perceptions (each followed by its overtime rows), the retirement and severance
    ''' rows, other payments, then disabilities. Returns Nothing instead of an empty dataset, so
    ''' callers must check for Nothing.
    ''' </summary>
    Public Function GetNomina12BookDataSet(ByVal FileName As String, ByVal Comprobante As EntityObjects.cfdv3_2.Comprobante, ByVal UUID As String) As CLS_BookDataset
      ' Every failure inside the mapping, including a missing first concept or a rejected key,
      ' ends up in the single Catch below.
      Try
        ' The header table of this dataset supplies the schema for every NewRow call below, so all
        ' rows share the same columns.
        Dim Answer As New CLS_BookDataset(Me.BookName, "1>2", Nothing, Me.ConnectionString)
        ' Every section below reads this parsed entity, and the Comprobante argument supplies the
        ' receipt-level values.
        Dim nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity = CreateNomina12Object(FileName, Comprobante)
        ' Stays empty unless the book is gRecibosSAT, because the key is only needed for the
        ' existence check.
        Dim clave As String = ""
        'Revisa si el comprobante ya existe.
        If Me.BookName = "gRecibosSAT" Then
          Dim LogicLayer As New CLS_ReciboDAL
          ' The key combines the receiver RFC, employee number, pay period start and end, the
          ' first concept's description and the UUID. Conceptos(0) requires the receipt to have at
          ' least one concept, otherwise the index fails and the error is rethrown by the Catch.
          clave = CreateClavenomina12(Comprobante.Receptor.rfc, nomina.Receptor.NumEmpleado, nomina.FechaInicialPago, nomina.FechaFinalPago, Comprobante.Conceptos(0).descripcion, UUID)
          'Si ya existe el comprobante, Error
          LogicLayer.ChkIfIsInDB(clave)
        End If
        ' Only a Nothing check guards this loop; an empty collection simply adds no rows.
        If Not nomina.Receptor.SubContrataciones Is Nothing Then
          For Each item As CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity In nomina.Receptor.SubContrataciones
            Dim drbd As DataRow = Answer.HeaderTable.NewRow
            ' FillRowInfoNomina12 gets a fresh row from the header table, and the row it returns
            ' is the one populated and added.
            drbd = FillRowInfoNomina12(Comprobante, nomina, Answer.HeaderTable.NewRow, UUID)
            ' Subcontracting rows set only these two columns on top of the shared data; no
            ' movement type or Procesado value is written for them here.
            drbd.Item(Me.FieldName.SubRFCLabora) = item.RfcLabora
            drbd.Item(Me.FieldName.SubPorcentajeTiempo) = item.PorcentajeTiempo
            Answer.HeaderTable.Rows.Add(drbd)
          Next
        End If
        ' AndAlso short-circuits, so Count is never read when the deductions node is Nothing.
        If Not nomina.Deducciones Is Nothing AndAlso
          nomina.Deducciones.Deducciones.Count > 0 Then
          For Each item As CFDLib.Entities.Complementos.Nomina12.DeduccionEntity In nomina.Deducciones.Deducciones
            Dim drbd As DataRow = Answer.HeaderTable.NewRow
            drbd = FillRowInfoNomina12(Comprobante, nomina, Answer.HeaderTable.NewRow, UUID)
            ' "D" tags the row as a deduction; perceptions use "P", overtime "H", retirement "J",
            ' severance "S", other payments "O" and disabilities "I".
            drbd.Item(Me.FieldName.TipoMovimiento) = "D"
            drbd.Item(Me.FieldName.TipoPercepcion_Deduccion) = item.TipoDeduccion
            drbd.Item(Me.FieldName.Clave) = item.Clave
            drbd.Item(Me.FieldName.Concepto) = item.Concepto
            ' Deductions carry a single amount in DeduccionImporte, while perceptions split theirs
            ' into the exempt and taxed columns.
            drbd.Item(Me.FieldName.DeduccionImporte) = item.Importe
            ' Every movement row is written with Procesado set to 1.
            drbd.Item(Me.FieldName.Procesado) = 1
            Answer.HeaderTable.Rows.Add(drbd)
          Next
        End If
        ' The retirement and severance rows are built inside this block, so they are skipped
        ' whenever the perception list is Nothing or empty, even if those nodes exist.
        If Not nomina.Percepciones Is Nothing AndAlso
           nomina.Percepciones.Percepciones.Count > 0 Then

          For Each item As CFDLib.Entities.Complementos.Nomina12.PercepcionEntity In nomina.Percepciones.Percepciones
            Dim drbd As DataRow = Answer.HeaderTable.NewRow
            drbd = FillRowInfoNomina12(Comprobante, nomina, Answer.HeaderTable.NewRow, UUID)
            drbd.Item(Me.FieldName.TipoMovimiento) = "P"
            drbd.Item(Me.FieldName.TipoPercepcion_Deduccion) = item.TipoPercepcion
            drbd.Item(Me.FieldName.Clave) = item.Clave
            drbd.Item(Me.FieldName.Concepto) = item.Concepto
            drbd.Item(Me.FieldName.ImporteExento) = item.ImporteExento
            drbd.Item(Me.FieldName.ImporteGravado) = item.ImporteGravado
            drbd.Item(Me.FieldName.Procesado) = 1

            ' The share columns are filled only when the perception has share data; otherwise they
            ' keep whatever FillRowInfoNomina12 left in them.
            If Not item.AccionesOTitulos Is Nothing Then
              drbd.Item(Me.FieldName.AccionValorMercado) = item.AccionesOTitulos.ValorMercado
              drbd.Item(Me.FieldName.AccionPrecioAlOtorgarse) = item.AccionesOTitulos.PrecioAlOtorgarse
            End If

            ' The perception row is added before its overtime rows, so each "P" row is directly
            ' followed by its own "H" rows.
            Answer.HeaderTable.Rows.Add(drbd)

            'Percepciones Horas Extra
            If Not item.HorasExtra Is Nothing Then
              ' Each overtime entry becomes its own row. For example, a perception with two
              ' overtime entries produces three rows: one "P" and two "H".
              For Each item2 As CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity In item.HorasExtra

                Dim drbd2 As DataRow = Answer.HeaderTable.NewRow
                drbd2 = FillRowInfoNomina12(Comprobante, nomina, Answer.HeaderTable.NewRow, UUID)
                ' Overtime rows repeat the parent perception's type, key, concept and exempt and
                ' taxed amounts. With ImporteGravado 500 on the parent, both "H" rows in the
                ' example above also show 500, next to their own ImportePagado.
                drbd2.Item(Me.FieldName.TipoPercepcion_Deduccion) = item.TipoPercepcion
                drbd2.Item(Me.FieldName.Clave) = item.Clave
                drbd2.Item(Me.FieldName.Concepto) = item.Concepto
                drbd2.Item(Me.FieldName.ImporteExento) = item.ImporteExento
                drbd2.Item(Me.FieldName.ImporteGravado) = item.ImporteGravado
                drbd2.Item(Me.FieldName.Procesado) = 1

                ' The overtime-specific columns follow; they come from item2, not from the parent
                ' perception.
                drbd2.Item(Me.FieldName.TipoMovimiento) = "H"
                drbd2.Item(Me.FieldName.DiasHorasExtra) = item2.Dias
                drbd2.Item(Me.FieldName.TipoHorasExtra) = item2.TipoHoras
                drbd2.Item(Me.FieldName.HorasExtra) = item2.HorasExtra
                drbd2.Item(Me.FieldName.ImportePagadoHorasExtra) = item2.ImportePagado
                Answer.HeaderTable.Rows.Add(drbd2)
              Next
            End If
          Next


          ' At most one "J" row is written per payroll entity, built from the single retirement
          ' node.
          If Not nomina.Percepciones.JubilacionPensionRetiro Is Nothing Then
            Dim drbdJ As DataRow = Answer.HeaderTable.NewRow
            drbdJ = FillRowInfoNomina12(Comprobante, nomina, Answer.HeaderTable.NewRow, UUID)
            drbdJ.Item(Me.FieldName.TipoMovimiento) = "J"
            ' Zero is stored as DBNull rather than 0. For example, TotalUnaExhibicion 0 gives a
            ' null column, and 1500 gives 1500. IIf evaluates both branches, which here are only
            ' property reads.
            drbdJ.Item(Me.FieldName.JubilacionTotalPagado) = IIf(nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion = 0, DBNull.Value, nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion)
            drbdJ.Item(Me.FieldName.JubilacionTotalPacialidad) = IIf(nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad = 0, DBNull.Value, nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad)
            drbdJ.Item(Me.FieldName.JubilacionMontoDiario) = IIf(nomina.Percepciones.JubilacionPensionRetiro.MontoDiario = 0, DBNull.Value, nomina.Percepciones.JubilacionPensionRetiro.MontoDiario)
            drbdJ.Item(Me.FieldName.JubilacionIngresoAcumulable) = IIf(nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable = 0, DBNull.Value, nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable)
            drbdJ.Item(Me.FieldName.JubilacionIngresoNoAcumulable) = IIf(nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable = 0, DBNull.Value, nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable)

            Answer.HeaderTable.Rows.Add(drbdJ)
          End If

          ' At most one "S" row is written for the severance node, with the same zero-to-null rule
          ' as the retirement row.
          If Not nomina.Percepciones.SeparacionIndemnizacion Is Nothing Then
            Dim drbdS As DataRow = Answer.HeaderTable.NewRow
            drbdS = FillRowInfoNomina12(Comprobante, nomina, Answer.HeaderTable.NewRow, UUID)
            drbdS.Item(Me.FieldName.TipoMovimiento) = "S"
            drbdS.Item(Me.FieldName.SeparacionTotalPagado) = IIf(nomina.Percepciones.SeparacionIndemnizacion.TotalPagado = 0, DBNull.Value, nomina.Percepciones.SeparacionIndemnizacion.TotalPagado)
            ' Zero years of service is stored as null, so a row with 0 years cannot be told apart
            ' from one where the value is missing.
            drbdS.Item(Me.FieldName.SeparacionNumAniosServicio) = IIf(nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio = 0, DBNull.Value, nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio)
            drbdS.Item(Me.FieldName.SeparacionUltimoSueldoMensOrd) = IIf(nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd = 0, DBNull.Value, nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd)
            drbdS.Item(Me.FieldName.SeparacionIngresoAcumulable) = IIf(nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable = 0, DBNull.Value, nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable)
            drbdS.Item(Me.FieldName.SeparacionIngresoNoAcumulable) = IIf(nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable = 0, DBNull.Value, nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable)

            Answer.HeaderTable.Rows.Add(drbdS)
          End If

        End If

        ' Other payments are only read when the collection exists and has at least one entry.
        If Not nomina.OtrosPagos Is Nothing AndAlso
           nomina.OtrosPagos.Count > 0 Then
          For Each item As CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity In nomina.OtrosPagos
            Dim drbd As DataRow = Answer.HeaderTable.NewRow
            drbd = FillRowInfoNomina12(Comprobante, nomina, Answer.HeaderTable.NewRow, UUID)
            drbd.Item(Me.FieldName.TipoMovimiento) = "O"
            drbd.Item(Me.FieldName.TipoOtroPago) = item.TipoOtroPago
            drbd.Item(Me.FieldName.OtroPagoClave) = item.Clave
            drbd.Item(Me.FieldName.OtroPagoConcepto) = item.Concepto
            drbd.Item(Me.FieldName.OtroPagoImporte) = item.Importe
            drbd.Item(Me.FieldName.Procesado) = 1

            ' The employment-subsidy column is set only when that node is present.
            If Not item.SubsidioAlEmpleo Is Nothing Then
              drbd.Item(Me.FieldName.OtroPagoSubsidioCausado) = item.SubsidioAlEmpleo.SubsidioCausado
            End If
            'CompensacionSaldosAFavor
            If Not item.CompensacionSaldosAFavor Is Nothing Then
              drbd.Item(Me.FieldName.CompensacionAnio) = item.CompensacionSaldosAFavor.Año
              drbd.Item(Me.FieldName.CompensacionRemanenteSalFav) = item.CompensacionSaldosAFavor.RemanenteSalFav
              drbd.Item(Me.FieldName.CompensacionSaldoAFavor) = item.CompensacionSaldosAFavor.SaldoAFavor
            End If

            Answer.HeaderTable.Rows.Add(drbd)
          Next
        End If

        ' Disabilities form the last section, so their "I" rows always come at the end of the
        ' table.
        If Not nomina.Incapacidades Is Nothing AndAlso
          nomina.Incapacidades.Count > 0 Then
          For Each item As CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity In nomina.Incapacidades
            Dim drbd As DataRow = Answer.HeaderTable.NewRow
            drbd = FillRowInfoNomina12(Comprobante, nomina, Answer.HeaderTable.NewRow, UUID)
            drbd.Item(Me.FieldName.TipoMovimiento) = "I"
            drbd.Item(Me.FieldName.DiasIncapacidad) = item.DiasIncapacidad
            drbd.Item(Me.FieldName.TipoIncapacidad) = item.TipoIncapacidad
            drbd.Item(Me.FieldName.ImporteMonetario) = item.ImporteMonetario
            drbd.Item(Me.FieldName.Procesado) = 1

            Answer.HeaderTable.Rows.Add(drbd)
          Next
        End If

        ' A dataset whose header table received no rows is not returned, because callers rely on
        ' Nothing to mean nothing to store.
        If Not Answer Is Nothing AndAlso
           Answer.HeaderTable.Rows.Count > 0 Then
          Return Answer
        Else
          Return Nothing
        End If
      Catch ex As Exception
        ' Callers receive a plain Exception that carries only the original message, not the
        ' original exception type.
        Throw New Exception(ex.Message)
      End Try
    End Function

    ''' <summary>
    ''' Maps every payroll entity parsed from the file the same way GetNomina12BookDataSet maps a
    ''' single one, giving one dataset per entity. An entity that yields no rows is left out, and
    ''' the result is an empty list rather than Nothing when none yield rows.
    ''' </summary>
    Public Function GetNomina12BookDataSet_List(ByVal FileName As String, ByVal Comprobante As EntityObjects.cfdv3_2.Comprobante, ByVal UUID As String) As List(Of CLS_BookDataset)
      Try
        Dim Answer As New List(Of CLS_BookDataset)

        ' Each element is mapped independently, and the receipt-level Comprobante and UUID are
        ' shared by all of them.
        Dim ListNomina As List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity) = CreateNomina12Object_List(FileName, Comprobante)

        For Each item3 As CFDLib.Entities.Complementos.Nomina12.NominaEntity In ListNomina
          ' A separate dataset per entity keeps the rows of different employees or periods from
          ' mixing in one header table.
          Dim AnswerI As New CLS_BookDataset(Me.BookName, "1>2", Nothing, Me.ConnectionString)
          Dim clave As String = ""
          'Revisa si el comprobante ya existe.
          If Me.BookName = "gRecibosSAT" Then
            Dim LogicLayer As New CLS_ReciboDAL
            ' This version builds the key with CreateClavenominaWithUUID, using this entity's
            ' employee number and pay period. An exception from ChkIfIsInDB on any entity ends the
            ' whole call, so the datasets already built for earlier entities are never returned.
            clave = CreateClavenominaWithUUID(Comprobante.Receptor.rfc, item3.Receptor.NumEmpleado, item3.FechaInicialPago, item3.FechaFinalPago, Comprobante.Conceptos(0).descripcion, UUID)
            'Si ya existe el comprobante, Error
            LogicLayer.ChkIfIsInDB(clave)
          End If
          ' From here the mapping matches the single-entity version, with item3 in place of nomina
          ' and AnswerI in place of Answer.
          If Not item3.Receptor.SubContrataciones Is Nothing Then
            For Each item As CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity In item3.Receptor.SubContrataciones
              Dim drbd As DataRow = AnswerI.HeaderTable.NewRow
              drbd = FillRowInfoNomina12(Comprobante, item3, AnswerI.HeaderTable.NewRow, UUID)
              drbd.Item(Me.FieldName.SubRFCLabora) = item.RfcLabora
              drbd.Item(Me.FieldName.SubPorcentajeTiempo) = item.PorcentajeTiempo
              AnswerI.HeaderTable.Rows.Add(drbd)
            Next
          End If
          ' Deduction rows come after subcontracting rows, in the same order as the single
          ' version.
          If Not item3.Deducciones Is Nothing AndAlso
            item3.Deducciones.Deducciones.Count > 0 Then
            For Each item As CFDLib.Entities.Complementos.Nomina12.DeduccionEntity In item3.Deducciones.Deducciones
              Dim drbd As DataRow = AnswerI.HeaderTable.NewRow
              drbd = FillRowInfoNomina12(Comprobante, item3, AnswerI.HeaderTable.NewRow, UUID)
              drbd.Item(Me.FieldName.TipoMovimiento) = "D"
              drbd.Item(Me.FieldName.TipoPercepcion_Deduccion) = item.TipoDeduccion
              drbd.Item(Me.FieldName.Clave) = item.Clave
              drbd.Item(Me.FieldName.Concepto) = item.Concepto
              drbd.Item(Me.FieldName.DeduccionImporte) = item.Importe
              drbd.Item(Me.FieldName.Procesado) = 1
              AnswerI.HeaderTable.Rows.Add(drbd)
            Next
          End If
          If Not item3.Percepciones Is Nothing AndAlso
             item3.Percepciones.Percepciones.Count > 0 Then

            ' As in the single version, each "P" row is added before its "H" rows, so the two stay
            ' adjacent.
            For Each item As CFDLib.Entities.Complementos.Nomina12.PercepcionEntity In item3.Percepciones.Percepciones
              Dim drbd As DataRow = AnswerI.HeaderTable.NewRow
              drbd = FillRowInfoNomina12(Comprobante, item3, AnswerI.HeaderTable.NewRow, UUID)
              drbd.Item(Me.FieldName.TipoMovimiento) = "P"
              drbd.Item(Me.FieldName.TipoPercepcion_Deduccion) = item.TipoPercepcion
              drbd.Item(Me.FieldName.Clave) = item.Clave
              drbd.Item(Me.FieldName.Concepto) = item.Concepto
              drbd.Item(Me.FieldName.ImporteExento) = item.ImporteExento
              drbd.Item(Me.FieldName.ImporteGravado) = item.ImporteGravado
              drbd.Item(Me.FieldName.Procesado) = 1

              If Not item.AccionesOTitulos Is Nothing Then
                drbd.Item(Me.FieldName.AccionValorMercado) = item.AccionesOTitulos.ValorMercado
                drbd.Item(Me.FieldName.AccionPrecioAlOtorgarse) = item.AccionesOTitulos.PrecioAlOtorgarse
              End If

              AnswerI.HeaderTable.Rows.Add(drbd)

              'Percepciones Horas Extra
              If Not item.HorasExtra Is Nothing Then
                For Each item2 As CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity In item.HorasExtra

                  Dim drbd2 As DataRow = AnswerI.HeaderTable.NewRow
                  ' Overtime rows again copy the parent perception's values before the
                  ' overtime-specific columns are set.
                  drbd2 = FillRowInfoNomina12(Comprobante, item3, AnswerI.HeaderTable.NewRow, UUID)
                  drbd2.Item(Me.FieldName.TipoPercepcion_Deduccion) = item.TipoPercepcion
                  drbd2.Item(Me.FieldName.Clave) = item.Clave
                  drbd2.Item(Me.FieldName.Concepto) = item.Concepto
                  drbd2.Item(Me.FieldName.ImporteExento) = item.ImporteExento
                  drbd2.Item(Me.FieldName.ImporteGravado) = item.ImporteGravado
                  drbd2.Item(Me.FieldName.Procesado) = 1

                  drbd2.Item(Me.FieldName.TipoMovimiento) = "H"
                  drbd2.Item(Me.FieldName.DiasHorasExtra) = item2.Dias
                  drbd2.Item(Me.FieldName.TipoHorasExtra) = item2.TipoHoras
                  drbd2.Item(Me.FieldName.HorasExtra) = item2.HorasExtra
                  drbd2.Item(Me.FieldName.ImportePagadoHorasExtra) = item2.ImportePagado
                  AnswerI.HeaderTable.Rows.Add(drbd2)
                Next
              End If
            Next


            ' Retirement and severance rows are still built only when this entity has at least one
            ' perception.
            If Not item3.Percepciones.JubilacionPensionRetiro Is Nothing Then
              Dim drbdJ As DataRow = AnswerI.HeaderTable.NewRow
              drbdJ = FillRowInfoNomina12(Comprobante, item3, AnswerI.HeaderTable.NewRow, UUID)
              drbdJ.Item(Me.FieldName.TipoMovimiento) = "J"
              ' Zero is stored as DBNull, the same rule as in the single-entity method.
              drbdJ.Item(Me.FieldName.JubilacionTotalPagado) = IIf(item3.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion = 0, DBNull.Value, item3.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion)
              drbdJ.Item(Me.FieldName.JubilacionTotalPacialidad) = IIf(item3.Percepciones.JubilacionPensionRetiro.TotalParcialidad = 0, DBNull.Value, item3.Percepciones.JubilacionPensionRetiro.TotalParcialidad)
              drbdJ.Item(Me.FieldName.JubilacionMontoDiario) = IIf(item3.Percepciones.JubilacionPensionRetiro.MontoDiario = 0, DBNull.Value, item3.Percepciones.JubilacionPensionRetiro.MontoDiario)
              drbdJ.Item(Me.FieldName.JubilacionIngresoAcumulable) = IIf(item3.Percepciones.JubilacionPensionRetiro.IngresoAcumulable = 0, DBNull.Value, item3.Percepciones.JubilacionPensionRetiro.IngresoAcumulable)
              drbdJ.Item(Me.FieldName.JubilacionIngresoNoAcumulable) = IIf(item3.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable = 0, DBNull.Value, item3.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable)

              AnswerI.HeaderTable.Rows.Add(drbdJ)
            End If

            If Not item3.Percepciones.SeparacionIndemnizacion Is Nothing Then
              Dim drbdS As DataRow = AnswerI.HeaderTable.NewRow
              drbdS = FillRowInfoNomina12(Comprobante, item3, AnswerI.HeaderTable.NewRow, UUID)
              drbdS.Item(Me.FieldName.TipoMovimiento) = "S"
              ' For example, TotalPagado 0 gives null and 20000 gives 20000.
              drbdS.Item(Me.FieldName.SeparacionTotalPagado) = IIf(item3.Percepciones.SeparacionIndemnizacion.TotalPagado = 0, DBNull.Value, item3.Percepciones.SeparacionIndemnizacion.TotalPagado)
              drbdS.Item(Me.FieldName.SeparacionNumAniosServicio) = IIf(item3.Percepciones.SeparacionIndemnizacion.NumAñosServicio = 0, DBNull.Value, item3.Percepciones.SeparacionIndemnizacion.NumAñosServicio)
              drbdS.Item(Me.FieldName.SeparacionUltimoSueldoMensOrd) = IIf(item3.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd = 0, DBNull.Value, item3.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd)
              drbdS.Item(Me.FieldName.SeparacionIngresoAcumulable) = IIf(item3.Percepciones.SeparacionIndemnizacion.IngresoAcumulable = 0, DBNull.Value, item3.Percepciones.SeparacionIndemnizacion.IngresoAcumulable)
              drbdS.Item(Me.FieldName.SeparacionIngresoNoAcumulable) = IIf(item3.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable = 0, DBNull.Value, item3.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable)

              AnswerI.HeaderTable.Rows.Add(drbdS)
            End If

          End If

          If Not item3.OtrosPagos Is Nothing AndAlso
             item3.OtrosPagos.Count > 0 Then
            For Each item As CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity In item3.OtrosPagos
              Dim drbd As DataRow = AnswerI.HeaderTable.NewRow
              ' Other-payment rows take the shared receipt fields from this entity, so the
              ' employee data matches item3.
              drbd = FillRowInfoNomina12(Comprobante, item3, AnswerI.HeaderTable.NewRow, UUID)
              drbd.Item(Me.FieldName.TipoMovimiento) = "O"
              drbd.Item(Me.FieldName.TipoOtroPago) = item.TipoOtroPago
              drbd.Item(Me.FieldName.OtroPagoClave) = item.Clave
              drbd.Item(Me.FieldName.OtroPagoConcepto) = item.Concepto
              drbd.Item(Me.FieldName.OtroPagoImporte) = item.Importe
              drbd.Item(Me.FieldName.Procesado) = 1

              If Not item.SubsidioAlEmpleo Is Nothing Then
                drbd.Item(Me.FieldName.OtroPagoSubsidioCausado) = item.SubsidioAlEmpleo.SubsidioCausado
              End If
              'CompensacionSaldosAFavor
              If Not item.CompensacionSaldosAFavor Is Nothing Then
                drbd.Item(Me.FieldName.CompensacionAnio) = item.CompensacionSaldosAFavor.Año
                drbd.Item(Me.FieldName.CompensacionRemanenteSalFav) = item.CompensacionSaldosAFavor.RemanenteSalFav
                drbd.Item(Me.FieldName.CompensacionSaldoAFavor) = item.CompensacionSaldosAFavor.SaldoAFavor
              End If

              AnswerI.HeaderTable.Rows.Add(drbd)
            Next
          End If

          If Not item3.Incapacidades Is Nothing AndAlso
            item3.Incapacidades.Count > 0 Then
            ' Disability rows close each entity's table, as in the single version.
            For Each item As CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity In item3.Incapacidades
              Dim drbd As DataRow = AnswerI.HeaderTable.NewRow
              drbd = FillRowInfoNomina12(Comprobante, item3, AnswerI.HeaderTable.NewRow, UUID)
              drbd.Item(Me.FieldName.TipoMovimiento) = "I"
              drbd.Item(Me.FieldName.DiasIncapacidad) = item.DiasIncapacidad
              drbd.Item(Me.FieldName.TipoIncapacidad) = item.TipoIncapacidad
              drbd.Item(Me.FieldName.ImporteMonetario) = item.ImporteMonetario
              drbd.Item(Me.FieldName.Procesado) = 1

              AnswerI.HeaderTable.Rows.Add(drbd)
            Next
          End If

          ' Datasets with no rows are skipped. For example, if two entities are parsed and only
          ' one produces rows, the list holds one dataset.
          If Not AnswerI Is Nothing AndAlso
             AnswerI.HeaderTable.Rows.Count > 0 Then
            Answer.Add(AnswerI)
          End If

        Next

        ' The list can be empty but is never Nothing, unlike the single-dataset method.
        Return Answer
      Catch ex As Exception
        ' As in the single version, only the message of the original exception survives.
        Throw New Exception(ex.Message)
      End Try
    End Function
  End Class
End Namespace
