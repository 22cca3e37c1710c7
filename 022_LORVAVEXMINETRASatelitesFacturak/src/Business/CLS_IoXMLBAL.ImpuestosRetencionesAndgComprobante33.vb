' Reads withholding taxes and invoice header data out of CFDI XML files into the project's entity
' objects. The first ImpuestosRetencionesComprobante overload picks a reader by version string,
' and each reader loads the file with its version's Comprobante.LoadFromFile and turns every
' Retenciones entry into its own CLS_gRetencionesInfo tagged with the caller's Id.
' CreategComprobanteObject3_3 fills a CLS_gComprobanteInfo from two parses: stamp fields come from
' a DataSet built over the processed XML text, and the other fields come from a typed 3.3 load of
' the file on disk.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports CFDlibSerializer.Entities
Imports LORVAVEX.PROCNASA.GLOBAL
Imports CFDv33.Entities

Namespace Business

    Partial Public Class CLS_IoXMLBAL

        ''' <summary>
        ''' Only the exact strings "2.2" and "3.2" are matched; every other value, including Nothing
        ''' or "4.0", goes to the 3.3 reader. Each reader is passed Nothing for the comprobante
        ''' argument, which none of them reads.
        ''' </summary>
        Public Shared Function ImpuestosRetencionesComprobante(FullFileName As String, Id As Integer, version_comprobante As String) As List(Of Entity.CLS_gRetencionesInfo)
            If version_comprobante = "2.2" Then
                Return ImpuestosRetencionesComprobante2_2(Nothing, FullFileName, Id)
            ElseIf version_comprobante = "3.2" Then
                ' This resolves to the (CLS_gComprobanteInfo, String, Integer) overload below,
                ' because Nothing, String and Integer fit that signature without narrowing.
                Return ImpuestosRetencionesComprobante(Nothing, FullFileName, Id)
            Else
                Return ImpuestosRetencionesComprobante3_3(Nothing, FullFileName, Id)
            End If
        End Function


        ''' <summary>
        ''' Impuestos and Retenciones are used without null checks, so a file lacking them throws a
        ''' NullReferenceException, which the Catch passes on. An empty Retenciones list returns an
        ''' empty list.
        ''' </summary>
        Public Shared Function ImpuestosRetencionesComprobante(gComprobanteInfo As Entity.CLS_gComprobanteInfo, FullFileName As String, Id As Integer) As List(Of Entity.CLS_gRetencionesInfo)
            Try


                Dim gRetencionesInfo As New Entity.CLS_gRetencionesInfo
                Dim oimpuestosRetenciones As New List(Of Entity.CLS_gRetencionesInfo)
                Dim comprobanteXml As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(FullFileName)

                For i As Integer = 0 To comprobanteXml.Impuestos.Retenciones.Count - 1

                    ' A fresh instance on each pass is what keeps list entries distinct; reusing
                    ' the one from before the loop would leave every entry holding the last
                    ' withholding's values.
                    gRetencionesInfo = New Entity.CLS_gRetencionesInfo
                    With gRetencionesInfo
                        Dim impuesto As String = String.Empty
                        Dim importe As Double
                        ' Both the numeric code and the tax name are accepted. Any other value
                        ' leaves impuesto as an empty string, and the entry is still added.
                        Select Case comprobanteXml.Impuestos.Retenciones(i).impuesto.ToString
                            Case "001", "ISR"
                                impuesto = "ISR"
                            Case "002", "IVA"
                                impuesto = "IVA"
                            Case "003", "IEPS"
                                impuesto = "IEPS"
                            Case Else
                        End Select

                        ' The amount goes through its string form and Double.Parse, which uses the
                        ' current culture, so "150.5" reads as 150.5 only where the period is the
                        ' decimal separator.
                        importe = Double.Parse(comprobanteXml.Impuestos.Retenciones(i).importe.ToString)

                        .IdComprobante = Id
                        ' Versions 3.2 and 2.2 store no tax code, only the mapped name.
                        .Clave_Impuesto = ""
                        .impuesto = impuesto
                        .importe = importe
                        oimpuestosRetenciones.Add(gRetencionesInfo)
                    End With
                Next

                Return oimpuestosRetenciones
            Catch ex As Exception
                Throw ex
            End Try

        End Function
        ''' <summary>
        ''' Same steps as the 3.2 reader, run against the cfdv2_2 types. It has the same behavior on
        ''' missing Impuestos or unknown tax values.
        ''' </summary>
        Public Shared Function ImpuestosRetencionesComprobante2_2(gComprobanteInfo As Entity.CLS_gComprobanteInfo, FullFileName As String, Id As Integer) As List(Of Entity.CLS_gRetencionesInfo)
            Try


                Dim gRetencionesInfo As New Entity.CLS_gRetencionesInfo
                Dim oimpuestosRetenciones As New List(Of Entity.CLS_gRetencionesInfo)
                Dim comprobanteXml As cfdv2_2.Comprobante = cfdv2_2.Comprobante.LoadFromFile(FullFileName)

                For i As Integer = 0 To comprobanteXml.Impuestos.Retenciones.Count - 1

                    gRetencionesInfo = New Entity.CLS_gRetencionesInfo
                    With gRetencionesInfo
                        Dim impuesto As String = String.Empty
                        Dim importe As Double
                        Select Case comprobanteXml.Impuestos.Retenciones(i).impuesto.ToString
                            Case "001", "ISR"
                                impuesto = "ISR"
                            Case "002", "IVA"
                                impuesto = "IVA"
                            Case "003", "IEPS"
                                impuesto = "IEPS"
                            Case Else
                        End Select

                        importe = Double.Parse(comprobanteXml.Impuestos.Retenciones(i).importe.ToString)

                        .IdComprobante = Id
                        .Clave_Impuesto = ""
                        .impuesto = impuesto
                        .importe = importe
                        oimpuestosRetenciones.Add(gRetencionesInfo)
                    End With
                Next

                Return oimpuestosRetenciones
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Unlike the older readers, only the numeric codes "001" to "003" are mapped, so a name
        ''' such as "ISR" gives an empty impuesto.
        ''' </summary>
        Public Shared Function ImpuestosRetencionesComprobante3_3(gComprobanteInfo As Entity.CLS_gComprobanteInfo, FullFileName As String, Id As Integer) As List(Of Entity.CLS_gRetencionesInfo)
            Try
                Dim gRetencionesInfo As New Entity.CLS_gRetencionesInfo
                Dim oimpuestosRetenciones As New List(Of Entity.CLS_gRetencionesInfo)
                Dim comprobanteXml As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(FullFileName)

                For i As Integer = 0 To comprobanteXml.Impuestos.Retenciones.Count - 1

                    gRetencionesInfo = New Entity.CLS_gRetencionesInfo
                    With gRetencionesInfo
                        Dim impuesto As String = String.Empty
                        Dim importe As Double
                        Select Case comprobanteXml.Impuestos.Retenciones(i).Impuesto.ToString
                            Case "001"
                                impuesto = "ISR"
                            Case "002"
                                impuesto = "IVA"
                            Case "003"
                                impuesto = "IEPS"
                            Case Else
                        End Select

                        importe = Double.Parse(comprobanteXml.Impuestos.Retenciones(i).Importe.ToString)

                        .IdComprobante = Id
                        ' The raw code is kept next to the name, e.g. a withholding with Impuesto
                        ' "002" gets Clave_Impuesto "002" and impuesto "IVA".
                        .Clave_Impuesto = comprobanteXml.Impuestos.Retenciones(i).Impuesto.ToString
                        .impuesto = impuesto
                        .importe = importe
                        oimpuestosRetenciones.Add(gRetencionesInfo)
                    End With
                Next

                Return oimpuestosRetenciones
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' When gComprobanteInfo is supplied it is filled in place and returned; otherwise a new
        ''' one is created. An empty or Nothing connection string falls back to
        ''' CONFIG.SystemConnectionString, and both helper objects below use it.
        ''' </summary>
        Public Shared Function CreategComprobanteObject3_3(gComprobanteInfo As Entity.CLS_gComprobanteInfo, FullFileName As String, Id As Integer, Optional _ConnectionString As String = "") As Entity.CLS_gComprobanteInfo
            Try

                If String.IsNullOrEmpty(_ConnectionString) Then
                    _ConnectionString = CONFIG.SystemConnectionString
                End If

                Dim _comprobante As New CLS_ComprobanteInfo
                ' The raw text is read first so that the two character sequences can be replaced
                ' with ü and Ü before the XML is parsed into the DataSet.
                _comprobante.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FullFileName, Nothing).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")

                '3.1Addenda
                Dim addendaBal As New BusinessLayer.CLS_AddendaBAL() With {
                    .ConnectionString = _ConnectionString
                }
                ' The addenda and complement helpers receive the same CLS_ComprobanteInfo, so they
                ' must run before CFDXML is wrapped in the StringReader.
                addendaBal.RemoveAddendaNode(_comprobante)

                '-Complemento
                Dim ioXml As New Business.CLS_IoXMLBAL() With {
                    .ConnectionString = _ConnectionString
                }
                ioXml.RemoveComplementosNode(_comprobante)

                Dim sr As New StringReader(_comprobante.CFDXML)

                If gComprobanteInfo Is Nothing Then
                    gComprobanteInfo = New Entity.CLS_gComprobanteInfo()
                End If

                Dim ds As New DataSet()
                ' ReadXml infers tables from element names. Each stamp field below is read from
                ' row 0 of the "TimbreFiscalDigital" table, and that access throws if no such
                ' table was inferred.
                ds.ReadXml(sr)

                ' Declared as Object, so the member accesses below are late-bound. This load reads
                ' the file again from disk rather than from the processed CFDXML text.
                Dim comprobante As Object = cfdv3_3.Comprobante.LoadFromFile(FullFileName)

                Dim conceptos As List(Of Entity.CLS_gComprobanteDetalleInfo) = New List(Of Entity.CLS_gComprobanteDetalleInfo)()

                ' Serie is set to an empty string so that .Serie below is never Nothing.
                If comprobante.Serie Is Nothing Then
                    comprobante.Serie = String.Empty
                End If
                If gComprobanteInfo Is Nothing Then
                    gComprobanteInfo = New Entity.CLS_gComprobanteInfo()
                End If
                With gComprobanteInfo
                    .CondicionesDePago = comprobante.CondicionesDePago
                    .Descuento = comprobante.Descuento
                    .EmisorRazonSocial = comprobante.Emisor.Nombre
                    .EmisorRFC = comprobante.Emisor.Rfc
                    .InvoiceDate = comprobante.Fecha
                    .FechaTimbrado = CDate(ds.Tables("TimbreFiscalDigital").Rows(0)("FechaTimbrado").ToString())
                    .Folio = comprobante.Folio
                    'tomar en cuenta los valores de la forma de pago
                    .FormaDePago = comprobante.FormaPago
                    .IdgMaestra = Id

                    ' Only transfers with code "002" count, and they add onto the existing .Iva.
                    ' Transfers of 16 and 8 on a fresh object give Iva 24, but a passed-in object
                    ' that already holds a value keeps it in the sum.
                    If comprobante.Impuestos IsNot Nothing AndAlso comprobante.Impuestos.Traslados IsNot Nothing AndAlso comprobante.Impuestos.Traslados.Count > 0 Then

                        For Each traslado As cfdv3_3.ComprobanteImpuestosTraslado In comprobante.Impuestos.Traslados
                            Select Case traslado.Impuesto

                                Case "002"
                                    .Iva += traslado.Importe

                                Case Else

                            End Select
                        Next

                    End If
                    .NoCertificadoSAT = ds.Tables("TimbreFiscalDigital").Rows(0)("noCertificadoSAT").ToString()
                    .Confirmacion = comprobante.Confirmacion
                    ' CfdiRelacionados is Nothing when the invoice relates to no other CFDI.
                    If comprobante.CfdiRelacionados IsNot Nothing Then
                        .CfdiRelacionadoTipoRelacion = comprobante.CfdiRelacionados.TipoRelacion
                        ' The related UUIDs are joined with commas and no trailing separator, e.g.
                        ' UUIDs A, B and C give "A,B,C". With zero entries, .CfdiRelacionadoUUID
                        ' is left unchanged.
                        Dim totalCdiRelacionados As Integer = comprobante.CfdiRelacionados.CfdiRelacionado.Count
                        If totalCdiRelacionados > 0 Then
                            Dim UUIDs As String = ""
                            For a As Integer = 0 To totalCdiRelacionados - 1

                                UUIDs += comprobante.CfdiRelacionados.CfdiRelacionado(a).UUID + IIf(a < totalCdiRelacionados - 1, ",", "")
                            Next
                            .CfdiRelacionadoUUID = UUIDs
                        End If
                    End If


                    .ReceptorRazonSocial = comprobante.Receptor.Nombre
                    .ReceptorRFC = comprobante.Receptor.Rfc
                    .ReceptorResidenciafiscal = comprobante.Receptor.ResidenciaFiscal
                    .ReceptorNumregidtrib = comprobante.Receptor.NumRegIdTrib
                    .ReceptorUsoCFDI = comprobante.Receptor.UsoCFDI
                    .SelloCFD = ds.Tables("TimbreFiscalDigital").Rows(0)("SelloCFD").ToString()
                    .SelloSAT = ds.Tables("TimbreFiscalDigital").Rows(0)("SelloSAT").ToString()
                    .Serie = comprobante.Serie
                    .Subtotal = comprobante.SubTotal
                    .Total = comprobante.Total
                    .UUID = ds.Tables("TimbreFiscalDigital").Rows(0)("UUID").ToString()
                    ' The detail lines come from the DataSet, not from the typed load, so they
                    ' reflect the processed text.
                    .Detalle = GetConceptos3_3(ds)
                End With

                Return gComprobanteInfo

            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class

End Namespace
