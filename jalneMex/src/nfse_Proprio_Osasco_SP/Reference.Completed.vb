' The completion delegates and event arguments of the asynchronous calls, in the form the
' web-service proxy generator writes them.

Namespace nfse_Proprio_Osasco_SP

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CancelarCompletedEventHandler(ByVal sender As Object, ByVal e As CancelarCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub EmitirCompletedEventHandler(ByVal sender As Object, ByVal e As EmitirCompletedEventArgs)

End Namespace
