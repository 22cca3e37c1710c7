' Turns the payroll complement of a version 3.3 voucher (Comprobante) into rows of a book dataset
' and saves them. Save3_3 reads the XML file into a DataSet only to check the payroll version. For
' version 1.2 it builds the rows with GetNomina12BookDataSet3_3; for any other version it uses
' GetNominaBookDataSet3_3. It then writes the rows with Update, inside the class's Transaction
' when one is set. The two 1.2 builders make the same rows in the same order: one parses the
' complement from the file through CreateNomina12Object3_3, and the other takes an already parsed
' entity. Every row starts from FillRowInfoNomina12_3_3, which is given the voucher, the payroll
' and the UUID, and then gets the columns of one payroll entry.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Api
Imports CFDLib.Entities
Imports System.Linq
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3
Namespace Business

    Partial Public Class CLS_ReciboBAL

#Region "   Nomina 3.3"

        ''' <summary>
        ''' Builds one unsaved row per payroll entry from the complement of the given file. The row
        ''' order is subcontracting, deductions, then each perception followed by its overtime
        ''' rows, then the retirement and severance rows, then other payments, then disabilities.
        ''' Returns Nothing when no row was built.
        ''' </summary>
        Public Function GetNomina12BookDataSet3_3(ByVal FileName As String, Comprobante As Comprobante, UUID As String) As CLS_BookDataset
            Try
                ' The dataset uses the class's BookName and ConnectionString. Rows are only added
                ' to HeaderTable here; nothing reaches the database until Save3_3 calls Update.
                Dim ObjBookDs As New CLS_BookDataset(BookName, "1>2", Nothing, ConnectionString)
                ' The parsed payroll and its Receptor are read below without a check, so both must
                ' be set. A Nothing there ends in the Catch as a plain Exception.
                Dim objNomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity = CreateNomina12Object3_3(FileName, Comprobante)
                ' Subcontracting rows get only the worker RFC and time share on top of the shared
                ' columns. No TipoMovimiento or Procesado is set for them here, so those columns
                ' hold whatever FillRowInfoNomina12_3_3 returned.
                If Not objNomina.Receptor.SubContrataciones Is Nothing Then
                    For Each subcon As CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity In objNomina.Receptor.SubContrataciones
                        Dim ROW As DataRow = ObjBookDs.HeaderTable.NewRow()
                        ' Each entry gets its own freshly filled row, so shared columns are
                        ' written again for every row rather than copied from a previous one.
                        ROW = FillRowInfoNomina12_3_3(Comprobante, objNomina, ObjBookDs.HeaderTable.NewRow(), UUID)
                        ROW(FieldName.SubRFCLabora) = subcon.RfcLabora
                        ROW(FieldName.SubPorcentajeTiempo) = subcon.PorcentajeTiempo
                        ObjBookDs.HeaderTable.Rows.Add(ROW)
                    Next
                End If
                ' Both the Deducciones node and its inner list are needed, because a set node with
                ' a Nothing list throws on Count. Each deduction becomes one D row with Procesado
                ' 1 and its amount in DeduccionImporte.
                If objNomina.Deducciones IsNot Nothing AndAlso objNomina.Deducciones.Deducciones.Count > 0 Then
                    For Each objDeduction As CFDLib.Entities.Complementos.Nomina12.DeduccionEntity In objNomina.Deducciones.Deducciones
                        Dim ROW As DataRow = ObjBookDs.HeaderTable.NewRow()
                        ROW = FillRowInfoNomina12_3_3(Comprobante, objNomina, ObjBookDs.HeaderTable.NewRow(), UUID)
                        ROW(FieldName.TipoMovimiento) = "D"
                        ' TipoPercepcion_Deduccion holds the deduction type on D rows and the
                        ' perception type on P and H rows, so only TipoMovimiento tells which kind
                        ' of type it is.
                        ROW(FieldName.TipoPercepcion_Deduccion) = objDeduction.TipoDeduccion
                        ROW(FieldName.Clave) = objDeduction.Clave
                        ROW(FieldName.Concepto) = objDeduction.Concepto
                        ROW(FieldName.DeduccionImporte) = objDeduction.Importe
                        ROW(FieldName.Procesado) = 1
                        ObjBookDs.HeaderTable.Rows.Add(ROW)
                    Next
                End If
                ' Perception rows, overtime rows and the J and S rows all sit inside this check. A
                ' payroll with an empty perception list therefore gets none of them, even when
                ' JubilacionPensionRetiro or SeparacionIndemnizacion is set.
                If objNomina.Percepciones IsNot Nothing AndAlso objNomina.Percepciones.Percepciones.Count > 0 Then
                    For Each objPerception As CFDLib.Entities.Complementos.Nomina12.PercepcionEntity In objNomina.Percepciones.Percepciones
                        Dim ROW As DataRow = ObjBookDs.HeaderTable.NewRow()
                        ROW = FillRowInfoNomina12_3_3(Comprobante, objNomina, ObjBookDs.HeaderTable.NewRow(), UUID)
                        ROW(FieldName.TipoMovimiento) = "P"
                        ROW(FieldName.TipoPercepcion_Deduccion) = objPerception.TipoPercepcion
                        ROW(FieldName.Clave) = objPerception.Clave
                        ROW(FieldName.Concepto) = objPerception.Concepto
                        ' Perceptions keep exempt and taxed amounts in two columns, while
                        ' deductions use the single DeduccionImporte column.
                        ROW(FieldName.ImporteExento) = objPerception.ImporteExento
                        ROW(FieldName.ImporteGravado) = objPerception.ImporteGravado
                        ROW(FieldName.Procesado) = 1
                        ' The share columns are filled only when AccionesOTitulos exists;
                        ' otherwise they stay as FillRowInfoNomina12_3_3 left them.
                        If objPerception.AccionesOTitulos IsNot Nothing Then
                            ROW(FieldName.AccionValorMercado) = objPerception.AccionesOTitulos.ValorMercado
                            ROW(FieldName.AccionPrecioAlOtorgarse) = objPerception.AccionesOTitulos.PrecioAlOtorgarse
                        End If
                        ' The P row is added before its overtime rows, so in HeaderTable each
                        ' perception is directly followed by its own H rows.
                        ObjBookDs.HeaderTable.Rows.Add(ROW)
                        'Add HorasExtras 
                        If objPerception.HorasExtra IsNot Nothing Then
                            For Each objHorasExtra As CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity In objPerception.HorasExtra
                                Dim RRRow As DataRow = ObjBookDs.HeaderTable.NewRow()
                                ' An H row repeats the parent perception's type, key, concept and
                                ' both amounts, then adds the overtime days, kind, hours and
                                ' amount paid. Example: a perception with three overtime entries
                                ' yields one P row and three H rows, each carrying the same
                                ' ImporteGravado, so a sum of ImporteGravado over P and H rows
                                ' counts it four times.
                                RRRow = FillRowInfoNomina12_3_3(Comprobante, objNomina, ObjBookDs.HeaderTable.NewRow(), UUID)
                                RRRow(FieldName.TipoPercepcion_Deduccion) = objPerception.TipoPercepcion
                                RRRow(FieldName.Clave) = objPerception.Clave
                                RRRow(FieldName.Concepto) = objPerception.Concepto
                                RRRow(FieldName.ImporteExento) = objPerception.ImporteExento
                                RRRow(FieldName.ImporteGravado) = objPerception.ImporteGravado
                                RRRow(FieldName.Procesado) = 1
                                RRRow(FieldName.TipoMovimiento) = "H"
                                RRRow(FieldName.DiasHorasExtra) = objHorasExtra.Dias
                                RRRow(FieldName.TipoHorasExtra) = objHorasExtra.TipoHoras
                                RRRow(FieldName.HorasExtra) = objHorasExtra.HorasExtra
                                RRRow(FieldName.ImportePagadoHorasExtra) = objHorasExtra.ImportePagado
                                ObjBookDs.HeaderTable.Rows.Add(RRRow)
                            Next
                        End If
                    Next
                    ' This block is after the perception loop, so one J row is added per
                    ' payroll, whatever the number of perceptions.
                    If objNomina.Percepciones.JubilacionPensionRetiro IsNot Nothing Then
                        Dim RRRow As DataRow = ObjBookDs.HeaderTable.NewRow()
                        RRRow = FillRowInfoNomina12_3_3(Comprobante, objNomina, ObjBookDs.HeaderTable.NewRow(), UUID)
                        RRRow(FieldName.TipoMovimiento) = "J"
                        ' IIf evaluates both branches and returns Object; a zero amount is stored
                        ' as DBNull and any other value as it is. Example: TotalUnaExhibicion 0
                        ' and TotalParcialidad 2500 give null in JubilacionTotalPagado and 2500 in
                        ' JubilacionTotalPacialidad.
                        RRRow(FieldName.JubilacionTotalPagado) = IIf(objNomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion = 0, DBNull.Value, objNomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion)
                        RRRow(FieldName.JubilacionTotalPacialidad) = IIf(objNomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad = 0, DBNull.Value, objNomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad)
                        RRRow(FieldName.JubilacionMontoDiario) = IIf(objNomina.Percepciones.JubilacionPensionRetiro.MontoDiario = 0, DBNull.Value, objNomina.Percepciones.JubilacionPensionRetiro.MontoDiario)
                        RRRow(FieldName.JubilacionIngresoAcumulable) = IIf(objNomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable = 0, DBNull.Value, objNomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable)
                        RRRow(FieldName.JubilacionIngresoNoAcumulable) = IIf(objNomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable = 0, DBNull.Value, objNomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable)
                        ObjBookDs.HeaderTable.Rows.Add(RRRow)
                    End If
                    ' Same placement as the J block: one S row is added per payroll.
                    If objNomina.Percepciones.SeparacionIndemnizacion IsNot Nothing Then
                        Dim RRRow As DataRow = ObjBookDs.HeaderTable.NewRow()
                        RRRow = FillRowInfoNomina12_3_3(Comprobante, objNomina, ObjBookDs.HeaderTable.NewRow(), UUID)
                        RRRow(FieldName.TipoMovimiento) = "S"
                        RRRow(FieldName.SeparacionTotalPagado) = IIf(objNomina.Percepciones.SeparacionIndemnizacion.TotalPagado = 0, DBNull.Value, objNomina.Percepciones.SeparacionIndemnizacion.TotalPagado)
                        ' The same zero-to-null rule applies to every S column. For example, 0
                        ' years of service becomes DBNull in SeparacionNumAniosServicio, so a zero
                        ' is never stored in these columns.
                        RRRow(FieldName.SeparacionNumAniosServicio) = IIf(objNomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio = 0, DBNull.Value, objNomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio)
                        RRRow(FieldName.SeparacionUltimoSueldoMensOrd) = IIf(objNomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd = 0, DBNull.Value, objNomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd)
                        RRRow(FieldName.SeparacionIngresoAcumulable) = IIf(objNomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable = 0, DBNull.Value, objNomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable)
                        RRRow(FieldName.SeparacionIngresoNoAcumulable) = IIf(objNomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable = 0, DBNull.Value, objNomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable)
                        ObjBookDs.HeaderTable.Rows.Add(RRRow)
                    End If
                End If
                ' Each other payment becomes one O row. It uses its own key, concept and amount
                ' columns (OtroPagoClave, OtroPagoConcepto, OtroPagoImporte) rather than the
                ' shared Clave and Concepto.
                If objNomina.OtrosPagos IsNot Nothing AndAlso objNomina.OtrosPagos.Count > 0 Then
                    'Nuevos atributos 
                    For Each objOtro As CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity In objNomina.OtrosPagos
                        Dim ROW As DataRow = ObjBookDs.HeaderTable.NewRow()
                        ROW = FillRowInfoNomina12_3_3(Comprobante, objNomina, ObjBookDs.HeaderTable.NewRow(), UUID)
                        ROW(FieldName.TipoMovimiento) = "O"
                        ROW(FieldName.TipoOtroPago) = objOtro.TipoOtroPago
                        ROW(FieldName.OtroPagoClave) = objOtro.Clave
                        ROW(FieldName.OtroPagoConcepto) = objOtro.Concepto
                        ROW(FieldName.OtroPagoImporte) = objOtro.Importe
                        ROW(FieldName.Procesado) = 1
                        'Nuevo subsidio al empleo
                        If objOtro.SubsidioAlEmpleo IsNot Nothing Then
                            ' Only the caused subsidy is copied from SubsidioAlEmpleo.
                            ROW(FieldName.OtroPagoSubsidioCausado) = objOtro.SubsidioAlEmpleo.SubsidioCausado
                        End If
                        ' Nuevo saldos a favor
                        If objOtro.CompensacionSaldosAFavor IsNot Nothing Then
                            ' The three compensation columns are set together or not at all,
                            ' depending only on whether CompensacionSaldosAFavor exists.
                            ROW(FieldName.CompensacionAnio) = objOtro.CompensacionSaldosAFavor.Año
                            ROW(FieldName.CompensacionRemanenteSalFav) = objOtro.CompensacionSaldosAFavor.RemanenteSalFav
                            ROW(FieldName.CompensacionSaldoAFavor) = objOtro.CompensacionSaldosAFavor.SaldoAFavor
                        End If
                        ObjBookDs.HeaderTable.Rows.Add(ROW)
                    Next
                End If
                If objNomina.Incapacidades IsNot Nothing AndAlso objNomina.Incapacidades.Count > 0 Then
                    'Nuevos atributos 
                    For Each objIncapacidad As CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity In objNomina.Incapacidades
                        Dim ROW As DataRow = ObjBookDs.HeaderTable.NewRow()
                        ROW = FillRowInfoNomina12_3_3(Comprobante, objNomina, ObjBookDs.HeaderTable.NewRow(), UUID)
                        ROW(FieldName.TipoMovimiento) = "I"
                        ROW(FieldName.DiasIncapacidad) = objIncapacidad.DiasIncapacidad
                        ROW(FieldName.TipoIncapacidad) = objIncapacidad.TipoIncapacidad
                        ROW(FieldName.ImporteMonetario) = objIncapacidad.ImporteMonetario
                        ROW(FieldName.Procesado) = 1
                        ObjBookDs.HeaderTable.Rows.Add(ROW)
                    Next
                End If
                ' An empty table gives Nothing rather than an empty dataset. Example count: one
                ' subcontracting entry, two deductions, two perceptions where the first has three
                ' overtime entries, a retirement node, one other payment and no disabilities give
                ' 1+2+2+3+1+1 = 10 rows.
                If Not ObjBookDs Is Nothing AndAlso ObjBookDs.HeaderTable.Rows.Count > 0 Then
                    Return ObjBookDs
                End If
            Catch ex As Exception
                ' Any failure, including a Nothing read above, reaches the caller as a plain
                ' Exception with only the original message; the original exception is not attached
                ' as InnerException.
                Throw New Exception(ex.Message)
            End Try
            ' Reached only when no row was built.
            Return Nothing
        End Function

        ''' <summary>
        ''' Saves the payroll complement of one voucher file and returns its ClaveNomina, setting
        ''' versionNomina to 1.2 or 1.1 along the way. Returns Nothing when FileName is empty, when
        ''' the file has no Nomina data with a Version column, or when the builder produces no rows.
        ''' UUID defaults to an empty string and is passed on unchanged.
        ''' </summary>
        Public Function Save3_3(ByVal FileName As String, ByVal Comprobante As Comprobante, ByRef versionNomina As String, Optional ByVal UUID As String = "") As String
            ' String.IsNullOrEmpty makes both Nothing and empty names skip all work and return
            ' Nothing.
            If Not String.IsNullOrEmpty(FileName) Then
                Dim ds As New DataSet()
                ' ReadXml loads the whole file only to reach the payroll version. The rows
                ' themselves are built from the parsed complement, not from this DataSet.
                ds.ReadXml(FileName)
                ' Each condition guards the next read: the table must exist, hold a row and carry
                ' a Version column before Rows(0)("Version") is taken.
                If Not ds Is Nothing AndAlso ds.Tables.Contains("Nomina") AndAlso ds.Tables("Nomina").Rows.Count > 0 AndAlso ds.Tables("Nomina").Columns.Contains("Version") Then
                    'VALIDAR LA VERSION DE NOMINA NOMINA
                    If ds.Tables("Nomina").Rows(0)("Version").ToString() = "1.2" Then
                        ' versionNomina is set before the rows are built, so the caller sees it
                        ' even when Nothing is returned.
                        versionNomina = "1.2"
                        Dim ObjBookDS As CLS_BookDataset = GetNomina12BookDataSet3_3(FileName, Comprobante, UUID)
                        If Not ObjBookDS Is Nothing AndAlso ObjBookDS.HeaderTable.Rows.Count > 0 Then
                            ' Without a Transaction, Update runs on its own. Otherwise it joins
                            ' the class's Transaction, so committing or rolling back this save is
                            ' left to whoever owns it.
                            If Transaction Is Nothing Then
                                ObjBookDS.Update()
                            Else
                                ObjBookDS.Update(Transaction)
                            End If
                            ' ClaveNomina is read from the first row built, which follows the row
                            ' order of GetNomina12BookDataSet3_3. The Object value is converted to
                            ' the String return type.
                            Return ObjBookDS.HeaderTable.Rows(0)(FieldName.ClaveNomina)
                        End If
                    Else
                        versionNomina = "1.1"
                        ' The 1.1 path builds its rows with GetNominaBookDataSet3_3 and saves them
                        ' the same way, again returning ClaveNomina from the first row.
                        Dim ObjBookDS As CLS_BookDataset = GetNominaBookDataSet3_3(FileName, Comprobante, UUID)
                        If Not ObjBookDS Is Nothing AndAlso ObjBookDS.HeaderTable.Rows.Count > 0 Then
                            If Transaction Is Nothing Then
                                ObjBookDS.Update()
                            Else
                                ObjBookDS.Update(Transaction)
                            End If
                            Return ObjBookDS.HeaderTable.Rows(0)(FieldName.ClaveNomina)
                        End If
                    End If
                End If
            End If
            ' Reached when any check above fails or no rows were built; nothing is saved in that
            ' case.
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds the same rows in the same order as GetNomina12BookDataSet3_3, but from a payroll
        ''' entity the caller already holds instead of parsing a file, and leaves saving to the
        ''' caller. Nomina and its Receptor must be set, as both are read without a check.
        ''' </summary>
        Public Function GetNomina12BookDataSet3_3_List(ByVal FileName As String, Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity, Comprobante As Comprobante, UUID As String) As CLS_BookDataset
            Try
                Dim ObjBookDs As New CLS_BookDataset(BookName, "1>2", Nothing, ConnectionString)
                If Not Nomina.Receptor.SubContrataciones Is Nothing Then
                    For Each subcon As CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity In Nomina.Receptor.SubContrataciones
                        Dim ROW As DataRow = ObjBookDs.HeaderTable.NewRow()
                        ROW = FillRowInfoNomina12_3_3(Comprobante, Nomina, ObjBookDs.HeaderTable.NewRow(), UUID)
                        ROW(FieldName.SubRFCLabora) = subcon.RfcLabora
                        ROW(FieldName.SubPorcentajeTiempo) = subcon.PorcentajeTiempo
                        ObjBookDs.HeaderTable.Rows.Add(ROW)
                    Next
                End If
                ' The same null rule as in the file-based builder applies: the Deducciones node
                ' may be Nothing, but when set its inner list must not be.
                If Nomina.Deducciones IsNot Nothing AndAlso Nomina.Deducciones.Deducciones.Count > 0 Then
                    For Each objDeduction As CFDLib.Entities.Complementos.Nomina12.DeduccionEntity In Nomina.Deducciones.Deducciones
                        Dim ROW As DataRow = ObjBookDs.HeaderTable.NewRow()
                        ROW = FillRowInfoNomina12_3_3(Comprobante, Nomina, ObjBookDs.HeaderTable.NewRow(), UUID)
                        ROW(FieldName.TipoMovimiento) = "D"
                        ROW(FieldName.TipoPercepcion_Deduccion) = objDeduction.TipoDeduccion
                        ROW(FieldName.Clave) = objDeduction.Clave
                        ROW(FieldName.Concepto) = objDeduction.Concepto
                        ROW(FieldName.DeduccionImporte) = objDeduction.Importe
                        ROW(FieldName.Procesado) = 1
                        ObjBookDs.HeaderTable.Rows.Add(ROW)
                    Next
                End If
                ' An empty perception list skips the P, H, J and S rows together.
                If Nomina.Percepciones IsNot Nothing AndAlso Nomina.Percepciones.Percepciones.Count > 0 Then
                    For Each objPerception As CFDLib.Entities.Complementos.Nomina12.PercepcionEntity In Nomina.Percepciones.Percepciones
                        Dim ROW As DataRow = ObjBookDs.HeaderTable.NewRow()
                        ROW = FillRowInfoNomina12_3_3(Comprobante, Nomina, ObjBookDs.HeaderTable.NewRow(), UUID)
                        ROW(FieldName.TipoMovimiento) = "P"
                        ROW(FieldName.TipoPercepcion_Deduccion) = objPerception.TipoPercepcion
                        ROW(FieldName.Clave) = objPerception.Clave
                        ROW(FieldName.Concepto) = objPerception.Concepto
                        ROW(FieldName.ImporteExento) = objPerception.ImporteExento
                        ROW(FieldName.ImporteGravado) = objPerception.ImporteGravado
                        ROW(FieldName.Procesado) = 1
                        If objPerception.AccionesOTitulos IsNot Nothing Then
                            ROW(FieldName.AccionValorMercado) = objPerception.AccionesOTitulos.ValorMercado
                            ROW(FieldName.AccionPrecioAlOtorgarse) = objPerception.AccionesOTitulos.PrecioAlOtorgarse
                        End If
                        ObjBookDs.HeaderTable.Rows.Add(ROW)
                        'Add HorasExtras 
                        If objPerception.HorasExtra IsNot Nothing Then
                            ' Overtime entries are read only when the HorasExtra list exists; an
                            ' empty list adds no rows.
                            For Each objHorasExtra As CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity In objPerception.HorasExtra
                                Dim RRRow As DataRow = ObjBookDs.HeaderTable.NewRow()
                                RRRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, ObjBookDs.HeaderTable.NewRow(), UUID)
                                RRRow(FieldName.TipoPercepcion_Deduccion) = objPerception.TipoPercepcion
                                RRRow(FieldName.Clave) = objPerception.Clave
                                RRRow(FieldName.Concepto) = objPerception.Concepto
                                RRRow(FieldName.ImporteExento) = objPerception.ImporteExento
                                RRRow(FieldName.ImporteGravado) = objPerception.ImporteGravado
                                RRRow(FieldName.Procesado) = 1
                                RRRow(FieldName.TipoMovimiento) = "H"
                                RRRow(FieldName.DiasHorasExtra) = objHorasExtra.Dias
                                RRRow(FieldName.TipoHorasExtra) = objHorasExtra.TipoHoras
                                RRRow(FieldName.HorasExtra) = objHorasExtra.HorasExtra
                                RRRow(FieldName.ImportePagadoHorasExtra) = objHorasExtra.ImportePagado
                                ObjBookDs.HeaderTable.Rows.Add(RRRow)
                            Next
                        End If
                    Next
                    ' As in the file-based method, this block runs once per payroll, after the
                    ' perception loop.
                    If Nomina.Percepciones.JubilacionPensionRetiro IsNot Nothing Then
                        Dim RRRow As DataRow = ObjBookDs.HeaderTable.NewRow()
                        RRRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, ObjBookDs.HeaderTable.NewRow(), UUID)
                        RRRow(FieldName.TipoMovimiento) = "J"
                        ' Zero amounts become DBNull here too. For example, MontoDiario 0 stores
                        ' null, while MontoDiario 350.75 stores 350.75.
                        RRRow(FieldName.JubilacionTotalPagado) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion)
                        RRRow(FieldName.JubilacionTotalPacialidad) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad)
                        RRRow(FieldName.JubilacionMontoDiario) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.MontoDiario = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.MontoDiario)
                        RRRow(FieldName.JubilacionIngresoAcumulable) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable)
                        RRRow(FieldName.JubilacionIngresoNoAcumulable) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable = 0, DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable)
                        ObjBookDs.HeaderTable.Rows.Add(RRRow)
                    End If
                    ' Runs once per payroll, as the J block does.
                    If Nomina.Percepciones.SeparacionIndemnizacion IsNot Nothing Then
                        Dim RRRow As DataRow = ObjBookDs.HeaderTable.NewRow()
                        RRRow = FillRowInfoNomina12_3_3(Comprobante, Nomina, ObjBookDs.HeaderTable.NewRow(), UUID)
                        RRRow(FieldName.TipoMovimiento) = "S"
                        RRRow(FieldName.SeparacionTotalPagado) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.TotalPagado = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.TotalPagado)
                        RRRow(FieldName.SeparacionNumAniosServicio) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio)
                        RRRow(FieldName.SeparacionUltimoSueldoMensOrd) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd)
                        RRRow(FieldName.SeparacionIngresoAcumulable) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable)
                        RRRow(FieldName.SeparacionIngresoNoAcumulable) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable = 0, DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable)
                        ObjBookDs.HeaderTable.Rows.Add(RRRow)
                    End If
                End If
                ' OtrosPagos is a list directly on the payroll, unlike the nested Deducciones
                ' list, so one null check covers it.
                If Nomina.OtrosPagos IsNot Nothing AndAlso Nomina.OtrosPagos.Count > 0 Then
                    'Nuevos atributos 
                    For Each objOtro As CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity In Nomina.OtrosPagos
                        Dim ROW As DataRow = ObjBookDs.HeaderTable.NewRow()
                        ROW = FillRowInfoNomina12_3_3(Comprobante, Nomina, ObjBookDs.HeaderTable.NewRow(), UUID)
                        ROW(FieldName.TipoMovimiento) = "O"
                        ROW(FieldName.TipoOtroPago) = objOtro.TipoOtroPago
                        ROW(FieldName.OtroPagoClave) = objOtro.Clave
                        ROW(FieldName.OtroPagoConcepto) = objOtro.Concepto
                        ROW(FieldName.OtroPagoImporte) = objOtro.Importe
                        ROW(FieldName.Procesado) = 1
                        'Nuevo subsidio al empleo
                        If objOtro.SubsidioAlEmpleo IsNot Nothing Then
                            ROW(FieldName.OtroPagoSubsidioCausado) = objOtro.SubsidioAlEmpleo.SubsidioCausado
                        End If
                        ' Nuevo saldos a favor
                        If objOtro.CompensacionSaldosAFavor IsNot Nothing Then
                            ROW(FieldName.CompensacionAnio) = objOtro.CompensacionSaldosAFavor.Año
                            ROW(FieldName.CompensacionRemanenteSalFav) = objOtro.CompensacionSaldosAFavor.RemanenteSalFav
                            ROW(FieldName.CompensacionSaldoAFavor) = objOtro.CompensacionSaldosAFavor.SaldoAFavor
                        End If
                        ObjBookDs.HeaderTable.Rows.Add(ROW)
                    Next
                End If
                ' Disability rows close the table in both builders.
                If Nomina.Incapacidades IsNot Nothing AndAlso Nomina.Incapacidades.Count > 0 Then
                    'Nuevos atributos 
                    For Each objIncapacidad As CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity In Nomina.Incapacidades
                        Dim ROW As DataRow = ObjBookDs.HeaderTable.NewRow()
                        ROW = FillRowInfoNomina12_3_3(Comprobante, Nomina, ObjBookDs.HeaderTable.NewRow(), UUID)
                        ROW(FieldName.TipoMovimiento) = "I"
                        ROW(FieldName.DiasIncapacidad) = objIncapacidad.DiasIncapacidad
                        ROW(FieldName.TipoIncapacidad) = objIncapacidad.TipoIncapacidad
                        ROW(FieldName.ImporteMonetario) = objIncapacidad.ImporteMonetario
                        ROW(FieldName.Procesado) = 1
                        ObjBookDs.HeaderTable.Rows.Add(ROW)
                    Next
                End If
                ' A payroll with no entries at all returns Nothing, so callers test for Nothing
                ' before reading HeaderTable.
                If Not ObjBookDs Is Nothing AndAlso ObjBookDs.HeaderTable.Rows.Count > 0 Then
                    Return ObjBookDs
                End If
            Catch ex As Exception
                ' Errors reach the caller as a plain Exception carrying only the original message.
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
