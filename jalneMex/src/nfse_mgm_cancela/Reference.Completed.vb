' The completion delegates and event arguments of the asynchronous calls, in the form the
' web-service proxy generator writes them.

Namespace nfse_mgm_cancela

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CancelaNfeCompletedEventHandler(ByVal sender As Object, ByVal e As CancelaNfeCompletedEventArgs)

End Namespace
