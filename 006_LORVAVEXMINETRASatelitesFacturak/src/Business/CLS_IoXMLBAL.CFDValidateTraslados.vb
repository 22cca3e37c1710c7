' Moves processed XML files into dated or named folders, and builds the business entities stored
' for each invoice. A master entity is filled from the columns of a DataRow, with the one-letter
' voucher type turned into a word, and is given a default grouping found through
' CLS_AgrupacionesBAL. Each file-path entry point is dispatched on a version string to a
' version-specific builder. Those builders load the comprobante from disk and turn each
' transferred tax into its own CLS_gTrasladosInfo for that comprobante Id. GetCFDValidateDT
' supplies an empty table whose columns come from an embedded XML schema.
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports System.Xml
Imports System.Data.SqlClient
Imports System.IO
Imports MinetraCore
Imports CFDlibSerializer.v1.Serializer

Imports LORVAVEX.Data.SqlServer
Imports LORVAVEX.Data

Namespace Business
Partial Public Class CLS_IoXMLBAL

    ''' <summary>
    ''' Moves a file into a subfolder of OutputDirectory, replacing any file of the same name
    ''' already there. If either path is empty the call does nothing, and a missing source file is
    ''' skipped without error.
    ''' </summary>
    Public Shared Sub Movexml(ByVal fullFileName As String, ByVal OutputDirectory As String, Optional OutputSubDirectory As String = "")

        Try
            If Not [String].IsNullOrEmpty(OutputDirectory) AndAlso Not [String].IsNullOrEmpty(fullFileName) Then
                ''Split file name 
                Dim xfooFilename As String = fullFileName.Split("\").Last

                ''Date for the Folder inside dir
                Dim dateFolder As String = ""
                ' A blank or whitespace-only subdirectory means a folder named after today's date:
                ' an underscore, the four-digit year, then the two-digit month and day. The 7th of
                ' March, for example, gives a name ending in 0307.
                If OutputSubDirectory.Trim = [String].Empty Then
                    dateFolder = Path.Combine(OutputDirectory, [String].Format("_{2}{1}{0}", Now.Day.ToString.PadLeft(2, "0"), Now.Month.ToString.PadLeft(2, "0"), Now.Year))
                Else
                    dateFolder = Path.Combine(OutputDirectory, OutputSubDirectory)
                End If

                ''Si No existe la carpeta la crea para que no puede marcar error 
                If Not Directory.Exists(dateFolder) Then
                    ' CreateDirectory also creates any missing parent folders, so OutputDirectory
                    ' itself need not exist yet.
                    Directory.CreateDirectory(dateFolder)
                End If

                ''Set new location for moving xml 
                Dim newLocation As String = Path.Combine(dateFolder, xfooFilename)


                ''Check if file exists
                If IO.File.Exists(fullFileName) Then
                    ' File.Move fails when the destination already exists, so an earlier copy is
                    ' deleted first and the newer file wins.
                    If IO.File.Exists(newLocation) Then
                        IO.File.Delete(newLocation)
                    End If
                    File.Move(fullFileName, newLocation)
                End If
            End If
        Catch ex As Exception
            ' Any IO failure, such as a locked file or missing rights, reaches the caller.
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' Returns the Spanish name of the date's month, so a date in month 3 gives "Marzo". Unlike the
    ''' other members, this one is an instance method.
    ''' </summary>
    Public Function GetMonthName(ByVal FechaPago As Date) As [String]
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
        End Select

        Return Nothing
    End Function
#Region "MetodosEstaticosCFDValidate"

    ''' <summary>
    ''' Each call returns a new table that has the resource schema's columns and no rows.
    ''' </summary>
    Public Shared Function GetCFDValidateDT() As DataTable

        Dim CFDValidateDT As New DataTable
        CFDValidateDT.ReadXmlSchema(New StringReader(My.Resources.CFDValidateStruct))
        Return CFDValidateDT

    End Function

    'Agregados nvo 4.0
    Public Shared Function CreategMaestraObject(ByVal Row As DataRow) As Entity.CLS_gMaestraInfo
        Try
            ' This overload tolerates nulls in Folio, Serie, uuid, TipoCambio and Sucursal. It
            ' uses the shared grouping logic without setting a connection string, and it also
            ' fills Sucursal and the payment fields.
            If Row Is Nothing Then
                Return Nothing
            End If

            Dim gMaestraInfo As New Entity.CLS_gMaestraInfo()
            Dim AgrupBal As New CLS_AgrupacionesBAL
            With gMaestraInfo
                ' A null Folio becomes an empty string, and any other value is trimmed.
                .Folio = If(Row("Folio") IsNot DBNull.Value, Row("Folio").ToString.Trim, "")
                'Validación para las facturas que contienen milisegundos y evitar así el error al hacer parse del formato de fecha
                If Not String.IsNullOrEmpty(DateTime.Parse(CStr(Row("FechaTimbrado"))).ToString("%K")) Then
                    .FechaTimbrado = DateTimeOffset.Parse(CStr(Row("FechaTimbrado")), Nothing).UtcDateTime
                Else
                    .FechaTimbrado = DateTime.Parse(CStr(Row("FechaTimbrado")))
                End If
                If Not String.IsNullOrEmpty(DateTime.Parse(CStr(Row("FechaFacturacion"))).ToString("%K")) Then
                    .FechaFacturacion = DateTimeOffset.Parse(CStr(Row("FechaFacturacion")), Nothing).UtcDateTime
                Else
                    .FechaFacturacion = DateTime.Parse(CStr(Row("FechaFacturacion")))
                End If
                .Iva = CDbl(Row("Iva"))
                .Origen = CStr(Row("Origen"))
                ' ToString on a null column yields an empty string, so the names and RFCs never
                ' end up Nothing.
                .RazonSocialEmisor = Row("RazonSocialEmisor").ToString().Trim()
                .RazonSocialReceptor = Row("RazonSocialReceptor").ToString().Trim()
                .RFCEmisor = Row("RFCEmisor").ToString.Trim()
                .RFCReceptor = Row("RFCReceptor").ToString.Trim()
                ' Serie is not trimmed, unlike Folio and uuid.
                .Serie = If(Row("Serie") IsNot DBNull.Value, Row("Serie").ToString, "")
                .Subtotal = CDbl(Row("Subtotal"))
                .Total = CDbl(Row("Total"))
                .uuid = If(Row("uuid") IsNot DBNull.Value, Row("uuid").ToString.Trim, "")
                .XML = Row("XML").ToString()
                .VersionCFDI = Row("Version").ToString()
                ' N is stored as "nomina", as in the connection-string overload.
                ' Unknown codes are kept as read, untrimmed.
                If Trim(CStr(Row("TipoComprobante"))) = "I" Then
                    .TipoComprobante = "ingreso"
                ElseIf Trim(CStr(Row("TipoComprobante"))) = "E" Then
                    .TipoComprobante = "egreso"
                    
                ElseIf Trim(CStr(Row("TipoComprobante"))) = "T" Then
                    .TipoComprobante = "traslado"

                ElseIf Trim(CStr(Row("TipoComprobante"))) = "N" Then
                    .TipoComprobante = "nomina"
                ElseIf Trim(CStr(Row("TipoComprobante"))) = "P" Then
                    .TipoComprobante = "pago"
                Else
                    .TipoComprobante = CStr(Row("TipoComprobante"))
                End If
                ' The year comes from the column "Anio", and CInt fails if that column is null.
                .Año = CInt(Row("Anio"))
                .Mes = CStr(Row("Mes"))
                .Moneda = Row("Moneda").ToString.Trim()
                ' When the column does not hold a numeric value, TipoDeCambio keeps its default.
                If IsNumeric(Row("TipoCambio")) Then
                    .TipoDeCambio = CDbl(IIf(IsDBNull(Row("TipoCambio")), 0, Row("TipoCambio")))
                End If
                ' Sucursal is read only when the table has that column, so tables without it can
                ' still be converted.
                If Row.Table.Columns.Contains("Sucursal") AndAlso Not IsDBNull(Row("Sucursal")) Then
                    .Sucursal = CInt(Row("Sucursal"))
                End If
                ' Every new entity starts out marked as not yet validated.
                .Informacion = "No se ha validado este documento."

                Dim agrupacion As Entity.CLS_AgrupacionesInfo

                ' The first lookup uses the mapped word, so an "N" row looks for "nomina".
                agrupacion = AgrupBal.GetAgrupacionSinClasificar(.Origen, .TipoComprobante)

                ' Payroll tries "egreso" next, and any type that is still unmatched falls back to
                ' "ingreso". For example, a "P" row with no "pago" grouping gets the "ingreso"
                ' grouping. If no lookup finds one, AgrupacionId keeps its default.
                If Trim(CStr(Row("TipoComprobante"))) = "N" AndAlso agrupacion Is Nothing Then
                    agrupacion = AgrupBal.GetAgrupacionSinClasificar(.Origen, "egreso")
                End If

                If agrupacion Is Nothing Then
                    agrupacion = AgrupBal.GetAgrupacionSinClasificar(.Origen, "ingreso")
                End If

                If agrupacion IsNot Nothing Then
                    .AgrupacionId = agrupacion.Id
                End If

                ' These columns are required here, because CStr fails on a null value.
                .FormaDePago = CStr(Row("FormaDePago"))
                .MetodoDePago = CStr(Row("MetodoDePago"))

            End With
            Return gMaestraInfo
        Catch ex As Exception
            Throw ex
        Finally

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' This stricter overload converts every column directly, so a null in any field it reads
    ''' throws. It leaves Sucursal, FormaDePago and MetodoDePago unset.
    ''' </summary>
    Public Shared Function CreategMaestraObject(ByVal Row As DataRow, ByVal ConnectionString As String) As Entity.CLS_gMaestraInfo
        Try
            If Row Is Nothing Then
                Return Nothing
            End If

            Dim gMaestraInfo As New Entity.CLS_gMaestraInfo()
            ' The connection string goes to the grouping lookups, so they run against the given
            ' database.
            Dim AgrupBal As New CLS_AgrupacionesBAL() With {
                .ConnectionString = ConnectionString
                }
            With gMaestraInfo
                ' CDate applies the current culture and does no offset conversion, unlike the
                ' other overload.
                .FechaTimbrado = CDate(Row("FechaTimbrado"))
                .FechaFacturacion = CDate(Row("FechaFacturacion"))
                .Folio = CStr(Row("Folio"))
                .Iva = CDbl(Row("Iva"))
                .Origen = CStr(Row("Origen"))
                .RazonSocialEmisor = Convert.ToString(Row("RazonSocialEmisor"))
                .RazonSocialReceptor = Convert.ToString(Row("RazonSocialReceptor"))
                .RFCEmisor = CStr(Row("RFCEmisor"))
                .RFCReceptor = CStr(Row("RFCReceptor"))
                .Serie = CStr(Row("Serie"))
                .Subtotal = CDbl(Row("Subtotal"))
                .Total = CDbl(Row("Total"))
                .uuid = CStr(Row("uuid"))
                .XML = CStr(Row("XML"))
                .VersionCFDI = Row("Version").ToString()

                If Trim(CStr(Row("TipoComprobante"))) = "I" Then
                    .TipoComprobante = "ingreso"
                ElseIf Trim(CStr(Row("TipoComprobante"))) = "E" Then
                    .TipoComprobante = "egreso"
                ElseIf Trim(CStr(Row("TipoComprobante"))) = "T" Then
                    .TipoComprobante = "traslado"
                ElseIf Trim(CStr(Row("TipoComprobante"))) = "N" Then
                    .TipoComprobante = "nomina"
                ElseIf Trim(CStr(Row("TipoComprobante"))) = "P" Then
                    .TipoComprobante = "pago"
                Else
                    .TipoComprobante = CStr(Row("TipoComprobante"))
                End If

                .Año = CInt(Row("Anio"))
                .Mes = CStr(Row("Mes"))
                ' Moneda is kept untrimmed here.
                .Moneda = CStr(Row("Moneda"))
                .TipoDeCambio = CDbl(Row("TipoCambio"))
                .Informacion = "No se ha validado este documento."

                ' As in the other overload, the lookup falls back to "egreso" for N, then to
                ' "ingreso". If all of them find nothing, AgrupacionId keeps its default.
                Dim agrupacion As Entity.CLS_AgrupacionesInfo = AgrupBal.GetAgrupacionSinClasificar(.Origen, .TipoComprobante)
                If agrupacion Is Nothing AndAlso Trim(CStr(Row("TipoComprobante"))) = "N" Then agrupacion = AgrupBal.GetAgrupacionSinClasificar(.Origen, "egreso")
                If agrupacion Is Nothing Then agrupacion = AgrupBal.GetAgrupacionSinClasificar(.Origen, "ingreso")
                If agrupacion IsNot Nothing Then .AgrupacionId = agrupacion.Id

            End With
            Return gMaestraInfo
        Catch ex As Exception
            Throw ex
        Finally

        End Try
        Return Nothing
    End Function

    Public Shared Function CreategComprobanteObject(ByVal Row As DataRow, ByVal Id As Integer, ByVal version_comprobante As String, ByVal Optional _ConnectionString As String = "") As Entity.CLS_gComprobanteInfo

        ' Reads the file path from the row's FullFileName column and delegates to the path-based
        ' overload.
        Return CreategComprobanteObject(Row("FullFileName"), Id, version_comprobante, _ConnectionString)

    End Function

    Public Shared Function CreategComprobanteObject(ByVal FullFileName As String, ByVal Id As Integer, ByVal version_comprobante As String, ByVal Optional _ConnectionString As String = "") As Entity.CLS_gComprobanteInfo
        ' Only "2.2" and "3.2" are matched exactly. Any other string, including an empty one, goes
        ' to the 3.3 builder, which is also the only one that receives the connection string.
        If version_comprobante = "2.2" Then
            Return CreategComprobanteObject2_2(Nothing, FullFileName, Id)
        ElseIf version_comprobante = "3.2" Then
            Return CreategComprobanteObject(Nothing, FullFileName, Id)
        Else
            Return CreategComprobanteObject3_3(Nothing, FullFileName, Id, _ConnectionString)
        End If

    End Function

    Public Shared Function ImpuestosTrasladosComprobante(ByVal Row As DataRow, ByVal Id As Integer, ByVal version_comprobante As String) As List(Of Entity.CLS_gTrasladosInfo)

        ' Reads the file path from the row's FullFileName column and uses the same version
        ' dispatch as the path-based overload.
        Return ImpuestosTrasladosComprobante(Row("FullFileName"), Id, version_comprobante)

    End Function

    Public Shared Function ImpuestosTrasladosComprobante(ByVal FullFileName As String, ByVal Id As Integer, ByVal version_comprobante As String) As List(Of Entity.CLS_gTrasladosInfo)

        If version_comprobante = "2.2" Then
            Return ImpuestosTrasladosComprobante2_2(Nothing, FullFileName, Id)
        ElseIf version_comprobante = "3.2" Then
            ' Passing Nothing first selects the 3.2 parser overload below.
            Return ImpuestosTrasladosComprobante(Nothing, FullFileName, Id)
        Else
            ' As with the comprobante builders, every unmatched version string is treated as 3.3.
            Return ImpuestosTrasladosComprobante3_3(Nothing, FullFileName, Id)
        End If

    End Function

    Public Shared Function ImpuestosTrasladosComprobante(ByVal gComprobanteInfo As Entity.CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Integer) As List(Of Entity.CLS_gTrasladosInfo)
        Try
            ''Aqui se genera el comprobante tipo 3.2  

            Dim gTrasladosInfo As New Entity.CLS_gTrasladosInfo
            Dim gTrasladosInfoList As New List(Of Entity.CLS_gTrasladosInfo)
            ' Loads the file as a 3.2 comprobante and returns one entity per transferred tax, in
            ' document order.
            Dim Cfd = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FullFileName)

            For x As Integer = 0 To Cfd.Impuestos.Traslados.Count - 1
                ' A new entity is made on each pass, so every list item is a separate object.
                gTrasladosInfo = New Entity.CLS_gTrasladosInfo()
                With gTrasladosInfo
                    Dim Impuesto As Object = String.Empty
                    ' Both the numeric code and the tax name are accepted, so "002" and "IVA" both
                    ' give "IVA". An unknown value leaves impuesto empty.
                    Select Case Cfd.Impuestos.Traslados(x).impuesto.ToString()
                        Case "001", "ISR"
                            Impuesto = "ISR"
                        Case "002", "IVA"
                            Impuesto = "IVA"
                        Case "003", "IEPS"
                            Impuesto = "IEPS"
                    End Select
                    ' An empty amount counts as 0. Any other text is parsed with the current
                    ' culture, so a malformed amount throws.
                    Dim ImporteTraslado As Double = If(Cfd.Impuestos.Traslados(x).importe.ToString() = "", 0, Double.Parse(Cfd.Impuestos.Traslados(x).importe.ToString()))
                    .IdComprobante = Id
                    ' These fields are set to empty strings because this builder reads no tax key
                    ' or factor type.
                    .Clave_Impuesto = ""
                    .TipoFactor = ""
                    .impuesto = CStr(Impuesto)
                    .importe = CDec(ImporteTraslado)
                    ' The rate comes from the attribute's text and is converted with the current
                    ' culture.
                    .tasa = CDec(Cfd.Impuestos.Traslados(x).tasa.ToString())
                    gTrasladosInfoList.Add(gTrasladosInfo)
                End With
            Next

            Return gTrasladosInfoList
        Catch ex As Exception
            Throw ex
        Finally

        End Try
        Return Nothing
    End Function
    Public Shared Function ImpuestosTrasladosComprobante2_2(ByVal gComprobanteInfo As Entity.CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Integer) As List(Of Entity.CLS_gTrasladosInfo)
        Try
            Dim gTrasladosInfo As New Entity.CLS_gTrasladosInfo
            Dim gTrasladosInfoList As New List(Of Entity.CLS_gTrasladosInfo)
            ' Mirrors the 3.2 builder, using the 2.2 entity model, with the same name mapping and
            ' empty key and factor.
            Dim Cfd = EntityObjects.cfdv2_2.Comprobante.LoadFromFile(FullFileName)

            For x As Integer = 0 To Cfd.Impuestos.Traslados.Count - 1
                gTrasladosInfo = New Entity.CLS_gTrasladosInfo()
                With gTrasladosInfo
                    Dim Impuesto As Object = String.Empty
                    Select Case Cfd.Impuestos.Traslados(x).impuesto.ToString()
                        Case "001", "ISR"
                            Impuesto = "ISR"
                        Case "002", "IVA"
                            Impuesto = "IVA"
                        Case "003", "IEPS"
                            Impuesto = "IEPS"
                    End Select
                    Dim ImporteTraslado As Double = If(Cfd.Impuestos.Traslados(x).importe.ToString() = "", 0, Double.Parse(Cfd.Impuestos.Traslados(x).importe.ToString()))
                    .IdComprobante = Id
                    .Clave_Impuesto = ""
                    .TipoFactor = ""
                    .impuesto = CStr(Impuesto)
                    .importe = CDec(ImporteTraslado)
                    .tasa = CDec(Cfd.Impuestos.Traslados(x).tasa.ToString())
                    gTrasladosInfoList.Add(gTrasladosInfo)
                End With
            Next

            Return gTrasladosInfoList
        Catch ex As Exception
            Throw ex
        Finally

        End Try
        Return Nothing
    End Function
    Public Shared Function ImpuestosTrasladosComprobante3_3(ByVal gComprobanteInfo As Entity.CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Integer) As List(Of Entity.CLS_gTrasladosInfo)
        Try
            Dim gTrasladosInfo As New Entity.CLS_gTrasladosInfo
            Dim gTrasladosInfoList As New List(Of Entity.CLS_gTrasladosInfo)
            Dim Cfd = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FullFileName)

            For x As Integer = 0 To Cfd.Impuestos.Traslados.Count - 1
                gTrasladosInfo = New Entity.CLS_gTrasladosInfo()
                With gTrasladosInfo
                    Dim Impuesto As Object = String.Empty
                    ' Only the numeric codes are mapped here. A name such as "IVA" leaves impuesto
                    ' empty.
                    Select Case Cfd.Impuestos.Traslados(x).Impuesto.ToString()
                        Case "001"
                            Impuesto = "ISR"
                        Case "002"
                            Impuesto = "IVA"
                        Case "003"
                            Impuesto = "IEPS"
                    End Select
                    Dim ImporteTraslado As Double = If(Cfd.Impuestos.Traslados(x).Importe.ToString() = "", 0, Double.Parse(Cfd.Impuestos.Traslados(x).Importe.ToString()))
                    .IdComprobante = Id
                    ' The raw code is kept alongside the mapped name, so Clave_Impuesto holds
                    ' "002" while impuesto holds "IVA".
                    .Clave_Impuesto = Cfd.Impuestos.Traslados(x).Impuesto.ToString()
                    .TipoFactor = Cfd.Impuestos.Traslados(x).TipoFactor.ToString()
                    .impuesto = CStr(Impuesto)
                    .importe = CDec(ImporteTraslado)
                    ' TasaOCuota fills the same tasa field that the older versions fill from their
                    ' rate attribute.
                    .tasa = CDec(Cfd.Impuestos.Traslados(x).TasaOCuota.ToString())
                    gTrasladosInfoList.Add(gTrasladosInfo)
                End With
            Next

            Return gTrasladosInfoList
        Catch ex As Exception
            Throw ex
        Finally

        End Try
        Return Nothing
    End Function
#End Region

End Class
End Namespace
