Option Strict On
Option Explicit On


Namespace nfe_Autorizacao3_10
    
    ''' <summary>
    ''' The same name exists in NfeAutorizacao4 and NFeAutorizacao3PR. Qualify it by namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub nfeAutorizacaoLoteCompletedEventHandler(ByVal sender As Object, ByVal e As nfeAutorizacaoLoteCompletedEventArgs)
    
End Namespace
