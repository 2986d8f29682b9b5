Option Strict On
Option Explicit On


Namespace nfeRetAutorizacao3_10
    
    ''' <summary>
    ''' The same name exists in nfeRetAutorizacao3GO and NfeRetAutorizacao4. Qualify it with this
    ''' namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub nfeRetAutorizacaoLoteCompletedEventHandler(ByVal sender As Object, ByVal e As nfeRetAutorizacaoLoteCompletedEventArgs)
    
End Namespace
