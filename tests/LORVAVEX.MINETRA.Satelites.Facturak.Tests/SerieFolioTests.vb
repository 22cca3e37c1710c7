Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

''' <summary>The folio a series hands out (CLS_SerieBAL.GetSerieFolio, as the invoice build asks for it).</summary>
Public Class SerieFolioTests
    ''' <summary>
    ''' Folio "0" takes the series' next folio and moves it on; a folio given above it is used and the series goes on
    ''' after it; one given below it is used and leaves the series where it was.
    ''' </summary>
    <Fact>
    Public Sub HandsOutTheNextFolioOrTheOneGivenAndMovesOn()
        Dim cs As String = Server & FacturakDatabase()
        Call OperacionTests.NewSerie(cs, "B", 101)
        Dim bal As New CLS_SerieBAL With {.ConnectionString = cs}

        Assert.Equal(101L, bal.GetSerieFolio("B", "0").NextFolio)
        Assert.Equal(102L, bal.GetSerieFolio("B", "0").NextFolio)
        Assert.Equal(150L, bal.GetSerieFolio("B", "150").NextFolio)
        Assert.Equal(151L, bal.GetSerieFolio("B", "0").NextFolio)
        Assert.Equal(120L, bal.GetSerieFolio("B", "120").NextFolio)
        Assert.Equal(152L, bal.GetSerieFolio("B", "0").NextFolio)
        Assert.Null(bal.GetSerieFolio("Z", "0"))
    End Sub
End Class
