Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.zentalix.ddv
    
    ''' <summary>
    ''' Handler signature for the completion of an asynchronous Isci call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1098.0")>  _
    Public Delegate Sub IsciCompletedEventHandler(ByVal sender As Object, ByVal e As IsciCompletedEventArgs)
    
End Namespace
