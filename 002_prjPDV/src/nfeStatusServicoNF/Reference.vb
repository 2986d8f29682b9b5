Option Strict On
Option Explicit On


Namespace nfeStatusServicoNF
    
    ''' <summary>
    ''' Completion-event signature for the asynchronous nfeStatusServicoNF call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub nfeStatusServicoNFCompletedEventHandler(ByVal sender As Object, ByVal e As nfeStatusServicoNFCompletedEventArgs)
    
End Namespace
