Option Strict On
Option Explicit On


Namespace NfeAutorizacao4
    
    ''' <summary>
    ''' The same name exists in NFeAutorizacao3PR and nfe_Autorizacao3_10. Qualify it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub nfeAutorizacaoLoteCompletedEventHandler(ByVal sender As Object, ByVal e As nfeAutorizacaoLoteCompletedEventArgs)
    
    ''' <summary>
    ''' The Zip call has its own separate handler type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub nfeAutorizacaoLoteZipCompletedEventHandler(ByVal sender As Object, ByVal e As nfeAutorizacaoLoteZipCompletedEventArgs)
    
End Namespace
