/*
 * Request and response types for IEArchive's operations, one pair per operation: the client fills
 * a request's Body and reads the answer's Body. With IsWrapped=false no extra element surrounds
 * the body member, so the element named in MessageBodyMember is the SOAP body's only child. Bodies
 * for parameterless calls and schema getters have no members; most answers carry one XmlElement
 * and SendLDoc's carries a Guid. Every body type and body member uses the same services namespace,
 * so their elements are written in it.
 */
namespace TallaRen
{
    // The message contracts of IEArchive's request/response operations: each message wraps its
    // Body in the operation's name (Response for the answer) in the contract's namespace, and
    // each Body holds the members that EArchiveClient sets and reads.

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class SendLDocRequest
    {
        /// <summary>
        /// The element name on the wire comes from Name, not from the field, so it must match the
        /// operation element the service reads; renaming the field changes nothing on the wire.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="SendLDoc", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.SendLDocRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class SendLDocRequestBody
    {
        /// <summary>
        /// EmitDefaultValue=false drops the xdkLDoc element when the field is null; otherwise the
        /// given element travels inside it.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement xdkLDoc;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class SendLDocResponse
    {
        /// <summary>
        /// The answer element of the send, from which the client takes the new document's GUID.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="SendLDocResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.SendLDocResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class SendLDocResponseBody
    {
        /// <summary>
        /// A Guid cannot be null and, without EmitDefaultValue=false, is always written, even as
        /// Guid.Empty; Program keeps this value for its later calls.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=0)]
        public System.Guid SendLDocResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetSendLDocSchemaRequest
    {
        /// <summary>
        /// GetSendLDocSchemaRequestBody has no members, so this request is only an empty
        /// GetSendLDocSchema element.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetSendLDocSchema", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetSendLDocSchemaRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetSendLDocSchemaRequestBody
    {
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetSendLDocSchemaResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetSendLDocSchemaResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetSendLDocSchemaResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetSendLDocSchemaResponseBody
    {
        /// <summary>
        /// When the answer lacks this element the field stays null, and a caller that reads
        /// OuterXml on it, as Program does, gets a NullReferenceException.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetSendLDocSchemaResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class SearchLDocsRequest
    {
        /// <summary>
        /// Search request whose body holds the criteria as one element.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="SearchLDocs", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.SearchLDocsRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class SearchLDocsRequestBody
    {
        /// <summary>
        /// Program passes a Search element with a Customer child here; null leaves the element out
        /// entirely.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement xdkSearch;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class SearchLDocsResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="SearchLDocsResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.SearchLDocsResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class SearchLDocsResponseBody
    {
        /// <summary>
        /// The matches come back as one XmlElement whose layout the service decides.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement SearchLDocsResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetSearchLDocsSchemaRequest
    {
        /// <summary>
        /// An empty request, like the other schema getters.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetSearchLDocsSchema", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetSearchLDocsSchemaRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetSearchLDocsSchemaRequestBody
    {
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetSearchLDocsSchemaResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetSearchLDocsSchemaResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetSearchLDocsSchemaResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetSearchLDocsSchemaResponseBody
    {
        /// <summary>
        /// Answer of GetSearchLDocsSchema, null when the element is missing.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetSearchLDocsSchemaResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetLDocRequest
    {
        /// <summary>
        /// Reads one logical document by its GUID.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetLDoc", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetLDocRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetLDocRequestBody
    {
        /// <summary>
        /// DataContractSerializer writes and reads members in Order, so guidLDoc goes ahead of
        /// booSignResult; swapping the Order values changes the wire layout.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=0)]
        public System.Guid guidLDoc;
        /// <summary>
        /// false is still written, since in these bodies only XmlElement members set
        /// EmitDefaultValue=false.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=1)]
        public bool booSignResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetLDocResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetLDocResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetLDocResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetLDocResponseBody
    {
        /// <summary>
        /// The document element as returned, or null when the answer holds none.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetLDocResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetLDocMetadataRequest
    {
        /// <summary>
        /// The same two members in the same order as GetLDoc, under the GetLDocMetadata element.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetLDocMetadata", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetLDocMetadataRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetLDocMetadataRequestBody
    {
        /// <summary>
        /// Program passes the GUID that SendLDoc returned, as it does for GetLDoc.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=0)]
        public System.Guid guidLDoc;
        [System.Runtime.Serialization.DataMemberAttribute(Order=1)]
        public bool booSignResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetLDocMetadataResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetLDocMetadataResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetLDocMetadataResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetLDocMetadataResponseBody
    {
        /// <summary>
        /// The returned metadata element; Program prints its OuterXml.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetLDocMetadataResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetLDocSchemaRequest
    {
        /// <summary>
        /// The schema getter for the logical document, with no parameters.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetLDocSchema", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetLDocSchemaRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetLDocSchemaRequestBody
    {
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetLDocSchemaResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetLDocSchemaResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetLDocSchemaResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetLDocSchemaResponseBody
    {
        /// <summary>
        /// Read like the other schema answers: one element, null when absent.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetLDocSchemaResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class SetLDocMetadataRequest
    {
        /// <summary>
        /// Writes metadata; this request has a single member and no separate GUID.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="SetLDocMetadata", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.SetLDocMetadataRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class SetLDocMetadataRequestBody
    {
        /// <summary>
        /// The target document is named only inside this element; Program puts a Guid child in it.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement xdkLDocMetadata;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class SetLDocMetadataResponse
    {
        /// <summary>
        /// SetLDocMetadataResponseBody has no members, so the answer carries no value back.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="SetLDocMetadataResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.SetLDocMetadataResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class SetLDocMetadataResponseBody
    {
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetSetLDocMetadataSchemaRequest
    {
        /// <summary>
        /// Schema request for the metadata element, without parameters.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetSetLDocMetadataSchema", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetSetLDocMetadataSchemaRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetSetLDocMetadataSchemaRequestBody
    {
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetSetLDocMetadataSchemaResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetSetLDocMetadataSchemaResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetSetLDocMetadataSchemaResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetSetLDocMetadataSchemaResponseBody
    {
        /// <summary>
        /// Program only prints this element's OuterXml.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetSetLDocMetadataSchemaResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetPDocRequest
    {
        /// <summary>
        /// Reads a PDoc by GUID, with the same member layout as GetLDoc.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetPDoc", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetPDocRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetPDocRequestBody
    {
        /// <summary>
        /// Program passes the GUID from SendLDoc here as well.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=0)]
        public System.Guid guidPDoc;
        /// <summary>
        /// Written second, after guidPDoc.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=1)]
        public bool booSignResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetPDocResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetPDocResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetPDocResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetPDocResponseBody
    {
        /// <summary>
        /// Null if the answer has no GetPDocResult element.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetPDocResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetPDocMetadataRequest
    {
        /// <summary>
        /// Metadata read for a PDoc, with the same members as GetPDoc.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetPDocMetadata", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetPDocMetadataRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetPDocMetadataRequestBody
    {
        /// <summary>
        /// guidPDoc comes first and is always written.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=0)]
        public System.Guid guidPDoc;
        /// <summary>
        /// booSignResult follows it and is always written, false included.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=1)]
        public bool booSignResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetPDocMetadataResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetPDocMetadataResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetPDocMetadataResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetPDocMetadataResponseBody
    {
        /// <summary>
        /// The PDoc's metadata as one element.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetPDocMetadataResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetPDocSchemaRequest
    {
        /// <summary>
        /// Parameterless schema getter for the PDoc element.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetPDocSchema", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetPDocSchemaRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetPDocSchemaRequestBody
    {
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetPDocSchemaResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetPDocSchemaResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetPDocSchemaResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetPDocSchemaResponseBody
    {
        /// <summary>
        /// Schema answer; a missing element leaves the field null.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetPDocSchemaResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetNodesRequest
    {
        /// <summary>
        /// GetNodes takes no input; its empty body still names the operation.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetNodes", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetNodesRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetNodesRequestBody
    {
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetNodesResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetNodesResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetNodesResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetNodesResponseBody
    {
        /// <summary>
        /// Program reads the first Node child's Guid child from this element and passes it to
        /// GetNodesBelow.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetNodesResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetNodesBelowRequest
    {
        /// <summary>
        /// Asks for the nodes under one node.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetNodesBelow", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetNodesBelowRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetNodesBelowRequestBody
    {
        /// <summary>
        /// Always written, so Guid.Empty would be sent as it is rather than left out.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=0)]
        public System.Guid guidNode;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetNodesBelowResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetNodesBelowResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetNodesBelowResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetNodesBelowResponseBody
    {
        /// <summary>
        /// The nodes below the given one, as a single element.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetNodesBelowResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetNodesSchemaRequest
    {
        /// <summary>
        /// Schema getter for the node elements, without input.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetNodesSchema", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetNodesSchemaRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetNodesSchemaRequestBody
    {
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetNodesSchemaResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetNodesSchemaResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetNodesSchemaResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetNodesSchemaResponseBody
    {
        /// <summary>
        /// Null when the answer omits its result element.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetNodesSchemaResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class SearchEventsRequest
    {
        /// <summary>
        /// Event search; its member shares the name xdkSearch with SearchLDocsRequestBody, and only
        /// the outer SearchEvents element tells the two apart.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="SearchEvents", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.SearchEventsRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class SearchEventsRequestBody
    {
        /// <summary>
        /// Program sends a Search element with an Operation child here.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement xdkSearch;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class SearchEventsResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="SearchEventsResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.SearchEventsResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class SearchEventsResponseBody
    {
        /// <summary>
        /// The matching events come back as one element.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement SearchEventsResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetSearchEventsSchemaRequest
    {
        /// <summary>
        /// Schema getter for the event search element.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetSearchEventsSchema", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetSearchEventsSchemaRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetSearchEventsSchemaRequestBody
    {
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetSearchEventsSchemaResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetSearchEventsSchemaResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetSearchEventsSchemaResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetSearchEventsSchemaResponseBody
    {
        /// <summary>
        /// The schema as one element, null when it is missing.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetSearchEventsSchemaResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetStatisticsRequest
    {
        /// <summary>
        /// Statistics are read without any input.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetStatistics", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetStatisticsRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetStatisticsRequestBody
    {
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetStatisticsResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetStatisticsResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetStatisticsResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetStatisticsResponseBody
    {
        /// <summary>
        /// The statistics element that Program prints.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetStatisticsResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetStatisticsSchemaRequest
    {
        /// <summary>
        /// Schema getter for the statistics element.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetStatisticsSchema", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetStatisticsSchemaRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetStatisticsSchemaRequestBody
    {
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetStatisticsSchemaResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetStatisticsSchemaResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetStatisticsSchemaResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetStatisticsSchemaResponseBody
    {
        /// <summary>
        /// Null when no schema element comes back.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetStatisticsSchemaResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetPipelineRequest
    {
        /// <summary>
        /// The pipeline is read without any input.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetPipeline", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetPipelineRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetPipelineRequestBody
    {
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetPipelineResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetPipelineResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetPipelineResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetPipelineResponseBody
    {
        /// <summary>
        /// The pipeline element that Program prints.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetPipelineResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetPipelineSchemaRequest
    {
        /// <summary>
        /// Schema getter for the pipeline element.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetPipelineSchema", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetPipelineSchemaRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetPipelineSchemaRequestBody
    {
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetPipelineSchemaResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetPipelineSchemaResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetPipelineSchemaResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetPipelineSchemaResponseBody
    {
        /// <summary>
        /// Null when the answer omits it.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetPipelineSchemaResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetLDocQueueRequest
    {
        /// <summary>
        /// Reads the current queue without input.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetLDocQueue", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetLDocQueueRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetLDocQueueRequestBody
    {
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetLDocQueueResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetLDocQueueResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetLDocQueueResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetLDocQueueResponseBody
    {
        /// <summary>
        /// Program prints this after queueing both GUIDs and again after dequeueing the second.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetLDocQueueResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetLDocQueueSchemaRequest
    {
        /// <summary>
        /// Schema getter for the queue element.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetLDocQueueSchema", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetLDocQueueSchemaRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetLDocQueueSchemaRequestBody
    {
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetLDocQueueSchemaResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetLDocQueueSchemaResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetLDocQueueSchemaResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetLDocQueueSchemaResponseBody
    {
        /// <summary>
        /// The queue's schema as one element.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetLDocQueueSchemaResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class TransferLDocQueueRequest
    {
        /// <summary>
        /// Transfers the queued documents.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="TransferLDocQueue", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.TransferLDocQueueRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class TransferLDocQueueRequestBody
    {
        /// <summary>
        /// The body's only member, written even when false; Program passes false.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=0)]
        public bool booSignResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class TransferLDocQueueResponse
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Name="TransferLDocQueueResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.TransferLDocQueueResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class TransferLDocQueueResponseBody
    {
        /// <summary>
        /// The transfer's answer, null when the element is absent.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement TransferLDocQueueResult;
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetTransferLDocQueueSchemaRequest
    {
        /// <summary>
        /// Schema getter for the transfer answer, with an empty body.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetTransferLDocQueueSchema", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetTransferLDocQueueSchemaRequestBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetTransferLDocQueueSchemaRequestBody
    {
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class GetTransferLDocQueueSchemaResponse
    {
        /// <summary>
        /// Answer element of the last schema getter.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetTransferLDocQueueSchemaResponse", Namespace="http://earchive.gama-system.com/services", Order=0)]
        public TallaRen.GetTransferLDocQueueSchemaResponseBody Body;
    }

    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://earchive.gama-system.com/services")]
    public partial class GetTransferLDocQueueSchemaResponseBody
    {
        /// <summary>
        /// Read like every other XmlElement result: null when the answer lacks it.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public System.Xml.XmlElement GetTransferLDocQueueSchemaResult;
    }
}
