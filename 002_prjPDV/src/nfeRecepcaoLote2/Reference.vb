Option Strict On
Option Explicit On


Namespace nfeRecepcaoLote2
    
    ''' <summary>
    ''' Separate type from nfeRecepcaoLoteCompletedEventHandler. Instances are not interchangeable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub nfeRecepcaoLote2CompletedEventHandler(ByVal sender As Object, ByVal e As nfeRecepcaoLote2CompletedEventArgs)
    
End Namespace
