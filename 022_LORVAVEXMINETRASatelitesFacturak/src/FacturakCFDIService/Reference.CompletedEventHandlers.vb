' Declares the completion delegates for four asynchronous web-service operations. Each delegate
' receives the sender and a completion-argument type specific to its operation, so a subscriber
' gets the outcome of a call through the event rather than as a return value.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace FacturakCFDIService
    
    ''' <summary>
    ''' A handler must take Object plus this operation's own args type. Because the args type
    ''' differs per operation, one handler method fits two of these delegates only through VB
    ''' relaxed delegate conversion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetPACByCFDICompletedEventHandler(ByVal sender As Object, ByVal e As GetPACByCFDICompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub RegisterCFDICompletedEventHandler(ByVal sender As Object, ByVal e As RegisterCFDICompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub CancelaCFDICompletedEventHandler(ByVal sender As Object, ByVal e As CancelaCFDICompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub PuedeTimbrarCompletedEventHandler(ByVal sender As Object, ByVal e As PuedeTimbrarCompletedEventArgs)
    
End Namespace
