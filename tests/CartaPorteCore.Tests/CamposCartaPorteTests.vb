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

    ''' <summary>An amount of an imported line (CLS_GenericSQLInterfaseDAO.GetDecimalValue): a number is read, a blank field
    ''' is 0, other text is refused rather than read as 0.</summary>
    <Fact>
    Public Sub GetDecimalValue_RefusesTextThatIsNotANumber()
        Dim campos = {"1,234.50", "", "doce"}
        Dim dao As New CartaPorteCore.DataLayer.CLS_GenericSQLInterfaseDAO()
        Assert.Equal(1234.5D, dao.GetDecimalValue(campos, 0))
        Assert.Equal(0D, dao.GetDecimalValue(campos, 1))
        Assert.Throws(Of Exception)(Function() dao.GetDecimalValue(campos, 2))
    End Sub
End Class
