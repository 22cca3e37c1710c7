' Turns the payroll (Nomina) complement of an XML document into a NominaEntity graph. The public
' overload reads a file path into a DataSet with ReadXml, and the private overload takes an
' already loaded DataSet. Both run the same mapping: header attributes come from the first Nomina
' row, and the Deducciones, HorasExtra, Incapacidad and Percepciones parts are built from their
' inferred tables. Each attribute is copied only when its column exists, so missing attributes
' leave entity defaults. Any failure, including the method's own validation errors, comes out as a
' new plain Exception whose message carries the original message and stack trace.
Imports System.Web.Mail
Imports System.Xml
Imports PROCNASA

Imports CFDLib.Entities
Imports CFDlibSerializer
Imports CFDLib.Factories
Imports CFDLib.Connected
Imports CFDLib.Data.Creator
Imports CFDLib.Data.Connected

Namespace Business
Partial Public Class CLS_ReciboBAL

    ''' <summary>
    ''' CreaObjetoNomina
    ''' </summary>
    ''' <returns>entidades del complemento nomina</returns>
    Public Function CreateNominaObject3_3(FileName As String) As NominaEntity
        ' Loads the file and maps it in one pass. It does not call the DataSet overload, so any
        ' change to the mapping has to be made in both copies to keep them in step.
        Try
            Dim objNomina As New NominaEntity
            ' An empty or Nothing path skips loading entirely and falls to the outer Else, which
            ' raises the path access error.
            If String.IsNullOrEmpty(FileName) = False Then
                Dim Ds As New DataSet
                ' ReadXml infers a schema. Each nested or repeated element becomes a table named
                ' after the element, and its attributes become columns. That is why the code below
                ' looks tables up by element name such as Nomina, Deducciones or Deduccion. A path
                ' that cannot be opened or XML that cannot be parsed throws here and ends up in
                ' the Catch.
                Ds.ReadXml(FileName)
                ' Ds was just created, so the real gate is a Nomina table with at least one row.
                ' Only Rows(0) is read for the header. If the document holds several Nomina
                ' elements, the later ones are ignored for these attributes. Their child elements
                ' still land in the shared child tables read below.
                If Ds IsNot Nothing AndAlso Ds.Tables.Contains("Nomina") AndAlso Ds.Tables("Nomina").Rows.Count > 0 Then
                    With objNomina
                        ' Each header attribute uses the same guard. An inferred column exists
                        ' only if some Nomina element carried that attribute, and an absent column
                        ' leaves the property at whatever a new NominaEntity holds. For example, a
                        ' document without a Banco attribute never touches .Banco.
                        If Ds.Tables("Nomina").Columns.Contains("Antiguedad") Then
                            ' Row values come back as Object and are assigned without an explicit
                            ' conversion, so conversion to each property's type happens at run
                            ' time. A present column whose cell is DBNull for row 0 goes through
                            ' that same conversion.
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
                            ' The source column is SalarioBaseCotApor while the target property is
                            ' SalarioBaseCotApoor. Renaming either side must keep this pairing
                            ' intact.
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

                        ' This section is stricter than the others. Once a Deducciones row exists,
                        ' at least one Deduccion row is required, otherwise the whole call fails
                        ' rather than returning a partial entity.
                        If Ds.Tables.Contains("Deducciones") Then
                            If Ds.Tables("Deducciones").Rows.Count > 0 Then
                                .DeduccionesEntity = New DeduccionesEntity
                                With .DeduccionesEntity
                                    ' Totals come from the first Deducciones row only, matching
                                    ' how the header is read.
                                    If Ds.Tables("Deducciones").Columns.Contains("TotalExento") Then
                                        .TotalExento = Ds.Tables("Deducciones").Rows(0)("TotalExento")
                                    End If
                                    If Ds.Tables("Deducciones").Columns.Contains("TotalGravado") Then
                                        .TotalGravado = Ds.Tables("Deducciones").Rows(0)("TotalGravado")
                                    End If
                                    ' The Deduccion table holds every Deduccion element in the
                                    ' document regardless of parent, so all of them are flattened
                                    ' into one list. For example, two Deduccion elements produce a
                                    ' DeduccionEntity list of two entries in the order they were
                                    ' read.
                                    If Ds.Tables.Contains("Deduccion") AndAlso Ds.Tables("Deduccion").Rows.Count > 0 Then
                                        .DeduccionEntity = New List(Of DeduccionEntity)
                                        For Each Row As DataRow In Ds.Tables("Deduccion").Rows
                                            Dim objDeduccion As New DeduccionEntity
                                            ' Column checks run inside the loop but depend only on
                                            ' the table, so a missing column is missing for every
                                            ' row alike. An element that simply lacks an attribute
                                            ' the table has gives its row a DBNull cell.
                                            If Ds.Tables("Deduccion").Columns.Contains("Clave") Then
                                                objDeduccion.Clave = Row("Clave")
                                            End If
                                            If Ds.Tables("Deduccion").Columns.Contains("Concepto") Then
                                                objDeduccion.Concepto = Row("Concepto")
                                            End If
                                            If Ds.Tables("Deduccion").Columns.Contains("ImporteExento") Then
                                                objDeduccion.ImporteExento = Row("ImporteExento")
                                            End If
                                            If Ds.Tables("Deduccion").Columns.Contains("ImporteGravado") Then
                                                objDeduccion.ImporteGravado = Row("ImporteGravado")
                                            End If
                                            If Ds.Tables("Deduccion").Columns.Contains("TipoDeduccion") Then
                                                objDeduccion.TipoDeduccion = Row("TipoDeduccion")
                                            End If
                                            .DeduccionEntity.Add(objDeduccion)
                                        Next
                                    Else
                                        ' This message does not reach the caller unchanged,
                                        ' because the Catch below rewraps it with the stack trace
                                        ' appended.
                                        Throw New Exception("Este archivo no tiene nodo deduccion.")
                                    End If
                                End With
                            End If
                        End If
                        ' Overtime entries are read only when the HorasExtras container table and
                        ' the HorasExtra item table both exist and the item table has rows.
                        ' Otherwise HorasExtraEntity is left unassigned and no error is raised.
                        If Ds.Tables.Contains("HorasExtras") AndAlso Ds.Tables.Contains("HorasExtra") AndAlso Ds.Tables("HorasExtra").Rows.Count > 0 Then
                            .HorasExtraEntity = New List(Of HoraExtraEntity)
                            For Each Row As DataRow In Ds.Tables("HorasExtra").Rows
                                Dim objHorasExtra As New HoraExtraEntity
                                If Ds.Tables("HorasExtra").Columns.Contains("Dias") Then
                                    objHorasExtra.Dias = Row("Dias")
                                End If
                                ' Here the table and one of its columns share the name HorasExtra;
                                ' the column holds that attribute's value for each row.
                                If Ds.Tables("HorasExtra").Columns.Contains("HorasExtra") Then
                                    objHorasExtra.HorasExtra = Row("HorasExtra")
                                End If
                                If Ds.Tables("HorasExtra").Columns.Contains("ImportePagado") Then
                                    objHorasExtra.ImportePagado = Row("ImportePagado")
                                End If
                                If Ds.Tables("HorasExtra").Columns.Contains("TipoHoras") Then
                                    objHorasExtra.TipoHoras = Row("TipoHoras")
                                End If
                                .HorasExtraEntity.Add(objHorasExtra)
                            Next
                        End If
                        ' Same gate as overtime: without an Incapacidades table, Incapacidad rows
                        ' are ignored even if present, and IncapacidadEntity stays unassigned.
                        If Ds.Tables.Contains("Incapacidades") AndAlso Ds.Tables.Contains("Incapacidad") AndAlso Ds.Tables("Incapacidad").Rows.Count > 0 Then
                            .IncapacidadEntity = New List(Of IncapacidadEntity)
                            For Each Row As DataRow In Ds.Tables("Incapacidad").Rows
                                Dim objIncapacidades As New IncapacidadEntity
                                If Ds.Tables("Incapacidad").Columns.Contains("Descuento") Then
                                    objIncapacidades.Descuento = Row("Descuento")
                                End If
                                If Ds.Tables("Incapacidad").Columns.Contains("DiasIncapacidad") Then
                                    objIncapacidades.DiasIncapacidad = Row("DiasIncapacidad")
                                End If
                                If Ds.Tables("Incapacidad").Columns.Contains("TipoIncapacidad") Then
                                    objIncapacidades.TipoIncapacidad = Row("TipoIncapacidad")
                                End If
                                .IncapacidadEntity.Add(objIncapacidades)
                            Next
                        End If
                        ' Unlike Deducciones, a Percepciones table with no Percepcion rows is not
                        ' an error. The whole condition fails, PercepcionesEntity is not created,
                        ' and even its totals are skipped.
                        If Ds.Tables.Contains("Percepciones") AndAlso Ds.Tables.Contains("Percepcion") AndAlso Ds.Tables("Percepcion").Rows.Count > 0 Then
                            .PercepcionesEntity = New PercepcionesEntity
                            ' Totals are read from the first Percepciones row, the same way as the
                            ' Deducciones totals.
                            If Ds.Tables("Percepciones").Columns.Contains("TotalExento") Then
                                .PercepcionesEntity.TotalExento = Ds.Tables("Percepciones").Rows(0)("TotalExento")
                            End If
                            If Ds.Tables("Percepciones").Columns.Contains("TotalGravado") Then
                                .PercepcionesEntity.TotalGravado = Ds.Tables("Percepciones").Rows(0)("TotalGravado")
                            End If
                            For Each Row As DataRow In Ds.Tables("Percepcion").Rows
                                Dim objPercepcion As New PercepcionEntity
                                If Ds.Tables("Percepcion").Columns.Contains("Clave") Then
                                    objPercepcion.Clave = Row("Clave")
                                End If
                                If Ds.Tables("Percepcion").Columns.Contains("Concepto") Then
                                    objPercepcion.Concepto = Row("Concepto")
                                End If
                                If Ds.Tables("Percepcion").Columns.Contains("ImporteExento") Then
                                    objPercepcion.ImporteExento = Row("ImporteExento")
                                End If
                                If Ds.Tables("Percepcion").Columns.Contains("ImporteGravado") Then
                                    objPercepcion.ImporteGravado = Row("ImporteGravado")
                                End If
                                If Ds.Tables("Percepcion").Columns.Contains("TipoPercepcion") Then
                                    objPercepcion.TipoPercepcion = Row("TipoPercepcion")
                                End If
                                ' PersepcionEntity is not created in this method, so this Add
                                ' depends on New PercepcionesEntity supplying the list. By
                                ' contrast, DeduccionEntity, HorasExtraEntity and
                                ' IncapacidadEntity are created just before their loops.
                                .PercepcionesEntity.PersepcionEntity.Add(objPercepcion)
                            Next
                        End If
                    End With
                    ' Reached only when the Nomina gate passed and the Deducciones check did not
                    ' throw; all optional sections present in the file are attached by now.
                    Return objNomina
                Else
                    ' Raised when the file parsed but has no Nomina table or no Nomina rows; the
                    ' Catch rewraps it like any other error.
                    Throw New Exception("El archivo no tiene informacion relacionada con el complemento Nomina.")
                End If
            Else
                Throw New Exception("No pude obtener acceso a la ruta del xml.")
            End If
        Catch ex As Exception
            ' Every exception, including the three raised above, is replaced by a plain Exception
            ' whose message is the original message, a line break and the original stack trace.
            ' The original is not kept as InnerException, so callers can only inspect the text.
            ' Its exception type, such as a file or cast error, is lost.
            Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' CreaObjetoNomina
    ''' </summary>
    ''' <returns>entidades del complemento nomina</returns>
    Private Function CreateNominaObject3_3(ByVal Ds As DataSet) As NominaEntity
        ' Same mapping as the file overload, but for a DataSet the caller has already filled.
        ' Being Private, it is reachable only from within CLS_ReciboBAL.
        Try
            Dim objNomina As New NominaEntity
            ' Here a Nothing DataSet is possible. It is reported with the same missing-complement
            ' message as an empty Nomina table, not a separate error.
            If Ds IsNot Nothing AndAlso Ds.Tables.Contains("Nomina") AndAlso Ds.Tables("Nomina").Rows.Count > 0 Then
                With objNomina
                    ' Header attributes come from Rows(0) of Nomina under the same column guards
                    ' as the file overload, so both copies must keep identical column lists.
                    If Ds.Tables("Nomina").Columns.Contains("Antiguedad") Then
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
                        ' Same column-to-property pairing as the file overload: SalarioBaseCotApor
                        ' feeds SalarioBaseCotApoor.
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

                    If Ds.Tables.Contains("Deducciones") Then
                        If Ds.Tables("Deducciones").Rows.Count > 0 Then
                            ' The Deducciones totals are set on the new entity before the
                            ' Deduccion check. If that check throws, the whole NominaEntity is
                            ' discarded, so those totals never reach the caller.
                            .DeduccionesEntity = New DeduccionesEntity
                            With .DeduccionesEntity
                                If Ds.Tables("Deducciones").Columns.Contains("TotalExento") Then
                                    .TotalExento = Ds.Tables("Deducciones").Rows(0)("TotalExento")
                                End If
                                If Ds.Tables("Deducciones").Columns.Contains("TotalGravado") Then
                                    .TotalGravado = Ds.Tables("Deducciones").Rows(0)("TotalGravado")
                                End If
                                ' For a caller-built DataSet, the Deduccion table must hold at
                                ' least one row whenever Deducciones has rows, or the call fails.
                                If Ds.Tables.Contains("Deduccion") AndAlso Ds.Tables("Deduccion").Rows.Count > 0 Then
                                    .DeduccionEntity = New List(Of DeduccionEntity)
                                    For Each Row As DataRow In Ds.Tables("Deduccion").Rows
                                        Dim objDeduccion As New DeduccionEntity
                                        If Ds.Tables("Deduccion").Columns.Contains("Clave") Then
                                            objDeduccion.Clave = Row("Clave")
                                        End If
                                        If Ds.Tables("Deduccion").Columns.Contains("Concepto") Then
                                            objDeduccion.Concepto = Row("Concepto")
                                        End If
                                        If Ds.Tables("Deduccion").Columns.Contains("ImporteExento") Then
                                            objDeduccion.ImporteExento = Row("ImporteExento")
                                        End If
                                        If Ds.Tables("Deduccion").Columns.Contains("ImporteGravado") Then
                                            objDeduccion.ImporteGravado = Row("ImporteGravado")
                                        End If
                                        If Ds.Tables("Deduccion").Columns.Contains("TipoDeduccion") Then
                                            objDeduccion.TipoDeduccion = Row("TipoDeduccion")
                                        End If
                                        .DeduccionEntity.Add(objDeduccion)
                                    Next
                                Else
                                    Throw New Exception("Este archivo no tiene nodo deduccion.")
                                End If
                            End With
                        End If
                    End If
                    ' A DataSet with HorasExtra rows but no HorasExtras table yields no overtime
                    ' entries; both table names must be present.
                    If Ds.Tables.Contains("HorasExtras") AndAlso Ds.Tables.Contains("HorasExtra") AndAlso Ds.Tables("HorasExtra").Rows.Count > 0 Then
                        .HorasExtraEntity = New List(Of HoraExtraEntity)
                        For Each Row As DataRow In Ds.Tables("HorasExtra").Rows
                            Dim objHorasExtra As New HoraExtraEntity
                            If Ds.Tables("HorasExtra").Columns.Contains("Dias") Then
                                objHorasExtra.Dias = Row("Dias")
                            End If
                            If Ds.Tables("HorasExtra").Columns.Contains("HorasExtra") Then
                                objHorasExtra.HorasExtra = Row("HorasExtra")
                            End If
                            If Ds.Tables("HorasExtra").Columns.Contains("ImportePagado") Then
                                objHorasExtra.ImportePagado = Row("ImportePagado")
                            End If
                            If Ds.Tables("HorasExtra").Columns.Contains("TipoHoras") Then
                                objHorasExtra.TipoHoras = Row("TipoHoras")
                            End If
                            .HorasExtraEntity.Add(objHorasExtra)
                        Next
                    End If
                    ' Disability entries need both the Incapacidades and Incapacidad tables, with
                    ' rows in the latter, to be mapped at all.
                    If Ds.Tables.Contains("Incapacidades") AndAlso Ds.Tables.Contains("Incapacidad") AndAlso Ds.Tables("Incapacidad").Rows.Count > 0 Then
                        .IncapacidadEntity = New List(Of IncapacidadEntity)
                        For Each Row As DataRow In Ds.Tables("Incapacidad").Rows
                            Dim objIncapacidades As New IncapacidadEntity
                            If Ds.Tables("Incapacidad").Columns.Contains("Descuento") Then
                                objIncapacidades.Descuento = Row("Descuento")
                            End If
                            If Ds.Tables("Incapacidad").Columns.Contains("DiasIncapacidad") Then
                                objIncapacidades.DiasIncapacidad = Row("DiasIncapacidad")
                            End If
                            If Ds.Tables("Incapacidad").Columns.Contains("TipoIncapacidad") Then
                                objIncapacidades.TipoIncapacidad = Row("TipoIncapacidad")
                            End If
                            .IncapacidadEntity.Add(objIncapacidades)
                        Next
                    End If
                    ' Percepciones totals depend on at least one Percepcion row being present.
                    ' With only the container table, PercepcionesEntity stays unset.
                    If Ds.Tables.Contains("Percepciones") AndAlso Ds.Tables.Contains("Percepcion") AndAlso Ds.Tables("Percepcion").Rows.Count > 0 Then
                        .PercepcionesEntity = New PercepcionesEntity
                        If Ds.Tables("Percepciones").Columns.Contains("TotalExento") Then
                            .PercepcionesEntity.TotalExento = Ds.Tables("Percepciones").Rows(0)("TotalExento")
                        End If
                        If Ds.Tables("Percepciones").Columns.Contains("TotalGravado") Then
                            .PercepcionesEntity.TotalGravado = Ds.Tables("Percepciones").Rows(0)("TotalGravado")
                        End If
                        For Each Row As DataRow In Ds.Tables("Percepcion").Rows
                            Dim objPercepcion As New PercepcionEntity
                            If Ds.Tables("Percepcion").Columns.Contains("Clave") Then
                                objPercepcion.Clave = Row("Clave")
                            End If
                            If Ds.Tables("Percepcion").Columns.Contains("Concepto") Then
                                objPercepcion.Concepto = Row("Concepto")
                            End If
                            If Ds.Tables("Percepcion").Columns.Contains("ImporteExento") Then
                                objPercepcion.ImporteExento = Row("ImporteExento")
                            End If
                            If Ds.Tables("Percepcion").Columns.Contains("ImporteGravado") Then
                                objPercepcion.ImporteGravado = Row("ImporteGravado")
                            End If
                            If Ds.Tables("Percepcion").Columns.Contains("TipoPercepcion") Then
                                objPercepcion.TipoPercepcion = Row("TipoPercepcion")
                            End If
                            ' As in the file overload, this Add relies on the list being available
                            ' right after New PercepcionesEntity.
                            .PercepcionesEntity.PersepcionEntity.Add(objPercepcion)
                        Next
                    End If
                End With
                ' Returns the populated entity; sections whose gates failed stay unassigned rather
                ' than empty.
                Return objNomina
            Else
                Throw New Exception("El archivo no tiene informacion relacionada con el complemento Nomina.")
            End If
        Catch ex As Exception
            ' Same rewrap as the file overload: the message gains the stack trace text, and the
            ' original exception object is dropped.
            Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Function

End Class
End Namespace
