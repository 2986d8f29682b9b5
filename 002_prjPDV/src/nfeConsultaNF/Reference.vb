Option Strict On
Option Explicit On


Namespace nfeConsultaNF
    
    ''' <summary>
    ''' The same name exists in NFeConsulta3PR, NfeConsulta4 and NFeConsultaBA. Qualify it with this
    ''' namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub nfeConsultaNFCompletedEventHandler(ByVal sender As Object, ByVal e As nfeConsultaNFCompletedEventArgs)
    
End Namespace
