' FuncionesEDICP.Deserialize, given a file whose Version attribute it cannot read, must throw an
' Exception whose message starts with Deserialize: and quotes the text at the failing position.
Imports EDICartaPorteCore.Funciones

Public Class FuncionesEDICPTests
    <Fact>
    Public Sub Deserialize_InvalidValue_ReportsTheTextAtTheErrorPosition()
        Dim path As String = IO.Path.GetTempFileName()
        Try
            File.WriteAllText(path, "<?xml version=""1.0""?>" & Environment.NewLine &
                              "<EDICartaPorte Version=""9.9"" S_RFCRemitente=""AAA010101AAA"" S_TranspInternac=""No""/>")
            ' Assert.Throws requires exactly Exception, not a subclass of it.
            Dim ex = Assert.Throws(Of Exception)(Function() FuncionesEDICP.Deserialize(path))
            Assert.StartsWith("Deserialize: ", ex.Message)
            Assert.Contains("Version=""9.9"" S_RFCRemitente", ex.Message)
        Finally
            File.Delete(path)
        End Try
    End Sub
End Class
