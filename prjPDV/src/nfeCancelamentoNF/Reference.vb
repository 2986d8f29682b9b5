' Wraps the reply of an asynchronous nfeCancelamentoNF or teste call for its completion handler.
' Each event-args class keeps the raw result array next to the error, cancel flag and user state
' held by AsyncCompletedEventArgs, and hands the first element out as an XmlNode. Option Strict On
' rules out implicit narrowing and late binding, which is why Result casts with CType.
Option Strict On
Option Explicit On


Namespace nfeCancelamentoNF
    
    ''' <summary>
    ''' Completion-event signature for the asynchronous nfeCancelamentoNF call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub nfeCancelamentoNFCompletedEventHandler(ByVal sender As Object, ByVal e As nfeCancelamentoNFCompletedEventArgs)
    
    ''' <summary>
    ''' The teste call has its own separate handler type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub testeCompletedEventHandler(ByVal sender As Object, ByVal e As testeCompletedEventArgs)
    
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class nfeCancelamentoNFCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the array itself, not a copy; Result reads only element 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can build one; exception, cancelled and userState
        ''' go to the base class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' Throws TargetInvocationException around the stored error if the call failed, or
                ' InvalidOperationException if it was cancelled, so no reply is read from a failed
                ' call.
                Me.RaiseExceptionIfNecessary
                ' A null first element returns Nothing; any other non-XmlNode value throws
                ' InvalidCastException, and an empty array throws IndexOutOfRangeException.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class testeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor; the base class keeps the error, cancel flag and user state.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' Same guard as the cancellation result: failure or cancel throws before the array
                ' is touched.
                Me.RaiseExceptionIfNecessary
                ' Element 0 only; a value that is not an XmlNode throws InvalidCastException.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
End Namespace
