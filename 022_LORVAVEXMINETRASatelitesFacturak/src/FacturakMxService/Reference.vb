' Declares the completion delegates for nine asynchronous operations of a web-service client in
' this namespace. Each pairs the sender with that operation's own completion-argument type, so the
' outcome of an async call reaches subscribers through an event. Option Strict Off allows late
' binding and implicit narrowing conversions anywhere in the file.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace FacturakMxService
    
    ''' <summary>
    ''' Every signature here follows the standard .NET event shape of Object sender plus typed args.
    ''' A subscriber must match it exactly, or rely on relaxed delegate conversion, and each
    ''' operation's handler is distinct because the args types differ.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ExistRequestCompletedEventHandler(ByVal sender As Object, ByVal e As ExistRequestCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetComprobantePDFCompletedEventHandler(ByVal sender As Object, ByVal e As GetComprobantePDFCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetReportInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetReportInfoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetCFDIsXFechasCompletedEventHandler(ByVal sender As Object, ByVal e As GetCFDIsXFechasCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetStatusForRequestCompletedEventHandler(ByVal sender As Object, ByVal e As GetStatusForRequestCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ConsultaCFDICompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaCFDICompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub CertificateIsValidCompletedEventHandler(ByVal sender As Object, ByVal e As CertificateIsValidCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub FoliosIsValidCompletedEventHandler(ByVal sender As Object, ByVal e As FoliosIsValidCompletedEventArgs)
    
End Namespace
