' The completion delegates and event arguments of the asynchronous calls, in the form the
' web-service proxy generator writes them.

Namespace nfse_FIntelISS

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CancelarCupomCompletedEventHandler(ByVal sender As Object, ByVal e As CancelarCupomCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CancelarNfseCompletedEventHandler(ByVal sender As Object, ByVal e As CancelarNfseCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConfigurarTerminalCompletedEventHandler(ByVal sender As Object, ByVal e As ConfigurarTerminalCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultarCfseCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarCfseCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultarDadosCadastroCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarDadosCadastroCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultarDeclaracoesSemMovimentoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarDeclaracoesSemMovimentoCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultarLoteCupomCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarLoteCupomCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultarLoteNotasFiscaisCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarLoteNotasFiscaisCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultarLoteRpsCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarLoteRpsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultarNfseFaixaCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarNfseFaixaCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultarNfsePorRpsCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarNfsePorRpsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultarNfseServicoPrestadoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarNfseServicoPrestadoCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultarNfseServicoTomadoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarNfseServicoTomadoCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsultarNotasFiscaisCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarNotasFiscaisCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub DeclararServicoTomadoAutomatizadoCompletedEventHandler(ByVal sender As Object, ByVal e As DeclararServicoTomadoAutomatizadoCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub EnviarImportacaoNotasFiscaisCompletedEventHandler(ByVal sender As Object, ByVal e As EnviarImportacaoNotasFiscaisCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GerarNfseCompletedEventHandler(ByVal sender As Object, ByVal e As GerarNfseCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub InformarManutencaoTerminalCompletedEventHandler(ByVal sender As Object, ByVal e As InformarManutencaoTerminalCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub InformeTrasmissaoSemMovimentoCompletedEventHandler(ByVal sender As Object, ByVal e As InformeTrasmissaoSemMovimentoCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub RecepcionarDeclaracoesSemMovimentoCompletedEventHandler(ByVal sender As Object, ByVal e As RecepcionarDeclaracoesSemMovimentoCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub RecepcionarLoteCfseCompletedEventHandler(ByVal sender As Object, ByVal e As RecepcionarLoteCfseCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub RecepcionarLoteCfseSincronoCompletedEventHandler(ByVal sender As Object, ByVal e As RecepcionarLoteCfseSincronoCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub RecepcionarLoteRpsCompletedEventHandler(ByVal sender As Object, ByVal e As RecepcionarLoteRpsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub RecepcionarLoteRpsSincronoCompletedEventHandler(ByVal sender As Object, ByVal e As RecepcionarLoteRpsSincronoCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub SubstituirNfseCompletedEventHandler(ByVal sender As Object, ByVal e As SubstituirNfseCompletedEventArgs)

End Namespace
