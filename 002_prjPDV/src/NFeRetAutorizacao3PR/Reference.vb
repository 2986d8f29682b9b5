Option Strict On
Option Explicit On


Namespace NFeRetAutorizacao3PR
    
    ''' <summary>
    ''' Named without Lote, unlike the handlers in the other RetAutorizacao namespaces.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub nfeRetAutorizacaoCompletedEventHandler(ByVal sender As Object, ByVal e As nfeRetAutorizacaoCompletedEventArgs)
    
End Namespace
