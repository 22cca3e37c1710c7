' Reads a payroll XML file into a NominaEntity. It loads the file into a DataSet, whose inferred
' tables mirror the XML elements, then copies attribute values onto the entity and its child
' lists. The single method reads the first row of the Nomina, Deducciones and Percepciones tables
' as single values, and every row of the Deduccion, HorasExtra, Incapacidad and Percepcion tables
' as list items. A field is copied only when its column exists, so an absent attribute leaves the
' entity's default in place. Every failure, including the method's own validation errors, reaches
' the caller as a plain Exception whose message carries the stack trace.
Imports System.Data.SqlClient

Imports CFDLib.Entities
Imports Facturak.Connection
Imports Procnasa.Security
Imports System.Net.Mail
Imports MinetraCore.Entities
Imports MinetraData.Base
Imports CFDLib
Imports CFDLib.Facturak
Imports LorvavexOCR

Namespace Business

    Partial Public Class CLS_ReciboBAL

#Region "Globals"

        ''' <summary>
        ''' Either returns a populated entity or throws, and never returns Nothing. An empty or
        ''' Nothing path throws before any file access. A file without a Nomina row throws after
        ''' loading. Conversion errors are rethrown from the Catch.
        ''' </summary>
        Private Function CreateNominaObject(FileName As String) As NominaEntity
            Try

                Dim Nomina As CFDLib.Entities.NominaEntity = New CFDLib.Entities.NominaEntity
                If Not String.IsNullOrEmpty(FileName) Then
                    Dim DS As New DataSet
                    ' ReadXml infers the schema from the document. Each nested or repeated element
                    ' becomes a table named by its local name, and attributes become columns.
                    ' Values therefore arrive as text, and the CInt, CDec and CDate calls below
                    ' parse them. A missing file or malformed XML throws here and ends in the
                    ' Catch.
                    DS.ReadXml(FileName)
                    ' Only the first Nomina row is read, and any further Nomina elements are
                    ' ignored. The child loops below, however, take rows from every parent.
                    If Not DS Is Nothing AndAlso DS.Tables.Contains("Nomina") AndAlso DS.Tables("Nomina").Rows.Count > 0 Then
                        With Nomina

                            If DS.Tables("Nomina").Columns.Contains("Antiguedad") Then
                                ' CInt rounds instead of truncating, using banker's rounding. An
                                ' Antiguedad of "3.5" becomes 4, while "2.5" becomes 2.
                                .Antiguedad = CInt(DS.Tables("Nomina").Rows(0)("Antiguedad"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("Banco") Then
                                .Banco = CStr(DS.Tables("Nomina").Rows(0)("Banco"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("Clabe") Then
                                .Clabe = CStr(DS.Tables("Nomina").Rows(0)("Clabe"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("Curp") Then
                                .Curp = CStr(DS.Tables("Nomina").Rows(0)("Curp"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("Departamento") Then
                                .Departamento = CStr(DS.Tables("Nomina").Rows(0)("Departamento"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("FechaFinalPago") Then
                                ' CDate parses with the current culture, so the same date text can
                                ' be read differently, or rejected, depending on the machine's
                                ' regional settings. An unparseable value throws and ends in the
                                ' Catch.
                                .FechaFinalPago = CDate(DS.Tables("Nomina").Rows(0)("FechaFinalPago"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("FechaInicialPago") Then
                                .FechaInicialPago = CDate(DS.Tables("Nomina").Rows(0)("FechaInicialPago"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("FechaInicioRelLaboral") Then
                                .FechaInicioRelLaboral = CDate(DS.Tables("Nomina").Rows(0)("FechaInicioRelLaboral"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("FechaPago") Then
                                .FechaPago = CDate(DS.Tables("Nomina").Rows(0)("FechaPago"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("NumDiasPagados") Then
                                .NumDiasPagados = CDec(DS.Tables("Nomina").Rows(0)("NumDiasPagados"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("NumEmpleado") Then
                                .NumEmpleado = CStr(DS.Tables("Nomina").Rows(0)("NumEmpleado"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("NumSeguridadSocial") Then
                                .NumSeguridadSocial = CStr(DS.Tables("Nomina").Rows(0)("NumSeguridadSocial"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("PeriodicidadPago") Then
                                .PeriodicidadPago = CStr(DS.Tables("Nomina").Rows(0)("PeriodicidadPago"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("Puesto") Then
                                .Puesto = CStr(DS.Tables("Nomina").Rows(0)("Puesto"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("RegistroPatronal") Then
                                .RegistroPatronal = CStr(DS.Tables("Nomina").Rows(0)("RegistroPatronal"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("RiesgoPuesto") Then
                                .RiesgoPuesto = CStr(DS.Tables("Nomina").Rows(0)("RiesgoPuesto"))

                            End If

                            If DS.Tables("Nomina").Columns.Contains("SalarioBaseCotApor") Then
                                ' The column name SalarioBaseCotApor differs from the property
                                ' name SalarioBaseCotApoor. Renaming either side means changing
                                ' this line.
                                .SalarioBaseCotApoor = CDec(DS.Tables("Nomina").Rows(0)("SalarioBaseCotApor"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("SalarioDiarioIntegrado") Then
                                .SalarioDiarioIntegrado = CDec(DS.Tables("Nomina").Rows(0)("SalarioDiarioIntegrado"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("TipoContrato") Then
                                .TipoContrato = CStr(DS.Tables("Nomina").Rows(0)("TipoContrato"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("TipoJornada") Then
                                .TipoJornada = CStr(DS.Tables("Nomina").Rows(0)("TipoJornada"))

                            End If
                            If DS.Tables("Nomina").Columns.Contains("TipoRegimen") Then
                                .TipoRegimen = CInt(DS.Tables("Nomina").Rows(0)("TipoRegimen"))

                            End If

                            ' Deducciones is optional. Once it has a row, though, the file must
                            ' also contain Deduccion rows, or the Else branch below throws.
                            If DS.Tables.Contains("Deducciones") AndAlso DS.Tables("Deducciones").Rows.Count > 0 Then

                                .DeduccionesEntity = New DeduccionesEntity
                                If DS.Tables("Deducciones").Columns.Contains("TotalExento") Then
                                    .DeduccionesEntity.TotalExento = CDec(DS.Tables("Deducciones").Rows(0)("TotalExento"))

                                End If
                                If DS.Tables("Deducciones").Columns.Contains("TotalGravado") Then
                                    .DeduccionesEntity.TotalGravado = CDec(DS.Tables("Deducciones").Rows(0)("TotalGravado"))

                                End If

                                ' Rows come from the whole Deduccion table and are not filtered by
                                ' parent row. Deductions under every Deducciones element therefore
                                ' end up in one list.
                                If DS.Tables.Contains("Deduccion") AndAlso DS.Tables("Deduccion").Rows.Count > 0 Then

                                    .DeduccionesEntity.DeduccionEntity = New List(Of DeduccionEntity)
                                    For Each rDed As DataRow In DS.Tables("Deduccion").Rows

                                        Dim ded As New DeduccionEntity
                                        ' The Columns check applies to the table as a whole, not
                                        ' to this row. If some Deduccion elements have an
                                        ' attribute and this one lacks it, the column still exists
                                        ' and the row holds DBNull for it. The conversion rejects
                                        ' DBNull and sends control to the Catch.
                                        If DS.Tables("Deduccion").Columns.Contains("Clave") Then
                                            ded.Clave = CStr(rDed("Clave"))

                                        End If
                                        If DS.Tables("Deduccion").Columns.Contains("Concepto") Then
                                            ded.Concepto = CStr(rDed("Concepto"))

                                        End If
                                        If DS.Tables("Deduccion").Columns.Contains("ImporteExento") Then
                                            ded.ImporteExento = CDec(rDed("ImporteExento"))

                                        End If
                                        If DS.Tables("Deduccion").Columns.Contains("ImporteGravado") Then
                                            ded.ImporteGravado = CDec(rDed("ImporteGravado"))

                                        End If
                                        If DS.Tables("Deduccion").Columns.Contains("TipoDeduccion") Then
                                            ded.TipoDeduccion = CStr(rDed("TipoDeduccion"))

                                        End If
                                        .DeduccionesEntity.DeduccionEntity.Add(ded)
                                    Next
                                Else
                                    ' This exception is caught by the method's own Catch, so the
                                    ' caller sees this message followed by a stack trace.
                                    Throw New Exception("Este archivo no tiene nodo deduccion.")
                                End If
                            End If

                            ' Both the container table and the item table must exist, and the item
                            ' table must have rows. Otherwise HorasExtraEntity is left unassigned
                            ' and no error is raised, unlike the deductions case.
                            If DS.Tables.Contains("HorasExtras") AndAlso DS.Tables.Contains("HorasExtra") AndAlso DS.Tables("HorasExtra").Rows.Count > 0 Then
                                .HorasExtraEntity = New List(Of HoraExtraEntity)

                                For Each rHorasExtra As DataRow In DS.Tables("HorasExtra").Rows
                                    Dim HorasExtra As New HoraExtraEntity
                                    If DS.Tables("HorasExtra").Columns.Contains("Dias") Then
                                        HorasExtra.Dias = CInt(rHorasExtra("Dias"))

                                    End If
                                    If DS.Tables("HorasExtra").Columns.Contains("HorasExtra") Then
                                        HorasExtra.HorasExtra = CInt(rHorasExtra("HorasExtra"))

                                    End If
                                    If DS.Tables("HorasExtra").Columns.Contains("ImportePagado") Then
                                        HorasExtra.ImportePagado = CDec(rHorasExtra("ImportePagado"))

                                    End If
                                    If DS.Tables("HorasExtra").Columns.Contains("TipoHoras") Then
                                        HorasExtra.TipoHoras = CStr(rHorasExtra("TipoHoras"))

                                    End If
                                    .HorasExtraEntity.Add(HorasExtra)
                                Next
                            End If

                            ' Follows the overtime pattern: if the tables are absent,
                            ' IncapacidadEntity stays unassigned. TipoIncapacidad is read as
                            ' Integer, so code text such as "02" becomes 2 and loses its leading
                            ' zero.
                            If DS.Tables.Contains("Incapacidades") AndAlso DS.Tables.Contains("Incapacidad") AndAlso DS.Tables("Incapacidad").Rows.Count > 0 Then
                                .IncapacidadEntity = New List(Of IncapacidadEntity)

                                For Each rIncapacidad As DataRow In DS.Tables("Incapacidad").Rows
                                    Dim Incapacidad As New IncapacidadEntity
                                    If DS.Tables("Incapacidad").Columns.Contains("Descuento") Then
                                        Incapacidad.Descuento = CDec(rIncapacidad("Descuento"))

                                    End If
                                    If DS.Tables("Incapacidad").Columns.Contains("DiasIncapacidad") Then
                                        Incapacidad.DiasIncapacidad = CDec(rIncapacidad("DiasIncapacidad"))

                                    End If
                                    If DS.Tables("Incapacidad").Columns.Contains("TipoIncapacidad") Then
                                        ' CInt here also rejects non-numeric code text, which
                                        ' sends control to the Catch.
                                        Incapacidad.TipoIncapacidad = CInt(rIncapacidad("TipoIncapacidad"))

                                    End If
                                    .IncapacidadEntity.Add(Incapacidad)
                                Next
                            End If

                            ' Perceptions need both the Percepciones and Percepcion tables. A
                            ' Percepciones element with no Percepcion children leaves
                            ' PercepcionesEntity unassigned instead of throwing.
                            If DS.Tables.Contains("Percepciones") AndAlso DS.Tables.Contains("Percepcion") AndAlso DS.Tables("Percepcion").Rows.Count > 0 Then
                                .PercepcionesEntity = New PercepcionesEntity

                                If DS.Tables("Percepciones").Columns.Contains("TotalExento") Then
                                    ' Totals come only from the first Percepciones row, while the
                                    ' loop below reads Percepcion rows under every parent.
                                    .PercepcionesEntity.TotalExento = CDec(DS.Tables("Percepciones").Rows(0)("TotalExento"))

                                End If
                                If DS.Tables("Percepciones").Columns.Contains("TotalGravado") Then
                                    .PercepcionesEntity.TotalGravado = CDec(DS.Tables("Percepciones").Rows(0)("TotalGravado"))

                                End If

                                For Each rPercepcion As DataRow In DS.Tables("Percepcion").Rows
                                    Dim percepcion As New PercepcionEntity
                                    If DS.Tables("Percepcion").Columns.Contains("Clave") Then
                                        percepcion.Clave = CStr(rPercepcion("Clave"))

                                    End If
                                    If DS.Tables("Percepcion").Columns.Contains("Concepto") Then
                                        percepcion.Concepto = CStr(rPercepcion("Concepto"))

                                    End If
                                    If DS.Tables("Percepcion").Columns.Contains("ImporteExento") Then
                                        percepcion.ImporteExento = CDec(rPercepcion("ImporteExento"))

                                    End If
                                    If DS.Tables("Percepcion").Columns.Contains("ImporteGravado") Then
                                        percepcion.ImporteGravado = CDec(rPercepcion("ImporteGravado"))

                                    End If
                                    If DS.Tables("Percepcion").Columns.Contains("TipoPercepcion") Then
                                        percepcion.TipoPercepcion = CStr(rPercepcion("TipoPercepcion"))

                                    End If
                                    ' Items are added to the PersepcionEntity list of the new
                                    ' PercepcionesEntity. This method does not create that list,
                                    ' so the entity itself must supply it.
                                    .PercepcionesEntity.PersepcionEntity.Add(percepcion)
                                Next
                            End If

                        End With
                        ' Reaching this return means the Nomina-row check has passed and every
                        ' optional section has been processed or skipped.
                        Return Nomina

                    Else
                        ' Raised when the file parses but yields no Nomina table, or a Nomina
                        ' table with no rows. An XML file of another kind ends here.
                        Throw New Exception("El archivo no tiene informacion relacionada con el complemento Nomina.")
                    End If
                Else
                    ' Raised only for an empty or Nothing path. A non-empty path to a missing file
                    ' fails in ReadXml instead.
                    Throw New Exception("No pude obtener acceso a la ruta del xml.")
                End If

            Catch ex As Exception
                ' Every exception, including the ones thrown above, is replaced by a new
                ' Exception. Its message is the original message, a newline and the stack trace.
                ' Neither the original type nor an InnerException is kept, so callers can tell
                ' failures apart only by message text.
                Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
            End Try
        End Function

#End Region

    End Class

End Namespace
