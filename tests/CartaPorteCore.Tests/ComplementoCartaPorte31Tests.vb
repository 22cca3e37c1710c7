' Tests the Carta Porte 3.1 complement end to end. Waybill builds one fully filled waybill,
' ConvertToComprobanteCartaPorte31 turns it into CFDLib's complement, and CFD40.CartaPorte31
' writes that into an XmlTextWriter. The written XML is then parsed back with LINQ to XML to check
' attribute values. The conversion also fills IdCCP on the waybill it receives, so the first test
' compares the written attribute with that field. The second test changes one field on a fresh
' waybill per case and expects the conversion to throw a message naming what is wrong.
Imports System.Xml
Imports CartaPorteCore.BusinessLayer
Imports CartaPorteCore.BusinessLayer.Catalogos
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.General.CLS_Enumeradores
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

''' <summary>
''' The Carta Porte 3.1 complement of a CFDI 4.0: the waybill captured on an operation converted by
''' CLS_OperacionCartaPorte_BAL (as CreateCfdWithLorvavexLibrary does for CFDI 4.0) and written by CFDLib's CFD40.
''' </summary>
Public Class ComplementoCartaPorte31Tests
    ''' <summary>
    ''' One origin and two destinations, 120.5 and 30 km away. Each of the two goods is split over
    ''' both destinations, and the split quantities add up to its Cantidad: 1 + 1 = 2 and 30 + 20 =
    ''' 50. There is also one truck, one operator and one owner with one transport part.
    ''' </summary>
    Private Shared Function Waybill() As CLS_ComplementoCartaPorte_Info
        Return New CLS_ComplementoCartaPorte_Info With {
            .TransporteInternacional = False, .UnidadPeso = "KGM",
            .Ubicaciones = New List(Of CLS_CartaPorteUbicacion_Info) From {
                New CLS_CartaPorteUbicacion_Info With {.TipoUbicacion = eTipoUbicacion.ORIGEN, .IDUbicacion = "000001", .RFC = "AAA010101AAA", .FechaHora = New Date(2024, 5, 1, 8, 0, 0),
                    .Domicilio = New CLS_Domicilio_Info With {.Estado = "CMX", .Pais = "MEX", .CodigoPostal = "06600"}},
                New CLS_CartaPorteUbicacion_Info With {.TipoUbicacion = eTipoUbicacion.DESTINO, .IDUbicacion = "000002", .RFC = "BBB010101BBB", .FechaHora = New Date(2024, 5, 2, 8, 0, 0), .DistanciaRecorrida = 120.5D,
                    .Domicilio = New CLS_Domicilio_Info With {.Estado = "JAL", .Pais = "MEX", .CodigoPostal = "44100"}},
                New CLS_CartaPorteUbicacion_Info With {.TipoUbicacion = eTipoUbicacion.DESTINO, .IDUbicacion = "000003", .RFC = "BBB010101BBB", .FechaHora = New Date(2024, 5, 2, 12, 0, 0), .DistanciaRecorrida = 30D,
                    .Domicilio = New CLS_Domicilio_Info With {.Estado = "JAL", .Pais = "MEX", .CodigoPostal = "45000"}}},
            .Mercancias = New List(Of CLS_CartaPorteMercancia_Info) From {
                New CLS_CartaPorteMercancia_Info With {.BienesTransportados = "10101500", .Descripcion = "Cajas", .Cantidad = 2, .ClaveUnidad = "H87", .PesoEnKg = 20.5D,
                    .CantidadesTransportadas = New List(Of CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info) From {
                        New CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info With {.CantidadTransporta = 1, .IDOrigen = "000001", .IDDestino = "000002"},
                        New CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info With {.CantidadTransporta = 1, .IDOrigen = "000001", .IDDestino = "000003"}}},
                New CLS_CartaPorteMercancia_Info With {.BienesTransportados = "10121800", .Descripcion = "Alimento", .Cantidad = 50, .ClaveUnidad = "H87", .PesoEnKg = 30D,
                    .CantidadesTransportadas = New List(Of CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info) From {
                        New CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info With {.CantidadTransporta = 30, .IDOrigen = "000001", .IDDestino = "000002"},
                        New CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info With {.CantidadTransporta = 20, .IDOrigen = "000001", .IDDestino = "000003"}}}},
            .Transporte = New CLS_ComplementoCartaPorte_Info.CLS_TipoTransporte_Info With {
                .AutotransporteFederal = New CLS_CartaPorteAutoTransporteFederal_Info With {.PermisoSCT = "TPAF01", .NumPermisoSCT = "0", .ConfigVehicular = "C2", .PlacaVM = "ABC123",
                    .AnioModeloVM = 2020, .PesoBrutoVehicular = 15.5D, .AseguraRespCivil = "Seguros SA", .PolizaRespCivil = "P-1"}},
            .FiguraTransporte = New CLS_ComplementoCartaPorte_Info.CLS_FiguraTransporte_Info With {
                .Operadores = New List(Of CLS_CartaPorteOperador_Info) From {New CLS_CartaPorteOperador_Info With {.RFC = "CCC010101CCC", .NumLicencia = "LIC-1", .Nombre = "Juan"}},
                .Propietarios = New List(Of CLS_CartaPortePropietario_Info) From {New CLS_CartaPortePropietario_Info With {.RFC = "DDD010101DDD", .Nombre = "Dueño SA",
                    .PartesTransporte = New List(Of CLS_TipoFigura_Info.CLS_ParteTransporte_Info) From {New CLS_TipoFigura_Info.CLS_ParteTransporte_Info With {.ParteTransporte = "PT01"}}}}}}
    End Function

    <Fact>
    Public Sub ConvertToComprobanteCartaPorte31_WritesTheComplementOfTheCfdi40()
        ' Only the complement is filled on the Comprobante; CartaPorte31 reads it from there.
        Dim info = Waybill()
        Dim comprobante As New CFDLib.Entities.Cfd40.Comprobante With {.Version = "4.0", .Complemento = New CFDLib.Entities.Cfd40.Complemento With {
            .CartaPorte31 = New CLS_OperacionCartaPorte_BAL().ConvertToComprobanteCartaPorte31(info)}}
        Dim text As New IO.StringWriter
        ' Disposing the writer flushes it into the StringWriter before text.ToString() is read.
        Using writer As New XmlTextWriter(text)
            ' The test writes the enclosing Complemento element and binds the cartaporte31 prefix
            ' itself. This gives the written fragment a single root and a bound prefix, which
            ' XElement.Parse needs.
            writer.WriteStartElement("cfdi", "Complemento", "http://www.sat.gob.mx/cfd/4")
            writer.WriteAttributeString("xmlns", "cartaporte31", Nothing, "http://www.sat.gob.mx/CartaPorte31")
            Call New CFDLib.CFD40().CartaPorte31(False, writer, comprobante, New CFDLib.Entities.ConfiguracionEntity With {.CantidadDecimalesEnCFD = 2})
            writer.WriteEndElement()
        End Using
        Dim cp As XNamespace = "http://www.sat.gob.mx/CartaPorte31"
        Dim root = XElement.Parse(text.ToString()).Element(cp + "CartaPorte")

        ' The expected values below show the conversion at work rather than the waybill's raw
        ' fields.
        Assert.Equal("3.1", CStr(root.Attribute("Version")))
        Assert.Equal(info.IdCCP, CStr(root.Attribute("IdCCP")))
        Assert.StartsWith("CCC", info.IdCCP)
        Assert.Equal("No", CStr(root.Attribute("TranspInternac")))
        ' The sum of the destinations' distances, 120.5 + 30 = 150.5, written with two decimals.
        Assert.Equal("150.50", CStr(root.Attribute("TotalDistRec")))
        Dim ubicaciones = root.Element(cp + "Ubicaciones").Elements(cp + "Ubicacion").ToList()
        ' Location IDs come out prefixed by type: OR for the origin and DE for each destination,
        ' so "000002" becomes "DE000002".
        Assert.Equal({"OR000001", "DE000002", "DE000003"}, ubicaciones.Select(Function(u) CStr(u.Attribute("IDUbicacion"))))
        Assert.Equal({"06600", "44100", "45000"}, ubicaciones.Select(Function(u) CStr(u.Element(cp + "Domicilio").Attribute("CodigoPostal"))))
        Assert.Equal("2024-05-01T08:00:00", CStr(ubicaciones(0).Attribute("FechaHoraSalidaLlegada")))
        Dim mercancias = root.Element(cp + "Mercancias")
        ' The number of goods lines in the waybill, 2, not their total quantity of 52.
        Assert.Equal("2", CStr(mercancias.Attribute("NumTotalMercancias")))
        ' Last() takes the second good, the food item with Cantidad 50.
        Dim cantidades = mercancias.Elements(cp + "Mercancia").Last().Elements(cp + "CantidadTransporta").ToList()
        Assert.Equal({"OR000001", "OR000001"}, cantidades.Select(Function(c) CStr(c.Attribute("IDOrigen"))))
        Assert.Equal({"DE000002", "DE000003"}, cantidades.Select(Function(c) CStr(c.Attribute("IDDestino"))))
        ' Compared as numbers, so the decimal formatting of the written quantities does not
        ' matter.
        Assert.Equal({30D, 20D}, cantidades.Select(Function(c) CDbl(c.Attribute("Cantidad"))))
        Dim auto = mercancias.Element(cp + "Autotransporte")
        ' The permit number "0" given with permit type TPAF01 is written as this text, not as "0".
        Assert.Equal("Permiso no contemplado en el catálogo", CStr(auto.Attribute("NumPermisoSCT")))
        Assert.Equal("ABC123", CStr(auto.Element(cp + "IdentificacionVehicular").Attribute("PlacaVM")))
        Dim figuras = root.Element(cp + "FiguraTransporte").Elements(cp + "TiposFigura").ToList()
        ' The operator is written as figure type 01 and the owner as 02, operators first.
        Assert.Equal({"01", "02"}, figuras.Select(Function(f) CStr(f.Attribute("TipoFigura"))))
        Assert.Equal("CCC010101CCC", CStr(figuras(0).Attribute("RFCFigura")))
        Assert.Equal("PT01", CStr(figuras(1).Element(cp + "PartesTransporte").Attribute("ParteTransporte")))
    End Sub

    <Fact>
    Public Sub ConvertToComprobanteCartaPorte31_RejectsAWaybillWithoutDestinationOrWithAZeroVehicleWeight()
        Dim bal As New CLS_OperacionCartaPorte_BAL
        ' Waybill returns a new object on each call, so the change made here does not reach the
        ' second case.
        Dim soloOrigen = Waybill()
        ' Removes both destinations and leaves only the origin.
        soloOrigen.Ubicaciones.RemoveRange(1, 2)
        Assert.Contains("ubicación de destino", Assert.ThrowsAny(Of Exception)(Function() bal.ConvertToComprobanteCartaPorte31(soloOrigen)).Message)
        Dim sinPeso = Waybill()
        ' A zero gross vehicle weight is refused, even though everything else in the waybill is
        ' unchanged.
        sinPeso.Transporte.AutotransporteFederal.PesoBrutoVehicular = 0
        Assert.Contains("Peso Bruto Vehicular", Assert.ThrowsAny(Of Exception)(Function() bal.ConvertToComprobanteCartaPorte31(sinPeso)).Message)
    End Sub
End Class
