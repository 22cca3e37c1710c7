Imports System.Text.RegularExpressions
Imports CartaPorteCore.BusinessLayer

''' <summary>The capture rules of the Carta Porte fields (CLS_OperacionCartaPorte_BAL.GetCamposCartaPorte).</summary>
Public Class CamposCartaPorteTests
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
End Class
