Imports System.Data.SqlClient
Imports CartaPorteCore.BusinessLayer
Imports CartaPorteCore.BusinessLayer.Catalogos
Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA

''' <summary>
''' The Carta Porte books against the SQL Server stand-in (127.0.0.1,1433; started by .ci/run), each test in a
''' database of its own with the books the setups make (CartaPorteSetup), saved and read back through the part's classes.
''' </summary>
Public Class LibrosCartaPorteTests
    Private Shared Function Rows(cs As String, book As String) As DataTable
        Dim table As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = cs}.GetHeaderTableName(book)
        Return DataAccess.SqlHelper.ExecuteDatatable("select * from " & table & " where NUM_DOC > 0 order by NUM_DOC", cs)
    End Function

    ''' <summary>A book the Carta Porte setup declares (the operators') in the framework's book editor xEBC110014: a document
    ''' added to its list and saved is the book's, read back through the part's class.</summary>
    <Fact>
    Public Sub SetupBook_IsEditedInTheBookEditor()
        Dim cs = NewCartaPorteDatabase()
        Dim bal As New CLS_CartaPorteOperador_BAL
        Using editor As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014 With {.BookId = New CLS_Book(cs).GetId(bal.BookName), .ConnectionString = cs}
            editor.Show()
            Dim documento = editor.BookDataset.HeaderTable.NewRow()
            documento("RFC") = "AAA010101AAA"
            documento("Nombre") = "Juan Pérez"
            editor.BookDataset.HeaderTable.Rows.Add(documento)
            editor.Save()
        End Using
        Dim leido = bal.GetEntityHeader(Rows(cs, bal.BookName).Rows.Cast(Of DataRow).Single(Function(r) Convert.ToString(r("RFC")) = "AAA010101AAA"))
        Assert.Equal("Juan Pérez", leido.Nombre)
    End Sub

    ''' <summary>A transport figure of a waybill: saved with its links, read back, then updated in place.</summary>
    <Fact>
    Public Sub Operador_IsSavedAndReadBackThroughItsBook()
        Dim cs = NewCartaPorteDatabase()
        Dim bal As New CLS_CartaPorteOperador_BAL
        Dim operador As New CLS_CartaPorteOperador_Info With {.RFC = "AAA010101AAA", .Nombre = "Juan Pérez", .NumLicencia = "LIC-1", .DomicilioEspecificado = True,
            .Domicilio = New CLS_Domicilio_Info With {.Calle = "Reforma", .CodigoPostal = "06600", .Pais = "MEX"}, .CartaPorteId = 7, .OperacionId = 3}

        Dim id As Integer = bal.Save(operador)
        Assert.True(id > 0)
        Dim fila = Rows(cs, bal.BookName).Rows.Cast(Of DataRow).Single()
        Dim leido = bal.GetEntityHeader(fila)
        Assert.Equal(id, leido.Id)
        Assert.Equal("AAA010101AAA", leido.RFC)
        Assert.Equal(7, leido.CartaPorteId)
        Assert.Equal(3, leido.OperacionId)

        leido.Nombre = "Juan Pérez López"
        Assert.Equal(id, bal.Save(leido))
        Assert.Equal("Juan Pérez López", bal.GetEntityHeader(Rows(cs, bal.BookName).Rows(0)).Nombre)
    End Sub

    ''' <summary>A stop whose stored address has no country: read back and saved again, it keeps its address.</summary>
    <Fact>
    Public Sub Ubicacion_KeepsItsAddressWithoutCountryWhenSavedAgain()
        Dim cs = NewCartaPorteDatabase()
        Dim bal As New CLS_CartaPorteUbicacion_BAL
        Dim id As Integer = bal.Save(New CLS_CartaPorteUbicacion_Info With {.IDUbicacion = "000001", .RFC = "AAA010101AAA", .Nombre = "Origen SA",
            .Domicilio = New CLS_Domicilio_Info With {.Calle = "Reforma", .CodigoPostal = "06600", .Estado = "CMX"}})

        Dim leido = bal.GetEntityObject(id)
        leido.Nombre = "Origen SA de CV"
        bal.Save(leido)
        Dim guardado = bal.GetEntityHeader(Rows(cs, bal.BookName).Rows.Cast(Of DataRow).Single())
        Assert.Equal("Origen SA de CV", guardado.Nombre)
        Assert.Equal("Reforma", guardado.Domicilio?.Calle)
        Assert.Equal("06600", guardado.Domicilio?.CodigoPostal)
    End Sub

    ''' <summary>An entity book with detail rows: the identification guides of a good.</summary>
    <Fact>
    Public Sub GuiasIdentificacion_KeepTheirDetailRows()
        Dim cs = NewCartaPorteDatabase()
        Dim bal As New CLS_CartaPorteGuiaIdentificacion_BAL
        Dim guias As New CLS_CartaPorteGuiaIdentificacion_Info With {.GuiasIdentificacion = New List(Of CLS_CartaPorteGuiaIdentificacion_Info.CLS_GuiaIdentificacion_Info) From {
            New CLS_CartaPorteGuiaIdentificacion_Info.CLS_GuiaIdentificacion_Info With {.NumeroGuiaIdentificacion = "GUIA0000001", .Descripcion = "Cajas", .Peso = 12.5D}}}

        Dim id As Integer = bal.Save(guias)
        Dim detail As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = cs}.GetDetailTableName(bal.BookName)
        Dim row As DataRow = DataAccess.SqlHelper.ExecuteDatatable("select * from " & detail & " where NUM_DOC = " & id, cs).Rows.Cast(Of DataRow).Single()
        Dim guia As CLS_CartaPorteGuiaIdentificacion_Info.CLS_GuiaIdentificacion_Info = bal.GetEntityDetail(row)
        Assert.Equal("GUIA0000001", guia.NumeroGuiaIdentificacion)
        Assert.Equal(12.5D, guia.Peso)
    End Sub

    ''' <summary>The capture help of a SAT catalogue: its key and description, of the rows the download loaded.</summary>
    <Fact>
    Public Sub Catalogo_HelpShowsKeyAndDescription()
        Dim cs = NewCartaPorteDatabase()
        Dim catalogo As New CLS_ClaveTipoCarga_BAL
        LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(catalogo.BookName, New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues) From {
            New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CLAVE", "CGS"),
            New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DESCRIPCION", "Carga General Suelta")}, Nothing, cs)

        Dim ayuda As DataTable = catalogo.GetSimpleHelpTable()
        Assert.Equal({"CLAVE", "DESCRIPCION"}, ayuda.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName.ToUpper()).ToArray())
        Assert.Equal("Carga General Suelta", ayuda.Rows.Cast(Of DataRow).Single()(1).ToString())
    End Sub

    ''' <summary>The general capture helps are added once: running the setup again adds no repeated values.</summary>
    <Fact>
    Public Sub AyudasGenerales_VerifyDefaultAddsEachValueOnce()
        Dim cs = NewCartaPorteDatabase()
        Dim bal As New CLS_AyudasGenerales_BAL
        bal.VerifyDefault()
        bal.VerifyDefault()
        Dim ayudas = Rows(cs, CLS_AyudasGenerales_BAL.BookName)
        Assert.Equal(6, ayudas.Rows.Count)
        Assert.Equal({"Altura", "Cabotaje"}, ayudas.Select("Clasificacion = 'ALTURA_CABOTAJE'").Select(Function(r) r("Clave").ToString()).OrderBy(Function(s) s).ToArray())
    End Sub
End Class
