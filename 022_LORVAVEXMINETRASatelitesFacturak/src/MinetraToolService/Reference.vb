' Declares completion delegates for four asynchronous email-sending operations. Each delegate
' couples the sender with the completion arguments of one operation.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MinetraToolService
    
    ''' <summary>
    ''' The names match those in MinetraMxToolService but are distinct types. A handler written
    ''' against one namespace's args type cannot be attached to the other's event without
    ''' conversion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub SendInvoiceEmailCompletedEventHandler(ByVal sender As Object, ByVal e As SendInvoiceEmailCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub SendEmailCompletedEventHandler(ByVal sender As Object, ByVal e As SendEmailCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub SendEmail1CompletedEventHandler(ByVal sender As Object, ByVal e As SendEmail1CompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub SendEmail2CompletedEventHandler(ByVal sender As Object, ByVal e As SendEmail2CompletedEventArgs)
    
End Namespace
