' Client proxy for a SOAP web service with four operations, each callable synchronously or
' asynchronously over HTTP. Service1 reads its endpoint from application settings, and each
' synchronous method passes its arguments to the base Invoke and unpacks the returned object array
' by position. Each asynchronous method passes its arguments to InvokeAsync with a cached
' completion callback, which wraps the outcome in an operation-specific event-args class and
' raises the matching Completed event. The shadowed Url and UseDefaultCredentials properties share
' one flag, so default credentials granted for a localhost endpoint are dropped when the proxy is
' pointed at another host, unless a caller set them on purpose.
Option Strict On
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace VelbetixWebServisReference
    
    ''' <summary>
    ''' Every request and response element and every SOAP action uses the namespace named in the
    ''' binding attribute, so the server has to use the same namespace for the messages to match.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="namesp")>  _
    Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each operation has one callback field, created on its first asynchronous call and reused
        ''' for every later one, so repeated calls don't allocate a new delegate.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        Private HelloFin2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private HraniDpiOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VrniPPOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the credential setting counts as decided, either by the constructor for a
        ''' non-local endpoint or by any assignment to UseDefaultCredentials; while it is False,
        ''' moving Url from a localhost endpoint to another host clears default credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Assigning Me.Url goes through the shadowed setter below rather than straight to the
            ' base property.
            Me.Url = My.MySettings.Default.TalriMex_WebReference1_Service1
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowed setter, which sets the flag to True,
                ' so the next line has to come after it to put the flag back to False and mark the
                ' setting as automatic.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint counts as explicitly configured, so later Url changes never
                ' touch the credential setting.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows, not Overrides: code that holds the proxy through a SoapHttpClientProtocol
        ''' reference sets the base Url directly and skips this credential check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: with the current Url on host localhost port 8080 and credentials never
                ' set by a caller, assigning a Url on any other host turns default credentials
                ' off, while moving to another localhost port of 1024 or more keeps them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment, even of the current value, marks the setting explicit, so later Url
        ''' changes leave it alone.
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
        
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        Public Event HelloFin2Completed As HelloFin2CompletedEventHandler
        
        Public Event HraniDpiCompleted As HraniDpiCompletedEventHandler
        
        Public Event VrniPPCompleted As VrniPPCompletedEventHandler
        
        ''' <summary>
        ''' Document-literal wrapped call: the action and both message wrappers sit in the namespace
        ''' given here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("namesp/HelloWorld", RequestNamespace:="namesp", ResponseNamespace:="namesp", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' The argument array is empty because the operation takes no parameters; results(0)
            ' holds the return value, and a SOAP fault or transport failure is thrown from Invoke
            ' rather than returned.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' userState tags the call for the Completed event and for CancelAsync; the base class
        ''' rejects a new call whose userState matches one still pending, so pass distinct objects
        ''' to run calls side by side.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Invoked through the SendOrPostCallback on the context captured when the call started;
        ''' when no handler is attached, the result, including any error, is dropped without notice.
        ''' HelloWorldCompletedEvent is the backing field Visual Basic creates for the event.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("namesp/HelloFin2", RequestNamespace:="namesp", ResponseNamespace:="namesp", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloFin2() As String
            Dim results() As Object = Me.Invoke("HelloFin2", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HelloFin2Async()
            Me.HelloFin2Async(Nothing)
        End Sub
        
        Public Overloads Sub HelloFin2Async(ByVal userState As Object)
            If (Me.HelloFin2OperationCompleted Is Nothing) Then
                Me.HelloFin2OperationCompleted = AddressOf Me.OnHelloFin2OperationCompleted
            End If
            Me.InvokeAsync("HelloFin2", New Object(-1) {}, Me.HelloFin2OperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloFin2OperationCompleted(ByVal arg As Object)
            If (Not (Me.HelloFin2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HelloFin2Completed(Me, New HelloFin2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Document-literal wrapped call that sends two strings and expects a Boolean reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("namesp/HraniDpi", RequestNamespace:="namesp", ResponseNamespace:="namesp", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HraniDpi(ByVal argA As String, ByVal argB As String) As Boolean
            ' The arguments go in the order the service declares them; the Boolean reply comes
            ' back in results(0).
            Dim results() As Object = Me.Invoke("HraniDpi", New Object() {argA, argB})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub HraniDpiAsync(ByVal argA As String, ByVal argB As String)
            Me.HraniDpiAsync(argA, argB, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same pattern as HelloWorldAsync: cached callback, userState as the call's key, result
        ''' delivered through HraniDpiCompleted.
        ''' </summary>
        Public Overloads Sub HraniDpiAsync(ByVal argA As String, ByVal argB As String, ByVal userState As Object)
            If (Me.HraniDpiOperationCompleted Is Nothing) Then
                Me.HraniDpiOperationCompleted = AddressOf Me.OnHraniDpiOperationCompleted
            End If
            Me.InvokeAsync("HraniDpi", New Object() {argA, argB}, Me.HraniDpiOperationCompleted, userState)
        End Sub
        
        Private Sub OnHraniDpiOperationCompleted(ByVal arg As Object)
            If (Not (Me.HraniDpiCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HraniDpiCompleted(Me, New HraniDpiCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("namesp/VrniPP", RequestNamespace:="namesp", ResponseNamespace:="namesp", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VrniPP(ByRef lsStr As String, ByVal sNaziv As String, ByVal sMaticna As String, ByVal sDavcna As String, ByVal sNaslov As String) As Boolean
            ' lsStr is both sent and returned: Invoke puts the return value at results(0) and the
            ' updated lsStr at results(1), so the two casts below have to read those positions.
            Dim results() As Object = Me.Invoke("VrniPP", New Object() {lsStr, sNaziv, sMaticna, sDavcna, sNaslov})
            lsStr = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' The asynchronous form takes lsStr by value; the value the service sends back is read
        ''' from VrniPPCompletedEventArgs.lsStr, never from the argument.
        ''' </summary>
        Public Overloads Sub VrniPPAsync(ByVal lsStr As String, ByVal sNaziv As String, ByVal sMaticna As String, ByVal sDavcna As String, ByVal sNaslov As String)
            Me.VrniPPAsync(lsStr, sNaziv, sMaticna, sDavcna, sNaslov, Nothing)
        End Sub
        
        Public Overloads Sub VrniPPAsync(ByVal lsStr As String, ByVal sNaziv As String, ByVal sMaticna As String, ByVal sDavcna As String, ByVal sNaslov As String, ByVal userState As Object)
            If (Me.VrniPPOperationCompleted Is Nothing) Then
                Me.VrniPPOperationCompleted = AddressOf Me.OnVrniPPOperationCompleted
            End If
            Me.InvokeAsync("VrniPP", New Object() {lsStr, sNaziv, sMaticna, sDavcna, sNaslov}, Me.VrniPPOperationCompleted, userState)
        End Sub
        
        Private Sub OnVrniPPOperationCompleted(ByVal arg As Object)
            If (Not (Me.VrniPPCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VrniPPCompleted(Me, New VrniPPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending asynchronous call started with this userState; its Completed event
        ''' still fires with Cancelled set, and reading Result then throws.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' A URL counts as local only when its host is localhost in any letter case and its port is
        ''' 1024 or higher: localhost on port 8080 gives True, localhost on default port 80 gives
        ''' False, and a host given as an IP address gives False.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing returns False here; a relative or malformed URL goes on to New Uri, which
            ' throws UriFormatException.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    
    ''' <summary>
    ''' Carries the raw results array of one asynchronous HelloWorld call together with its error,
    ''' cancellation flag and userState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws instead of returning when the call failed or was cancelled, so handlers
                ' should check Error and Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub HelloFin2CompletedEventHandler(ByVal sender As Object, ByVal e As HelloFin2CompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class HelloFin2CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub HraniDpiCompletedEventHandler(ByVal sender As Object, ByVal e As HraniDpiCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class HraniDpiCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Same check as HelloWorldCompletedEventArgs.Result; the Boolean reply sits at position 0.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub VrniPPCompletedEventHandler(ByVal sender As Object, ByVal e As VrniPPCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VrniPPCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        ''' <summary>
        ''' The value the service sent back for the ByRef lsStr argument, taken from position 1 of
        ''' the results array and guarded by the same error check as Result.
        ''' </summary>
        Public ReadOnly Property lsStr() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class
    
End Namespace
