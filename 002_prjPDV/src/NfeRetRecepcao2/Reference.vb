Option Strict On
Option Explicit On


Namespace NfeRetRecepcao2
    
    ''' <summary>
    ''' Separate type from nfeRetRecepcaoCompletedEventHandler. Instances are not interchangeable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")> _
    Public Delegate Sub nfeRetRecepcao2CompletedEventHandler(ByVal sender As Object, ByVal e As nfeRetRecepcao2CompletedEventArgs)
    
End Namespace
