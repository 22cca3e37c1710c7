' Turns payroll complement data into a NominaEntity with its deduction, overtime, disability and
' earnings child entities, starting either from an XML file or from a DataSet that is already
' loaded. Both overloads of CreateNominaObject3_3 read the same DataSet tables in the same order:
' the "Nomina" header row first, then "Deducciones"/"Deduccion", "HorasExtras"/"HorasExtra",
' "Incapacidades"/"Incapacidad" and "Percepciones"/"Percepcion". The file overload adds one step,
' reading the path with DataSet.ReadXml. Either overload rethrows any failure as a plain Exception
' whose message holds the original message and the stack trace. The two mapping bodies are
' duplicated, so a change to one must be made to the other or their results will differ.
Imports System.Data.SqlClient
Imports CFDLib
Imports CFDLib.FacturaCFDI
Imports System.Xml
Imports CFDLib.Sat.Cliente
Imports System.Web.Services.Protocols
Imports CFDLib.Entities
Imports System.Windows.Forms
Imports System.Net.Mail
Imports CFDLib.Validaciones

Namespace Business
    Partial Public Class CLS_ReciboBAL

#Region "Complemento Nomina 3.3-Vigente"
        ''' <summary>
        ''' Reads the XML at FileName and maps it. The path goes straight to DataSet.ReadXml, so a
        ''' missing file or malformed XML throws there, and the Catch below rewraps that error.
        ''' Every path either returns the new entity or throws, so the result is never Nothing.
        ''' </summary>
        Public Function CreateNominaObject3_3(FileName As String) As NominaEntity
            Dim oNomina As New NominaEntity
            Try
                ' A Nothing or empty path skips the read and falls through to the "No pude obtener
                ' acceso" Throw. The Catch then appends the stack trace to that message.
                If Not String.IsNullOrEmpty(FileName) Then
                    Dim Ds As New DataSet
                    ' ReadXml infers a schema: each element name becomes a table and each
                    ' attribute becomes a column. That is why the code below finds tables such as
                    ' "Nomina" and "Deduccion" by element name and checks every column before
                    ' reading it.
                    Ds.ReadXml(FileName)
                    If Ds IsNot Nothing Then
                        If Ds.Tables.Contains("Nomina") Then
                            ' Only the first row of "Nomina" supplies the header fields. If the
                            ' file holds several Nomina elements, the header values of the others
                            ' are ignored, but their child elements still land in the shared
                            ' detail tables below.
                            If Ds.Tables("Nomina").Rows.Count > 0 Then
                                With oNomina
                                    ' Each header field is copied only when the table has that
                                    ' column, so an attribute absent from the whole file leaves
                                    ' the property at its NominaEntity default instead of
                                    ' throwing. Column presence is per table, not per row. If
                                    ' another Nomina element had the attribute but the first did
                                    ' not, row 0 holds DBNull.Value, and that is the value
                                    ' assigned.
                                    If Ds.Tables("Nomina").Columns.Contains("Antiguedad") Then .Antiguedad = Ds.Tables("Nomina").Rows(0)("Antiguedad")
                                    If Ds.Tables("Nomina").Columns.Contains("Banco") Then .Banco = Ds.Tables("Nomina").Rows(0)("Banco")
                                    If Ds.Tables("Nomina").Columns.Contains("Clabe") Then .Clabe = Ds.Tables("Nomina").Rows(0)("Clabe")
                                    If Ds.Tables("Nomina").Columns.Contains("Curp") Then .Curp = Ds.Tables("Nomina").Rows(0)("Curp")
                                    If Ds.Tables("Nomina").Columns.Contains("Departamento") Then .Departamento = Ds.Tables("Nomina").Rows(0)("Departamento")
                                    If Ds.Tables("Nomina").Columns.Contains("FechaFinalPago") Then .FechaFinalPago = Ds.Tables("Nomina").Rows(0)("FechaFinalPago")
                                    If Ds.Tables("Nomina").Columns.Contains("FechaInicialPago") Then .FechaInicialPago = Ds.Tables("Nomina").Rows(0)("FechaInicialPago")
                                    If Ds.Tables("Nomina").Columns.Contains("FechaInicioRelLaboral") Then .FechaInicioRelLaboral = Ds.Tables("Nomina").Rows(0)("FechaInicioRelLaboral")
                                    If Ds.Tables("Nomina").Columns.Contains("FechaPago") Then .FechaPago = Ds.Tables("Nomina").Rows(0)("FechaPago")
                                    If Ds.Tables("Nomina").Columns.Contains("NumDiasPagados") Then .NumDiasPagados = Ds.Tables("Nomina").Rows(0)("NumDiasPagados")
                                    If Ds.Tables("Nomina").Columns.Contains("NumEmpleado") Then .NumEmpleado = Ds.Tables("Nomina").Rows(0)("NumEmpleado")
                                    If Ds.Tables("Nomina").Columns.Contains("NumSeguridadSocial") Then .NumSeguridadSocial = Ds.Tables("Nomina").Rows(0)("NumSeguridadSocial")
                                    If Ds.Tables("Nomina").Columns.Contains("PeriodicidadPago") Then .PeriodicidadPago = Ds.Tables("Nomina").Rows(0)("PeriodicidadPago")
                                    If Ds.Tables("Nomina").Columns.Contains("Puesto") Then .Puesto = Ds.Tables("Nomina").Rows(0)("Puesto")
                                    If Ds.Tables("Nomina").Columns.Contains("RegistroPatronal") Then .RegistroPatronal = Ds.Tables("Nomina").Rows(0)("RegistroPatronal")
                                    If Ds.Tables("Nomina").Columns.Contains("RiesgoPuesto") Then .RiesgoPuesto = Ds.Tables("Nomina").Rows(0)("RiesgoPuesto")
                                    ' The source column is "SalarioBaseCotApor" but the property
                                    ' is SalarioBaseCotApoor. The spellings differ, so a search
                                    ' for one name will not find the other.
                                    If Ds.Tables("Nomina").Columns.Contains("SalarioBaseCotApor") Then .SalarioBaseCotApoor = Ds.Tables("Nomina").Rows(0)("SalarioBaseCotApor")
                                    If Ds.Tables("Nomina").Columns.Contains("SalarioDiarioIntegrado") Then .SalarioDiarioIntegrado = Ds.Tables("Nomina").Rows(0)("SalarioDiarioIntegrado")
                                    If Ds.Tables("Nomina").Columns.Contains("TipoContrato") Then .TipoContrato = Ds.Tables("Nomina").Rows(0)("TipoContrato")
                                    If Ds.Tables("Nomina").Columns.Contains("TipoJornada") Then .TipoJornada = Ds.Tables("Nomina").Rows(0)("TipoJornada")
                                    If Ds.Tables("Nomina").Columns.Contains("TipoRegimen") Then .TipoRegimen = Ds.Tables("Nomina").Rows(0)("TipoRegimen")

                                    ' Deductions are optional as a group. With no "Deducciones"
                                    ' table, or an empty one, DeduccionesEntity is never created
                                    ' and keeps whatever value a new NominaEntity gives it.
                                    If Ds.Tables.Contains("Deducciones") Then
                                        If Ds.Tables("Deducciones").Rows.Count > 0 Then
                                            .DeduccionesEntity = New DeduccionesEntity
                                            ' Both totals come from the first Deducciones row
                                            ' only.
                                            If Ds.Tables("Deducciones").Columns.Contains("TotalExento") Then .DeduccionesEntity.TotalExento = Ds.Tables("Deducciones").Rows(0)("TotalExento")
                                            If Ds.Tables("Deducciones").Columns.Contains("TotalGravado") Then .DeduccionesEntity.TotalGravado = Ds.Tables("Deducciones").Rows(0)("TotalGravado")

                                            ' Unlike the other groups, a Deducciones header
                                            ' without Deduccion detail is an error, and both the
                                            ' missing-table and empty-table branches throw.
                                            ' Example: Deducciones TotalGravado="150.00" with two
                                            ' Deduccion children gives one Deducciones row, two
                                            ' Deduccion rows and a list of two entities. The same
                                            ' header with no children creates no Deduccion table,
                                            ' so the outer Throw fires.
                                            If Ds.Tables.Contains("Deduccion") Then
                                                If Ds.Tables("Deduccion").Rows.Count > 0 Then
                                                    .DeduccionesEntity.DeduccionEntity = New List(Of DeduccionEntity)
                                                    ' Every row of the Deduccion table is taken, with no
                                                    ' filter on its parent Deducciones row, so all
                                                    ' Deduccion elements in the file end up in this one
                                                    ' list in the order the table holds them.
                                                    For Each oRow As DataRow In Ds.Tables("Deduccion").Rows
                                                        Dim oDeduccion As New DeduccionEntity
                                                        If Ds.Tables("Deduccion").Columns.Contains("Clave") Then oDeduccion.Clave = oRow("Clave")
                                                        If Ds.Tables("Deduccion").Columns.Contains("Concepto") Then oDeduccion.Concepto = oRow("Concepto")
                                                        If Ds.Tables("Deduccion").Columns.Contains("ImporteExento") Then oDeduccion.ImporteExento = oRow("ImporteExento")
                                                        If Ds.Tables("Deduccion").Columns.Contains("ImporteGravado") Then oDeduccion.ImporteGravado = oRow("ImporteGravado")
                                                        If Ds.Tables("Deduccion").Columns.Contains("TipoDeduccion") Then oDeduccion.TipoDeduccion = oRow("TipoDeduccion")
                                                        .DeduccionesEntity.DeduccionEntity.Add(oDeduccion)
                                                    Next
                                                Else
                                                    ' Reached when the Deduccion table exists but is
                                                    ' empty. The Catch then extends the message with the
                                                    ' stack trace.
                                                    Throw New Exception("Este archivo no tiene nodo deduccion.")
                                                End If
                                            Else
                                                Throw New Exception("Este archivo no tiene nodo deduccion.")
                                            End If
                                        End If
                                    End If

                                    ' Overtime is read only when the "HorasExtras" wrapper table
                                    ' exists. Its own rows and columns are never examined, and the
                                    ' detail comes from "HorasExtra". A missing or empty detail
                                    ' table leaves HorasExtraEntity unset and raises no error.
                                    If Ds.Tables.Contains("HorasExtras") Then
                                        If Ds.Tables.Contains("HorasExtra") Then
                                            If Ds.Tables("HorasExtra").Rows.Count > 0 Then
                                                .HorasExtraEntity = New List(Of HoraExtraEntity)
                                                For Each oRow As DataRow In Ds.Tables("HorasExtra").Rows
                                                    Dim oHorasExtra As New HoraExtraEntity
                                                    If Ds.Tables("HorasExtra").Columns.Contains("Dias") Then oHorasExtra.Dias = oRow("Dias")
                                                    ' The table and one of its columns share the name
                                                    ' "HorasExtra". The test looks at the columns of the
                                                    ' "HorasExtra" table, so it reads that attribute
                                                    ' from each row.
                                                    If Ds.Tables("HorasExtra").Columns.Contains("HorasExtra") Then oHorasExtra.HorasExtra = oRow("HorasExtra")
                                                    If Ds.Tables("HorasExtra").Columns.Contains("ImportePagado") Then oHorasExtra.ImportePagado = oRow("ImportePagado")
                                                    If Ds.Tables("HorasExtra").Columns.Contains("TipoHoras") Then oHorasExtra.TipoHoras = oRow("TipoHoras")
                                                    .HorasExtraEntity.Add(oHorasExtra)
                                                Next
                                            End If
                                        End If
                                    End If

                                    ' Same gating as overtime: "Incapacidades" only has to exist,
                                    ' the rows come from "Incapacidad", and a missing or empty
                                    ' detail table leaves IncapacidadEntity unset without an
                                    ' error.
                                    If Ds.Tables.Contains("Incapacidades") Then
                                        If Ds.Tables.Contains("Incapacidad") Then
                                            If Ds.Tables("Incapacidad").Rows.Count > 0 Then
                                                .IncapacidadEntity = New List(Of IncapacidadEntity)
                                                For Each oRow As DataRow In Ds.Tables("Incapacidad").Rows
                                                    Dim oIncapacidad As New IncapacidadEntity
                                                    If Ds.Tables("Incapacidad").Columns.Contains("Descuento") Then oIncapacidad.Descuento = oRow("Descuento")
                                                    If Ds.Tables("Incapacidad").Columns.Contains("DiasIncapacidad") Then oIncapacidad.DiasIncapacidad = oRow("DiasIncapacidad")
                                                    If Ds.Tables("Incapacidad").Columns.Contains("TipoIncapacidad") Then oIncapacidad.TipoIncapacidad = oRow("TipoIncapacidad")
                                                    .IncapacidadEntity.Add(oIncapacidad)
                                                Next
                                            End If
                                        End If
                                    End If

                                    ' Earnings are created only when "Percepcion" has rows. A
                                    ' "Percepciones" header with no detail rows produces no
                                    ' PercepcionesEntity and no error, which is the opposite of
                                    ' the deductions rule above.
                                    If Ds.Tables.Contains("Percepciones") Then
                                        If Ds.Tables.Contains("Percepcion") Then
                                            If Ds.Tables("Percepcion").Rows.Count > 0 Then
                                                .PercepcionesEntity = New PercepcionesEntity
                                                ' The totals read Rows(0) of "Percepciones", but
                                                ' only the "Percepcion" row count was tested. The
                                                ' header table is therefore expected to hold a row
                                                ' whenever detail rows exist.
                                                If Ds.Tables("Percepciones").Columns.Contains("TotalExento") Then .PercepcionesEntity.TotalExento = Ds.Tables("Percepciones").Rows(0)("TotalExento")
                                                If Ds.Tables("Percepciones").Columns.Contains("TotalGravado") Then .PercepcionesEntity.TotalGravado = Ds.Tables("Percepciones").Rows(0)("TotalGravado")
                                                ' Builds one PercepcionEntity per detail row, across
                                                ' all Percepcion elements in the file. A missing
                                                ' attribute leaves that field at the entity's
                                                ' default.
                                                For Each oRow As DataRow In Ds.Tables("Percepcion").Rows
                                                    Dim oPercepcion As New PercepcionEntity
                                                    If Ds.Tables("Percepcion").Columns.Contains("Clave") Then oPercepcion.Clave = oRow("Clave")
                                                    If Ds.Tables("Percepcion").Columns.Contains("Concepto") Then oPercepcion.Concepto = oRow("Concepto")
                                                    If Ds.Tables("Percepcion").Columns.Contains("ImporteExento") Then oPercepcion.ImporteExento = oRow("ImporteExento")
                                                    If Ds.Tables("Percepcion").Columns.Contains("ImporteGravado") Then oPercepcion.ImporteGravado = oRow("ImporteGravado")
                                                    If Ds.Tables("Percepcion").Columns.Contains("TipoPercepcion") Then oPercepcion.TipoPercepcion = oRow("TipoPercepcion")
                                                    ' This list is added to but never created in this
                                                    ' method, unlike the deduction, overtime and
                                                    ' disability lists. The Add relies on a new
                                                    ' PercepcionesEntity already holding
                                                    ' PersepcionEntity.
                                                    .PercepcionesEntity.PersepcionEntity.Add(oPercepcion)
                                                Next
                                            End If
                                        End If
                                    End If

                                End With
                                ' Reached after all four groups are handled. Absent groups are
                                ' simply left unset on the returned entity.
                                Return oNomina
                            Else
                                ' This Throw and the two below cover an empty "Nomina" table, a
                                ' missing "Nomina" table and a Nothing DataSet. All three carry
                                ' the same text, so callers cannot tell them apart by message.
                                Throw New Exception("El archivo no tiene informacion relacionada con el complemento Nomina.")
                            End If
                        Else
                            Throw New Exception("El archivo no tiene informacion relacionada con el complemento Nomina.")
                        End If
                    Else
                        Throw New Exception("El archivo no tiene informacion relacionada con el complemento Nomina.")
                    End If
                Else
                    ' The Catch turns this into a new Exception whose message also contains the
                    ' stack trace.
                    Throw New Exception("No pude obtener acceso a la ruta del xml.")
                End If
            Catch ex As Exception
                ' Every exception, including those thrown on purpose above, is replaced by a plain
                ' Exception holding the message, a line break and the stack trace. The original
                ' type and inner exception are lost, so callers can only catch Exception and
                ' inspect its text.
                Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
            End Try
        End Function

        ''' <summary>
        ''' Applies the file overload's mapping to a DataSet the caller has already filled, so
        ''' nothing is read from disk here. It is Private, so only CLS_ReciboBAL can call it. Any
        ''' change to table or column handling must be copied to both overloads so they keep
        ''' returning the same entity for the same data.
        ''' </summary>
        Private Function CreateNominaObject3_3(Ds As DataSet) As NominaEntity
            Dim oNomina As New NominaEntity
            Try
                ' A Nothing DataSet can reach this overload, unlike the file overload, and it gets
                ' the same "no Nomina information" message as a missing table.
                If Ds IsNot Nothing Then
                    If Ds.Tables.Contains("Nomina") Then
                        If Ds.Tables("Nomina").Rows.Count > 0 Then
                            With oNomina
                                ' Header fields come from the first "Nomina" row with the same
                                ' per-column guards. A column the caller's DataSet lacks leaves
                                ' the property at its default, and a row without that value yields
                                ' DBNull.Value.
                                If Ds.Tables("Nomina").Columns.Contains("Antiguedad") Then .Antiguedad = Ds.Tables("Nomina").Rows(0)("Antiguedad")
                                If Ds.Tables("Nomina").Columns.Contains("Banco") Then .Banco = Ds.Tables("Nomina").Rows(0)("Banco")
                                If Ds.Tables("Nomina").Columns.Contains("Clabe") Then .Clabe = Ds.Tables("Nomina").Rows(0)("Clabe")
                                If Ds.Tables("Nomina").Columns.Contains("Curp") Then .Curp = Ds.Tables("Nomina").Rows(0)("Curp")
                                If Ds.Tables("Nomina").Columns.Contains("Departamento") Then .Departamento = Ds.Tables("Nomina").Rows(0)("Departamento")
                                If Ds.Tables("Nomina").Columns.Contains("FechaFinalPago") Then .FechaFinalPago = Ds.Tables("Nomina").Rows(0)("FechaFinalPago")
                                If Ds.Tables("Nomina").Columns.Contains("FechaInicialPago") Then .FechaInicialPago = Ds.Tables("Nomina").Rows(0)("FechaInicialPago")
                                If Ds.Tables("Nomina").Columns.Contains("FechaInicioRelLaboral") Then .FechaInicioRelLaboral = Ds.Tables("Nomina").Rows(0)("FechaInicioRelLaboral")
                                If Ds.Tables("Nomina").Columns.Contains("FechaPago") Then .FechaPago = Ds.Tables("Nomina").Rows(0)("FechaPago")
                                If Ds.Tables("Nomina").Columns.Contains("NumDiasPagados") Then .NumDiasPagados = Ds.Tables("Nomina").Rows(0)("NumDiasPagados")
                                If Ds.Tables("Nomina").Columns.Contains("NumEmpleado") Then .NumEmpleado = Ds.Tables("Nomina").Rows(0)("NumEmpleado")
                                If Ds.Tables("Nomina").Columns.Contains("NumSeguridadSocial") Then .NumSeguridadSocial = Ds.Tables("Nomina").Rows(0)("NumSeguridadSocial")
                                If Ds.Tables("Nomina").Columns.Contains("PeriodicidadPago") Then .PeriodicidadPago = Ds.Tables("Nomina").Rows(0)("PeriodicidadPago")
                                If Ds.Tables("Nomina").Columns.Contains("Puesto") Then .Puesto = Ds.Tables("Nomina").Rows(0)("Puesto")
                                If Ds.Tables("Nomina").Columns.Contains("RegistroPatronal") Then .RegistroPatronal = Ds.Tables("Nomina").Rows(0)("RegistroPatronal")
                                If Ds.Tables("Nomina").Columns.Contains("RiesgoPuesto") Then .RiesgoPuesto = Ds.Tables("Nomina").Rows(0)("RiesgoPuesto")
                                If Ds.Tables("Nomina").Columns.Contains("SalarioBaseCotApor") Then .SalarioBaseCotApoor = Ds.Tables("Nomina").Rows(0)("SalarioBaseCotApor")
                                If Ds.Tables("Nomina").Columns.Contains("SalarioDiarioIntegrado") Then .SalarioDiarioIntegrado = Ds.Tables("Nomina").Rows(0)("SalarioDiarioIntegrado")
                                If Ds.Tables("Nomina").Columns.Contains("TipoContrato") Then .TipoContrato = Ds.Tables("Nomina").Rows(0)("TipoContrato")
                                If Ds.Tables("Nomina").Columns.Contains("TipoJornada") Then .TipoJornada = Ds.Tables("Nomina").Rows(0)("TipoJornada")
                                If Ds.Tables("Nomina").Columns.Contains("TipoRegimen") Then .TipoRegimen = Ds.Tables("Nomina").Rows(0)("TipoRegimen")

                                ' Deduction rules match the file overload: a missing or empty
                                ' header is accepted, but a header without Deduccion rows throws
                                ' from either branch below.
                                If Ds.Tables.Contains("Deducciones") Then
                                    If Ds.Tables("Deducciones").Rows.Count > 0 Then
                                        .DeduccionesEntity = New DeduccionesEntity
                                        If Ds.Tables("Deducciones").Columns.Contains("TotalExento") Then .DeduccionesEntity.TotalExento = Ds.Tables("Deducciones").Rows(0)("TotalExento")
                                        If Ds.Tables("Deducciones").Columns.Contains("TotalGravado") Then .DeduccionesEntity.TotalGravado = Ds.Tables("Deducciones").Rows(0)("TotalGravado")

                                        If Ds.Tables.Contains("Deduccion") Then
                                            If Ds.Tables("Deduccion").Rows.Count > 0 Then
                                                .DeduccionesEntity.DeduccionEntity = New List(Of DeduccionEntity)
                                                ' Rows are not matched to a parent, so every
                                                ' Deduccion row the supplied DataSet holds becomes
                                                ' part of this single list.
                                                For Each oRow As DataRow In Ds.Tables("Deduccion").Rows
                                                    Dim oDeduccion As New DeduccionEntity
                                                    If Ds.Tables("Deduccion").Columns.Contains("Clave") Then oDeduccion.Clave = oRow("Clave")
                                                    If Ds.Tables("Deduccion").Columns.Contains("Concepto") Then oDeduccion.Concepto = oRow("Concepto")
                                                    If Ds.Tables("Deduccion").Columns.Contains("ImporteExento") Then oDeduccion.ImporteExento = oRow("ImporteExento")
                                                    If Ds.Tables("Deduccion").Columns.Contains("ImporteGravado") Then oDeduccion.ImporteGravado = oRow("ImporteGravado")
                                                    If Ds.Tables("Deduccion").Columns.Contains("TipoDeduccion") Then oDeduccion.TipoDeduccion = oRow("TipoDeduccion")
                                                    .DeduccionesEntity.DeduccionEntity.Add(oDeduccion)
                                                Next
                                            Else
                                                Throw New Exception("Este archivo no tiene nodo deduccion.")
                                            End If
                                        Else
                                            Throw New Exception("Este archivo no tiene nodo deduccion.")
                                        End If
                                    End If
                                End If

                                ' Overtime, disability and earnings use the same gating as the
                                ' file overload. The plural table only has to exist, and a missing
                                ' or empty detail table leaves the property unset.
                                If Ds.Tables.Contains("HorasExtras") Then
                                    If Ds.Tables.Contains("HorasExtra") Then
                                        If Ds.Tables("HorasExtra").Rows.Count > 0 Then
                                            .HorasExtraEntity = New List(Of HoraExtraEntity)
                                            For Each oRow As DataRow In Ds.Tables("HorasExtra").Rows
                                                Dim oHorasExtra As New HoraExtraEntity
                                                If Ds.Tables("HorasExtra").Columns.Contains("Dias") Then oHorasExtra.Dias = oRow("Dias")
                                                If Ds.Tables("HorasExtra").Columns.Contains("HorasExtra") Then oHorasExtra.HorasExtra = oRow("HorasExtra")
                                                If Ds.Tables("HorasExtra").Columns.Contains("ImportePagado") Then oHorasExtra.ImportePagado = oRow("ImportePagado")
                                                If Ds.Tables("HorasExtra").Columns.Contains("TipoHoras") Then oHorasExtra.TipoHoras = oRow("TipoHoras")
                                                .HorasExtraEntity.Add(oHorasExtra)
                                            Next
                                        End If
                                    End If
                                End If

                                ' Only the presence of "Incapacidades" is tested. The entities are
                                ' built from every "Incapacidad" row, three guarded fields each.
                                If Ds.Tables.Contains("Incapacidades") Then
                                    If Ds.Tables.Contains("Incapacidad") Then
                                        If Ds.Tables("Incapacidad").Rows.Count > 0 Then
                                            .IncapacidadEntity = New List(Of IncapacidadEntity)
                                            For Each oRow As DataRow In Ds.Tables("Incapacidad").Rows
                                                Dim oIncapacidad As New IncapacidadEntity
                                                If Ds.Tables("Incapacidad").Columns.Contains("Descuento") Then oIncapacidad.Descuento = oRow("Descuento")
                                                If Ds.Tables("Incapacidad").Columns.Contains("DiasIncapacidad") Then oIncapacidad.DiasIncapacidad = oRow("DiasIncapacidad")
                                                If Ds.Tables("Incapacidad").Columns.Contains("TipoIncapacidad") Then oIncapacidad.TipoIncapacidad = oRow("TipoIncapacidad")
                                                .IncapacidadEntity.Add(oIncapacidad)
                                            Next
                                        End If
                                    End If
                                End If

                                ' The PercepcionesEntity is created only when "Percepcion" has
                                ' rows, even if "Percepciones" exists.
                                If Ds.Tables.Contains("Percepciones") Then
                                    If Ds.Tables.Contains("Percepcion") Then
                                        If Ds.Tables("Percepcion").Rows.Count > 0 Then
                                            .PercepcionesEntity = New PercepcionesEntity
                                            ' As in the file overload, Rows(0) of "Percepciones"
                                            ' is read without checking that table's row count.
                                            If Ds.Tables("Percepciones").Columns.Contains("TotalExento") Then .PercepcionesEntity.TotalExento = Ds.Tables("Percepciones").Rows(0)("TotalExento")
                                            If Ds.Tables("Percepciones").Columns.Contains("TotalGravado") Then .PercepcionesEntity.TotalGravado = Ds.Tables("Percepciones").Rows(0)("TotalGravado")
                                            For Each oRow As DataRow In Ds.Tables("Percepcion").Rows
                                                Dim oPercepcion As New PercepcionEntity
                                                If Ds.Tables("Percepcion").Columns.Contains("Clave") Then oPercepcion.Clave = oRow("Clave")
                                                If Ds.Tables("Percepcion").Columns.Contains("Concepto") Then oPercepcion.Concepto = oRow("Concepto")
                                                If Ds.Tables("Percepcion").Columns.Contains("ImporteExento") Then oPercepcion.ImporteExento = oRow("ImporteExento")
                                                If Ds.Tables("Percepcion").Columns.Contains("ImporteGravado") Then oPercepcion.ImporteGravado = oRow("ImporteGravado")
                                                If Ds.Tables("Percepcion").Columns.Contains("TipoPercepcion") Then oPercepcion.TipoPercepcion = oRow("TipoPercepcion")
                                                ' Relies on the new PercepcionesEntity already
                                                ' providing the PersepcionEntity list, as in the
                                                ' file overload.
                                                .PercepcionesEntity.PersepcionEntity.Add(oPercepcion)
                                            Next
                                        End If
                                    End If
                                End If

                            End With
                            ' Returns the filled entity. This overload also never returns Nothing,
                            ' since every other path throws.
                            Return oNomina
                        Else
                            Throw New Exception("El archivo no tiene informacion relacionada con el complemento Nomina.")
                        End If
                    Else
                        Throw New Exception("El archivo no tiene informacion relacionada con el complemento Nomina.")
                    End If
                Else
                    Throw New Exception("El archivo no tiene informacion relacionada con el complemento Nomina.")
                End If
            Catch ex As Exception
                ' Rewraps as the file overload does, so a caller that passes an unsuitable DataSet
                ' receives a plain Exception with the stack trace appended to the message.
                Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
            End Try
        End Function
#End Region

    End Class
End Namespace
