' Carries the outcome of asynchronous web-service calls to the handlers that receive them, one
' event-argument class per operation. Each constructor takes the raw results array together with
' the error, cancellation flag and caller state; the base class keeps those three, and the class
' keeps the array. Reading Result first runs the base-class check, which throws if the call failed
' or was cancelled, and only then casts element 0 to the operation's return type. One class yields
' a String, seven yield an XmlNode and four yield a DataSet. The constructors are Friend, so only
' code in the same assembly can create these objects.
Imports System.Xml
Imports System.web
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Security.Cryptography
Imports System.Xml.XPath

Namespace nfse_NFSe_NET
    '''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class HelloWorldCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the array reference passed to the constructor, not a copy, so later changes to that
    ''' array's elements show through Result.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Error, cancellation flag and user state go to the base class, which exposes them as Error,
    ''' Cancelled and UserState.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            ' Throws if the call recorded an error, wrapping it, or if it was cancelled, so a
            ' failed call never reaches the cast below.
            Me.RaiseExceptionIfNecessary
            ' Only element 0 is read; a null array or an empty one fails here rather than
            ' returning Nothing, while a Nothing element yields Nothing.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

    '''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class RecebeLoteRPSCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Set once in the constructor and never changed afterwards; the class only reads it.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' The exception argument may be Nothing for a call that succeeded, and then Result can be
    ''' read.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' Must run before the cast: after a failure the array may not hold a usable element.
            Me.RaiseExceptionIfNecessary
            ' A non-node element throws InvalidCastException; a Nothing element gives a Nothing
            ' node that callers must check.
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

    '''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ConsultarNFSEPorRPSCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Only the first slot of this array is ever read.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Same shape as the other constructors here, so the code that raises the event can build every
    ''' class the same way.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' Reading Result on a cancelled call throws instead of returning a partial value.
            Me.RaiseExceptionIfNecessary
            ' The XmlNode is handed back as stored, so changes a handler makes to it are seen by
            ' anyone else holding the same node.
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

    '''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ConsultarLoteRPSCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Kept as Object so one array type can carry any return type; the typed cast happens only in
    ''' Result.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' Raises the stored error, wrapped, when the call did not succeed.
            Me.RaiseExceptionIfNecessary
            ' Casts element 0 without copying; an element of another type throws
            ' InvalidCastException.
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

    '''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ConsultaNFSECompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The only state this class adds to its base; the rest lives in AsyncCompletedEventArgs.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' Guards the cast: a handler that reads Result without first checking Error gets the
            ' exception here.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

    '''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class CancelamentoNFSECompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Stores the result payload for Result to read.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' Throws for failed or cancelled calls before any element is touched.
            Me.RaiseExceptionIfNecessary
            ' Returns element 0 as a node; a Nothing element gives Nothing, so callers should
            ' check before reading the node.
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

    '''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ConsultarSituacaoLoteRPSCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Array reference shared with whoever built this object.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' The same error and cancel check as the other node-returning classes.
            Me.RaiseExceptionIfNecessary
            ' Element 0 must be an XmlNode or Nothing; anything else throws InvalidCastException.
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

    '''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ConsultarNotasRecebidasCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Read-only after construction; a handler cannot replace it.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' Throws on error or cancellation, so a successful read means the call completed.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

    '''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class AtualizarDadosContribuinteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Slot 0 is expected to hold a DataSet for this operation.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' One of four classes here whose Result is a DataSet rather than an XmlNode.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Data.DataSet
        Get
            ' A failed call surfaces its exception here instead of a Nothing DataSet.
            Me.RaiseExceptionIfNecessary
            ' Returns the stored DataSet itself, not a copy, so edits to its tables affect the
            ' shared object.
            Return CType(Me.results(0),System.Data.DataSet)
        End Get
    End Property
End Class

    '''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class AtualizarOptSimplesNacionalCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the returned values as Object until Result casts them.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Data.DataSet
        Get
            ' Checks the recorded error and cancellation before returning anything.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Data.DataSet)
        End Get
    End Property
End Class

    '''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class BaixarEmpresaCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Filled by the constructor; element 0 is the operation's return value.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Data.DataSet
        Get
            ' Throws, wrapping the stored error, when the call failed.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Data.DataSet)
        End Get
    End Property
End Class

    '''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ValidarLoteRPSCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Stores the array that carries this class's DataSet result.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Cancelled is stored so Result can refuse to return a value after a cancel.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Data.DataSet
        Get
            ' Runs the base-class error and cancellation check on every read, not just the first.
            Me.RaiseExceptionIfNecessary
            ' Any element that is not a DataSet or Nothing throws InvalidCastException at this
            ' cast.
            Return CType(Me.results(0),System.Data.DataSet)
        End Get
    End Property
End Class

End Namespace
