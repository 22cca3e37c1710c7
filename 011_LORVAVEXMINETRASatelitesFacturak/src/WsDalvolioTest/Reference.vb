' Declares the handler signature for the completion event of the asynchronous RecibeCFD call.
Option Strict On
Option Explicit On

Namespace WsDalvolioTest
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub RecibeCFDCompletedEventHandler(ByVal sender As Object, ByVal e As RecibeCFDCompletedEventArgs)
    
End Namespace
