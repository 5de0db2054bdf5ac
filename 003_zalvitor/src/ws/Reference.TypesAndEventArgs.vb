' Defines the data shapes exchanged with a SOAP web service and the event-argument classes that
' return the results of its asynchronous calls. item and highlight are plain property holders
' whose members are serialized as SOAP elements, and a highlight groups an array of item values as
' its options. Each CompletedEventArgs class is built by same-assembly code (its constructor is
' Friend) from the raw results array plus the error, cancellation flag and user state of a
' finished call. Its Result property first rethrows any stored error or cancellation, then casts
' element 0 of that array to the declared type, so Result is only usable after a successful call.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ws
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://localhost/zalvitor/zalvitor.php"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class item
        
        ''' <summary>
        ''' The SOAP schema types this value as integer, which has no size limit, so keeping it as
        ''' String avoids overflow in a fixed-width .NET number and passes the text through
        ''' unchanged.
        ''' </summary>
        Private idField As String
        
        ''' <summary>
        ''' Carried the same way as id, as integer-typed text with no numeric parsing on the client.
        ''' </summary>
        Private parentField As String
        
        Private descriptionField As String
        
        Private urlField As String
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(DataType:="integer")>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                ' Any string is stored as given; nothing here checks that it holds digits before
                ' it is serialized as an integer element.
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(DataType:="integer")>  _
        Public Property parent() As String
            Get
                Return Me.parentField
            End Get
            Set
                Me.parentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property url() As String
            Get
                Return Me.urlField
            End Get
            Set
                Me.urlField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://localhost/zalvitor/zalvitor.php"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
     System.Diagnostics.DebuggerStepThroughAttribute()> _
    Partial Public Class highlight
        
        Private idField As String
        
        Private descriptionField As String
        
        ''' <summary>
        ''' Left as Nothing until set or filled by deserialization, so code that iterates options
        ''' must handle Nothing as well as an empty array.
        ''' </summary>
        Private optionsField() As item
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(DataType:="integer")> _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set(ByVal value As String)
                ' Like item.id, this is integer-typed in the schema but kept as String, so no
                ' numeric conversion happens on either read or write.
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value As String)
                Me.descriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property options() As item()
            Get
                Return Me.optionsField
            End Get
            Set(ByVal value As item())
                Me.optionsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class getUKTimeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the values returned by the service call; only element 0 is ever read, and a call
        ''' that failed may leave it unusable.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps the exception, cancelled flag and user state that
            ' RaiseExceptionIfNecessary inspects when Result is read.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws InvalidOperationException if the call was cancelled, or
                ' TargetInvocationException wrapping the stored error if it failed, so the cast
                ' below runs only for a completed call.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is converted to String; with Option Strict Off a non-string value is
                ' converted at run time, and a mismatched type raises an InvalidCastException
                ' here.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class loginCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same layout as in getUKTimeCompletedEventArgs: the call's return values, of which only
        ''' the first is used.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array reference is stored as passed, so later changes to that array by its owner
            ' show through Result.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As userData
            Get
                ' Guards the cast exactly as in getUKTimeCompletedEventArgs, so reading Result on
                ' a failed login rethrows instead of returning Nothing.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),userData)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class loggedCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As userData
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the same userData shape as the login result; reading Result twice yields
                ' the same object reference both times.
                Return CType(Me.results(0),userData)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class getHighlightsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds one element, the highlight array produced for this call.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As highlight()
            Get
                Me.RaiseExceptionIfNecessary
                ' The array in element 0 is returned without copying, so changes a handler makes
                ' to it are seen by any later reader of Result.
                Return CType(Me.results(0),highlight())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Partial Public Class changePcIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Keeps the results array until Result is read; construction alone never checks its
            ' contents or length.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Gated by the error and cancellation check above; a successful reply is returned
                ' as String text.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
