Option Strict On
Option Explicit On


Namespace nfeCancelamentoNF2
    
    ''' <summary>
    ''' Separate type from nfeCancelamentoNFCompletedEventHandler. Instances of the two are not
    ''' interchangeable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub nfeCancelamentoNF2CompletedEventHandler(ByVal sender As Object, ByVal e As nfeCancelamentoNF2CompletedEventArgs)
    
End Namespace
