' The ProductsService proxy's event delegates that the generated Reference.vb names.
Namespace ProductsService
    ''' <summary>
    ''' Each delegate's argument type is named without a namespace, so it is looked up in
    ''' ProductsService first. A handler must take exactly the argument type its delegate names.
    ''' </summary>
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    Public Delegate Sub GetProductosCompletedEventHandler(ByVal sender As Object, ByVal e As GetProductosCompletedEventArgs)
    Public Delegate Sub GetLastProductsCompletedEventHandler(ByVal sender As Object, ByVal e As GetLastProductsCompletedEventArgs)
    Public Delegate Sub GetInstalacionCompletedEventHandler(ByVal sender As Object, ByVal e As GetInstalacionCompletedEventArgs)
    Public Delegate Sub GetHistorialVersionesCompletedEventHandler(ByVal sender As Object, ByVal e As GetHistorialVersionesCompletedEventArgs)
End Namespace
