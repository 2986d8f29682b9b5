Option Strict On
Option Explicit On


Namespace NfeRetAutorizacao4
    
    ''' <summary>
    ''' The same name exists in nfeRetAutorizacao3GO and nfeRetAutorizacao3_10. Qualify it by
    ''' namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub nfeRetAutorizacaoLoteCompletedEventHandler(ByVal sender As Object, ByVal e As nfeRetAutorizacaoLoteCompletedEventArgs)
    
End Namespace
