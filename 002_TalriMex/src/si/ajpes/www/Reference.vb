' Wraps a SOAP web service that exposes three operations, PrsDataFind, PrsDataGet and PrsDataMod,
' behind a client class built on SoapHttpClientProtocol. Each operation can be called
' synchronously, returning a Boolean and overwriting a ByRef sRetVal string. It can also be called
' asynchronously: the reply goes to a shared completion callback, which raises an event carrying a
' typed EventArgs object that holds the raw reply array. The endpoint URL comes from application
' settings. The Url and UseDefaultCredentials properties share a private flag, so credentials
' turned on automatically for a localhost endpoint are turned off again when the URL moves
' elsewhere, unless the caller chose them explicitly.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace si.ajpes.www
    
    ''' <summary>
    ''' Invoke and InvokeAsync find each operation's attributes by the method name passed as a
    ''' string. Renaming a method without changing that string breaks the call, and in the wrapped,
    ''' literal style each parameter name becomes an XML element name on the wire.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="PrsInfoSoap", [Namespace]:="http://www.ajpes.si/wsPrs/PrsInfo")>  _
    Public Class PrsInfo
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One completion callback per operation; each stays Nothing until the first asynchronous
        ''' call of that operation and is then reused.
        ''' </summary>
        Private PrsDataFindOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PrsDataGetOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PrsDataModOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once anyone other than the constructor's localhost branch has chosen
        ''' UseDefaultCredentials; the Url setter reads it before undoing the automatic choice.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Goes through the shadowed Url setter below while the flag is still False.
            Me.Url = My.MySettings.Default.TalriMex_si_ajpes_www_PrsInfo
            ' The shadowed UseDefaultCredentials setter marks the flag True, so the next line must
            ' reset it to False. Swapped, the flag would stay True and a later Url change would
            ' never undo the automatic credentials.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Any other endpoint counts as explicitly configured, so later Url changes leave
                ' UseDefaultCredentials alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Credentials are dropped only when all three hold: the current URL is local, the
                ' local choice was automatic, and the new URL is not local. Example: built with
                ' localhost on port 8080, then pointed at a remote host, UseDefaultCredentials
                ' goes from True to False. Had the caller set it in between, it would stay as set.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so this automatic change is not recorded
                    ' as explicit.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that every assignment made through this class counts as an
        ''' explicit choice.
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
        ''' Raised from the completion callback after each asynchronous PrsDataFind call, whether it
        ''' succeeded, failed or was cancelled.
        ''' </summary>
        Public Event PrsDataFindCompleted As PrsDataFindCompletedEventHandler
        
        Public Event PrsDataGetCompleted As PrsDataGetCompletedEventHandler
        
        Public Event PrsDataModCompleted As PrsDataModCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.ajpes.si/wsPrs/PrsInfo/PrsDataFind", RequestNamespace:="http://www.ajpes.si/wsPrs/PrsInfo", ResponseNamespace:="http://www.ajpes.si/wsPrs/PrsInfo", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrsDataFind( _
                    ByRef sRetVal As String,  _
                    ByVal sNaziv As String,  _
                    ByVal sMaticna As String,  _
                    ByVal sDavcna As String,  _
                    ByVal sNaslov As String,  _
                    ByVal sHisnaStevilka As String,  _
                    ByVal sNaselje As String,  _
                    ByVal sObcina As String,  _
                    ByVal sPosta As String,  _
                    ByVal sDejavnost As String,  _
                    ByVal sSektor As String,  _
                    ByVal sOblika As String,  _
                    ByVal iTip As Integer,  _
                    ByVal iMaxRec As Integer,  _
                    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> ByVal Ident() As String) As Boolean
            ' Arguments are packed in declaration order. The reply array holds the return value at
            ' index 0 and the ByRef sRetVal at index 1, so sRetVal is both sent and replaced by
            ' the reply.
            Dim results() As Object = Me.Invoke("PrsDataFind", New Object() {sRetVal, sNaziv, sMaticna, sDavcna, sNaslov, sHisnaStevilka, sNaselje, sObcina, sPosta, sDejavnost, sSektor, sOblika, iTip, iMaxRec, Ident})
            ' A SOAP fault or transport error throws from Invoke, in which case sRetVal keeps the
            ' value the caller passed in.
            sRetVal = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Overload without userState. A non-Nothing userState may belong to only one pending call
        ''' at a time, so passing Nothing lets several calls run at once.
        ''' </summary>
        Public Overloads Sub PrsDataFindAsync( _
                    ByVal sRetVal As String,  _
                    ByVal sNaziv As String,  _
                    ByVal sMaticna As String,  _
                    ByVal sDavcna As String,  _
                    ByVal sNaslov As String,  _
                    ByVal sHisnaStevilka As String,  _
                    ByVal sNaselje As String,  _
                    ByVal sObcina As String,  _
                    ByVal sPosta As String,  _
                    ByVal sDejavnost As String,  _
                    ByVal sSektor As String,  _
                    ByVal sOblika As String,  _
                    ByVal iTip As Integer,  _
                    ByVal iMaxRec As Integer,  _
                    ByVal Ident() As String)
            Me.PrsDataFindAsync(sRetVal, sNaziv, sMaticna, sDavcna, sNaslov, sHisnaStevilka, sNaselje, sObcina, sPosta, sDejavnost, sSektor, sOblika, iTip, iMaxRec, Ident, Nothing)
        End Sub
        
        ''' <summary>
        ''' Here sRetVal is passed ByVal; the reply value arrives only through
        ''' PrsDataFindCompletedEventArgs.sRetVal.
        ''' </summary>
        Public Overloads Sub PrsDataFindAsync( _
                    ByVal sRetVal As String,  _
                    ByVal sNaziv As String,  _
                    ByVal sMaticna As String,  _
                    ByVal sDavcna As String,  _
                    ByVal sNaslov As String,  _
                    ByVal sHisnaStevilka As String,  _
                    ByVal sNaselje As String,  _
                    ByVal sObcina As String,  _
                    ByVal sPosta As String,  _
                    ByVal sDejavnost As String,  _
                    ByVal sSektor As String,  _
                    ByVal sOblika As String,  _
                    ByVal iTip As Integer,  _
                    ByVal iMaxRec As Integer,  _
                    ByVal Ident() As String,  _
                    ByVal userState As Object)
            If (Me.PrsDataFindOperationCompleted Is Nothing) Then
                Me.PrsDataFindOperationCompleted = AddressOf Me.OnPrsDataFindOperationCompleted
            End If
            ' Returns at once. The outcome reaches OnPrsDataFindOperationCompleted, and userState
            ' travels through unchanged so handlers and CancelAsync can tell calls apart.
            Me.InvokeAsync("PrsDataFind", New Object() {sRetVal, sNaziv, sMaticna, sDavcna, sNaslov, sHisnaStevilka, sNaselje, sObcina, sPosta, sDejavnost, sSektor, sOblika, iTip, iMaxRec, Ident}, Me.PrsDataFindOperationCompleted, userState)
        End Sub
        
        Private Sub OnPrsDataFindOperationCompleted(ByVal arg As Object)
            ' PrsDataFindCompletedEvent is the backing field VB creates for the event. With no
            ' handler attached, no arguments are built and the outcome, including any error, is
            ' dropped.
            If (Not (Me.PrsDataFindCompletedEvent) Is Nothing) Then
                ' InvokeAsync hands its callback an InvokeCompletedEventArgs, which is why this
                ' cast holds.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array is passed on as is; the event arguments check Error and
                ' Cancelled before reading it.
                RaiseEvent PrsDataFindCompleted(Me, New PrsDataFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.ajpes.si/wsPrs/PrsInfo/PrsDataGet", RequestNamespace:="http://www.ajpes.si/wsPrs/PrsInfo", ResponseNamespace:="http://www.ajpes.si/wsPrs/PrsInfo", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrsDataGet( _
                    ByRef sRetVal As String,  _
                    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> ByVal sInParam() As String) As Boolean
            ' Same packing as PrsDataFind: sRetVal, then sInParam. Because of the XmlArrayItem
            ' setting, Nothing entries in sInParam are left out of the request rather than sent as
            ' nil elements.
            Dim results() As Object = Me.Invoke("PrsDataGet", New Object() {sRetVal, sInParam})
            sRetVal = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Overload without userState; the same single-use rule for non-Nothing userState applies.
        ''' </summary>
        Public Overloads Sub PrsDataGetAsync(ByVal sRetVal As String, ByVal sInParam() As String)
            Me.PrsDataGetAsync(sRetVal, sInParam, Nothing)
        End Sub
        
        Public Overloads Sub PrsDataGetAsync(ByVal sRetVal As String, ByVal sInParam() As String, ByVal userState As Object)
            If (Me.PrsDataGetOperationCompleted Is Nothing) Then
                Me.PrsDataGetOperationCompleted = AddressOf Me.OnPrsDataGetOperationCompleted
            End If
            ' sRetVal is sent as given, and its reply comes back only through
            ' PrsDataGetCompletedEventArgs.
            Me.InvokeAsync("PrsDataGet", New Object() {sRetVal, sInParam}, Me.PrsDataGetOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Same guard as the find handler: with no subscriber, the outcome is discarded.
        ''' </summary>
        Private Sub OnPrsDataGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.PrsDataGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PrsDataGetCompleted(Me, New PrsDataGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.ajpes.si/wsPrs/PrsInfo/PrsDataMod", RequestNamespace:="http://www.ajpes.si/wsPrs/PrsInfo", ResponseNamespace:="http://www.ajpes.si/wsPrs/PrsInfo", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrsDataMod( _
                    ByRef sRetVal As String,  _
                    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> ByVal sInParam() As String) As Boolean
            ' Same message shape as PrsDataGet; only the operation name and SOAP action differ, so
            ' the service alone decides what sInParam means for each.
            Dim results() As Object = Me.Invoke("PrsDataMod", New Object() {sRetVal, sInParam})
            sRetVal = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Overload without userState, forwarding Nothing.
        ''' </summary>
        Public Overloads Sub PrsDataModAsync(ByVal sRetVal As String, ByVal sInParam() As String)
            Me.PrsDataModAsync(sRetVal, sInParam, Nothing)
        End Sub
        
        Public Overloads Sub PrsDataModAsync(ByVal sRetVal As String, ByVal sInParam() As String, ByVal userState As Object)
            If (Me.PrsDataModOperationCompleted Is Nothing) Then
                Me.PrsDataModOperationCompleted = AddressOf Me.OnPrsDataModOperationCompleted
            End If
            ' The completion path mirrors the other two operations, ending in
            ' OnPrsDataModOperationCompleted.
            Me.InvokeAsync("PrsDataMod", New Object() {sRetVal, sInParam}, Me.PrsDataModOperationCompleted, userState)
        End Sub
        
        Private Sub OnPrsDataModOperationCompleted(ByVal arg As Object)
            ' Same subscriber check; nothing is raised when PrsDataModCompleted has no handler.
            If (Not (Me.PrsDataModCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PrsDataModCompleted(Me, New PrsDataModCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class. The pending call tied to userState then completes with
        ''' Cancelled set, and reading Result or sRetVal from its event arguments throws.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only for the host name localhost, compared ignoring case, with a port of at
        ''' least 1024. Example: localhost on port 8080 gives True, localhost on the default HTTP
        ''' port 80 gives False, and another host on port 8080 gives False.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw UriFormatException,
            ' which escapes from the class constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Only the literal host name is compared, so a loopback IP address does not count as
            ' local.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Handler signature for PrsDataFindCompleted; sender is the PrsInfo instance that started the
    ''' call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub PrsDataFindCompletedEventHandler(ByVal sender As Object, ByVal e As PrsDataFindCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PrsDataFindCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The raw reply array, indexed as in the synchronous call: 0 for the Boolean result, 1 for
        ''' sRetVal.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, here the completion callback, creates instances.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws TargetInvocationException wrapping Error if the call failed, or
                ' InvalidOperationException if it was cancelled, so the array is read only after
                ' success.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property sRetVal() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 1 carries the ByRef sRetVal value from the reply.
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for PrsDataGetCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub PrsDataGetCompletedEventHandler(ByVal sender As Object, ByVal e As PrsDataGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PrsDataGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same layout as in PrsDataFindCompletedEventArgs: index 0 result, index 1 sRetVal.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' Guards the read exactly as the find arguments do.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property sRetVal() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for PrsDataModCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub PrsDataModCompletedEventHandler(ByVal sender As Object, ByVal e As PrsDataModCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PrsDataModCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same two-slot reply layout as the other event arguments.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' Failure or cancellation throws here before the array is touched.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property sRetVal() As String
            Get
                ' Returns the reply's sRetVal only after the same check.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class
    
End Namespace
