Option Strict On
Option Explicit On


Namespace nfeCancelamentoNF
    
    ''' <summary>
    ''' Completion-event signature for the asynchronous nfeCancelamentoNF call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub nfeCancelamentoNFCompletedEventHandler(ByVal sender As Object, ByVal e As nfeCancelamentoNFCompletedEventArgs)
    
    ''' <summary>
    ''' The teste call has its own separate handler type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub testeCompletedEventHandler(ByVal sender As Object, ByVal e As testeCompletedEventArgs)
    
End Namespace
