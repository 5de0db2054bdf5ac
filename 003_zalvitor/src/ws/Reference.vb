' Calls a remote SOAP RPC service through the framework's SoapHttpClientProtocol and maps its
' replies onto .NET types. Each remote operation has three parts. A blocking function passes its
' arguments to Invoke and casts the first result. A pair of Async overloads starts the same call
' with InvokeAsync. A private completion handler wraps the framework's InvokeCompletedEventArgs in
' a typed event and raises it. The endpoint comes from application settings, and the Url and
' UseDefaultCredentials properties share a flag so that default credentials stay on only while a
' localhost endpoint needs them. The userData class holds the reply that login and logged return.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ws
    
    ''' <summary>
    ''' The binding attribute ties the remote methods to the service binding. The two SoapInclude
    ''' attributes tell the SOAP serializer about the item and highlight types, so it can read and
    ''' write them when they appear in encoded messages.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="zalvitorBinding", [Namespace]:="http://localhost/zalvitor/zalvitor.php"),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(item)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(highlight))>  _
    Public Class zalvitor
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' There is one completion delegate per operation, and the others below follow the same
        ''' pattern. Each is created on the first Async call of its operation and then reused, so
        ''' repeated calls don't allocate a new delegate.
        ''' </summary>
        Private getUKTimeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private loginOperationCompleted As System.Threading.SendOrPostCallback
        
        Private loggedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getHighlightsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private changePcIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private tellToFriendOperationCompleted As System.Threading.SendOrPostCallback
        
        Private refreshOperationCompleted As System.Threading.SendOrPostCallback
        
        Private isAliveOperationCompleted As System.Threading.SendOrPostCallback
        
        Private logoutOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is true once a caller has set UseDefaultCredentials, or when the starting URL isn't
        ''' a localhost endpoint. The Url setter reads it to decide whether it may turn default
        ''' credentials off by itself.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The constructor assigns through the shadowed Url property, so its local-endpoint check
        ''' runs on the first assignment. On that first assignment the previous URL isn't a
        ''' localhost one, so credentials are left untouched.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' The endpoint is read from the project's application settings, so it can be changed
            ' in configuration rather than in code.
            Me.Url = My.MySettings.Default.zalvitor_ws_zalvitor
            ' On a localhost endpoint, default credentials are switched on but the flag stays
            ' false. This marks the setting as automatic, so a later move to a remote URL can undo
            ' it.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' The property shadows the base property so that changing the endpoint can also reset
        ''' credentials that the constructor switched on automatically.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold before default credentials are cleared. Example:
                ' the client is built with a localhost URL on port 8080, so it starts with
                ' credentials on and the flag false; assigning a remote URL then turns them off.
                ' If the caller had set UseDefaultCredentials in between, the flag is true and the
                ' value is kept.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment here counts as an explicit choice, even one that repeats the current
        ''' value, so the Url setter will never override it afterwards.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' These events are raised only by the matching completion handler below, once per finished
        ''' Async call. They are raised for success, failure and cancellation alike, and the event
        ''' arguments tell these cases apart.
        ''' </summary>
        Public Event getUKTimeCompleted As getUKTimeCompletedEventHandler
        
        Public Event loginCompleted As loginCompletedEventHandler
        
        Public Event loggedCompleted As loggedCompletedEventHandler
        
        Public Event getHighlightsCompleted As getHighlightsCompletedEventHandler
        
        Public Event changePcIDCompleted As changePcIDCompletedEventHandler
        
        Public Event tellToFriendCompleted As tellToFriendCompletedEventHandler
        
        Public Event refreshCompleted As refreshCompletedEventHandler
        
        Public Event isAliveCompleted As isAliveCompletedEventHandler
        
        Public Event logoutCompleted As logoutCompletedEventHandler
        
        ''' <summary>
        ''' The SoapRpcMethod attribute sets the SOAPAction and the request and response namespaces.
        ''' The SoapElement attribute on the return value names the reply part "return".
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.tvportal.example/services/zalvitor.php/getUKTime", RequestNamespace:="http://localhost/zalvitor/zalvitor.php", ResponseNamespace:="http://localhost/zalvitor/zalvitor.php")>  _
        Public Function getUKTime() As <System.Xml.Serialization.SoapElementAttribute("return")> String
            ' New Object(-1) {} has an upper bound of -1, which gives a zero-length array, so the
            ' request carries no parameters.
            Dim results() As Object = Me.Invoke("getUKTime", New Object(-1) {})
            ' The reply's parameters come back in results, and the single "return" value sits at
            ' index 0.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub getUKTimeAsync()
            Me.getUKTimeAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' userState travels with the call and comes back in the event arguments. It lets a caller
        ''' tell overlapping calls apart, and CancelAsync uses it to pick which call to cancel.
        ''' </summary>
        Public Overloads Sub getUKTimeAsync(ByVal userState As Object)
            If (Me.getUKTimeOperationCompleted Is Nothing) Then
                Me.getUKTimeOperationCompleted = AddressOf Me.OngetUKTimeOperationCompleted
            End If
            ' InvokeAsync returns at once. When the call finishes, the delegate is posted through
            ' the synchronization context captured at the start, for example the UI thread of a
            ' forms application.
            Me.InvokeAsync("getUKTime", New Object(-1) {}, Me.getUKTimeOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The framework passes arg as an Object, and it is always an InvokeCompletedEventArgs,
        ''' which is why the cast below is made without a check.
        ''' </summary>
        Private Sub OngetUKTimeOperationCompleted(ByVal arg As Object)
            ' getUKTimeCompletedEvent is the hidden field behind the event. If no handler is
            ' attached, the event is skipped and the reply is thrown away.
            If (Not (Me.getUKTimeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array is passed on together with Error, Cancelled and UserState,
                ' so a failed or cancelled call still reaches the handler.
                RaiseEvent getUKTimeCompleted(Me, New getUKTimeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Invoke matches the array to this method's parameters by position, so id, licence and
        ''' version must stay in the same order as in the signature. The reply is deserialized
        ''' straight into a userData object.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.tvportal.example/services/zalvitor.php/login", RequestNamespace:="http://localhost/zalvitor/zalvitor.php", ResponseNamespace:="http://localhost/zalvitor/zalvitor.php")>  _
        Public Function login(ByVal id As String, ByVal licence As String, ByVal version As String) As <System.Xml.Serialization.SoapElementAttribute("return")> userData
            Dim results() As Object = Me.Invoke("login", New Object() {id, licence, version})
            Return CType(results(0),userData)
        End Function
        
        ''' <summary>
        ''' This overload passes Nothing as userState, so calls started through it can only be
        ''' cancelled by calling CancelAsync(Nothing).
        ''' </summary>
        Public Overloads Sub loginAsync(ByVal id As String, ByVal licence As String, ByVal version As String)
            Me.loginAsync(id, licence, version, Nothing)
        End Sub
        
        Public Overloads Sub loginAsync(ByVal id As String, ByVal licence As String, ByVal version As String, ByVal userState As Object)
            If (Me.loginOperationCompleted Is Nothing) Then
                Me.loginOperationCompleted = AddressOf Me.OnloginOperationCompleted
            End If
            Me.InvokeAsync("login", New Object() {id, licence, version}, Me.loginOperationCompleted, userState)
        End Sub
        
        Private Sub OnloginOperationCompleted(ByVal arg As Object)
            If (Not (Me.loginCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent loginCompleted(Me, New loginCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation takes the same three arguments as login and returns the same userData
        ''' shape, but it is a separate remote operation with its own SOAPAction and event.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.tvportal.example/services/zalvitor.php/logged", RequestNamespace:="http://localhost/zalvitor/zalvitor.php", ResponseNamespace:="http://localhost/zalvitor/zalvitor.php")>  _
        Public Function logged(ByVal id As String, ByVal licence As String, ByVal version As String) As <System.Xml.Serialization.SoapElementAttribute("return")> userData
            Dim results() As Object = Me.Invoke("logged", New Object() {id, licence, version})
            Return CType(results(0),userData)
        End Function
        
        Public Overloads Sub loggedAsync(ByVal id As String, ByVal licence As String, ByVal version As String)
            Me.loggedAsync(id, licence, version, Nothing)
        End Sub
        
        Public Overloads Sub loggedAsync(ByVal id As String, ByVal licence As String, ByVal version As String, ByVal userState As Object)
            If (Me.loggedOperationCompleted Is Nothing) Then
                Me.loggedOperationCompleted = AddressOf Me.OnloggedOperationCompleted
            End If
            Me.InvokeAsync("logged", New Object() {id, licence, version}, Me.loggedOperationCompleted, userState)
        End Sub
        
        Private Sub OnloggedOperationCompleted(ByVal arg As Object)
            If (Not (Me.loggedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent loggedCompleted(Me, New loggedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The reply is an encoded array of highlight objects. The SoapInclude attribute on the
        ''' class is what lets the serializer build them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.tvportal.example/services/zalvitor.php/getHighlights", RequestNamespace:="http://localhost/zalvitor/zalvitor.php", ResponseNamespace:="http://localhost/zalvitor/zalvitor.php")>  _
        Public Function getHighlights(ByVal id As String, ByVal licence As String) As <System.Xml.Serialization.SoapElementAttribute("return")> highlight()
            Dim results() As Object = Me.Invoke("getHighlights", New Object() {id, licence})
            ' Because results(0) is cast to highlight(), the caller gets the array the serializer
            ' built, or Nothing if the reply carried none.
            Return CType(results(0),highlight())
        End Function
        
        Public Overloads Sub getHighlightsAsync(ByVal id As String, ByVal licence As String)
            Me.getHighlightsAsync(id, licence, Nothing)
        End Sub
        
        Public Overloads Sub getHighlightsAsync(ByVal id As String, ByVal licence As String, ByVal userState As Object)
            If (Me.getHighlightsOperationCompleted Is Nothing) Then
                Me.getHighlightsOperationCompleted = AddressOf Me.OngetHighlightsOperationCompleted
            End If
            Me.InvokeAsync("getHighlights", New Object() {id, licence}, Me.getHighlightsOperationCompleted, userState)
        End Sub
        
        Private Sub OngetHighlightsOperationCompleted(ByVal arg As Object)
            If (Not (Me.getHighlightsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getHighlightsCompleted(Me, New getHighlightsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The reply is declared as an XML integer but exposed as a String, so callers get the
        ''' digits as text and must parse them themselves. The same holds for tellToFriend, refresh,
        ''' isAlive and logout.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.tvportal.example/services/zalvitor.php/changePcID", RequestNamespace:="http://localhost/zalvitor/zalvitor.php", ResponseNamespace:="http://localhost/zalvitor/zalvitor.php")>  _
        Public Function changePcID(ByVal id As String, ByVal licence As String) As <System.Xml.Serialization.SoapElementAttribute("return", DataType:="integer")> String
            Dim results() As Object = Me.Invoke("changePcID", New Object() {id, licence})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub changePcIDAsync(ByVal id As String, ByVal licence As String)
            Me.changePcIDAsync(id, licence, Nothing)
        End Sub
        
        Public Overloads Sub changePcIDAsync(ByVal id As String, ByVal licence As String, ByVal userState As Object)
            If (Me.changePcIDOperationCompleted Is Nothing) Then
                Me.changePcIDOperationCompleted = AddressOf Me.OnchangePcIDOperationCompleted
            End If
            Me.InvokeAsync("changePcID", New Object() {id, licence}, Me.changePcIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnchangePcIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.changePcIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent changePcIDCompleted(Me, New changePcIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The three strings go out in the order sender, name, mail, matching the parameter order
        ''' of this method.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.tvportal.example/services/zalvitor.php/tellToFriend", RequestNamespace:="http://localhost/zalvitor/zalvitor.php", ResponseNamespace:="http://localhost/zalvitor/zalvitor.php")>  _
        Public Function tellToFriend(ByVal sender As String, ByVal name As String, ByVal mail As String) As <System.Xml.Serialization.SoapElementAttribute("return", DataType:="integer")> String
            Dim results() As Object = Me.Invoke("tellToFriend", New Object() {sender, name, mail})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub tellToFriendAsync(ByVal sender As String, ByVal name As String, ByVal mail As String)
            Me.tellToFriendAsync(sender, name, mail, Nothing)
        End Sub
        
        Public Overloads Sub tellToFriendAsync(ByVal sender As String, ByVal name As String, ByVal mail As String, ByVal userState As Object)
            If (Me.tellToFriendOperationCompleted Is Nothing) Then
                Me.tellToFriendOperationCompleted = AddressOf Me.OntellToFriendOperationCompleted
            End If
            Me.InvokeAsync("tellToFriend", New Object() {sender, name, mail}, Me.tellToFriendOperationCompleted, userState)
        End Sub
        
        Private Sub OntellToFriendOperationCompleted(ByVal arg As Object)
            If (Not (Me.tellToFriendCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent tellToFriendCompleted(Me, New tellToFriendCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This sends id and licence like getHighlights, but the integer reply comes back as text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.tvportal.example/services/zalvitor.php/refresh", RequestNamespace:="http://localhost/zalvitor/zalvitor.php", ResponseNamespace:="http://localhost/zalvitor/zalvitor.php")>  _
        Public Function refresh(ByVal id As String, ByVal licence As String) As <System.Xml.Serialization.SoapElementAttribute("return", DataType:="integer")> String
            Dim results() As Object = Me.Invoke("refresh", New Object() {id, licence})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub refreshAsync(ByVal id As String, ByVal licence As String)
            Me.refreshAsync(id, licence, Nothing)
        End Sub
        
        Public Overloads Sub refreshAsync(ByVal id As String, ByVal licence As String, ByVal userState As Object)
            If (Me.refreshOperationCompleted Is Nothing) Then
                Me.refreshOperationCompleted = AddressOf Me.OnrefreshOperationCompleted
            End If
            Me.InvokeAsync("refresh", New Object() {id, licence}, Me.refreshOperationCompleted, userState)
        End Sub
        
        Private Sub OnrefreshOperationCompleted(ByVal arg As Object)
            If (Not (Me.refreshCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent refreshCompleted(Me, New refreshCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This takes no arguments, so, like getUKTime, it sends an empty parameter array and reads
        ''' the integer reply as a String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.tvportal.example/services/zalvitor.php/isAlive", RequestNamespace:="http://localhost/zalvitor/zalvitor.php", ResponseNamespace:="http://localhost/zalvitor/zalvitor.php")>  _
        Public Function isAlive() As <System.Xml.Serialization.SoapElementAttribute("return", DataType:="integer")> String
            Dim results() As Object = Me.Invoke("isAlive", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub isAliveAsync()
            Me.isAliveAsync(Nothing)
        End Sub
        
        Public Overloads Sub isAliveAsync(ByVal userState As Object)
            If (Me.isAliveOperationCompleted Is Nothing) Then
                Me.isAliveOperationCompleted = AddressOf Me.OnisAliveOperationCompleted
            End If
            Me.InvokeAsync("isAlive", New Object(-1) {}, Me.isAliveOperationCompleted, userState)
        End Sub
        
        Private Sub OnisAliveOperationCompleted(ByVal arg As Object)
            If (Not (Me.isAliveCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent isAliveCompleted(Me, New isAliveCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This sends id and licence and reads the integer reply as text. It follows the same sync
        ''' and Async layout as the other operations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.tvportal.example/services/zalvitor.php/logout", RequestNamespace:="http://localhost/zalvitor/zalvitor.php", ResponseNamespace:="http://localhost/zalvitor/zalvitor.php")>  _
        Public Function logout(ByVal id As String, ByVal licence As String) As <System.Xml.Serialization.SoapElementAttribute("return", DataType:="integer")> String
            Dim results() As Object = Me.Invoke("logout", New Object() {id, licence})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub logoutAsync(ByVal id As String, ByVal licence As String)
            Me.logoutAsync(id, licence, Nothing)
        End Sub
        
        Public Overloads Sub logoutAsync(ByVal id As String, ByVal licence As String, ByVal userState As Object)
            If (Me.logoutOperationCompleted Is Nothing) Then
                Me.logoutOperationCompleted = AddressOf Me.OnlogoutOperationCompleted
            End If
            Me.InvokeAsync("logout", New Object() {id, licence}, Me.logoutOperationCompleted, userState)
        End Sub
        
        Private Sub OnlogoutOperationCompleted(ByVal arg As Object)
            If (Not (Me.logoutCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent logoutCompleted(Me, New logoutCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This cancels a pending call that was started with the same userState object. The
        ''' matching completed event then reports Cancelled instead of a result.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns true only when the host is "localhost", compared without regard to case, and the
        ''' port is 1024 or higher. Example: localhost on port 8080 gives true, while localhost with
        ''' no port gives false because an http URL defaults to port 80.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Is compares references, so this catches Nothing and the String.Empty instance
            ' itself. Both count as not local.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Any other text must parse as an absolute URI, or the Uri constructor throws
            ' UriFormatException, which then escapes from the Url setter or the constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' This is a plain serializable record filled from the reply of login and logged. All values
    ''' are kept as strings, and the SoapType namespace must match the service's namespace for the
    ''' deserializer to bind the reply to this type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://localhost/zalvitor/zalvitor.php")>  _
    Public Class userData
        
        ''' <summary>
        ''' Each private field backs the public property of the same name. The properties do no
        ''' checks, so any text the server sends is stored as it is.
        ''' </summary>
        Private ipField As String
        
        Private portField As String
        
        Private errorIDField As String
        
        Private errorMsgField As String
        
        Private licenceField As String
        
        Private licenceTypeField As String
        
        Private licenceTypeDescriptionField As String
        
        Private returnField As String
        
        Public Property ip() As String
            Get
                Return Me.ipField
            End Get
            Set
                Me.ipField = value
            End Set
        End Property
        
        Public Property port() As String
            Get
                Return Me.portField
            End Get
            Set
                Me.portField = value
            End Set
        End Property
        
        ''' <summary>
        ''' This is encoded as an XML integer on the wire but held as text, so a value such as "0"
        ''' has to be parsed before it can be compared as a number. The same applies to licence,
        ''' licenceType and return.
        ''' </summary>
        <System.Xml.Serialization.SoapElementAttribute(DataType:="integer")>  _
        Public Property errorID() As String
            Get
                Return Me.errorIDField
            End Get
            Set
                Me.errorIDField = value
            End Set
        End Property
        
        Public Property errorMsg() As String
            Get
                Return Me.errorMsgField
            End Get
            Set
                Me.errorMsgField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(DataType:="integer")>  _
        Public Property licence() As String
            Get
                Return Me.licenceField
            End Get
            Set
                Me.licenceField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(DataType:="integer")>  _
        Public Property licenceType() As String
            Get
                Return Me.licenceTypeField
            End Get
            Set
                Me.licenceTypeField = value
            End Set
        End Property
        
        Public Property licenceTypeDescription() As String
            Get
                Return Me.licenceTypeDescriptionField
            End Get
            Set
                Me.licenceTypeDescriptionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The brackets escape the Visual Basic keyword Return, so the property serializes under
        ''' the element name "return".
        ''' </summary>
        <System.Xml.Serialization.SoapElementAttribute(DataType:="integer")>  _
        Public Property [return]() As String
            Get
                Return Me.returnField
            End Get
            Set
                Me.returnField = value
            End Set
        End Property
    End Class
    
End Namespace
