Option Strict On
Option Explicit On


Namespace Serasa_WS
    
    ''' <summary>
    ''' Each Serasa_WS operation has its own completion-event type. A handler must take the matching
    ''' EventArgs type as e.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaChequeSERASACompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaChequeSERASACompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaConcentreSERASACompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaConcentreSERASACompletedEventArgs)
    
    ''' <summary>
    ''' ConsultaDetalhadaPlusSERASA and ConsultaDetalhadaSERASA each have their own EventArgs type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaDetalhadaPlusSERASACompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaDetalhadaPlusSERASACompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaDetalhadaSERASACompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaDetalhadaSERASACompletedEventArgs)
    
    ''' <summary>
    ''' ConsultaHistorico and ConsultaHistoricoPorToken are separate operations with separate
    ''' handler types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaHistoricoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaHistoricoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaHistoricoPorTokenCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaHistoricoPorTokenCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaSaldoClienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaSaldoClienteCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaSimplesSERASACompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaSimplesSERASACompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaSinteseCadastralSERASACompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaSinteseCadastralSERASACompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub ConsultaTelefoneEnderecoSERASACompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaTelefoneEnderecoSERASACompletedEventArgs)
    
End Namespace
