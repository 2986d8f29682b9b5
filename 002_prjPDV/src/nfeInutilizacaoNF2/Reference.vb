Option Strict On
Option Explicit On


Namespace nfeInutilizacaoNF2
    
    ''' <summary>
    ''' Separate type from the nfeInutilizacaoNF handler. Instances are not interchangeable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub nfeInutilizacaoNF2CompletedEventHandler(ByVal sender As Object, ByVal e As nfeInutilizacaoNF2CompletedEventArgs)
    
End Namespace
