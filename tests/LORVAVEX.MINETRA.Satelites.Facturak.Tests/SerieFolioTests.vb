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

    ''' <summary>An active (not cancelled) credit note related to an invoice counts in the amount of notes against it.</summary>
    <Fact>
    Public Sub MontosNotas_ActiveCreditNote_IsSummed()
        Dim cs As String = Server & FacturakDatabase()
        Dim serie As CLS_SerieInfo = OperacionTests.NewSerie(cs, "NC")
        Dim table As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = cs}.GetHeaderTableName(serie.BookId)
        LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery("insert into " & table & " (NUM_DOC, UUIDCFDIRelacionado, TotalAPagar, IsCancelled) values (1, 'uuid-nc-1', 50.25, 0)", cs)

        Assert.Equal(50.25D, New DataLayer.CLS_SerieDAO With {.ConnectionString = cs}.GetMontosNotasByUUIDCFDIRelacional(serie, "uuid-nc-1"))
    End Sub
End Class
