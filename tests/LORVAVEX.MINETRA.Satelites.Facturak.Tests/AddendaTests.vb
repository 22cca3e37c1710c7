' Each test restores a fresh copy of the setup database, adds a company row with an RFC, creates
' series A through OperacionTests.NewSerie, saves a pre-invoice with CLS_OperacionBAL and reads it
' back, so the operation carries its stored ids. A minimal stamped CFDI holding only the timbre
' with a UUID then goes with an addenda to CLS_AddendaBAL: ParseAddendaXml rewrites the addenda
' text in place, and GetDataForAddenda returns the data set whose HEADER table is checked.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

''' <summary>
''' A client's addenda template filled for a saved pre-invoice (CLS_AddendaBAL.ParseAddendaXml, as stamping fills it),
''' on the books the lib's own setup makes, against the SQL Server stand-in.
''' </summary>
Public Class AddendaTests
    ''' <summary>A delivery addenda with both an appointment (Cita) and an entry note: the Cita wins and stays.</summary>
    <Fact>
    Public Sub ParseAddendaXml_CitaAndNotaEntrada_KeepsTheCita()
        ' NewFacturakDatabase also repoints the shared configuration and reloads the general
        ' configuration, so it must run before anything reads them.
        Dim cs As String = Server & NewFacturakDatabase()
        CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL.BookName,
            New List(Of CLS_FieldValues) From {New CLS_FieldValues("rfc", "AAA010101AAA", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto)}, Nothing, cs)
        Dim serie As CLS_SerieInfo = OperacionTests.NewSerie(cs, "A")
        Dim op As New CLS_OperacionInfo With {.Moneda = "MXN", .Subtotal = 100D, .TotalImporte = 100D}
        op.Receptor.Rfc = "XAXX010101000"
        op.Detalle.Add(New CLS_OperacionDetalleInfo With {.Codigo = "P1", .Descripcion = "Tornillo", .Cantidad = 1D, .ValorUnitario = 100D, .Importe = 100D})
        Dim bal As New CLS_OperacionBAL With {.ConnectionString = cs}
        ' Save returns the new id that GetOperacion reads back, so op afterwards is the stored
        ' operation rather than the object built above.
        op = bal.GetOperacion(serie, bal.Save(serie, op))
        ' Certificate number, seal and original string are empty; only the timbre's UUID and
        ' stamping time are given in the XML.
        Dim cfd As New CFDLib.Entities.CfdEntity With {.Serie = "A", .Folio = 1, .Fecha = Date.Today, .NoCertificado = "", .Sello = "", .CadenaOriginal = "",
            .CFDXML = "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/4"" xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital""><cfdi:Complemento>" &
                      "<tfd:TimbreFiscalDigital UUID=""UUID-1"" FechaTimbrado=""2026-03-05T10:01:00""/></cfdi:Complemento></cfdi:Comprobante>"}
        Dim addenda As New CLS_AddendaInfo With {.Addenda = "<PieDeCamion><Cita>5</Cita><FolioNotaEntrada>NE-1</FolioNotaEntrada></PieDeCamion>"}

        ' ParseAddendaXml changes addenda.Addenda in place, which is why the assertion reads the
        ' same object.
        Call New CLS_AddendaBAL With {.ConnectionString = cs}.ParseAddendaXml(cfd, op, addenda)

        Assert.Equal("<PieDeCamion><Cita>5</Cita></PieDeCamion>", addenda.Addenda)
    End Sub

    ''' <summary>Detail lines with fractional quantities: the header's item total (fITEMS) is their exact sum.</summary>
    <Fact>
    Public Sub GetDataForAddenda_FractionalQuantities_SumsTheItems()
        Dim cs As String = Server & NewFacturakDatabase()
        CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL.BookName,
            New List(Of CLS_FieldValues) From {New CLS_FieldValues("rfc", "AAA010101AAA", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto)}, Nothing, cs)
        Dim serie As CLS_SerieInfo = OperacionTests.NewSerie(cs, "A")
        Dim op As New CLS_OperacionInfo With {.Moneda = "MXN", .Subtotal = 300D, .TotalImporte = 300D}
        op.Receptor.Rfc = "XAXX010101000"
        ' Two lines of 1.5 each must total 3.0; a sum that cut each quantity to a whole number
        ' would give 2.
        op.Detalle.Add(New CLS_OperacionDetalleInfo With {.Codigo = "P1", .Descripcion = "Cable", .Cantidad = 1.5D, .ValorUnitario = 100D, .Importe = 150D})
        op.Detalle.Add(New CLS_OperacionDetalleInfo With {.Codigo = "P2", .Descripcion = "Cinta", .Cantidad = 1.5D, .ValorUnitario = 100D, .Importe = 150D})
        Dim bal As New CLS_OperacionBAL With {.ConnectionString = cs}
        op = bal.GetOperacion(serie, bal.Save(serie, op))
        Dim cfd As New CFDLib.Entities.CfdEntity With {.Serie = "A", .Folio = 1, .Fecha = Date.Today, .NoCertificado = "", .Sello = "", .CadenaOriginal = "",
            .CFDXML = "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/4"" xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital""><cfdi:Complemento>" &
                      "<tfd:TimbreFiscalDigital UUID=""UUID-1"" FechaTimbrado=""2026-03-05T10:01:00""/></cfdi:Complemento></cfdi:Comprobante>"}

        Dim data As DataSet = New CLS_AddendaBAL With {.ConnectionString = cs}.GetDataForAddenda(cfd, op, New CLS_AddendaInfo)

        ' fITEMS is the sum of Cantidad over the detail lines, 1.5 + 1.5 = 3.0.
        Assert.Equal(3.0, CDbl(data.Tables("HEADER").Rows(0)("fITEMS")))
    End Sub
End Class
