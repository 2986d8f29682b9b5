' Delegate types for completion events of asynchronous web-service calls, one per operation, four
' in all. Each receives the sender as Object and a matching CompletedEventArgs type. Option Strict
' On forbids implicit narrowing and late binding, and Option Explicit On requires declared
' variables.
Option Strict On
Option Explicit On


Namespace Serasa_CDC
    
    ''' <summary>
    ''' GeneratedCodeAttribute only records the producing tool and has no effect at run time.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub PessoaFisicaNFeCompletedEventHandler(ByVal sender As Object, ByVal e As PessoaFisicaNFeCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub PessoaFisicaSimplificadaCompletedEventHandler(ByVal sender As Object, ByVal e As PessoaFisicaSimplificadaCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub PessoaJuridicaNFeCompletedEventHandler(ByVal sender As Object, ByVal e As PessoaJuridicaNFeCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub PessoaJuridicaSimplificadaCompletedEventHandler(ByVal sender As Object, ByVal e As PessoaJuridicaSimplificadaCompletedEventArgs)
    
End Namespace
