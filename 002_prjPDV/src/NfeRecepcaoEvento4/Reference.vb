Option Strict On
Option Explicit On


Namespace NfeRecepcaoEvento4
    
    ''' <summary>
    ''' The same name exists in nfeRecepcaoEvento3GO and RecepcaoEvento. Qualify it by namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub nfeRecepcaoEventoCompletedEventHandler(ByVal sender As Object, ByVal e As nfeRecepcaoEventoCompletedEventArgs)
    
End Namespace
