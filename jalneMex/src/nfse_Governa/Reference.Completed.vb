' The completion delegates and event arguments of the asynchronous calls, in the form the
' web-service proxy generator writes them.

Namespace nfse_Governa

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultarTomadorCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarTomadorCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub RecepcionarConsultaNotaCanceladaCompletedEventHandler(ByVal sender As Object, ByVal e As RecepcionarConsultaNotaCanceladaCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub RecepcionarConsultaRPSCompletedEventHandler(ByVal sender As Object, ByVal e As RecepcionarConsultaRPSCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub RecepcionarLoteNotasCanceladasCompletedEventHandler(ByVal sender As Object, ByVal e As RecepcionarLoteNotasCanceladasCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub RecepcionarLoteRpsCompletedEventHandler(ByVal sender As Object, ByVal e As RecepcionarLoteRpsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub RecepcionarNFSeCompletedEventHandler(ByVal sender As Object, ByVal e As RecepcionarNFSeCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub VerificarExistenciaNotaCompletedEventHandler(ByVal sender As Object, ByVal e As VerificarExistenciaNotaCompletedEventArgs)

End Namespace
