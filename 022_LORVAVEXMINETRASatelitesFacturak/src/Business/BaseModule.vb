Namespace Business
    ''' <summary>Base class of the Business modules (CLS_ReciboBAL inherits it); each module keeps its own connection and book members.</summary>
    Public MustInherit Class BaseModule
    End Class
End Namespace
