' Turns payroll data read from CFDI XML files into CFDLib payroll entities and into a flat book
' dataset for storage. CreateNominaObject copies values from the DataSet tables that ReadXml
' infers from element names (Nomina, Deducciones/Deduccion, HorasExtras/HorasExtra,
' Incapacidades/Incapacidad, Percepciones/Percepcion) into a NominaEntity and its child lists. The
' Nomina12 helpers load an XML path into a DataSet and pass it, with the Comprobante, to the
' DataSet-based overloads. GetNominaBookDataSet3_3 takes the entity from CreateNominaObject3_3 and
' writes one header row per deduction, perception, overtime entry and incapacity, each first
' filled with shared data by FillRowInfo3_3. Errors are caught and rethrown as plain exceptions
' whose message carries the text of the original error.
Imports System.Data.OleDb
Imports System.Data
Imports System.Data.SqlClient

Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports System.Xml.Serialization
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_ReciboInfo
Imports CFDLib


Namespace Business
Partial Public Class CLS_ReciboBAL

    ''' <summary>
    ''' Fills a NominaEntity from an already loaded DataSet. Each attribute is copied only when its
    ''' column exists, so a missing column leaves that property at the entity's default instead of
    ''' raising an error. Child sections are built only when their tables exist and have rows.
    ''' </summary>
    Private Function CreateNominaObject(ByVal Ds As DataSet) As CFDLib.Entities.NominaEntity
        Try

            Dim Nomina As New CFDLib.Entities.NominaEntity

            ' A null DataSet, a missing Nomina table or an empty Nomina table all skip the mapping
            ' and reach the exception in the Else branch, so the caller never receives an empty
            ' entity.
            If Ds IsNot Nothing AndAlso Ds.Tables.Contains("Nomina") AndAlso Ds.Tables("Nomina").Rows.Count > 0 Then
                With Nomina
                    'Para la nueva version de la nomina se requiere generar nodo deducciones
                    'Atributos

                    If Ds.Tables("Nomina").Columns.Contains("Antiguedad") Then
                        ' Header attributes are always read from the first row; any further rows
                        ' in the Nomina table are ignored. Values are assigned as Object, so
                        ' conversion to the property type happens at assignment time.
                        .Antiguedad = Ds.Tables("Nomina").Rows(0)("Antiguedad")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("Banco") Then
                        .Banco = Ds.Tables("Nomina").Rows(0)("Banco")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("Clabe") Then
                        .Clabe = Ds.Tables("Nomina").Rows(0)("Clabe")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("Curp") Then
                        .Curp = Ds.Tables("Nomina").Rows(0)("Curp")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("Departamento") Then
                        .Departamento = Ds.Tables("Nomina").Rows(0)("Departamento")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("FechaFinalPago") Then
                        .FechaFinalPago = Ds.Tables("Nomina").Rows(0)("FechaFinalPago")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("FechaInicialPago") Then
                        .FechaInicialPago = Ds.Tables("Nomina").Rows(0)("FechaInicialPago")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("FechaInicioRelLaboral") Then
                        .FechaInicioRelLaboral = Ds.Tables("Nomina").Rows(0)("FechaInicioRelLaboral")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("FechaPago") Then
                        .FechaPago = Ds.Tables("Nomina").Rows(0)("FechaPago")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("NumDiasPagados") Then
                        .NumDiasPagados = Ds.Tables("Nomina").Rows(0)("NumDiasPagados")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("NumEmpleado") Then
                        .NumEmpleado = Ds.Tables("Nomina").Rows(0)("NumEmpleado")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("NumSeguridadSocial") Then
                        .NumSeguridadSocial = Ds.Tables("Nomina").Rows(0)("NumSeguridadSocial")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("PeriodicidadPago") Then
                        .PeriodicidadPago = Ds.Tables("Nomina").Rows(0)("PeriodicidadPago")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("Puesto") Then
                        .Puesto = Ds.Tables("Nomina").Rows(0)("Puesto")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("RegistroPatronal") Then
                        .RegistroPatronal = Ds.Tables("Nomina").Rows(0)("RegistroPatronal")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("RiesgoPuesto") Then
                        .RiesgoPuesto = Ds.Tables("Nomina").Rows(0)("RiesgoPuesto")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("SalarioBaseCotApor") Then
                        ' The column is looked up as SalarioBaseCotApor while the entity property
                        ' is SalarioBaseCotApoor; renaming either side alone breaks this mapping.
                        .SalarioBaseCotApoor = Ds.Tables("Nomina").Rows(0)("SalarioBaseCotApor")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("SalarioDiarioIntegrado") Then
                        .SalarioDiarioIntegrado = Ds.Tables("Nomina").Rows(0)("SalarioDiarioIntegrado")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("TipoContrato") Then
                        .TipoContrato = Ds.Tables("Nomina").Rows(0)("TipoContrato")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("TipoJornada") Then
                        .TipoJornada = Ds.Tables("Nomina").Rows(0)("TipoJornada")
                    End If
                    If Ds.Tables("Nomina").Columns.Contains("TipoRegimen") Then
                        .TipoRegimen = Ds.Tables("Nomina").Rows(0)("TipoRegimen")
                    End If

                    'Deduccion 
                    If Ds.Tables.Contains("Deducciones") AndAlso Ds.Tables("Deducciones").Rows.Count > 0 Then
                        ' The deductions node exists on the entity only when the Deducciones table
                        ' has at least one row; otherwise DeduccionesEntity keeps its default
                        ' value.
                        .DeduccionesEntity = New CFDLib.Entities.DeduccionesEntity
                        If Ds.Tables("Deducciones").Columns.Contains("TotalExento") Then
                            ' Totals come from the first Deducciones row, in the same way as the
                            ' Nomina attributes.
                            .DeduccionesEntity.TotalExento = Ds.Tables("Deducciones").Rows(0)("TotalExento")
                        End If

                        If Ds.Tables("Deducciones").Columns.Contains("TotalGravado") Then
                            .DeduccionesEntity.TotalGravado = Ds.Tables("Deducciones").Rows(0)("TotalGravado")
                        End If

                        ' A Deducciones node with no Deduccion rows is an error here, unlike the
                        ' overtime, incapacity and perception sections, which are silently skipped
                        ' when they are empty.
                        If Ds.Tables.Contains("Deduccion") AndAlso Ds.Tables("Deduccion").Rows.Count > 0 Then
                            .DeduccionesEntity.DeduccionEntity = New List(Of CFDLib.Entities.DeduccionEntity)
                            ' One DeduccionEntity is created per Deduccion row, in table order,
                            ' and appended to the list created just above.
                            For Each TmpDeduccionRow As DataRow In Ds.Tables("Deduccion").Rows
                                Dim TmpDeduccion As New CFDLib.Entities.DeduccionEntity
                                If Ds.Tables("Deduccion").Columns.Contains("Clave") Then
                                    TmpDeduccion.Clave = TmpDeduccionRow("Clave")
                                End If
                                If Ds.Tables("Deduccion").Columns.Contains("Concepto") Then
                                    TmpDeduccion.Concepto = TmpDeduccionRow("Concepto")
                                End If
                                If Ds.Tables("Deduccion").Columns.Contains("ImporteExento") Then
                                    TmpDeduccion.ImporteExento = TmpDeduccionRow("ImporteExento")
                                End If
                                If Ds.Tables("Deduccion").Columns.Contains("ImporteGravado") Then
                                    TmpDeduccion.ImporteGravado = TmpDeduccionRow("ImporteGravado")
                                End If
                                If Ds.Tables("Deduccion").Columns.Contains("TipoDeduccion") Then
                                    TmpDeduccion.TipoDeduccion = TmpDeduccionRow("TipoDeduccion")
                                End If
                                .DeduccionesEntity.DeduccionEntity.Add(TmpDeduccion)
                            Next
                        Else
                            ' This is thrown inside the Try, so the caller sees this text with a
                            ' line break and the stack trace appended by the Catch below.
                            Throw New Exception("Este archivo no tiene nodo deduccion.")
                        End If
                    End If

                    'HorasExtras 
                    If Ds.Tables.Contains("HorasExtras") Then
                        ' Overtime entries are read only when both the HorasExtras container table
                        ' and the HorasExtra item table exist and the item table has rows;
                        ' otherwise HorasExtraEntity is never assigned.
                        If Ds.Tables.Contains("HorasExtra") Then
                            If Ds.Tables("HorasExtra").Rows.Count > 0 Then
                                .HorasExtraEntity = New List(Of CFDLib.Entities.HoraExtraEntity)
                                ' Each HorasExtra row becomes one HoraExtraEntity. Columns missing
                                ' from the table leave the matching property at its default.
                                For Each TmpHoraExtraRow As DataRow In Ds.Tables("HorasExtra").Rows
                                    Dim TmpHoraExtra As New CFDLib.Entities.HoraExtraEntity

                                    If Ds.Tables("HorasExtra").Columns.Contains("Dias") Then
                                        TmpHoraExtra.Dias = TmpHoraExtraRow("Dias")
                                    End If


                                    If Ds.Tables("HorasExtra").Columns.Contains("HorasExtra") Then
                                        TmpHoraExtra.HorasExtra = TmpHoraExtraRow("HorasExtra")
                                    End If

                                    If Ds.Tables("HorasExtra").Columns.Contains("ImportePagado") Then
                                        TmpHoraExtra.ImportePagado = TmpHoraExtraRow("ImportePagado")
                                    End If

                                    If Ds.Tables("HorasExtra").Columns.Contains("TipoHoras") Then
                                        TmpHoraExtra.TipoHoras = TmpHoraExtraRow("TipoHoras")
                                    End If

                                    .HorasExtraEntity.Add(TmpHoraExtra)
                                Next
                            End If
                        End If
                    End If

                    'Incapacidades
                    If Ds.Tables.Contains("Incapacidades") Then
                        ' Same rule as overtime: both the Incapacidades and Incapacidad tables
                        ' must exist and Incapacidad must have rows before any list is created.
                        If Ds.Tables.Contains("Incapacidad") Then
                            If Ds.Tables("Incapacidad").Rows.Count > 0 Then
                                .IncapacidadEntity = New List(Of CFDLib.Entities.IncapacidadEntity)
                                For Each TmpIncapacidadRow As DataRow In Ds.Tables("Incapacidad").Rows
                                    Dim TmpIncapacidad As New CFDLib.Entities.IncapacidadEntity
                                    If Ds.Tables("Incapacidad").Columns.Contains("Descuento") Then
                                        TmpIncapacidad.Descuento = TmpIncapacidadRow("Descuento")
                                    End If

                                    If Ds.Tables("Incapacidad").Columns.Contains("DiasIncapacidad") Then
                                        TmpIncapacidad.DiasIncapacidad = TmpIncapacidadRow("DiasIncapacidad")
                                    End If

                                    If Ds.Tables("Incapacidad").Columns.Contains("TipoIncapacidad") Then
                                        TmpIncapacidad.TipoIncapacidad = TmpIncapacidadRow("TipoIncapacidad")
                                    End If
                                    .IncapacidadEntity.Add(TmpIncapacidad)
                                Next
                            End If
                        End If
                    End If

                    'percepciones
                    If Ds.Tables.Contains("Percepciones") Then
                        ' The PercepcionesEntity, including its totals, is created only when
                        ' Percepcion rows exist. A Percepciones table with totals but no
                        ' Percepcion rows therefore produces no perceptions node at all.
                        If Ds.Tables.Contains("Percepcion") Then
                            If Ds.Tables("Percepcion").Rows.Count > 0 Then
                                .PercepcionesEntity = New CFDLib.Entities.PercepcionesEntity
                                'Totales
                                If Ds.Tables("Percepciones").Columns.Contains("TotalExento") Then
                                    ' Totals are read from the first Percepciones row, while the
                                    ' items below come from every Percepcion row.
                                    .PercepcionesEntity.TotalExento = Ds.Tables("Percepciones").Rows(0)("TotalExento")
                                End If
                                If Ds.Tables("Percepciones").Columns.Contains("TotalGravado") Then
                                    .PercepcionesEntity.TotalGravado = Ds.Tables("Percepciones").Rows(0)("TotalGravado")
                                End If
                                For Each TERm As DataRow In Ds.Tables("Percepcion").Rows
                                    Dim Similar As New CFDLib.Entities.PercepcionEntity

                                    If Ds.Tables("Percepcion").Columns.Contains("Clave") Then
                                        Similar.Clave = TERm("Clave")
                                    End If
                                    If Ds.Tables("Percepcion").Columns.Contains("Concepto") Then
                                        Similar.Concepto = TERm("Concepto")
                                    End If
                                    If Ds.Tables("Percepcion").Columns.Contains("ImporteExento") Then
                                        Similar.ImporteExento = TERm("ImporteExento")
                                    End If
                                    If Ds.Tables("Percepcion").Columns.Contains("ImporteGravado") Then
                                        Similar.ImporteGravado = TERm("ImporteGravado")
                                    End If
                                    If Ds.Tables("Percepcion").Columns.Contains("TipoPercepcion") Then
                                        Similar.TipoPercepcion = TERm("TipoPercepcion")
                                    End If

                                    ' Items are appended to the PersepcionEntity list exposed by
                                    ' the new PercepcionesEntity; this method does not create that
                                    ' list itself.
                                    .PercepcionesEntity.PersepcionEntity.Add(Similar)
                                Next
                            End If
                        End If
                    End If
                End With
                ' Reached only on the success path; every child section that was absent stays at
                ' its default value.
                Return Nomina
            Else
                Throw New Exception("El archivo no tiene informacion relacionada con el complemento Nomina.")
            End If

        Catch ex As Exception
            ' Every failure, including the exceptions thrown above, is rewrapped as a plain
            ' Exception whose message is the original message, a CRLF, then the original stack
            ' trace. The original exception type is lost.
            Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Function
    ''' <summary>
    ''' Loads the XML at FileName into a new DataSet and passes it to the overload that takes a
    ''' DataSet and the Comprobante.
    ''' </summary>
    Private Function CreateNomina12Object(ByVal FileName As String, ByVal Comprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante) As CFDLib.Entities.Complementos.Nomina12.NominaEntity
        Try
            ' The new instance is only an initial value; on success it is replaced by the
            ' overload's result.
            Dim Retorno As New CFDLib.Entities.Complementos.Nomina12.NominaEntity

            If Not String.IsNullOrEmpty(FileName) Then
                Dim Ds As New DataSet
                ' ReadXml infers one table per repeated or nested element name, which produces the
                ' table names the DataSet-based builders look up.
                Ds.ReadXml(FileName)
                Retorno = CreateNomina12Object(Ds, Comprobante)
            Else
                ' A null or empty path is rejected before any file access. This text also passes
                ' through the Catch below and gains a stack trace.
                Throw New Exception("No pude obtener acceso a la ruta del xml.")
            End If

            Return Retorno
        Catch ex As Exception
            ' When the inner overload has already wrapped its own error this way, the message
            ' gains a second stack trace: each wrapping layer appends one.
            Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Function
    ''' <summary>
    ''' List variant of the loader above: reads the file into a DataSet and returns whatever the
    ''' list overload builds from it, rewrapping errors in the same way.
    ''' </summary>
    Private Function CreateNomina12Object_List(ByVal FileName As String, ByVal Comprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante) As List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
        Try
            If Not String.IsNullOrEmpty(FileName) Then
                Dim Ds As New DataSet
                Ds.ReadXml(FileName)
                Return CreateNomina12Object_List(Ds, Comprobante)
            Else
                Throw New Exception("No pude obtener acceso a la ruta del xml.")
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Function

    'Para Nomina 3.3
#Region "Nomina 3.3"

    ''' <summary>
    ''' Public entry point that forwards straight to CreateNominaObject3_3 and adds no error
    ''' handling of its own.
    ''' </summary>
    Public Function GetNominaObject3_3(ByVal FileName As String) As CFDLib.Entities.NominaEntity
        Return CreateNominaObject3_3(FileName)
    End Function

    ''' <summary>
    ''' Flattens one payroll file into rows of a CLS_BookDataset header table. Each row carries the
    ''' shared data from FillRowInfo3_3 plus a movement type and the fields of one item. Rows are
    ''' added in a fixed order: all deductions, then perceptions, then overtime, then incapacities.
    ''' Returns Nothing when no row was produced.
    ''' </summary>
    Public Function GetNominaBookDataSet3_3(ByVal FileName As String, ByVal Comprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante, ByVal UUID As String) As CLS_BookDataset
        Try
            Dim Retorno As New CLS_BookDataset(BookName, "1>2", Nothing, m_ConnectionString)
            ' The whole payroll file is parsed before any row is written, so a parse failure ends
            ' the method with no partial dataset.
            Dim TmpNomina As CFDLib.Entities.NominaEntity = CreateNominaObject3_3(FileName)

            'Deducciones
            If TmpNomina.DeduccionesEntity IsNot Nothing AndAlso TmpNomina.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                ' One header row is written per deduction item; the section is skipped when
                ' DeduccionesEntity is null or its list is empty.
                For Each TmpDeduccion As CFDLib.Entities.DeduccionEntity In TmpNomina.DeduccionesEntity.DeduccionEntity
                    Dim TmpRow As DataRow = Retorno.HeaderTable.NewRow()
                    ' FillRowInfo3_3 receives a fresh row from the header table together with the
                    ' Comprobante, the payroll entity and the UUID. The row it returns is the one
                    ' that is filled in and added.
                    TmpRow = FillRowInfo3_3(Comprobante, TmpNomina, Retorno.HeaderTable.NewRow(), UUID)

                    TmpRow(FieldName.TipoMovimiento) = "D"
                    TmpRow(FieldName.TipoPercepcion_Deduccion) = TmpDeduccion.TipoDeduccion
                    TmpRow(FieldName.Concepto) = TmpDeduccion.Concepto
                    TmpRow(FieldName.Clave) = TmpDeduccion.Clave
                    TmpRow(FieldName.ImporteExento) = TmpDeduccion.ImporteExento
                    TmpRow(FieldName.ImporteGravado) = TmpDeduccion.ImporteGravado
                    ' Each generated row is flagged with Procesado set to 1 before it is added.
                    TmpRow(FieldName.Procesado) = 1
                    Retorno.HeaderTable.Rows.Add(TmpRow)
                Next
            End If
            'Percepciones
            If TmpNomina.PercepcionesEntity IsNot Nothing AndAlso TmpNomina.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                ' Perception rows reuse the same columns as deductions: TipoPercepcion_Deduccion
                ' holds the perception type here and the deduction type in D rows.
                For Each TmpPercepcion As CFDLib.Entities.PercepcionEntity In TmpNomina.PercepcionesEntity.PersepcionEntity
                    Dim TmpRow As DataRow = Retorno.HeaderTable.NewRow()
                    TmpRow = FillRowInfo3_3(Comprobante, TmpNomina, Retorno.HeaderTable.NewRow(), UUID)

                    TmpRow(FieldName.TipoMovimiento) = "P"
                    TmpRow(FieldName.TipoPercepcion_Deduccion) = TmpPercepcion.TipoPercepcion
                    TmpRow(FieldName.Concepto) = TmpPercepcion.Concepto
                    TmpRow(FieldName.Clave) = TmpPercepcion.Clave
                    TmpRow(FieldName.ImporteExento) = TmpPercepcion.ImporteExento
                    TmpRow(FieldName.ImporteGravado) = TmpPercepcion.ImporteGravado
                    TmpRow(FieldName.Procesado) = 1
                    Retorno.HeaderTable.Rows.Add(TmpRow)
                Next
            End If

            ' Overtime rows fill the overtime columns instead of the concept and amount columns.
            ' The list may be null when the source had no HorasExtra rows, hence the null check.
            If TmpNomina.HorasExtraEntity IsNot Nothing AndAlso TmpNomina.HorasExtraEntity.Count > 0 Then
                For Each TmpHoraExtra As CFDLib.Entities.HoraExtraEntity In TmpNomina.HorasExtraEntity
                    Dim TmpRow As DataRow = Retorno.HeaderTable.NewRow()

                    TmpRow = FillRowInfo3_3(Comprobante, TmpNomina, Retorno.HeaderTable.NewRow(), UUID)
                    ' Fields not set here, such as Concepto or ImporteExento, keep whatever
                    ' FillRowInfo3_3 or the table defaults left in them.
                    TmpRow(FieldName.TipoMovimiento) = "H"
                    TmpRow(FieldName.DiasHorasExtra) = TmpHoraExtra.Dias
                    TmpRow(FieldName.HorasExtra) = TmpHoraExtra.HorasExtra
                    TmpRow(FieldName.ImportePagadoHorasExtra) = TmpHoraExtra.ImportePagado
                    TmpRow(FieldName.TipoHorasExtra) = TmpHoraExtra.TipoHoras

                    TmpRow(FieldName.Procesado) = 1
                    Retorno.HeaderTable.Rows.Add(TmpRow)
                Next
            End If

            If TmpNomina.IncapacidadEntity IsNot Nothing AndAlso TmpNomina.IncapacidadEntity.Count > 0 Then
                For Each TmpIncapacidad As CFDLib.Entities.IncapacidadEntity In TmpNomina.IncapacidadEntity
                    Dim TmpRow As DataRow = Retorno.HeaderTable.NewRow()
                    TmpRow = FillRowInfo3_3(Comprobante, TmpNomina, Retorno.HeaderTable.NewRow(), UUID)
                    TmpRow(FieldName.TipoMovimiento) = "I"

                    TmpRow(FieldName.DescuentoIncapacidad) = TmpIncapacidad.Descuento
                    TmpRow(FieldName.DiasIncapacidad) = TmpIncapacidad.DiasIncapacidad
                    TmpRow(FieldName.TipoIncapacidad) = TmpIncapacidad.TipoIncapacidad
                    TmpRow(FieldName.Procesado) = 1
                    Retorno.HeaderTable.Rows.Add(TmpRow)
                Next
            End If
            ' Example: a file with 2 deductions, 3 perceptions and no overtime or incapacities
            ' yields 5 rows, 2 marked D followed by 3 marked P. A file with none of the four
            ' sections yields 0 rows and falls through to Return Nothing.
            If Retorno IsNot Nothing AndAlso Retorno.HeaderTable.Rows.Count > 0 Then Return Retorno
        Catch ex As Exception
            ' Unlike the other methods in this class, only the message is kept here; no stack
            ' trace is appended.
            Throw New Exception(ex.Message)
        End Try
        ' Reached only when the header table ended up empty, so callers must handle a Nothing
        ' result as well as exceptions.
        Return Nothing
    End Function
#End Region
End Class
End Namespace
