' The completion delegates and event arguments of the asynchronous calls, in the form the
' web-service proxy generator writes them.

Namespace nfse_Nota_Control_Saida

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub NfdSaidaCompletedEventHandler(ByVal sender As Object, ByVal e As NfdSaidaCompletedEventArgs)

End Namespace
