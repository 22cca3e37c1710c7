Imports System.Text.RegularExpressions
Imports CartaPorteCore.BusinessLayer
Imports CartaPorteCore.BusinessLayer.Catalogos
Imports CartaPorteCore.General.CLS_Enumeradores

''' <summary>The capture rules of the Carta Porte fields (CLS_OperacionCartaPorte_BAL.GetCamposCartaPorte).</summary>
Public Class CamposCartaPorteTests
    Private Shared Function Campo(seccion As eCartaPorteSeccion, nombre As String) As CartaPorteCore.EntityObjects.CLS_Field_Info
        Return New CLS_OperacionCartaPorte_BAL().GetCamposCartaPorte().Single(Function(c) c.Section = seccion AndAlso c.FieldName = nombre)
    End Function

    <Fact>
    Public Sub GetCamposCartaPorte_RulesOfTheComplementFields()
        Assert.True(Campo(eCartaPorteSeccion.CARTAPORTE, "Version").Mandatory)
        Assert.False(Campo(eCartaPorteSeccion.CARTAPORTE, "EntradaSalidaMerc").Mandatory)
        Dim distancia = Campo(eCartaPorteSeccion.CARTAPORTE, "TotalDistRec")
        Assert.Equal("AUTOTRANSPORTE_FEDERAL,TRANSPORTE_FERROVIARIO", String.Join(",", distancia.TipoTransporte))
        Dim via = Campo(eCartaPorteSeccion.CARTAPORTE, "ViaEntradaSalida")
        Assert.Equal("c_CveTransporte", via.HelpBookName)
    End Sub

    <Fact>
    Public Sub GetCamposCartaPorte_PatternsAcceptTheSatFormsOnly()
        Dim patrones = New CLS_OperacionCartaPorte_BAL().GetCamposCartaPorte().Where(Function(c) Not String.IsNullOrEmpty(c.Pattern)).ToList()
        Assert.NotEmpty(patrones)
        For Each c In patrones
            Assert.NotNull(New Regex(c.Pattern)) ' every pattern is a valid expression
        Next
        Dim origen = patrones.First(Function(c) c.Pattern.StartsWith("OR"))
        Assert.Matches("^(?:" & origen.Pattern & ")$", "OR000001")
        Assert.DoesNotMatch("^(?:" & origen.Pattern & ")$", "DE000001")
    End Sub

    ''' <summary>Every SAT catalogue that a capture help names is a book the module registers.</summary>
    <Fact>
    Public Sub GetCamposCartaPorte_HelpCataloguesAreBooksOfTheModule()
        Dim libros = GetType(CLS_CatalogoCP_BAL).Assembly.GetTypes().
            Where(Function(t) GetType(CLS_CatalogoCP_BAL).IsAssignableFrom(t) AndAlso Not t.IsAbstract).
            Select(Function(t) DirectCast(Activator.CreateInstance(t), CLS_CatalogoCP_BAL).BookName).ToList()
        Dim ayudas = New CLS_OperacionCartaPorte_BAL().GetCamposCartaPorte().
            Select(Function(c) c.HelpBookName).Where(Function(b) b IsNot Nothing AndAlso b.StartsWith("c_")).Distinct().ToList()
        Assert.NotEmpty(ayudas)
        Assert.Empty(ayudas.Except(libros))
    End Sub
End Class
