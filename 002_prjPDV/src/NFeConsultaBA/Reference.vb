Option Strict On
Option Explicit On


Namespace NFeConsultaBA
    
    ''' <summary>
    ''' The same name exists in nfeConsultaNF, NFeConsulta3PR and NfeConsulta4. Qualify it by
    ''' namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub nfeConsultaNFCompletedEventHandler(ByVal sender As Object, ByVal e As nfeConsultaNFCompletedEventArgs)
    
End Namespace
