' Turns a payroll complement that has been read into a DataSet into a NominaEntity, and then
' flattens that entity into rows of a book dataset. CreateNominaObject reads the header fields
' from the first row of the "Nomina" table. It then builds child collections from the
' Deducciones/Deduccion, HorasExtra, Incapacidad and Percepciones/Percepcion tables, and copies a
' value only when its column exists. The Nomina12 helpers load an XML file into a DataSet with
' ReadXml and pass it on to the overloads that take a DataSet. GetNominaBookDataSet3_3 takes the
' entity from CreateNominaObject3_3 and writes one HeaderTable row per deduction, perception,
' overtime entry and disability, each starting from the row that FillRowInfo3_3 returns.
Imports CIBAL = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports CFDLib.Entities
Imports CFDLib.Entities.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace Business
Partial Public Class CLS_ReciboBAL
#Region " Local Variables "

#End Region
#Region " Funciones de Acceso A Datos Complementos "

    ''' <summary>
    ''' Needs a non-null DataSet whose "Nomina" table has at least one row, or else it throws. Each
    ''' optional section is built only when its tables are present. A section that is absent leaves
    ''' the matching entity property as the NominaEntity constructor set it.
    ''' </summary>
    Private Function CreateNominaObject(ByVal Ds As DataSet) As NominaEntity
        Try
            Dim _nomina As New NominaEntity
            If Ds IsNot Nothing Then
                ' Only Rows(0) of "Nomina" is read for the header fields. If the XML held several
                ' Nomina elements, only the first one's header values are kept.
                If Ds.Tables.Contains("Nomina") AndAlso Ds.Tables("Nomina").Rows.Count > 0 Then
                    With _nomina

                        ' Every field follows one pattern: it is assigned only if its column
                        ' exists, so an attribute missing from the XML keeps the property's
                        ' default value. Values are assigned straight from Object and rely on
                        ' implicit conversion to the property type.
                        If Ds.Tables("Nomina").Columns.Contains("Antiguedad") Then .Antiguedad = Ds.Tables("Nomina").Rows(0).Item("Antiguedad")
                        If Ds.Tables("Nomina").Columns.Contains("Banco") Then .Banco = Ds.Tables("Nomina").Rows(0).Item("Banco")
                        If Ds.Tables("Nomina").Columns.Contains("Clabe") Then .Clabe = Ds.Tables("Nomina").Rows(0).Item("Clabe")
                        If Ds.Tables("Nomina").Columns.Contains("Curp") Then .Curp = Ds.Tables("Nomina").Rows(0).Item("Curp")
                        If Ds.Tables("Nomina").Columns.Contains("Departamento") Then .Departamento = Ds.Tables("Nomina").Rows(0).Item("Departamento")
                        ' CDate throws on DBNull or on text that cannot be read as a date. That
                        ' exception is caught below and rethrown with its stack trace attached.
                        If Ds.Tables("Nomina").Columns.Contains("FechaFinalPago") Then .FechaFinalPago = CDate(Ds.Tables("Nomina").Rows(0).Item("FechaFinalPago"))
                        If Ds.Tables("Nomina").Columns.Contains("FechaInicialPago") Then .FechaInicialPago = CDate(Ds.Tables("Nomina").Rows(0).Item("FechaInicialPago"))
                        If Ds.Tables("Nomina").Columns.Contains("FechaInicioRelLaboral") Then .FechaInicioRelLaboral = CDate(Ds.Tables("Nomina").Rows(0).Item("FechaInicioRelLaboral"))
                        If Ds.Tables("Nomina").Columns.Contains("FechaPago") Then .FechaPago = CDate(Ds.Tables("Nomina").Rows(0).Item("FechaPago"))
                        If Ds.Tables("Nomina").Columns.Contains("NumDiasPagados") Then .NumDiasPagados = Ds.Tables("Nomina").Rows(0).Item("NumDiasPagados")
                        If Ds.Tables("Nomina").Columns.Contains("NumEmpleado") Then .NumEmpleado = Ds.Tables("Nomina").Rows(0).Item("NumEmpleado")
                        If Ds.Tables("Nomina").Columns.Contains("NumSeguridadSocial") Then .NumSeguridadSocial = Ds.Tables("Nomina").Rows(0).Item("NumSeguridadSocial")
                        If Ds.Tables("Nomina").Columns.Contains("PeriodicidadPago") Then .PeriodicidadPago = Ds.Tables("Nomina").Rows(0).Item("PeriodicidadPago")
                        If Ds.Tables("Nomina").Columns.Contains("Puesto") Then .Puesto = Ds.Tables("Nomina").Rows(0).Item("Puesto")
                        If Ds.Tables("Nomina").Columns.Contains("RegistroPatronal") Then .RegistroPatronal = Ds.Tables("Nomina").Rows(0).Item("RegistroPatronal")
                        If Ds.Tables("Nomina").Columns.Contains("RiesgoPuesto") Then .RiesgoPuesto = Ds.Tables("Nomina").Rows(0).Item("RiesgoPuesto")
                        ' The column name SalarioBaseCotApor and the property name
                        ' SalarioBaseCotApoor differ, so searching the code by one name will not
                        ' find the other.
                        If Ds.Tables("Nomina").Columns.Contains("SalarioBaseCotApor") Then .SalarioBaseCotApoor = Ds.Tables("Nomina").Rows(0).Item("SalarioBaseCotApor")
                        If Ds.Tables("Nomina").Columns.Contains("SalarioDiarioIntegrado") Then .SalarioDiarioIntegrado = Ds.Tables("Nomina").Rows(0).Item("SalarioDiarioIntegrado")
                        If Ds.Tables("Nomina").Columns.Contains("TipoContrato") Then .TipoContrato = Ds.Tables("Nomina").Rows(0).Item("TipoContrato")
                        If Ds.Tables("Nomina").Columns.Contains("TipoJornada") Then .TipoJornada = Ds.Tables("Nomina").Rows(0).Item("TipoJornada")
                        If Ds.Tables("Nomina").Columns.Contains("TipoRegimen") Then .TipoRegimen = Ds.Tables("Nomina").Rows(0).Item("TipoRegimen")

                        'Deducciones
                        If Ds.Tables.Contains("Deducciones") AndAlso Ds.Tables("Deducciones").Rows.Count > 0 Then

                            ' The totals come from Rows(0) of "Deducciones". The individual
                            ' deductions come from the separate "Deduccion" table, because ReadXml
                            ' flattens nested elements into their own tables.
                            .DeduccionesEntity = New DeduccionesEntity

                            If Ds.Tables("Deducciones").Columns.Contains("TotalExento") Then .DeduccionesEntity.TotalExento = Ds.Tables("Deducciones").Rows(0).Item("TotalExento")
                            If Ds.Tables("Deducciones").Columns.Contains("TotalGravado") Then .DeduccionesEntity.TotalGravado = Ds.Tables("Deducciones").Rows(0).Item("TotalGravado")

                            ' In this section alone, a missing or empty child table throws instead
                            ' of being skipped. A Deducciones node with no Deduccion rows
                            ' therefore aborts the whole conversion with "Este archivo no tiene
                            ' nodo deduccion."
                            If Ds.Tables.Contains("Deduccion") AndAlso Ds.Tables("Deduccion").Rows.Count > 0 Then

                                ' The list is created here and filled with one DeduccionEntity per
                                ' Deduccion row, in table order. Every row in the table is taken,
                                ' whichever parent element it came from in the XML.
                                .DeduccionesEntity.DeduccionEntity = New List(Of DeduccionEntity)

                                For Each _row As DataRow In Ds.Tables("Deduccion").Rows

                                    Dim _deduccion As New DeduccionEntity

                                    ' The column checks run again for every row. They give the
                                    ' same answer each time, because all rows share the table's
                                    ' schema.
                                    If Ds.Tables("Deduccion").Columns.Contains("Clave") Then _deduccion.Clave = _row.Item("Clave")
                                    If Ds.Tables("Deduccion").Columns.Contains("Concepto") Then _deduccion.Concepto = _row.Item("Concepto")
                                    If Ds.Tables("Deduccion").Columns.Contains("ImporteExento") Then _deduccion.ImporteExento = _row.Item("ImporteExento")
                                    If Ds.Tables("Deduccion").Columns.Contains("ImporteGravado") Then _deduccion.ImporteGravado = _row.Item("ImporteGravado")
                                    If Ds.Tables("Deduccion").Columns.Contains("TipoDeduccion") Then _deduccion.TipoDeduccion = _row.Item("TipoDeduccion")

                                    .DeduccionesEntity.DeduccionEntity.Add(_deduccion)
                                Next

                            Else : Throw New Exception("Este archivo no tiene nodo deduccion.")
                            End If

                        End If

                        'Horas Extras
                        'En horas extras el nodo HorasExtras Puede venir 0 o n veces y HorasExtra solo puede venir hasta 1 vez.
                        If Ds.Tables.Contains("HorasExtras") AndAlso Ds.Tables.Contains("HorasExtra") AndAlso Ds.Tables("HorasExtra").Rows.Count > 0 Then

                            ' The "HorasExtras" table only has to exist. The values are read from
                            ' every row of "HorasExtra", and all of them go into the single
                            ' HorasExtraEntity list.
                            .HorasExtraEntity = New List(Of HoraExtraEntity)

                            For Each _row As DataRow In Ds.Tables("HorasExtra").Rows

                                Dim _Horasextra As New HoraExtraEntity

                                If Ds.Tables("HorasExtra").Columns.Contains("Dias") Then _Horasextra.Dias = _row.Item("Dias")
                                If Ds.Tables("HorasExtra").Columns.Contains("HorasExtra") Then _Horasextra.HorasExtra = _row.Item("HorasExtra")
                                If Ds.Tables("HorasExtra").Columns.Contains("ImportePagado") Then _Horasextra.ImportePagado = _row.Item("ImportePagado")
                                If Ds.Tables("HorasExtra").Columns.Contains("TipoHoras") Then _Horasextra.TipoHoras = _row.Item("TipoHoras")

                                .HorasExtraEntity.Add(_Horasextra)

                            Next

                        End If

                        'Incapacidades
                        'En incapacidades el nodo Incapacidades puede venir 0 o n veces, incapacidad solo puede venir hasta 1 vez.
                        If Ds.Tables.Contains("Incapacidades") AndAlso Ds.Tables.Contains("Incapacidad") AndAlso Ds.Tables("Incapacidad").Rows.Count > 0 Then

                            ' This works like the overtime section: "Incapacidades" must be
                            ' present, and each "Incapacidad" row becomes one IncapacidadEntity.
                            .IncapacidadEntity = New List(Of IncapacidadEntity)

                            For Each _row As DataRow In Ds.Tables("Incapacidad").Rows
                                Dim _incapacidad As New IncapacidadEntity

                                If Ds.Tables("Incapacidad").Columns.Contains("Descuento") Then _incapacidad.Descuento = _row.Item("Descuento")
                                If Ds.Tables("Incapacidad").Columns.Contains("DiasIncapacidad") Then _incapacidad.DiasIncapacidad = _row.Item("DiasIncapacidad")
                                If Ds.Tables("Incapacidad").Columns.Contains("TipoIncapacidad") Then _incapacidad.TipoIncapacidad = _row.Item("TipoIncapacidad")

                                .IncapacidadEntity.Add(_incapacidad)
                            Next

                        End If

                        'Percepciones
                        If Ds.Tables.Contains("Percepciones") AndAlso Ds.Tables.Contains("Percepcion") AndAlso Ds.Tables("Percepcion").Rows.Count > 0 Then

                            ' This section is built only when both "Percepciones" and "Percepcion"
                            ' exist and "Percepcion" has rows. If it is skipped,
                            ' PercepcionesEntity keeps the value the NominaEntity constructor gave
                            ' it.
                            .PercepcionesEntity = New PercepcionesEntity

                            ' The totals come from Rows(0) of "Percepciones", mirroring how the
                            ' deduction totals are read.
                            If Ds.Tables("Percepciones").Columns.Contains("TotalExento") Then .PercepcionesEntity.TotalExento = Ds.Tables("Percepciones").Rows(0).Item("TotalExento")
                            If Ds.Tables("Percepciones").Columns.Contains("TotalGravado") Then .PercepcionesEntity.TotalGravado = Ds.Tables("Percepciones").Rows(0).Item("TotalGravado")

                            For Each _row As DataRow In Ds.Tables("Percepcion").Rows

                                Dim _percepcion As New PercepcionEntity

                                If Ds.Tables("Percepcion").Columns.Contains("Clave") Then _percepcion.Clave = _row.Item("Clave")
                                If Ds.Tables("Percepcion").Columns.Contains("Concepto") Then _percepcion.Concepto = _row.Item("Concepto")
                                If Ds.Tables("Percepcion").Columns.Contains("ImporteExento") Then _percepcion.ImporteExento = _row.Item("ImporteExento")
                                If Ds.Tables("Percepcion").Columns.Contains("ImporteGravado") Then _percepcion.ImporteGravado = _row.Item("ImporteGravado")
                                If Ds.Tables("Percepcion").Columns.Contains("TipoPercepcion") Then _percepcion.TipoPercepcion = _row.Item("TipoPercepcion")

                                ' Unlike the deduction list, PersepcionEntity is not assigned in
                                ' this method. The Add goes to whatever list the new
                                ' PercepcionesEntity already holds.
                                .PercepcionesEntity.PersepcionEntity.Add(_percepcion)

                            Next

                        End If

                    End With

                    ' This is the only successful exit. It is reached only when the "Nomina" table
                    ' has at least one row.
                    Return _nomina

                End If
            End If
            ' Reached when Ds is Nothing, or when it has no "Nomina" table, or that table has no
            ' rows.
            Throw New Exception("El archivo no tiene informacion relacionada con el complemento Nomina.")
        Catch ex As Exception
            ' Every failure, including the two thrown in this method, is rethrown as a plain
            ' Exception whose message has the stack trace appended. The original exception type is
            ' not kept and no InnerException is set.
            Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Function

#End Region

#Region " Homologacion de v3_2 y v3_3 "

    ''' <summary>
    ''' Throws when FileName is null or empty. Otherwise the file is read into a new DataSet and
    ''' passed, together with Comprobante, to the overload that takes a DataSet.
    ''' </summary>
    Private Function CreateNomina12Object(ByVal FileName As String, Comprobante As cfdv3_2.Comprobante) As Nomina12.NominaEntity
        Try
            Dim _nomina As New Nomina12.NominaEntity

            If Not String.IsNullOrEmpty(FileName) Then
                Dim _xmlds As New DataSet
                ' ReadXml infers the schema from the file. Each element that has child elements or
                ' attributes becomes its own table, linked to its parent by a relation.
                _xmlds.ReadXml(FileName)
                Return CreateNomina12Object(_xmlds, Comprobante)
            Else : Throw New Exception("No pude obtener acceso a la ruta del xml.")
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Same flow as the single-object version, but it delegates to the DataSet overload that
    ''' returns a list of Nomina12.NominaEntity.
    ''' </summary>
    Private Function CreateNomina12Object_List(ByVal FileName As String, Comprobante As cfdv3_2.Comprobante) As List(Of Nomina12.NominaEntity)
        Try
            If Not String.IsNullOrEmpty(FileName) Then
                Dim _xmlds As New DataSet
                _xmlds.ReadXml(FileName)
                Return CreateNomina12Object_List(_xmlds, Comprobante)
            Else : Throw New Exception("No pude obtener acceso a la ruta del xml.")
            End If
        Catch ex As Exception
            ' Each wrapping level appends its own stack trace to the message. A failure raised
            ' inside a delegated call that also wraps ends up carrying more than one trace.
            Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' This public entry point passes FileName straight through and adds no exception wrapping of
    ''' its own.
    ''' </summary>
    Public Function GetNominaObject3_3(ByVal FileName As String) As NominaEntity
        Return CreateNominaObject3_3(FileName)
    End Function

    ''' <summary>
    ''' Returns Nothing when the entity yields no rows at all. Callers have to check for Nothing
    ''' before using the result.
    ''' </summary>
    Public Function GetNominaBookDataSet3_3(ByVal FileName As String, ByVal Comprobante As cfdv3_3.Comprobante, ByVal UUID As String) As CIBAL.CLS_BookDataset

        Try

            ' The book dataset is tied to this instance's BookName and m_ConnectionString. Only
            ' its HeaderTable is filled below.
            Dim _bookdataset As New CIBAL.CLS_BookDataset(Me.BookName, "1>2", Nothing, m_ConnectionString)
            Dim _nomina As NominaEntity = CreateNominaObject3_3(FileName)

            ' Rows are appended in a fixed order: deductions, then perceptions, then overtime,
            ' then disabilities. For example, 2 deductions, 3 perceptions, no overtime and 1
            ' disability give 6 rows, tagged D, D, P, P, P, I.
            If _nomina.DeduccionesEntity IsNot Nothing AndAlso _nomina.DeduccionesEntity.DeduccionEntity.Count > 0 Then

                For Each _Deduccion As DeduccionEntity In _nomina.DeduccionesEntity.DeduccionEntity

                    Dim _row1 As DataRow = _bookdataset.HeaderTable.NewRow()
                    ' FillRowInfo3_3 is given a fresh HeaderTable row together with the
                    ' comprobante, the entity and the UUID. The row it returns is the one used.
                    ' The deduction fields set after it replace anything it put in those same
                    ' columns.
                    _row1 = FillRowInfo3_3(Comprobante, _nomina, _bookdataset.HeaderTable.NewRow(), UUID)
                    ' "D" marks a deduction row. Deductions and perceptions share the
                    ' TipoPercepcion_Deduccion, Concepto, Clave and importe columns, so
                    ' TipoMovimiento is the only way to tell them apart.
                    _row1.Item(FieldName.TipoMovimiento) = "D"
                    _row1.Item(FieldName.TipoPercepcion_Deduccion) = _Deduccion.TipoDeduccion
                    _row1.Item(FieldName.Concepto) = _Deduccion.Concepto
                    _row1.Item(FieldName.Clave) = _Deduccion.Clave
                    _row1.Item(FieldName.ImporteExento) = _Deduccion.ImporteExento
                    _row1.Item(FieldName.ImporteGravado) = _Deduccion.ImporteGravado
                    _row1.Item(FieldName.Procesado) = 1
                    _bookdataset.HeaderTable.Rows.Add(_row1)

                Next

            End If

            ' Perceptions use the same columns as deductions, with TipoMovimiento set to "P" and
            ' Procesado set to 1.
            If _nomina.PercepcionesEntity IsNot Nothing AndAlso _nomina.PercepcionesEntity.PersepcionEntity.Count > 0 Then

                For Each _Percepcion As PercepcionEntity In _nomina.PercepcionesEntity.PersepcionEntity

                    Dim _row1 As DataRow = _bookdataset.HeaderTable.NewRow()
                    _row1 = FillRowInfo3_3(Comprobante, _nomina, _bookdataset.HeaderTable.NewRow(), UUID)
                    _row1.Item(FieldName.TipoMovimiento) = "P"
                    _row1.Item(FieldName.TipoPercepcion_Deduccion) = _Percepcion.TipoPercepcion
                    _row1.Item(FieldName.Concepto) = _Percepcion.Concepto
                    _row1.Item(FieldName.Clave) = _Percepcion.Clave
                    _row1.Item(FieldName.ImporteExento) = _Percepcion.ImporteExento
                    _row1.Item(FieldName.ImporteGravado) = _Percepcion.ImporteGravado
                    _row1.Item(FieldName.Procesado) = 1
                    _bookdataset.HeaderTable.Rows.Add(_row1)

                Next

            End If

            ' Overtime rows are tagged "H". They fill the overtime columns (days, hours, amount
            ' paid, type) instead of the concept and importe columns.
            If _nomina.HorasExtraEntity IsNot Nothing AndAlso _nomina.HorasExtraEntity.Count > 0 Then
                For Each _Hora As HoraExtraEntity In _nomina.HorasExtraEntity
                    Dim _row1 As DataRow = _bookdataset.HeaderTable.NewRow()
                    _row1 = FillRowInfo3_3(Comprobante, _nomina, _bookdataset.HeaderTable.NewRow(), UUID)
                    _row1.Item(FieldName.TipoMovimiento) = "H"
                    _row1.Item(FieldName.DiasHorasExtra) = _Hora.Dias
                    _row1.Item(FieldName.HorasExtra) = _Hora.HorasExtra
                    _row1.Item(FieldName.ImportePagadoHorasExtra) = _Hora.ImportePagado
                    _row1.Item(FieldName.TipoHorasExtra) = _Hora.TipoHoras
                    _row1.Item(FieldName.Procesado) = 1
                    _bookdataset.HeaderTable.Rows.Add(_row1)
                Next
            End If

            ' Disability rows are tagged "I" and fill the discount, days and type columns for the
            ' disability.
            If _nomina.IncapacidadEntity IsNot Nothing AndAlso _nomina.IncapacidadEntity.Count > 0 Then
                For Each _Incapacidad As IncapacidadEntity In _nomina.IncapacidadEntity
                    Dim _row1 As DataRow = _bookdataset.HeaderTable.NewRow()
                    _row1 = FillRowInfo3_3(Comprobante, _nomina, _bookdataset.HeaderTable.NewRow(), UUID)
                    _row1.Item(FieldName.TipoMovimiento) = "I"
                    _row1.Item(FieldName.DescuentoIncapacidad) = _Incapacidad.Descuento
                    _row1.Item(FieldName.DiasIncapacidad) = _Incapacidad.DiasIncapacidad
                    _row1.Item(FieldName.TipoIncapacidad) = _Incapacidad.TipoIncapacidad
                    _row1.Item(FieldName.Procesado) = 1
                    _bookdataset.HeaderTable.Rows.Add(_row1)
                Next
            End If

            ' The dataset is returned only when at least one movement row was added. An entity
            ' with no deductions, perceptions, overtime or disabilities leads to the Nothing
            ' below.
            If _bookdataset IsNot Nothing AndAlso _bookdataset.HeaderTable.Rows.Count > 0 Then
                Return _bookdataset
            End If

            Return Nothing

        Catch ex As Exception
            ' Unlike the other methods, this rethrow keeps only the message and drops the stack
            ' trace and the original exception type.
            Throw New Exception(ex.Message)
        End Try

    End Function

#End Region

End Class
End Namespace
