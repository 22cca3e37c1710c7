' Turns invoice data into entity objects. A database row becomes a master record with its
' receipt-type code spelled out and an unclassified grouping id looked up through
' CLS_AgrupacionesBAL. The tax-transfer lines of an invoice XML file become a list of
' CLS_gTrasladosInfo. Dispatchers route a version string of "2.2" or "3.2" to the matching loader,
' and any other value to the 3.3 loader. DataRow overloads read the file path from the row's
' "FullFileName" column and forward it to the string overloads. Small helpers move a processed
' file into a subfolder, name a month in Spanish and build an empty validation table from an
' embedded schema.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CFDIv3_3


Namespace Business

    Partial Public Class CLS_IoXMLBAL


#Region " Methods "

        ''' <summary>
        ''' Moves a file into a subfolder of OutputDirectory, replacing any file of the same name
        ''' there. It does nothing when either path argument is null or empty. When the source file
        ''' does not exist, the subfolder may still be created but nothing is moved. Exceptions are
        ''' rethrown to the caller.
        ''' </summary>
        Public Shared Sub Movexml(ByVal fullFileName As String, ByVal OutputDirectory As String, Optional ByVal OutputSubDirectory As String = "")

            Try

                If Not String.IsNullOrEmpty(OutputDirectory) AndAlso Not String.IsNullOrEmpty(fullFileName) Then

                    ' The file name is the text after the last backslash. A path with no backslash
                    ' is used whole.
                    Dim xFileName As String = fullFileName.Split("\").Last
                    Dim subTarget As String

                    ' A blank or whitespace-only subfolder name selects a date-named folder
                    ' instead.
                    If OutputSubDirectory.Trim = String.Empty Then

                        ' The placeholders are ordered year, month, day, with month and day padded
                        ' to two digits. Day 5 of month 3 in year Y gives the folder "_Y0305".
                        subTarget = Path.Combine(OutputDirectory, String.Format("_{2}{1}{0}", Now.Day.ToString.PadLeft(2, "0"), Now.Month.ToString.PadLeft(2, "0"), Now.Year))

                    Else

                        subTarget = Path.Combine(OutputDirectory, OutputSubDirectory)

                    End If

                    ' CreateDirectory also creates any missing parent folders. The folder is
                    ' created before the source file is checked, so it can appear even when
                    ' nothing is moved.
                    If Not Directory.Exists(subTarget) Then Directory.CreateDirectory(subTarget)

                    Dim target As String = Path.Combine(subTarget, xFileName)

                    If File.Exists(fullFileName) Then

                        ' File.Move throws when the destination already exists, so any earlier
                        ' copy is deleted first and the new file takes its place.
                        If File.Exists(target) Then File.Delete(target)
                        File.Move(fullFileName, target)

                    End If

                End If

            Catch ex As Exception

                Throw ex

            End Try

        End Sub

        ''' <summary>
        ''' Maps the month of FechaPago (1 to 12) to its Spanish name. This is an instance method,
        ''' unlike the shared members around it.
        ''' </summary>
        Public Function GetMonthName(ByVal FechaPago As DateTime) As String

            Select Case FechaPago.Month
                Case 1
                    Return "Enero"
                Case 2
                    Return "Febrero"
                Case 3
                    Return "Marzo"
                Case 4
                    Return "Abril"
                Case 5
                    Return "Mayo"
                Case 6
                    Return "Junio"
                Case 7
                    Return "Julio"
                Case 8
                    Return "Agosto"
                Case 9
                    Return "Septiembre"
                Case 10
                    Return "Octubre"
                Case 11
                    Return "Noviembre"
                Case 12
                    Return "Diciembre"
                Case Else
                    Return Nothing

            End Select

        End Function

        ''' <summary>
        ''' Returns a DataTable that has columns but no rows. ReadXmlSchema loads only the structure
        ''' described by the CFDValidateStruct resource text.
        ''' </summary>
        Public Shared Function GetCFDValidateDT() As DataTable

            Dim DT As New DataTable

            DT.ReadXmlSchema(New IO.StringReader(My.Resources.CFDValidateStruct))

            Return DT

        End Function

#End Region


#Region "Instance Methods"


        ''' <summary>
        ''' Builds a master record from a row, returning Nothing when the row is Nothing. Folio,
        ''' Serie and uuid turn DBNull into an empty string. Most text fields are trimmed, dates
        ''' with an offset are converted to UTC, and TipoCambio and Sucursal are optional. The
        ''' grouping id is resolved with a default CLS_AgrupacionesBAL.
        ''' </summary>
        Public Shared Function CreategMaestraObject(ByVal Row As DataRow) As CLS_gMaestraInfo


            Try

                If Not Row Is Nothing Then

                    Dim Result As New CLS_gMaestraInfo
                    Dim oAgrupacionBAL As New CLS_AgrupacionesBAL

                    With Result

                        .Folio = If(Row("Folio") IsNot DBNull.Value, Row("Folio").ToString.Trim(), "")

                        ' The "%K" format gives the offset text for a date parsed from text that
                        ' carries a zone, and an empty string otherwise. With an offset, the value
                        ' is normalised to UTC, so 10:00 at -06:00 is stored as 16:00. Without
                        ' one, the parsed time is kept unchanged.
                        If Not String.IsNullOrEmpty(DateTime.Parse(Row("FechaTimbrado")).ToString("%K")) Then

                            .FechaTimbrado = DateTimeOffset.Parse(Row("FechaTimbrado")).UtcDateTime()

                        Else
                            'No tiene zona horaria local
                            .FechaTimbrado = DateTime.Parse(Row("FechaTimbrado"))
                        End If
                        'validacion zona horaria (sistema)

                        If Not String.IsNullOrEmpty(DateTime.Parse(Row("FechaFacturacion")).ToString("%K")) Then

                            ' Uses the same offset-to-UTC rule as FechaTimbrado.
                            .FechaFacturacion = DateTimeOffset.Parse(Row("FechaFacturacion")).UtcDateTime()

                        Else
                            'No tiene zona horaria local
                            .FechaFacturacion = DateTime.Parse(Row("FechaFacturacion"))
                        End If

                        .Iva = Row("Iva")
                        .Origen = Row("Origen")
                        .RazonSocialEmisor = Row("RazonSocialEmisor").ToString.Trim
                        .RazonSocialReceptor = Row("RazonSocialReceptor").ToString.Trim
                        .RFCEmisor = Row("RFCEmisor").ToString.Trim
                        .RFCReceptor = Row("RFCReceptor").ToString.Trim
                        .Serie = If(Row("Serie") IsNot DBNull.Value, Row("Serie").ToString(), "")
                        .Subtotal = Row("Subtotal")
                        .Total = Row("Total")
                        .uuid = If(Row("uuid") IsNot DBNull.Value, Row("uuid").ToString.Trim(), "")
                        .XML = Row("XML").ToString
                        .VersionCFDI = Row("Version").ToString

                        ' Single-letter codes are trimmed before they are compared. " I " becomes
                        ' "ingreso", and "E", "T", "N" and "P" map to egreso, traslado, nomina and
                        ' pago. Any other value is stored exactly as it came.
                        If Trim(Row("TipoComprobante")) = "I" Then
                            .TipoComprobante = "ingreso"
                        Else
                            If Trim(Row("TipoComprobante")) = "E" Then
                                .TipoComprobante = "egreso"
                            Else
                                If Trim(Row("TipoComprobante")) = "T" Then
                                    .TipoComprobante = "traslado"
                                Else
                                    If Trim(Row("TipoComprobante")) = "N" Then
                                        ' "N" is stored as "nomina", as in the overload that
                                        ' takes a connection string.
                                        .TipoComprobante = "nomina"
                                    Else
                                        If Trim(Row("TipoComprobante")) = "P" Then
                                            .TipoComprobante = "pago"
                                        Else
                                            .TipoComprobante = Row("TipoComprobante")
                                        End If

                                    End If

                                End If

                            End If

                        End If

                        .Año = Row("Anio")
                        .Mes = Row("Mes")
                        .Moneda = Row("Moneda").ToString.Trim
                        ' A null or non-numeric TipoCambio leaves TipoDeCambio at its default.
                        If IsNumeric(Row("TipoCambio")) Then
                            .TipoDeCambio = IIf(IsDBNull(Row("TipoCambio")), 0, Row("TipoCambio"))
                        End If

                        ' Sucursal is read only when the table has that column and the value is
                        ' not DBNull, so rows from tables without it still load.
                        If Row.Table.Columns.Contains("Sucursal") Then
                            If Not IsDBNull(Row("Sucursal")) Then
                                .Sucursal = Row("Sucursal")
                            End If
                        End If

                        ' Every new record starts marked as not validated.
                        .Informacion = "No se ha validado este documento."

                        'AgrupacionId
                        Dim AgrupacionesSinClasificar As CLS_AgrupacionesInfo = oAgrupacionBAL.GetAgrupacionSinClasificar(.Origen, .TipoComprobante)

                        ' The grouping lookup first uses the mapped type. For "N" it then falls
                        ' back to "egreso", and for any type it finally tries "ingreso". If none
                        ' is found, AgrupacionId keeps its default value.
                        If Trim(Row("TipoComprobante")) = "N" Then
                            If AgrupacionesSinClasificar Is Nothing Then
                                AgrupacionesSinClasificar = oAgrupacionBAL.GetAgrupacionSinClasificar(.Origen, "egreso")
                            End If
                        End If

                        If AgrupacionesSinClasificar Is Nothing Then
                            AgrupacionesSinClasificar = oAgrupacionBAL.GetAgrupacionSinClasificar(.Origen, "ingreso")
                        End If
                        If Not AgrupacionesSinClasificar Is Nothing Then
                            .AgrupacionId = AgrupacionesSinClasificar.Id
                        End If

                        ' FormaDePago and MetodoDePago are copied as they are. Only this overload
                        ' sets them.
                        .FormaDePago = Row("FormaDePago")
                        .MetodoDePago = Row("MetodoDePago")

                    End With

                    Return Result

                End If

            Catch ex As Exception

                Throw ex

            End Try

            ' Reached only when Row is Nothing.
            Return Nothing

        End Function

        ''' <summary>
        ''' This variant copies most columns directly, without DBNull handling, trimming or UTC
        ''' conversion. Only the two company names go through Convert.ToString, which turns DBNull
        ''' into an empty string. The connection string is passed to the grouping lookup. Sucursal,
        ''' FormaDePago and MetodoDePago are not set here.
        ''' </summary>
        Public Shared Function CreategMaestraObject(ByVal Row As DataRow, ByVal ConnectionString As String) As CLS_gMaestraInfo

            Try

                If Not Row Is Nothing Then

                    Dim Result As New CLS_gMaestraInfo

                    Dim oAgrupacionBAL As New CLS_AgrupacionesBAL With {.ConnectionString = ConnectionString}

                    With Result

                        .FechaTimbrado = Row("FechaTimbrado")
                        .FechaFacturacion = Row("FechaFacturacion")
                        .Folio = Row("Folio")
                        .Iva = Row("Iva")
                        .Origen = Row("Origen")
                        .RazonSocialEmisor = Convert.ToString(Row("RazonSocialEmisor"))
                        .RazonSocialReceptor = Convert.ToString(Row("RazonSocialReceptor"))
                        .RFCEmisor = Row("RFCEmisor")
                        .RFCReceptor = Row("RFCReceptor")
                        .Serie = Row("Serie")
                        .Subtotal = Row("Subtotal")
                        .Total = Row("Total")
                        .uuid = Row("uuid")
                        .XML = Row("XML")
                        .VersionCFDI = Row("Version").ToString

                        If Trim(Row("TipoComprobante")) = "I" Then
                            .TipoComprobante = "ingreso"
                        Else
                            If Trim(Row("TipoComprobante")) = "E" Then
                                .TipoComprobante = "egreso"
                            Else
                                If Trim(Row("TipoComprobante")) = "T" Then
                                    .TipoComprobante = "traslado"
                                Else
                                    If Trim(Row("TipoComprobante")) = "N" Then
                                        .TipoComprobante = "nomina"
                                    Else
                                        If Trim(Row("TipoComprobante")) = "P" Then
                                            .TipoComprobante = "pago"
                                        Else
                                            .TipoComprobante = Row("TipoComprobante")
                                        End If

                                    End If

                                End If

                            End If

                        End If

                        .Año = Row("Anio")
                        .Mes = Row("Mes")
                        .Moneda = Row("Moneda")
                        .TipoDeCambio = Row("TipoCambio")
                        .Informacion = "No se ha validado este documento."

                        ' As in the other overload, the lookup falls back to "egreso" for "N", then
                        ' to "ingreso". If all of them are missing, AgrupacionId keeps its default.
                        Dim AgrupacionesSinClasificar As CLS_AgrupacionesInfo = oAgrupacionBAL.GetAgrupacionSinClasificar(.Origen, .TipoComprobante)
                        If AgrupacionesSinClasificar Is Nothing AndAlso Trim(Row("TipoComprobante")) = "N" Then AgrupacionesSinClasificar = oAgrupacionBAL.GetAgrupacionSinClasificar(.Origen, "egreso")
                        If AgrupacionesSinClasificar Is Nothing Then AgrupacionesSinClasificar = oAgrupacionBAL.GetAgrupacionSinClasificar(.Origen, "ingreso")
                        If AgrupacionesSinClasificar IsNot Nothing Then .AgrupacionId = AgrupacionesSinClasificar.Id

                    End With

                    Return Result

                End If

            Catch ex As Exception

                Throw ex

            End Try

            Return Nothing

        End Function


        ''' <summary>
        ''' Takes the file path from the row's "FullFileName" column.
        ''' </summary>
        Public Shared Function CreategComprobanteObject(Row As DataRow, Id As Integer, version_comprobante As String, Optional ByVal _ConnectionString As String = "") As CLS_gComprobanteInfo

            Return CreategComprobanteObject(Row("FullFileName"), Id, version_comprobante, _ConnectionString)

        End Function

        ''' <summary>
        ''' "2.2" and "3.2" select their own loaders. Any other string, including an empty one, goes
        ''' to the 3.3 loader, which is the only loader that receives the connection string. Each
        ''' loader is called with Nothing for the existing comprobante argument.
        ''' </summary>
        Public Shared Function CreategComprobanteObject(ByVal FullFileName As String, Id As Integer, version_comprobante As String, Optional ByVal _ConnectionString As String = "") As CLS_gComprobanteInfo
            If version_comprobante = "2.2" Then
                Return CreategComprobanteObject2_2(Nothing, FullFileName, Id)
            ElseIf version_comprobante = "3.2" Then
                Return CreategComprobanteObject(Nothing, FullFileName, Id)
            Else
                Return CreategComprobanteObject3_3(Nothing, FullFileName, Id, _ConnectionString)

            End If


        End Function

        ''' <summary>
        ''' Takes the file path from the row's "FullFileName" column.
        ''' </summary>
        Public Shared Function ImpuestosTrasladosComprobante(Row As DataRow, Id As Integer, version_comprobante As String) As List(Of CLS_gTrasladosInfo)

            Return ImpuestosTrasladosComprobante(Row("FullFileName"), Id, version_comprobante)

        End Function


        ''' <summary>
        ''' Uses the same version routing as CreategComprobanteObject: "2.2" and "3.2" have their
        ''' own loaders, and every other value is read as 3.3.
        ''' </summary>
        Public Shared Function ImpuestosTrasladosComprobante(ByVal FullFileName As String, Id As Integer, version_comprobante As String) As List(Of CLS_gTrasladosInfo)
            If version_comprobante = "2.2" Then
                Return ImpuestosTrasladosComprobante2_2(Nothing, FullFileName, Id)
            ElseIf version_comprobante = "3.2" Then
                Return ImpuestosTrasladosComprobante(Nothing, FullFileName, Id)
            Else
                Return ImpuestosTrasladosComprobante3_3(Nothing, FullFileName, Id)

            End If


        End Function
        ''' <summary>
        ''' Reads a version 3.2 invoice file and returns one CLS_gTrasladosInfo for each transferred
        ''' tax. Clave_Impuesto and TipoFactor are left as empty strings, and the gComprobanteInfo
        ''' argument is not read.
        ''' </summary>
        Public Shared Function ImpuestosTrasladosComprobante(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, Id As Integer) As List(Of CLS_gTrasladosInfo)

            Try
                Dim oTrasladosInfo As New CLS_gTrasladosInfo
                Dim Destino = New List(Of CLS_gTrasladosInfo)
                Dim comprobante32 As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FullFileName)

                ' With no transfers, the loop bound is -1, so the loop body never runs and an
                ' empty list is returned.
                For i As Integer = 0 To comprobante32.Impuestos.Traslados.Count - 1
                    oTrasladosInfo = New CLS_gTrasladosInfo
                    With oTrasladosInfo
                        Dim Clave_Impuesto As String
                        Dim TipoFactor As String
                        Dim Importe As Double
                        ' Accepts either the numeric code or the tax name, so "002" and "IVA" both
                        ' give "IVA". An unrecognised value gives an empty string.
                        Select Case comprobante32.Impuestos.Traslados(i).impuesto.ToString
                            Case "001", "ISR"
                                Clave_Impuesto = "ISR"
                            Case "002", "IVA"
                                Clave_Impuesto = "IVA"
                            Case "003", "IEPS"
                                Clave_Impuesto = "IEPS"
                            Case Else
                                Clave_Impuesto = ""
                        End Select
                        ' An empty importe is stored as 0. Otherwise the text is parsed with
                        ' Double.Parse under the current culture, and text it cannot parse throws.
                        Importe = If(comprobante32.Impuestos.Traslados(i).importe.ToString = "", 0, Double.Parse(comprobante32.Impuestos.Traslados(i).importe.ToString))

                        .IdComprobante = Id
                        .Clave_Impuesto = ""
                        .TipoFactor = ""
                        .impuesto = Clave_Impuesto
                        .importe = Importe
                        .tasa = comprobante32.Impuestos.Traslados(i).tasa.ToString

                        Destino.Add(oTrasladosInfo)

                    End With
                Next

                Return Destino


            Catch ex As Exception

                Throw ex

            End Try


        End Function

        ''' <summary>
        ''' Works the same way as the 3.2 reader, but loads the file with the version 2.2 entity
        ''' types.
        ''' </summary>
        Public Shared Function ImpuestosTrasladosComprobante2_2(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, Id As Integer) As List(Of CLS_gTrasladosInfo)

            Try
                Dim oTrasladosInfo As New CLS_gTrasladosInfo
                Dim Destino = New List(Of CLS_gTrasladosInfo)
                Dim comprobante22 As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv2_2.Comprobante = EntityObjects.cfdv2_2.Comprobante.LoadFromFile(FullFileName)

                For i As Integer = 0 To comprobante22.Impuestos.Traslados.Count - 1
                    oTrasladosInfo = New CLS_gTrasladosInfo
                    With oTrasladosInfo
                        Dim Clave_Impuesto As String
                        Dim TipoFactor As String
                        Dim Importe As Double
                        ' Accepts codes or names, as in the 3.2 reader.
                        Select Case comprobante22.Impuestos.Traslados(i).impuesto.ToString
                            Case "001", "ISR"
                                Clave_Impuesto = "ISR"
                            Case "002", "IVA"
                                Clave_Impuesto = "IVA"
                            Case "003", "IEPS"
                                Clave_Impuesto = "IEPS"
                            Case Else
                                Clave_Impuesto = ""
                        End Select
                        Importe = If(comprobante22.Impuestos.Traslados(i).importe.ToString = "", 0, Double.Parse(comprobante22.Impuestos.Traslados(i).importe.ToString))

                        .IdComprobante = Id
                        .Clave_Impuesto = ""
                        .TipoFactor = ""
                        .impuesto = Clave_Impuesto
                        .importe = Importe
                        .tasa = comprobante22.Impuestos.Traslados(i).tasa.ToString

                        Destino.Add(oTrasladosInfo)

                    End With
                Next

                Return Destino


            Catch ex As Exception

                Throw ex

            End Try


        End Function

        ''' <summary>
        ''' Reads a version 3.3 file. Only the numeric codes "001", "002" and "003" are mapped to
        ''' ISR, IVA and IEPS. The raw Impuesto value is also kept in Clave_Impuesto, along with
        ''' TipoFactor. TasaOCuota is written into tasa.
        ''' </summary>
        Public Shared Function ImpuestosTrasladosComprobante3_3(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, Id As Integer) As List(Of CLS_gTrasladosInfo)

            Try
                Dim oTrasladosInfo As New CLS_gTrasladosInfo
                Dim Destino = New List(Of CLS_gTrasladosInfo)
                Dim comprobante33 As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FullFileName)

                ' An empty Traslados collection gives an empty list, as in the other readers.
                For i As Integer = 0 To comprobante33.Impuestos.Traslados.Count - 1
                    oTrasladosInfo = New CLS_gTrasladosInfo
                    With oTrasladosInfo
                        Dim Clave_Impuesto As String
                        Dim TipoFactor As String
                        Dim Importe As Double
                        ' Unlike the older versions, tax names are not accepted here. Anything
                        ' other than the three numeric codes maps to an empty string.
                        Select Case comprobante33.Impuestos.Traslados(i).Impuesto.ToString
                            Case "001"
                                Clave_Impuesto = "ISR"
                            Case "002"
                                Clave_Impuesto = "IVA"
                            Case "003"
                                Clave_Impuesto = "IEPS"
                            Case Else
                                Clave_Impuesto = ""
                        End Select
                        ' Uses the same empty-to-zero and culture-based parsing rule as the older
                        ' readers.
                        Importe = If(comprobante33.Impuestos.Traslados(i).Importe.ToString = "", 0, Double.Parse(comprobante33.Impuestos.Traslados(i).Importe.ToString))

                        .IdComprobante = Id
                        .Clave_Impuesto = comprobante33.Impuestos.Traslados(i).Impuesto.ToString
                        .TipoFactor = comprobante33.Impuestos.Traslados(i).TipoFactor.ToString
                        .impuesto = Clave_Impuesto
                        .importe = Importe
                        .tasa = comprobante33.Impuestos.Traslados(i).TasaOCuota.ToString

                        Destino.Add(oTrasladosInfo)

                    End With
                Next

                Return Destino


            Catch ex As Exception

                Throw ex

            End Try


        End Function


        ''' <summary>
        ''' Takes the file path from the row's "FullFileName" column and forwards it, along with the
        ''' version string, to the overload that takes a file name.
        ''' </summary>
        Public Shared Function ImpuestosRetencionesComprobante(Row As DataRow, Id As Integer, version_comprobante As String) As List(Of CLS_gRetencionesInfo)

            Return ImpuestosRetencionesComprobante(Row("FullFileName"), Id, version_comprobante)

        End Function


#End Region


    End Class

End Namespace
