' Builds text keys for payroll receipts and loads a payroll complement from an XML file into a
' NominaEntity. The three key builders share one recipe: the RFC, the employee number, both period
' dates as yyyyMMdd, the UUID without hyphens and the payroll type without spaces, joined with no
' separator. CreateNominaObject reads the file with DataSet.ReadXml. It then copies the first
' Nomina row and the Deducciones, HorasExtra, Incapacidad and Percepcion rows onto the entity and
' its child lists, copying only columns that exist. Every failure, including its own validation
' errors, leaves as a plain Exception whose message also carries the stack trace.
Imports LORVAVEX.MINETRA.Framework.Tools
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccess
Imports CFDLib.Entities
Imports System.Data.OleDb
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.TimbraReciboEntity
Imports SpreadsheetGear
Imports CFDLib
Imports CFDlibSerializer.v1
Imports LorvavexOCR.LorvavexOCRFiller

Namespace Business
    Partial Public Class CLS_ReciboBAL


#Region "Métodos Públicos"

        ''' <summary>
        ''' Private form of the receipt key builder, identical in output to CreateClavenomina12 and
        ''' CreateClavenominaWithUUID. A Nothing UUID makes the Replace call on it throw; RFC and
        ''' NumEmpleado may be Nothing and then add nothing.
        ''' </summary>
        Private Function CreateClavenomina(RFC As String, NumEmpleado As String, FechaInicial As Date, FechaFin As Date, TipoNomina As String, UUID As String) As String
            'Obtenemos clave de recibos
            If Not String.IsNullOrEmpty(TipoNomina) Then
                ' Removes only plain spaces, so tabs or other whitespace inside the type stay in
                ' the key.
                TipoNomina = TipoNomina.ToString.Replace(" ", "")
            Else
                ' Turns Nothing into an empty string so the type simply adds nothing to the end of
                ' the key.
                TipoNomina = String.Empty
            End If
            ' Parts are concatenated with no separator, so the key splits back into its parts only
            ' where their lengths are known. Example: RFC "R", NumEmpleado "7", UUID "a1-b2" and
            ' TipoNomina "Q O" give "R7" plus two eight-digit dates plus "a1b2QO".
            Return String.Format("{0}{1}{2}{3}{4}{5}", RFC, NumEmpleado, FechaInicial.ToString("yyyyMMdd"), FechaFin.ToString("yyyyMMdd"), UUID.Replace("-", String.Empty), TipoNomina)
        End Function

        ''' <summary>
        ''' Public builder with the same steps and result as the private CreateClavenomina, for
        ''' callers outside the class.
        ''' </summary>
        Public Function CreateClavenomina12(ByVal RFC As String, ByVal NumEmpleado As String, ByVal FechaInicial As Date, ByVal FechaFin As Date, ByVal TipoNomina As String, ByVal UUID As String) As String
            If Not String.IsNullOrEmpty(TipoNomina) Then
                TipoNomina = TipoNomina.ToString.Replace(" ", "")
            Else
                TipoNomina = String.Empty
            End If
            Return String.Format("{0}{1}{2}{3}{4}{5}", RFC, NumEmpleado, FechaInicial.ToString("yyyyMMdd"), FechaFin.ToString("yyyyMMdd"), UUID.Replace("-", String.Empty), TipoNomina)
        End Function
        ''' <summary>
        ''' Also produces the same key as the other two builders; stripping hyphens with "" here
        ''' behaves the same as with String.Empty.
        ''' </summary>
        Public Function CreateClavenominaWithUUID(ByVal RFC As String, ByVal NumEmpleado As String, ByVal FechaInicial As Date, ByVal FechaFin As Date, ByVal TipoNomina As String, ByVal UUID As String) As String
            If Not String.IsNullOrEmpty(TipoNomina) Then
                TipoNomina = TipoNomina.ToString.Replace(" ", "")
            Else
                TipoNomina = String.Empty
            End If
            Return String.Format("{0}{1}{2}{3}{4}{5}", RFC, NumEmpleado, FechaInicial.ToString("yyyyMMdd"), FechaFin.ToString("yyyyMMdd"), UUID.Replace("-", ""), TipoNomina)
        End Function
        ''' <summary>
        ''' Parses the payroll complement at FileName into a new NominaEntity and returns it. It
        ''' throws if the path is empty, if there is no Nomina row, or if there is a Deducciones row
        ''' without any Deduccion row. Sections with no rows are left unset on the entity.
        ''' </summary>
        Private Function CreateNominaObject(ByVal FileName As String) As NominaEntity
            Try
                Dim oPayroll As New NominaEntity()
                ' An empty or Nothing path skips all parsing and goes to the "no access to the
                ' path" exception at the end.
                If Not String.IsNullOrEmpty(FileName) Then
                    Dim dsNomin As New System.Data.DataSet
                    ' ReadXml infers the schema from the document: each element name becomes a
                    ' table, attributes become columns, and nested elements become child tables
                    ' linked to their parent. Same-named elements anywhere in the file land in the
                    ' same table.
                    dsNomin.ReadXml(FileName)
                    ' The complement must yield a Nomina table with at least one row; otherwise
                    ' the "no Nomina information" exception is raised.
                    If dsNomin IsNot Nothing AndAlso dsNomin.Tables.Contains("Nomina") AndAlso dsNomin.Tables("Nomina").Rows.Count > 0 Then
                        With oPayroll
                            ' Each column is checked before use because inference creates only the
                            ' attributes that appear in the file. Only row 0 is read, so a file
                            ' with several Nomina elements contributes just the first. Assignments
                            ' convert the Object cell to the property type at run time, and a
                            ' failed conversion surfaces through the Catch below.
                            If dsNomin.Tables("Nomina").Columns.Contains("Antiguedad") Then
                                .Antiguedad = dsNomin.Tables("Nomina").Rows(0)("Antiguedad")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("Banco") Then
                                .Banco = dsNomin.Tables("Nomina").Rows(0)("Banco")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("Clabe") Then
                                .Clabe = dsNomin.Tables("Nomina").Rows(0)("Clabe")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("Curp") Then
                                .Curp = dsNomin.Tables("Nomina").Rows(0)("Curp")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("Departamento") Then
                                .Departamento = dsNomin.Tables("Nomina").Rows(0)("Departamento")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("FechaFinalPago") Then
                                .FechaFinalPago = dsNomin.Tables("Nomina").Rows(0)("FechaFinalPago")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("FechaInicialPago") Then
                                .FechaInicialPago = dsNomin.Tables("Nomina").Rows(0)("FechaInicialPago")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("FechaInicioRelLaboral") Then
                                .FechaInicioRelLaboral = dsNomin.Tables("Nomina").Rows(0)("FechaInicioRelLaboral")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("FechaPago") Then
                                .FechaPago = dsNomin.Tables("Nomina").Rows(0)("FechaPago")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("NumDiasPagados") Then
                                .NumDiasPagados = dsNomin.Tables("Nomina").Rows(0)("NumDiasPagados")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("NumEmpleado") Then
                                .NumEmpleado = dsNomin.Tables("Nomina").Rows(0)("NumEmpleado")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("NumSeguridadSocial") Then
                                .NumSeguridadSocial = dsNomin.Tables("Nomina").Rows(0)("NumSeguridadSocial")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("PeriodicidadPago") Then
                                .PeriodicidadPago = dsNomin.Tables("Nomina").Rows(0)("PeriodicidadPago")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("Puesto") Then
                                .Puesto = dsNomin.Tables("Nomina").Rows(0)("Puesto")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("RegistroPatronal") Then
                                .RegistroPatronal = dsNomin.Tables("Nomina").Rows(0)("RegistroPatronal")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("RiesgoPuesto") Then
                                .RiesgoPuesto = dsNomin.Tables("Nomina").Rows(0)("RiesgoPuesto")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("SalarioBaseCotApor") Then
                                ' The column SalarioBaseCotApor feeds the property
                                ' SalarioBaseCotApoor; the two names differ, so renaming either
                                ' side needs care.
                                .SalarioBaseCotApoor = dsNomin.Tables("Nomina").Rows(0)("SalarioBaseCotApor")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("SalarioDiarioIntegrado") Then
                                .SalarioDiarioIntegrado = dsNomin.Tables("Nomina").Rows(0)("SalarioDiarioIntegrado")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("TipoContrato") Then
                                .TipoContrato = dsNomin.Tables("Nomina").Rows(0)("TipoContrato")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("TipoJornada") Then
                                .TipoJornada = dsNomin.Tables("Nomina").Rows(0)("TipoJornada")
                            End If
                            If dsNomin.Tables("Nomina").Columns.Contains("TipoRegimen") Then
                                .TipoRegimen = dsNomin.Tables("Nomina").Rows(0)("TipoRegimen")
                            End If
                            'Consultar Deducciones
                            If dsNomin.Tables.Contains("Deducciones") AndAlso dsNomin.Tables("Deducciones").Rows.Count > 0 Then
                                ' A DeduccionesEntity is created only when a Deducciones row
                                ' exists, so DeduccionesEntity stays at its default when the file
                                ' has no deductions.
                                .DeduccionesEntity = New DeduccionesEntity
                                ' Totals come from the first Deducciones row only.
                                If dsNomin.Tables("Deducciones").Columns.Contains("TotalExento") Then
                                    .DeduccionesEntity.TotalExento = dsNomin.Tables("Deducciones").Rows(0)("TotalExento")
                                End If
                                If dsNomin.Tables("Deducciones").Columns.Contains("TotalGravado") Then
                                    .DeduccionesEntity.TotalGravado = dsNomin.Tables("Deducciones").Rows(0)("TotalGravado")
                                End If
                                'Consultar Deduccion
                                If dsNomin.Tables.Contains("Deduccion") AndAlso dsNomin.Tables("Deduccion").Rows.Count > 0 Then
                                    ' The list is rebuilt here, and every inferred Deduccion row
                                    ' is added in document order, whichever Deducciones element it
                                    ' was nested under.
                                    .DeduccionesEntity.DeduccionEntity = New List(Of DeduccionEntity)
                                    For Each rwDeduccion As DataRow In dsNomin.Tables("Deduccion").Rows
                                        Dim oDeduccionTmp As New DeduccionEntity()
                                        If dsNomin.Tables("Deduccion").Columns.Contains("Clave") Then
                                            oDeduccionTmp.Clave = rwDeduccion("Clave")
                                        End If
                                        If dsNomin.Tables("Deduccion").Columns.Contains("Concepto") Then
                                            oDeduccionTmp.Concepto = rwDeduccion("Concepto")
                                        End If
                                        If dsNomin.Tables("Deduccion").Columns.Contains("ImporteExento") Then
                                            oDeduccionTmp.ImporteExento = rwDeduccion("ImporteExento")
                                        End If
                                        If dsNomin.Tables("Deduccion").Columns.Contains("ImporteGravado") Then
                                            oDeduccionTmp.ImporteGravado = rwDeduccion("ImporteGravado")
                                        End If
                                        If dsNomin.Tables("Deduccion").Columns.Contains("TipoDeduccion") Then
                                            oDeduccionTmp.TipoDeduccion = rwDeduccion("TipoDeduccion")
                                        End If
                                        ' Columns missing from the table leave the matching
                                        ' property at its default, yet the item is still added.
                                        .DeduccionesEntity.DeduccionEntity.Add(oDeduccionTmp)
                                    Next rwDeduccion
                                Else
                                    ' A Deducciones section with no Deduccion rows aborts the
                                    ' whole load, unlike the other sections, which are simply
                                    ' skipped.
                                    Throw New Exception("Este archivo no tiene nodo deduccion.")
                                End If
                            End If
                            'Consulta de HorasExtras
                            If dsNomin.Tables.Contains("HorasExtras") AndAlso dsNomin.Tables.Contains("HorasExtra") AndAlso dsNomin.Tables("HorasExtra").Rows.Count > 0 Then
                                ' Overtime is loaded only when both the HorasExtras container
                                ' table and the HorasExtra item table exist and the item table has
                                ' rows. The list is created fresh each time, one entry per row.
                                .HorasExtraEntity = New List(Of HoraExtraEntity)
                                For Each rwHE As DataRow In dsNomin.Tables("HorasExtra").Rows
                                    Dim oHorasExtraTmp As New HoraExtraEntity
                                    If dsNomin.Tables("HorasExtra").Columns.Contains("Dias") Then
                                        oHorasExtraTmp.Dias = rwHE("Dias")
                                    End If
                                    ' The HorasExtra column is read from the table of the same
                                    ' name, so both the table and the attribute share that name.
                                    If dsNomin.Tables("HorasExtra").Columns.Contains("HorasExtra") Then
                                        oHorasExtraTmp.HorasExtra = rwHE("HorasExtra")
                                    End If
                                    If dsNomin.Tables("HorasExtra").Columns.Contains("ImportePagado") Then
                                        oHorasExtraTmp.ImportePagado = rwHE("ImportePagado")
                                    End If
                                    If dsNomin.Tables("HorasExtra").Columns.Contains("TipoHoras") Then
                                        oHorasExtraTmp.TipoHoras = rwHE("TipoHoras")
                                    End If
                                    .HorasExtraEntity.Add(oHorasExtraTmp)
                                Next rwHE
                            End If
                            'Consulta incapacidades
                            If dsNomin.Tables.Contains("Incapacidades") AndAlso dsNomin.Tables.Contains("Incapacidad") AndAlso dsNomin.Tables("Incapacidad").Rows.Count > 0 Then
                                ' Disabilities follow the same pattern: both the Incapacidades and
                                ' Incapacidad tables must exist and Incapacidad must have rows,
                                ' else IncapacidadEntity keeps its default.
                                .IncapacidadEntity = New List(Of IncapacidadEntity)
                                For Each rwInc As DataRow In dsNomin.Tables("Incapacidad").Rows
                                    Dim oIncapacidadTmp As New IncapacidadEntity
                                    If dsNomin.Tables("Incapacidad").Columns.Contains("Descuento") Then
                                        oIncapacidadTmp.Descuento = rwInc("Descuento")
                                    End If
                                    If dsNomin.Tables("Incapacidad").Columns.Contains("DiasIncapacidad") Then
                                        oIncapacidadTmp.DiasIncapacidad = rwInc("DiasIncapacidad")
                                    End If
                                    If dsNomin.Tables("Incapacidad").Columns.Contains("TipoIncapacidad") Then
                                        oIncapacidadTmp.TipoIncapacidad = rwInc("TipoIncapacidad")
                                    End If
                                    .IncapacidadEntity.Add(oIncapacidadTmp)
                                Next rwInc
                            End If
                            'Consulta de percepciones
                            If dsNomin.Tables.Contains("Percepciones") AndAlso dsNomin.Tables.Contains("Percepcion") AndAlso dsNomin.Tables("Percepcion").Rows.Count > 0 Then
                                ' Percepciones is loaded only when both the container and item
                                ' tables exist and there are item rows, so a Percepciones element
                                ' with no Percepcion children leaves PercepcionesEntity unset.
                                .PercepcionesEntity = New PercepcionesEntity
                                ' As with deductions, the totals come only from the first
                                ' Percepciones row.
                                If dsNomin.Tables("Percepciones").Columns.Contains("TotalExento") Then
                                    .PercepcionesEntity.TotalExento = dsNomin.Tables("Percepciones").Rows(0)("TotalExento")
                                End If
                                If dsNomin.Tables("Percepciones").Columns.Contains("TotalGravado") Then
                                    .PercepcionesEntity.TotalGravado = dsNomin.Tables("Percepciones").Rows(0)("TotalGravado")
                                End If
                                ' All Percepcion rows are appended, in document order, to the list
                                ' on the new PercepcionesEntity.
                                For Each rwPercepcion As DataRow In dsNomin.Tables("Percepcion").Rows
                                    Dim oPercepcionTmp As New PercepcionEntity
                                    If dsNomin.Tables("Percepcion").Columns.Contains("Clave") Then
                                        oPercepcionTmp.Clave = rwPercepcion("Clave")
                                    End If
                                    If dsNomin.Tables("Percepcion").Columns.Contains("Concepto") Then
                                        oPercepcionTmp.Concepto = rwPercepcion("Concepto")
                                    End If
                                    If dsNomin.Tables("Percepcion").Columns.Contains("ImporteExento") Then
                                        oPercepcionTmp.ImporteExento = rwPercepcion("ImporteExento")
                                    End If
                                    If dsNomin.Tables("Percepcion").Columns.Contains("ImporteGravado") Then
                                        oPercepcionTmp.ImporteGravado = rwPercepcion("ImporteGravado")
                                    End If
                                    If dsNomin.Tables("Percepcion").Columns.Contains("TipoPercepcion") Then
                                        oPercepcionTmp.TipoPercepcion = rwPercepcion("TipoPercepcion")
                                    End If
                                    ' The list receiving perceptions is not created in this
                                    ' method, so it must already exist on a new
                                    ' PercepcionesEntity.
                                    .PercepcionesEntity.PersepcionEntity.Add(oPercepcionTmp)
                                Next rwPercepcion
                            End If
                        End With
                        ' Returned only after every section has been copied; any exception above
                        ' means no partially filled entity reaches the caller.
                        Return oPayroll
                    Else
                        ' Reached when the file parses but has no Nomina table or that table has
                        ' no rows.
                        Throw New Exception("El archivo no tiene informacion relacionada con el complemento Nomina.")
                    End If
                Else
                    ' Raised for an empty or Nothing FileName; no file access is attempted in that
                    ' case.
                    Throw New Exception("No pude obtener acceso a la ruta del xml.")
                End If

            Catch ex As Exception
                ' Every exception, including the three raised above, is replaced by a new plain
                ' Exception. Its message joins the original message and stack trace with a line
                ' break. The original exception type and InnerException are not kept, so callers
                ' can tell failures apart only by message text.
                Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
            End Try


        End Function

#End Region

    End Class
End Namespace
