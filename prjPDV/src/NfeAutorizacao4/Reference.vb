' Holds completion data for two asynchronous calls, nfeAutorizacaoLote and its Zip variant. Each
' has its own handler delegate and args class, so a handler for one cannot be attached to the
' other. Both args classes work alike: the Friend constructor keeps the results array and hands
' the error, cancellation and user state to AsyncCompletedEventArgs. Result then returns element 0
' as an XmlNode after checking that state.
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
    
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class nfeAutorizacaoLoteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' Checks Error and Cancelled first, so a failed or cancelled call throws here
                ' instead of reading the array.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class nfeAutorizacaoLoteZipCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly builds these args. A Nothing or empty array only
        ''' shows up later, when Result indexes element 0.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                ' Same cast as the non-Zip Result: element 0 must be an XmlNode or Nothing.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
End Namespace
