' Declares delegate types for the completion events of asynchronous web service calls, one per
' namespace, each taking the sender and an event-args object for that call. The two
' ExecuteCompletedEventHandler delegates share a name but sit in separate namespaces, so callers
' must qualify which one they mean.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace nfse_abaco_aconsultarsituacaoloterps
    
    ''' <summary>
    ''' A handler with this signature receives the ExecuteCompletedEventArgs named within this
    ''' namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ExecuteCompletedEventHandler(ByVal sender As Object, ByVal e As ExecuteCompletedEventArgs)
    
End Namespace

Namespace nfse_abaco_arecepcionarloterps
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ExecuteCompletedEventHandler(ByVal sender As Object, ByVal e As ExecuteCompletedEventArgs)
    
End Namespace

Namespace nfse_mgm_consulta
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultaNfeCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaNfeCompletedEventArgs)
    
End Namespace

Namespace nfse_mgm_envio
    
    ''' <summary>
    ''' A handler for the EnvNfe completion event must match this signature.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub EnvNfeCompletedEventHandler(ByVal sender As Object, ByVal e As EnvNfeCompletedEventArgs)
    
End Namespace
