' Turns CFDI invoice XML files into flat info objects: lists of withheld taxes (retenciones) for
' schema versions 2.2, 3.2 and 3.3, and a header object for 3.3. A version string picks one of
' three loaders. Each loader deserializes the file with that schema's Comprobante type, walks
' Impuestos.Retenciones, and maps each entry to a CLS_gRetencionesInfo tagged with the caller's
' Id. The 3.3 builder reads the file twice: once as text loaded into a DataSet, to reach the
' TimbreFiscalDigital values, and once through the typed 3.3 deserializer for everything else.
' Errors from any step reach the caller.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports System.Xml.Serialization
Imports System.IO
Imports LORVAVEX.CFDIlib
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfd.Complemento
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3
Namespace Business
Partial Public Class CLS_IoXMLBAL
    ''' <summary>
    ''' Needs a "FullFileName" column in the row. Item returns Object, so the value reaches the
    ''' String overload by late-bound conversion.
    ''' </summary>
    Public Shared Function ImpuestosRetencionesComprobante(ByVal Row As DataRow, ByVal Id As Int32, ByVal version_comprobante As String) As List(Of CLS_gRetencionesInfo)
        Return ImpuestosRetencionesComprobante(Row.Item("FullFileName"), Id, version_comprobante)
    End Function
    ''' <summary>
    ''' The version comparison is exact. "2.2" and "3.2" get their own loaders, and every other
    ''' value, including "3.3", an empty string or Nothing, goes to the 3.3 loader.
    ''' </summary>
    Public Shared Function ImpuestosRetencionesComprobante(ByVal FullFileName As String, ByVal Id As Int32, ByVal version_comprobante As String) As List(Of CLS_gRetencionesInfo)
        If version_comprobante = "2.2" Then
            Return ImpuestosRetencionesComprobante2_2(Nothing, FullFileName, Id)
        ElseIf version_comprobante = "3.2" Then
            ' The cast makes Nothing typed, so this call resolves to the three-argument 3.2
            ' overload and not back to the String or DataRow overloads.
            Return ImpuestosRetencionesComprobante(CType(Nothing, CLS_gComprobanteInfo), FullFileName, Id)
        Else
            Return ImpuestosRetencionesComprobante3_3(Nothing, FullFileName, Id)
        End If
    End Function
    ''' <summary>
    ''' Loads the file as a 3.2 Comprobante and returns one entry per retención, in document order.
    ''' If the file has no Impuestos or Retenciones element, the Count access throws and the
    ''' exception goes to the caller.
    ''' </summary>
    Public Shared Function ImpuestosRetencionesComprobante(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Int32) As List(Of CLS_gRetencionesInfo)
        Try
            Dim Retencion As New CLS_gRetencionesInfo
            Dim Retenciones As New List(Of CLS_gRetencionesInfo)
            Dim ComprobanteFile As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante = _
            LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FullFileName)

            For iRetencion As Integer = 0 To ComprobanteFile.Impuestos.Retenciones.Count - 1
                ' Each entry gets a fresh instance. Reusing the one from the declaration would
                ' leave every list element pointing at the same object, holding the last values.
                Retencion = New CLS_gRetencionesInfo

                With Retencion
                    Dim impuesto As Object = String.Empty
                    Dim importe As Double
                    ' Both the numeric code and the tax name map to the name, for example "002" or
                    ' "IVA" to "IVA". Any other value leaves impuesto as an empty string.
                    Select Case ComprobanteFile.Impuestos.Retenciones(iRetencion).impuesto.ToString()
                        Case "001", "ISR"
                            impuesto = "ISR"
                        Case "002", "IVA"
                            impuesto = "IVA"
                        Case "003", "IEPS"
                            impuesto = "IEPS"
                    End Select
                    ' The amount goes through its string form and Double.Parse, which follows the
                    ' current culture's decimal separator.
                    importe = Double.Parse(ComprobanteFile.Impuestos.Retenciones(iRetencion).importe.ToString())

                    .IdComprobante = Id
                    ' No tax code is kept for this schema; only the 3.3 loader fills
                    ' Clave_Impuesto.
                    .Clave_Impuesto = ""
                    .impuesto = impuesto
                    .importe = importe
                    Retenciones.Add(Retencion)
                End With
            Next
            Return Retenciones
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same mapping as the 3.2 loader, but it reads the file through the 2.2 schema types.
    ''' </summary>
    Public Shared Function ImpuestosRetencionesComprobante2_2(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Int32) As List(Of CLS_gRetencionesInfo)
        Try
            Dim Retencion As New CLS_gRetencionesInfo
            Dim Retenciones As New List(Of CLS_gRetencionesInfo)
            Dim ComprobanteFile As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv2_2.Comprobante = _
            LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv2_2.Comprobante.LoadFromFile(FullFileName)

            For iRetencion As Integer = 0 To ComprobanteFile.Impuestos.Retenciones.Count - 1
                Retencion = New CLS_gRetencionesInfo

                With Retencion
                    Dim impuesto As Object = String.Empty
                    Dim importe As Double
                    Select Case ComprobanteFile.Impuestos.Retenciones(iRetencion).impuesto.ToString()
                        Case "001", "ISR"
                            impuesto = "ISR"
                        Case "002", "IVA"
                            impuesto = "IVA"
                        Case "003", "IEPS"
                            impuesto = "IEPS"
                    End Select
                    importe = Double.Parse(ComprobanteFile.Impuestos.Retenciones(iRetencion).importe.ToString())

                    .IdComprobante = Id
                    .Clave_Impuesto = ""
                    .impuesto = impuesto
                    .importe = importe
                    Retenciones.Add(Retencion)
                End With
            Next
            Return Retenciones
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Loads the file as a 3.3 Comprobante. Unlike the older loaders, it matches only numeric
    ''' codes: a value such as "IVA" falls through and leaves impuesto empty.
    ''' </summary>
    Public Shared Function ImpuestosRetencionesComprobante3_3(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Int32) As List(Of CLS_gRetencionesInfo)
        Try
            Dim Retencion As New CLS_gRetencionesInfo
            Dim Retenciones As New List(Of CLS_gRetencionesInfo)
            Dim Comprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante =
            LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FullFileName)

            For iRetencion As Integer = 0 To Comprobante.Impuestos.Retenciones.Count - 1
                Retencion = New CLS_gRetencionesInfo

                With Retencion
                    Dim impuesto As Object = String.Empty
                    Dim importe As Double
                    ' With "002", impuesto becomes "IVA" and Clave_Impuesto keeps the raw "002",
                    ' so callers get both the name and the code.
                    Select Case Comprobante.Impuestos.Retenciones(iRetencion).Impuesto.ToString()
                        Case "001"
                            impuesto = "ISR"
                        Case "002"
                            impuesto = "IVA"
                        Case "003"
                            impuesto = "IEPS"
                    End Select
                    importe = Double.Parse(Comprobante.Impuestos.Retenciones(iRetencion).Importe.ToString())

                    .IdComprobante = Id
                    .Clave_Impuesto = Comprobante.Impuestos.Retenciones(iRetencion).Impuesto.ToString
                    .impuesto = impuesto
                    .importe = importe
                    Retenciones.Add(Retencion)
                End With
            Next
            Return Retenciones
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Fills gComprobanteInfo from a 3.3 file. Stamp data comes from the DataSet's
    ''' TimbreFiscalDigital table; header, receptor, tax and related-CFDI fields come from the typed
    ''' Comprobante. The same object is returned.
    ''' </summary>
    Public Shared Function CreategComprobanteObject3_3(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Int32, Optional ByVal _ConnectionString As String = "") As CLS_gComprobanteInfo
        Try
            ' An empty or missing connection string falls back to the system connection from
            ' GLOBAL.CONFIG. Both helper objects below use the resolved value.
            If String.IsNullOrEmpty(_ConnectionString) Then
                _ConnectionString = GLOBAL.CONFIG.SystemConnectionString
            End If
            Dim Addenda As New CLS_ComprobanteInfo()
            ' The raw text has "Ã¼" and "Ãœ" replaced with "ü" and "Ü" before any parsing.
            Addenda.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FullFileName, Nothing).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")

            ' Both helpers get the same Addenda object, and the DataSet is read from its CFDXML
            ' afterwards. Any change they make to that text therefore shapes the tables the
            ' DataSet holds.
            Dim bAddenda As New BusinessLayer.CLS_AddendaBAL() With {.ConnectionString = _ConnectionString}
            bAddenda.RemoveAddendaNode(Addenda)
            Dim bIoXML As New CLS_IoXMLBAL() With {.ConnectionString = _ConnectionString}
            bIoXML.RemoveComplementosNode(Addenda)

            Dim XmlString As New StringReader(Addenda.CFDXML)

            ' When the caller passes Nothing, a new object is created. Otherwise the caller's
            ' instance is filled in place and returned.
            If gComprobanteInfo Is Nothing Then
                gComprobanteInfo = New CLS_gComprobanteInfo
            End If

            Dim DS As New DataSet
            ' ReadXml infers one table per element name. Row 0 of TimbreFiscalDigital supplies
            ' FechaTimbrado, noCertificadoSAT, SelloCFD, SelloSAT and UUID, and those lookups fail
            ' if that table or column is absent.
            DS.ReadXml(XmlString)
            Dim Comprobante As Object = Nothing
            ' This is typed deserialization of the file on disk, not the edited text. Because the
            ' variable is declared Object, every member access below is late-bound.
            Comprobante = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FullFileName)

            Dim gComprobanteDetalleInfoList As New List(Of CLS_gComprobanteDetalleInfo)

            ' Keeps .Serie from ever being Nothing.
            If Comprobante.Serie Is Nothing Then Comprobante.Serie = String.Empty
            If gComprobanteInfo Is Nothing Then gComprobanteInfo = New CLS_gComprobanteInfo

            With gComprobanteInfo
                .CondicionesDePago = Comprobante.CondicionesDePago
                .Descuento = Comprobante.Descuento
                .EmisorRazonSocial = Comprobante.Emisor.Nombre
                .EmisorRFC = Comprobante.Emisor.Rfc
                .InvoiceDate = CDate(Comprobante.Fecha)
                .FechaTimbrado = CDate(DS.Tables("TimbreFiscalDigital").Rows(0).Item("FechaTimbrado").ToString)
                .Folio = Comprobante.Folio
                .FormaDePago = Comprobante.FormaPago
                .IdgMaestra = Id

                ' Only transferred taxes with code "002" count, and they are added onto the
                ' existing .Iva. Two such traslados of 16 and 8 raise a fresh object's Iva from 0
                ' to 24, and a reused object keeps accumulating.
                If Comprobante.Impuestos IsNot Nothing AndAlso Comprobante.Impuestos.Traslados IsNot Nothing AndAlso Comprobante.Impuestos.Traslados.Count > 0 Then
                    For Each Traslado As ComprobanteImpuestosTraslado In Comprobante.Impuestos.Traslados
                        Select Case Traslado.Impuesto
                            Case "002"
                                .Iva += CDbl(Traslado.Importe)
                        End Select
                    Next
                End If

                .NoCertificadoSAT = DS.Tables("TimbreFiscalDigital").Rows(0).Item("noCertificadoSAT").ToString
                .Confirmacion = Comprobante.Confirmacion

                ' CfdiRelacionados is absent when the invoice relates to no other CFDI.
                If Comprobante.CfdiRelacionados IsNot Nothing Then
                    .CfdiRelacionadoTipoRelacion = Comprobante.CfdiRelacionados.TipoRelacion
                    ' Joins the related UUIDs with commas and no trailing separator: three
                    ' relations A, B and C give "A,B,C". With zero relations, CfdiRelacionadoUUID
                    ' keeps its previous value.
                    Dim cantCFDI As Object = Comprobante.CfdiRelacionados.CfdiRelacionado.Count
                    If cantCFDI > 0 Then
                        Dim cfdiUUID As String = ""
                        For cont As Integer = 0 To cantCFDI - 1
                            cfdiUUID += Comprobante.CfdiRelacionados.CfdiRelacionado(cont).UUID + IIf(cont < cantCFDI - 1, ",", "")
                        Next
                        .CfdiRelacionadoUUID = cfdiUUID
                    End If
                End If
                .ReceptorRazonSocial = Comprobante.Receptor.Nombre
                .ReceptorRFC = Comprobante.Receptor.Rfc
                .ReceptorResidenciafiscal = Comprobante.Receptor.ResidenciaFiscal()
                .ReceptorNumregidtrib = Comprobante.Receptor.NumRegIdTrib
                .ReceptorUsoCFDI = Comprobante.Receptor.UsoCFDI
                .SelloCFD = DS.Tables("TimbreFiscalDigital").Rows(0).Item("SelloCFD").ToString
                .SelloSAT = DS.Tables("TimbreFiscalDigital").Rows(0).Item("SelloSAT").ToString
                .Serie = Comprobante.Serie
                .Subtotal = Comprobante.SubTotal
                .Total = Comprobante.Total
                .UUID = DS.Tables("TimbreFiscalDigital").Rows(0).Item("UUID").ToString
                ' Line items come from the same DataSet, so they reflect the edited text and not
                ' the typed Comprobante.
                .Detalle = GetConceptos3_3(DS)
            End With
            Return gComprobanteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
End Namespace
