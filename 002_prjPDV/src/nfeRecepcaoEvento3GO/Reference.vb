Option Strict On
Option Explicit On


Namespace nfeRecepcaoEvento3GO
    
    ''' <summary>
    ''' The same name exists in NfeRecepcaoEvento4 and RecepcaoEvento. Qualify it with this
    ''' namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub nfeRecepcaoEventoCompletedEventHandler(ByVal sender As Object, ByVal e As nfeRecepcaoEventoCompletedEventArgs)
    
End Namespace
