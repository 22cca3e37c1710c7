Namespace FacturakCFDIService
    ''' <summary>Handler of Service.HelloWorldCompleted, as the other handlers of this proxy in Reference.CompletedEventHandlers.vb.</summary>
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
End Namespace
