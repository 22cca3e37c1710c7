Imports EDICartaPorteCore.EDICartaPorte30
Imports EDICartaPorteCore.Funciones

Public Class FuncionesEDICPTests
    Private Shared Function Sample() As EDICartaPorte
        Dim parada As New EDICartaPorteRutaUbicacionParada With {
            .S_IDUbicacion = "OR000001", .Secuencia = 1, .KMDelTramo = 12.5D, .KMDelTramoSpecified = True,
            .S_FechaHoraSalida = New DateTime(2024, 5, 1, 8, 0, 0),
            .DatoContacto = New Domicilio With {.S_Calle = "Reforma", .S_CodigoPostal = "06600", .S_Pais = Cat_Pais.MEX}}
        Dim mercancia As New EDICartaPorteRutaMercancia With {.S_BienesTransp = "10101500", .S_Descripcion = "Cajas", .S_PesoEnKg = 20D}
        Return New EDICartaPorte With {
            .Version = EDICartaPorteVersion.Item30, .S_RFCRemitente = "AAA010101AAA",
            .S_TranspInternac = EDICartaPorteS_TranspInternac.No,
            .Ruta = New EDICartaPorteRuta With {.UbicacionParada = {parada}, .Mercancias = {mercancia}}}
    End Function

    <Fact>
    Public Sub SerializeThenDeserialize_KeepsTheExchangeData()
        Dim xml As String = FuncionesEDICP.Serialize(Sample())
        Assert.Contains("Version=""3.0""", xml)
        Dim path As String = IO.Path.GetTempFileName()
        Try
            File.WriteAllText(path, xml)
            For Each cp In {FuncionesEDICP.Deserialize(path), FuncionesEDICP.Deserialize(XDocument.Parse(xml))}
                Assert.Equal(EDICartaPorteVersion.Item30, cp.Version)
                Assert.Equal("AAA010101AAA", cp.S_RFCRemitente)
                Dim parada = cp.Ruta.UbicacionParada.Single()
                Assert.Equal(12.5D, parada.KMDelTramo)
                Assert.Equal(Cat_Pais.MEX, parada.DatoContacto.S_Pais)
                Assert.Equal("Cajas", cp.Ruta.Mercancias.Single().S_Descripcion)
            Next
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub Deserialize_InvalidValue_ReportsTheTextAtTheErrorPosition()
        Dim path As String = IO.Path.GetTempFileName()
        Try
            File.WriteAllText(path, "<?xml version=""1.0""?>" & Environment.NewLine &
                              "<EDICartaPorte Version=""9.9"" S_RFCRemitente=""AAA010101AAA"" S_TranspInternac=""No""/>")
            Dim ex = Assert.Throws(Of Exception)(Function() FuncionesEDICP.Deserialize(path))
            Assert.StartsWith("Deserialize: ", ex.Message)
            Assert.Contains("Version=""9.9"" S_RFCRemitente", ex.Message)
        Finally
            File.Delete(path)
        End Try
    End Sub
End Class
