Option Strict On
Option Explicit On


Namespace nfeInutilizacaoNF
    
    ''' <summary>
    ''' Completion-event signature for the asynchronous nfeInutilizacaoNF call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub nfeInutilizacaoNFCompletedEventHandler(ByVal sender As Object, ByVal e As nfeInutilizacaoNFCompletedEventArgs)
    
End Namespace
