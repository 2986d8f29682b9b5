' Completion-event delegate types for the asynchronous operations of a web-service proxy, one per
' operation, each named after its operation with CompletedEventHandler appended. Every delegate
' takes the sender as Object and a matching CompletedEventArgs type, from which a subscriber reads
' the outcome. Option Strict On and Option Explicit On make the file reject implicit narrowing,
' late binding and undeclared variables.
Option Strict On
Option Explicit On


Namespace nMivorioTributario
    
    ''' <summary>
    ''' The GeneratedCodeAttribute records only the producing tool and leaves run-time behaviour
    ''' unchanged.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub Historicos_ContabeisCompletedEventHandler(ByVal sender As Object, ByVal e As Historicos_ContabeisCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub Lancamento_InventarioCompletedEventHandler(ByVal sender As Object, ByVal e As Lancamento_InventarioCompletedEventArgs)
    
    ''' <summary>
    ''' Lancamentos_Contabeis, Set_Lancamentos_Contabeis and Set_Lancamentos_Contabeis_D each have
    ''' their own delegate and argument type, so a handler written for one cannot be attached to
    ''' another's event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub Lancamentos_ContabeisCompletedEventHandler(ByVal sender As Object, ByVal e As Lancamentos_ContabeisCompletedEventArgs)
    
    ''' <summary>
    ''' Entries and exits share the same signature shape but stay separate delegate types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub Lancamentos_Fiscal_EntradasCompletedEventHandler(ByVal sender As Object, ByVal e As Lancamentos_Fiscal_EntradasCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub Lancamentos_Fiscal_SaidasCompletedEventHandler(ByVal sender As Object, ByVal e As Lancamentos_Fiscal_SaidasCompletedEventArgs)
    
    ''' <summary>
    ''' Same sender and argument pattern, with its own Lancamentos_Reducao_ZCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub Lancamentos_Reducao_ZCompletedEventHandler(ByVal sender As Object, ByVal e As Lancamentos_Reducao_ZCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub Pessoa_Conta_CtbCompletedEventHandler(ByVal sender As Object, ByVal e As Pessoa_Conta_CtbCompletedEventArgs)
    
    ''' <summary>
    ''' Set_ operations use the same handler shape as the others, so the delegate signature gives no
    ''' hint of which operations write.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub Set_Historicos_CTBCompletedEventHandler(ByVal sender As Object, ByVal e As Set_Historicos_CTBCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub Set_Lancamentos_ContabeisCompletedEventHandler(ByVal sender As Object, ByVal e As Set_Lancamentos_ContabeisCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub Set_Lancamentos_Contabeis_DCompletedEventHandler(ByVal sender As Object, ByVal e As Set_Lancamentos_Contabeis_DCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub Set_PessoaCompletedEventHandler(ByVal sender As Object, ByVal e As Set_PessoaCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub Set_Plano_de_ContasCompletedEventHandler(ByVal sender As Object, ByVal e As Set_Plano_de_ContasCompletedEventArgs)
    
    ''' <summary>
    ''' Each delegate here is independent; adding an operation means adding a delegate with its own
    ''' args type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub Set_ProdutosCompletedEventHandler(ByVal sender As Object, ByVal e As Set_ProdutosCompletedEventArgs)
    
End Namespace
