Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DBACCESS2
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Service2Soap", [Namespace]:="http://pridevel.com/")>  _
    Partial Public Class Service2
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One callback delegate per operation, kept for the life of the proxy. Each stays Nothing
        ''' until the first asynchronous call of its operation creates it, and InvokeAsync then gets
        ''' that same delegate on every later call.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for DBInfo. DBInfoAsync creates it once and reuses it, following the
        ''' same pattern as the HelloWorld one.
        ''' </summary>
        Private DBInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for DBUpdate. DBUpdateAsync creates it on first use and reuses it
        ''' for later calls.
        ''' </summary>
        Private DBUpdateOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for VersionInfo. VersionInfoAsync creates it on first use and reuses
        ''' it for later calls.
        ''' </summary>
        Private VersionInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True means the credential setting belongs to the caller and the Url setter leaves it
        ''' alone. False means the current True value was granted only because the address was
        ''' local, so moving to a non-local address clears it.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Reads the endpoint from application settings, so the service address can change without
        ''' recompiling.
        ''' </summary>
        Public Sub New()
            ' The base constructor has to run first, because the shadowed Url setter reads
            ' MyBase.Url and the credential flag.
            MyBase.New
            ' Assigning through Me.Url runs the shadowed setter. If the settings value is not an
            ' absolute URI, the local test below throws and construction fails.
            Me.Url = Global.Rechenkern.My.MySettings.Default.Rechenkern1_DBACCESS2_Service2
            ' A localhost endpoint on port 1024 or above gets default credentials, but the flag
            ' stays False so the Url setter may still withdraw them for a remote address.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' This has to come after the assignment above, because assigning through the
                ' shadowed UseDefaultCredentials always sets the flag to True.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other endpoint the credential setting counts as caller-owned, and the
                ' Url setter never changes it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that changing the address can also drop credentials that were
        ''' granted only because the old address was local.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: the proxy starts on localhost port 8080 with credentials granted
                ' automatically, so the flag is False. A new remote address clears the
                ' credentials, while another localhost port of 1024 or above keeps them. Once the
                ' caller assigns UseDefaultCredentials, the flag is True and no later Url change
                ' affects them. Because AndAlso short-circuits, the new value is parsed only when
                ' the old address is local and the flag is False.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly, because going through
                    ' Me.UseDefaultCredentials would mark the setting as explicit.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The address is stored only after the check, because the check compares the old
                ' address, still held in MyBase.Url, with the new one.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment, even of the current value, makes credentials caller-owned, and from then
        ''' on Url changes leave them alone.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Reading leaves the ownership flag unchanged; only assignment changes it.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Once the flag is True it stays True for the life of the proxy, because only the
                ' constructor ever sets it to False.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' OnHelloWorldOperationCompleted raises this event for every completion of
        ''' HelloWorldAsync: success, error or cancellation. Handlers get the string through
        ''' e.Result.
        ''' </summary>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        ''' <summary>
        ''' OnDBInfoOperationCompleted raises this event when a DBInfoAsync call ends. The outcome
        ''' is read through e.Result.
        ''' </summary>
        Public Event DBInfoCompleted As DBInfoCompletedEventHandler
        
        ''' <summary>
        ''' OnDBUpdateOperationCompleted raises this event when a DBUpdateAsync call ends. The
        ''' outcome is read through e.Result.
        ''' </summary>
        Public Event DBUpdateCompleted As DBUpdateCompletedEventHandler
        
        ''' <summary>
        ''' OnVersionInfoOperationCompleted raises this event when a VersionInfoAsync call ends. The
        ''' outcome is read through e.Result.
        ''' </summary>
        Public Event VersionInfoCompleted As VersionInfoCompletedEventHandler
        
        ''' <summary>
        ''' The SOAP action and namespaces have to match the service contract. The wrapped literal
        ''' style places the arguments inside one request element named after the operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://pridevel.com/HelloWorld", RequestNamespace:="http://pridevel.com/", ResponseNamespace:="http://pridevel.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' The wrapped response arrives as an array whose first element is the string return
            ' value. A non-string value there makes CType throw.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so every call started through this overload carries the
        ''' same state value when CancelAsync is used.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' The callback delegate is created on the first asynchronous call and reused for every
            ' later one.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' The argument array is empty because HelloWorld takes no parameters. The call returns
            ' at once, and the outcome arrives later through OnHelloWorldOperationCompleted.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Takes the completion data that the base InvokeAsync hands to the callback and repackages
        ''' it as typed event arguments.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the result of the call, including any error, is dropped
            ' without notice.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                ' The cast assumes arg is InvokeCompletedEventArgs, which is the type the base
                ' class passes to this callback.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The results array is passed on unread, so an error or cancellation shows only
                ' when a handler reads e.Result.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://pridevel.com/DBInfo", RequestNamespace:="http://pridevel.com/", ResponseNamespace:="http://pridevel.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DBInfo(ByVal UserID As String, ByVal ApplicationName As String, ByVal TableName As String) As String
            ' Arguments are positional and must stay in the order of the service operation's
            ' parameters.
            Dim results() As Object = Me.Invoke("DBInfo", New Object() {UserID, ApplicationName, TableName})
            ' CType of Nothing to String gives Nothing, so a null result reaches the caller as
            ' Nothing rather than as an error.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards Nothing as userState, just as the HelloWorld overload does.
        ''' </summary>
        Public Overloads Sub DBInfoAsync(ByVal UserID As String, ByVal ApplicationName As String, ByVal TableName As String)
            Me.DBInfoAsync(UserID, ApplicationName, TableName, Nothing)
        End Sub
        
        Public Overloads Sub DBInfoAsync(ByVal UserID As String, ByVal ApplicationName As String, ByVal TableName As String, ByVal userState As Object)
            If (Me.DBInfoOperationCompleted Is Nothing) Then
                Me.DBInfoOperationCompleted = AddressOf Me.OnDBInfoOperationCompleted
            End If
            ' The argument order matches the synchronous DBInfo, so both forms send the same
            ' parameters to the same operation.
            Me.InvokeAsync("DBInfo", New Object() {UserID, ApplicationName, TableName}, Me.DBInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnDBInfoOperationCompleted(ByVal arg As Object)
            ' As in the HelloWorld handler, nothing happens when no DBInfoCompleted handler is
            ' attached.
            If (Not (Me.DBInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The error and cancel flag travel inside the event arguments, and they surface
                ' only when Result is read.
                RaiseEvent DBInfoCompleted(Me, New DBInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://pridevel.com/DBUpdate", RequestNamespace:="http://pridevel.com/", ResponseNamespace:="http://pridevel.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DBUpdate(ByVal UserID As String, ByVal addr As String, ByVal TableName As String, ByVal json As String) As String
            ' The json text is sent as a plain string, and this client neither builds nor checks
            ' it.
            Dim results() As Object = Me.Invoke("DBUpdate", New Object() {UserID, addr, TableName, json})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub DBUpdateAsync(ByVal UserID As String, ByVal addr As String, ByVal TableName As String, ByVal json As String)
            ' Forwards Nothing as userState.
            Me.DBUpdateAsync(UserID, addr, TableName, json, Nothing)
        End Sub
        
        Public Overloads Sub DBUpdateAsync(ByVal UserID As String, ByVal addr As String, ByVal TableName As String, ByVal json As String, ByVal userState As Object)
            If (Me.DBUpdateOperationCompleted Is Nothing) Then
                Me.DBUpdateOperationCompleted = AddressOf Me.OnDBUpdateOperationCompleted
            End If
            ' The json string goes unchanged into the request array, just as in the synchronous
            ' DBUpdate.
            Me.InvokeAsync("DBUpdate", New Object() {UserID, addr, TableName, json}, Me.DBUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnDBUpdateOperationCompleted(ByVal arg As Object)
            ' DBUpdateCompleted is raised only when a handler is attached; otherwise the outcome,
            ' including any error, is lost.
            If (Not (Me.DBUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event arguments carry the raw results, error, cancel flag and userState of
                ' this call.
                RaiseEvent DBUpdateCompleted(Me, New DBUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://pridevel.com/VersionInfo", RequestNamespace:="http://pridevel.com/", ResponseNamespace:="http://pridevel.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VersionInfo(ByVal Module_Name As String) As String
            ' A one-element argument array carries Module_Name as the operation's only parameter.
            Dim results() As Object = Me.Invoke("VersionInfo", New Object() {Module_Name})
            ' The first element of the response array is the version text; a null value comes back
            ' as Nothing.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub VersionInfoAsync(ByVal Module_Name As String)
            ' Forwards Nothing as userState.
            Me.VersionInfoAsync(Module_Name, Nothing)
        End Sub
        
        Public Overloads Sub VersionInfoAsync(ByVal Module_Name As String, ByVal userState As Object)
            If (Me.VersionInfoOperationCompleted Is Nothing) Then
                Me.VersionInfoOperationCompleted = AddressOf Me.OnVersionInfoOperationCompleted
            End If
            ' Uses the cached callback, so every VersionInfo completion goes through
            ' OnVersionInfoOperationCompleted.
            Me.InvokeAsync("VersionInfo", New Object() {Module_Name}, Me.VersionInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnVersionInfoOperationCompleted(ByVal arg As Object)
            ' VersionInfoCompleted is raised only when a handler is attached.
            If (Not (Me.VersionInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VersionInfoCompleted(Me, New VersionInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending call that was started with the same userState. Calls made through
        ''' the overloads without a userState all pass Nothing.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' This only forwards to the base class. If the callback then runs with Cancelled set,
            ' reading Result throws.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only for a host named localhost, in any letter case, on port 1024 or above.
        ''' For example, localhost on port 8080 gives True, localhost on port 80 gives False, and
        ''' any other host gives False.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing gives False without any parsing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Throws UriFormatException when the text is not an absolute URI, and the constructor
            ' and the Url setter pass that on to their caller.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' The port comes from the parsed URI, so an address with no explicit port uses the
            ' scheme default, 80 for http, and fails the test.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Handlers for HelloWorldCompleted take the proxy as sender and the typed arguments, whose
    ''' Result holds the string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the raw response array, where element 0 is the operation's string result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only this assembly builds these arguments. The proxy passes the results
        ''' array, error, cancel flag and userState straight through.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array is stored but not read here. A missing array matters only when Result is
            ' read after a successful call.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Rethrows the call's error, or throws if the call was cancelled, before the array
                ' is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handlers for DBInfoCompleted get the proxy as sender and read the string through e.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub DBInfoCompletedEventHandler(ByVal sender As Object, ByVal e As DBInfoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class DBInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw response array; element 0 holds the DBInfo string.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Kept for Result; it is not inspected at construction.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Rethrows the stored error, or throws on cancellation, so a failed DBInfo call
                ' surfaces here and not in DBInfoAsync.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handlers for DBUpdateCompleted get the proxy as sender and read the string through e.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub DBUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As DBUpdateCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class DBUpdateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw response array; element 0 holds the DBUpdate string.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Kept for Result; it is not inspected at construction.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' A failed or cancelled DBUpdate throws here, before the array is touched.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handlers for VersionInfoCompleted get the proxy as sender and read the version text through
    ''' e.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub VersionInfoCompletedEventHandler(ByVal sender As Object, ByVal e As VersionInfoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class VersionInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw response array; element 0 holds the VersionInfo string.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Kept for Result; it is not inspected at construction.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' A failed or cancelled VersionInfo call throws here, before the array is touched.
                Me.RaiseExceptionIfNecessary
                ' A null element comes back as Nothing; a non-string element makes CType throw.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
