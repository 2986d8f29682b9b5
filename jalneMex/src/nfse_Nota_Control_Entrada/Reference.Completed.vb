' The completion delegates and event arguments of the asynchronous calls, in the form the
' web-service proxy generator writes them.

Namespace nfse_Nota_Control_Entrada

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultarAtividadesCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarAtividadesCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub NfdEntradaCompletedEventHandler(ByVal sender As Object, ByVal e As NfdEntradaCompletedEventArgs)

End Namespace
