' Client proxy for a SOAP search service with one operation, Isci, which sends a single search
' string and receives an array of xmlZavezanec records, each carrying an array of
' xmlTransakcijskiRacun records. Iskalnik2 reads its endpoint from application settings and
' applies the same localhost rule as the other proxy: default credentials stay on for a localhost
' endpoint until Url moves to another host, unless a caller set them. Isci calls the base Invoke
' and casts results(0), while IsciAsync goes through InvokeAsync, a cached callback and the
' IsciCompleted event, whose args rethrow any failure when Result is read. The two record classes
' are plain data holders filled by XmlSerializer in the service namespace.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.zentalix.ddv
    
    ''' <summary>
    ''' The binding namespace is also used for the SOAP action and for both message wrappers, so it
    ''' has to match the service description exactly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1098.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Iskalnik2Soap", [Namespace]:="http://ddv.zentalix.com/")>  _
    Public Class Iskalnik2
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first IsciAsync call and reused for every later one.
        ''' </summary>
        Private IsciOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' While this is False, moving Url from a localhost endpoint to another host clears default
        ''' credentials; any assignment to UseDefaultCredentials sets it to True.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.TalriMex_com_zentalix_ddv_Iskalnik2
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Goes through the shadowed setter, which sets the flag to True, so the next line
                ' has to follow it to mark the setting as automatic again.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows, not Overrides: setting Url through a base-class reference skips the credential
        ''' check below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: with the current Url on localhost port 8080 and credentials never set
                ' by a caller, assigning a Url on another host switches default credentials off.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event IsciCompleted As IsciCompletedEventHandler
        
        ''' <summary>
        ''' Callers should allow for Nothing as well as an empty array, since the reply is cast
        ''' without any check.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://ddv.zentalix.com/Isci", RequestNamespace:="http://ddv.zentalix.com/", ResponseNamespace:="http://ddv.zentalix.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Isci(ByVal iskalni_niz As String) As xmlZavezanec()
            ' A single-element argument array; Invoke serializes iskalni_niz into the wrapped
            ' request, and the deserialized array comes back at results(0).
            Dim results() As Object = Me.Invoke("Isci", New Object() {iskalni_niz})
            Return CType(results(0),xmlZavezanec())
        End Function
        
        Public Overloads Sub IsciAsync(ByVal iskalni_niz As String)
            Me.IsciAsync(iskalni_niz, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the key for this call in IsciCompleted and CancelAsync; the base class
        ''' rejects a new call whose userState matches one still pending.
        ''' </summary>
        Public Overloads Sub IsciAsync(ByVal iskalni_niz As String, ByVal userState As Object)
            If (Me.IsciOperationCompleted Is Nothing) Then
                Me.IsciOperationCompleted = AddressOf Me.OnIsciOperationCompleted
            End If
            Me.InvokeAsync("Isci", New Object() {iskalni_niz}, Me.IsciOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' With no handler attached to IsciCompleted, the result and any error are discarded.
        ''' </summary>
        Private Sub OnIsciOperationCompleted(ByVal arg As Object)
            If (Not (Me.IsciCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent IsciCompleted(Me, New IsciCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending call started with this userState; IsciCompleted still fires with
        ''' Cancelled set.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Local means host localhost in any letter case on port 1024 or higher; Nothing gives
        ''' False, and a relative or malformed URL makes New Uri throw.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1098.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ddv.zentalix.com/")>  _
    Public Class xmlZavezanec
        
        Private xmlDavcnaStevilkaField As String
        
        Private xmlMaticnaStevilkaField As String
        
        Private xmlStatusField As Char
        
        Private xmlNazivField As String
        
        Private xmlNaslovField As String
        
        ''' <summary>
        ''' The two Boolean fields have no nullable form, so a missing element leaves them False,
        ''' which can't be told apart from a False the service actually sent.
        ''' </summary>
        Private xmlZavezanecZaDDVField As Boolean
        
        Private xmlPlacnikDDVField As Boolean
        
        Private xmlDatumRegistracijeField As System.Nullable(Of Date)
        
        Private xmlDejavnostField As String
        
        Private xmlUradField As String
        
        Private xmlTransakcijskiRacuniField() As xmlTransakcijskiRacun
        
        Public Property xmlDavcnaStevilka() As String
            Get
                Return Me.xmlDavcnaStevilkaField
            End Get
            Set
                Me.xmlDavcnaStevilkaField = value
            End Set
        End Property
        
        Public Property xmlMaticnaStevilka() As String
            Get
                Return Me.xmlMaticnaStevilkaField
            End Get
            Set
                Me.xmlMaticnaStevilkaField = value
            End Set
        End Property
        
        Public Property xmlStatus() As Char
            Get
                Return Me.xmlStatusField
            End Get
            Set
                Me.xmlStatusField = value
            End Set
        End Property
        
        Public Property xmlNaziv() As String
            Get
                Return Me.xmlNazivField
            End Get
            Set
                Me.xmlNazivField = value
            End Set
        End Property
        
        Public Property xmlNaslov() As String
            Get
                Return Me.xmlNaslovField
            End Get
            Set
                Me.xmlNaslovField = value
            End Set
        End Property
        
        Public Property xmlZavezanecZaDDV() As Boolean
            Get
                Return Me.xmlZavezanecZaDDVField
            End Get
            Set
                Me.xmlZavezanecZaDDVField = value
            End Set
        End Property
        
        Public Property xmlPlacnikDDV() As Boolean
            Get
                Return Me.xmlPlacnikDDVField
            End Get
            Set
                Me.xmlPlacnikDDVField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable lets the element carry xsi:nil, which maps to Nothing, so an absent
        ''' registration date shows as Nothing rather than as a default Date.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property xmlDatumRegistracije() As System.Nullable(Of Date)
            Get
                Return Me.xmlDatumRegistracijeField
            End Get
            Set
                Me.xmlDatumRegistracijeField = value
            End Set
        End Property
        
        Public Property xmlDejavnost() As String
            Get
                Return Me.xmlDejavnostField
            End Get
            Set
                Me.xmlDejavnostField = value
            End Set
        End Property
        
        Public Property xmlUrad() As String
            Get
                Return Me.xmlUradField
            End Get
            Set
                Me.xmlUradField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Serialized as a wrapper element holding one xmlTransakcijskiRacun element per entry; it
        ''' stays Nothing when the wrapper element is absent.
        ''' </summary>
        Public Property xmlTransakcijskiRacuni() As xmlTransakcijskiRacun()
            Get
                Return Me.xmlTransakcijskiRacuniField
            End Get
            Set
                Me.xmlTransakcijskiRacuniField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1098.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ddv.zentalix.com/")>  _
    Public Class xmlTransakcijskiRacun
        
        Private xmlTRRField As String
        
        Private xmlVrstaRacunaField As Char
        
        Private xmlImeBankeField As String
        
        ''' <summary>
        ''' The three Date fields are non-nullable, so a missing element leaves Date.MinValue;
        ''' compare against that value instead of testing for Nothing.
        ''' </summary>
        Private xmlDatumOdprtjaField As Date
        
        Private xmlDatumZadnjeSpremembeField As Date
        
        Private xmlZaprtField As Boolean
        
        Private xmlDatumZaprtjaField As Date
        
        Public Property xmlTRR() As String
            Get
                Return Me.xmlTRRField
            End Get
            Set
                Me.xmlTRRField = value
            End Set
        End Property
        
        Public Property xmlVrstaRacuna() As Char
            Get
                Return Me.xmlVrstaRacunaField
            End Get
            Set
                Me.xmlVrstaRacunaField = value
            End Set
        End Property
        
        Public Property xmlImeBanke() As String
            Get
                Return Me.xmlImeBankeField
            End Get
            Set
                Me.xmlImeBankeField = value
            End Set
        End Property
        
        Public Property xmlDatumOdprtja() As Date
            Get
                Return Me.xmlDatumOdprtjaField
            End Get
            Set
                Me.xmlDatumOdprtjaField = value
            End Set
        End Property
        
        Public Property xmlDatumZadnjeSpremembe() As Date
            Get
                Return Me.xmlDatumZadnjeSpremembeField
            End Get
            Set
                Me.xmlDatumZadnjeSpremembeField = value
            End Set
        End Property
        
        Public Property xmlZaprt() As Boolean
            Get
                Return Me.xmlZaprtField
            End Get
            Set
                Me.xmlZaprtField = value
            End Set
        End Property
        
        Public Property xmlDatumZaprtja() As Date
            Get
                Return Me.xmlDatumZaprtjaField
            End Get
            Set
                Me.xmlDatumZaprtjaField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1098.0")>  _
    Public Delegate Sub IsciCompletedEventHandler(ByVal sender As Object, ByVal e As IsciCompletedEventArgs)
    
    ''' <summary>
    ''' Carries the raw results array of one asynchronous Isci call together with its error,
    ''' cancellation flag and userState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1098.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class IsciCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As xmlZavezanec()
            Get
                ' Throws when the call failed or was cancelled, so handlers should check Error and
                ' Cancelled before reading the record array from position 0.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),xmlZavezanec())
            End Get
        End Property
    End Class
End Namespace
