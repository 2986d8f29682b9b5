Option Strict On
Option Explicit On


Namespace NfeRetRecepcao
    
    ''' <summary>
    ''' Completion-event signature for the asynchronous nfeRetRecepcao call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub nfeRetRecepcaoCompletedEventHandler(ByVal sender As Object, ByVal e As nfeRetRecepcaoCompletedEventArgs)
    
End Namespace
