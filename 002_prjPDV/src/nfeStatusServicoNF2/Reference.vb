Option Strict On
Option Explicit On


Namespace nfeStatusServicoNF2
    
    ''' <summary>
    ''' Separate type from the nfeStatusServicoNF handler. Instances are not interchangeable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub nfeStatusServicoNF2CompletedEventHandler(ByVal sender As Object, ByVal e As nfeStatusServicoNF2CompletedEventArgs)
    
End Namespace
