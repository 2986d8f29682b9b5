Option Strict On
Option Explicit On


Namespace nfeConsultaNF2
    
    ''' <summary>
    ''' Separate type from nfeConsultaNFCompletedEventHandler. Instances are not interchangeable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub nfeConsultaNF2CompletedEventHandler(ByVal sender As Object, ByVal e As nfeConsultaNF2CompletedEventArgs)
    
End Namespace
