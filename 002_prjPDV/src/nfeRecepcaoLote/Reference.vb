Option Strict On
Option Explicit On


Namespace nfeRecepcaoLote
    
    ''' <summary>
    ''' Completion-event signature for the asynchronous nfeRecepcaoLote call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub nfeRecepcaoLoteCompletedEventHandler(ByVal sender As Object, ByVal e As nfeRecepcaoLoteCompletedEventArgs)
    
End Namespace
