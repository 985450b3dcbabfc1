namespace TallaRen
{
    using System;
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class EArchiveClient : System.ServiceModel.ClientBase<TallaRen.IEArchive>, TallaRen.IEArchive
    {
        
        public EArchiveClient()
        {
        }
        
        public EArchiveClient(string endpointConfigurationName) : 
                base(endpointConfigurationName)
        {
        }
        
        public EArchiveClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress)
        {
        }
        
        public EArchiveClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress)
        {
        }
        
        public EArchiveClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress)
        {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.SendLDocResponse TallaRen.IEArchive.SendLDoc(TallaRen.SendLDocRequest request)
        {
            return base.Channel.SendLDoc(request);
        }
        
        public System.Guid SendLDoc(System.Xml.XmlElement xdkLDoc)
        {
            TallaRen.SendLDocRequest inValue = new TallaRen.SendLDocRequest();
            inValue.Body = new TallaRen.SendLDocRequestBody();
            inValue.Body.xdkLDoc = xdkLDoc;
            TallaRen.SendLDocResponse retVal = ((TallaRen.IEArchive)(this)).SendLDoc(inValue);
            return retVal.Body.SendLDocResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginSendLDoc(TallaRen.SendLDocRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginSendLDoc(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginSendLDoc(System.Xml.XmlElement xdkLDoc, System.AsyncCallback callback, object asyncState)
        {
            TallaRen.SendLDocRequest inValue = new TallaRen.SendLDocRequest();
            inValue.Body = new TallaRen.SendLDocRequestBody();
            inValue.Body.xdkLDoc = xdkLDoc;
            return ((TallaRen.IEArchive)(this)).BeginSendLDoc(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.SendLDocResponse TallaRen.IEArchive.EndSendLDoc(System.IAsyncResult result)
        {
            return base.Channel.EndSendLDoc(result);
        }
        
        public System.Guid EndSendLDoc(System.IAsyncResult result)
        {
            TallaRen.SendLDocResponse retVal = ((TallaRen.IEArchive)(this)).EndSendLDoc(result);
            return retVal.Body.SendLDocResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetSendLDocSchemaResponse TallaRen.IEArchive.GetSendLDocSchema(TallaRen.GetSendLDocSchemaRequest request)
        {
            return base.Channel.GetSendLDocSchema(request);
        }
        
        public System.Xml.XmlElement GetSendLDocSchema()
        {
            TallaRen.GetSendLDocSchemaRequest inValue = new TallaRen.GetSendLDocSchemaRequest();
            inValue.Body = new TallaRen.GetSendLDocSchemaRequestBody();
            TallaRen.GetSendLDocSchemaResponse retVal = ((TallaRen.IEArchive)(this)).GetSendLDocSchema(inValue);
            return retVal.Body.GetSendLDocSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetSendLDocSchema(TallaRen.GetSendLDocSchemaRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetSendLDocSchema(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetSendLDocSchema(System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetSendLDocSchemaRequest inValue = new TallaRen.GetSendLDocSchemaRequest();
            inValue.Body = new TallaRen.GetSendLDocSchemaRequestBody();
            return ((TallaRen.IEArchive)(this)).BeginGetSendLDocSchema(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetSendLDocSchemaResponse TallaRen.IEArchive.EndGetSendLDocSchema(System.IAsyncResult result)
        {
            return base.Channel.EndGetSendLDocSchema(result);
        }
        
        public System.Xml.XmlElement EndGetSendLDocSchema(System.IAsyncResult result)
        {
            TallaRen.GetSendLDocSchemaResponse retVal = ((TallaRen.IEArchive)(this)).EndGetSendLDocSchema(result);
            return retVal.Body.GetSendLDocSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.SearchLDocsResponse TallaRen.IEArchive.SearchLDocs(TallaRen.SearchLDocsRequest request)
        {
            return base.Channel.SearchLDocs(request);
        }
        
        public System.Xml.XmlElement SearchLDocs(System.Xml.XmlElement xdkSearch)
        {
            TallaRen.SearchLDocsRequest inValue = new TallaRen.SearchLDocsRequest();
            inValue.Body = new TallaRen.SearchLDocsRequestBody();
            inValue.Body.xdkSearch = xdkSearch;
            TallaRen.SearchLDocsResponse retVal = ((TallaRen.IEArchive)(this)).SearchLDocs(inValue);
            return retVal.Body.SearchLDocsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginSearchLDocs(TallaRen.SearchLDocsRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginSearchLDocs(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginSearchLDocs(System.Xml.XmlElement xdkSearch, System.AsyncCallback callback, object asyncState)
        {
            TallaRen.SearchLDocsRequest inValue = new TallaRen.SearchLDocsRequest();
            inValue.Body = new TallaRen.SearchLDocsRequestBody();
            inValue.Body.xdkSearch = xdkSearch;
            return ((TallaRen.IEArchive)(this)).BeginSearchLDocs(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.SearchLDocsResponse TallaRen.IEArchive.EndSearchLDocs(System.IAsyncResult result)
        {
            return base.Channel.EndSearchLDocs(result);
        }
        
        public System.Xml.XmlElement EndSearchLDocs(System.IAsyncResult result)
        {
            TallaRen.SearchLDocsResponse retVal = ((TallaRen.IEArchive)(this)).EndSearchLDocs(result);
            return retVal.Body.SearchLDocsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetSearchLDocsSchemaResponse TallaRen.IEArchive.GetSearchLDocsSchema(TallaRen.GetSearchLDocsSchemaRequest request)
        {
            return base.Channel.GetSearchLDocsSchema(request);
        }
        
        public System.Xml.XmlElement GetSearchLDocsSchema()
        {
            TallaRen.GetSearchLDocsSchemaRequest inValue = new TallaRen.GetSearchLDocsSchemaRequest();
            inValue.Body = new TallaRen.GetSearchLDocsSchemaRequestBody();
            TallaRen.GetSearchLDocsSchemaResponse retVal = ((TallaRen.IEArchive)(this)).GetSearchLDocsSchema(inValue);
            return retVal.Body.GetSearchLDocsSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetSearchLDocsSchema(TallaRen.GetSearchLDocsSchemaRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetSearchLDocsSchema(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetSearchLDocsSchema(System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetSearchLDocsSchemaRequest inValue = new TallaRen.GetSearchLDocsSchemaRequest();
            inValue.Body = new TallaRen.GetSearchLDocsSchemaRequestBody();
            return ((TallaRen.IEArchive)(this)).BeginGetSearchLDocsSchema(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetSearchLDocsSchemaResponse TallaRen.IEArchive.EndGetSearchLDocsSchema(System.IAsyncResult result)
        {
            return base.Channel.EndGetSearchLDocsSchema(result);
        }
        
        public System.Xml.XmlElement EndGetSearchLDocsSchema(System.IAsyncResult result)
        {
            TallaRen.GetSearchLDocsSchemaResponse retVal = ((TallaRen.IEArchive)(this)).EndGetSearchLDocsSchema(result);
            return retVal.Body.GetSearchLDocsSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetLDocResponse TallaRen.IEArchive.GetLDoc(TallaRen.GetLDocRequest request)
        {
            return base.Channel.GetLDoc(request);
        }
        
        public System.Xml.XmlElement GetLDoc(System.Guid guidLDoc, bool booSignResult)
        {
            TallaRen.GetLDocRequest inValue = new TallaRen.GetLDocRequest();
            inValue.Body = new TallaRen.GetLDocRequestBody();
            inValue.Body.guidLDoc = guidLDoc;
            inValue.Body.booSignResult = booSignResult;
            TallaRen.GetLDocResponse retVal = ((TallaRen.IEArchive)(this)).GetLDoc(inValue);
            return retVal.Body.GetLDocResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetLDoc(TallaRen.GetLDocRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetLDoc(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetLDoc(System.Guid guidLDoc, bool booSignResult, System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetLDocRequest inValue = new TallaRen.GetLDocRequest();
            inValue.Body = new TallaRen.GetLDocRequestBody();
            inValue.Body.guidLDoc = guidLDoc;
            inValue.Body.booSignResult = booSignResult;
            return ((TallaRen.IEArchive)(this)).BeginGetLDoc(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetLDocResponse TallaRen.IEArchive.EndGetLDoc(System.IAsyncResult result)
        {
            return base.Channel.EndGetLDoc(result);
        }
        
        public System.Xml.XmlElement EndGetLDoc(System.IAsyncResult result)
        {
            TallaRen.GetLDocResponse retVal = ((TallaRen.IEArchive)(this)).EndGetLDoc(result);
            return retVal.Body.GetLDocResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetLDocMetadataResponse TallaRen.IEArchive.GetLDocMetadata(TallaRen.GetLDocMetadataRequest request)
        {
            return base.Channel.GetLDocMetadata(request);
        }
        
        public System.Xml.XmlElement GetLDocMetadata(System.Guid guidLDoc, bool booSignResult)
        {
            TallaRen.GetLDocMetadataRequest inValue = new TallaRen.GetLDocMetadataRequest();
            inValue.Body = new TallaRen.GetLDocMetadataRequestBody();
            inValue.Body.guidLDoc = guidLDoc;
            inValue.Body.booSignResult = booSignResult;
            TallaRen.GetLDocMetadataResponse retVal = ((TallaRen.IEArchive)(this)).GetLDocMetadata(inValue);
            return retVal.Body.GetLDocMetadataResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetLDocMetadata(TallaRen.GetLDocMetadataRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetLDocMetadata(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetLDocMetadata(System.Guid guidLDoc, bool booSignResult, System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetLDocMetadataRequest inValue = new TallaRen.GetLDocMetadataRequest();
            inValue.Body = new TallaRen.GetLDocMetadataRequestBody();
            inValue.Body.guidLDoc = guidLDoc;
            inValue.Body.booSignResult = booSignResult;
            return ((TallaRen.IEArchive)(this)).BeginGetLDocMetadata(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetLDocMetadataResponse TallaRen.IEArchive.EndGetLDocMetadata(System.IAsyncResult result)
        {
            return base.Channel.EndGetLDocMetadata(result);
        }
        
        public System.Xml.XmlElement EndGetLDocMetadata(System.IAsyncResult result)
        {
            TallaRen.GetLDocMetadataResponse retVal = ((TallaRen.IEArchive)(this)).EndGetLDocMetadata(result);
            return retVal.Body.GetLDocMetadataResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetLDocSchemaResponse TallaRen.IEArchive.GetLDocSchema(TallaRen.GetLDocSchemaRequest request)
        {
            return base.Channel.GetLDocSchema(request);
        }
        
        public System.Xml.XmlElement GetLDocSchema()
        {
            TallaRen.GetLDocSchemaRequest inValue = new TallaRen.GetLDocSchemaRequest();
            inValue.Body = new TallaRen.GetLDocSchemaRequestBody();
            TallaRen.GetLDocSchemaResponse retVal = ((TallaRen.IEArchive)(this)).GetLDocSchema(inValue);
            return retVal.Body.GetLDocSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetLDocSchema(TallaRen.GetLDocSchemaRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetLDocSchema(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetLDocSchema(System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetLDocSchemaRequest inValue = new TallaRen.GetLDocSchemaRequest();
            inValue.Body = new TallaRen.GetLDocSchemaRequestBody();
            return ((TallaRen.IEArchive)(this)).BeginGetLDocSchema(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetLDocSchemaResponse TallaRen.IEArchive.EndGetLDocSchema(System.IAsyncResult result)
        {
            return base.Channel.EndGetLDocSchema(result);
        }
        
        public System.Xml.XmlElement EndGetLDocSchema(System.IAsyncResult result)
        {
            TallaRen.GetLDocSchemaResponse retVal = ((TallaRen.IEArchive)(this)).EndGetLDocSchema(result);
            return retVal.Body.GetLDocSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.SetLDocMetadataResponse TallaRen.IEArchive.SetLDocMetadata(TallaRen.SetLDocMetadataRequest request)
        {
            return base.Channel.SetLDocMetadata(request);
        }
        
        public void SetLDocMetadata(System.Xml.XmlElement xdkLDocMetadata)
        {
            TallaRen.SetLDocMetadataRequest inValue = new TallaRen.SetLDocMetadataRequest();
            inValue.Body = new TallaRen.SetLDocMetadataRequestBody();
            inValue.Body.xdkLDocMetadata = xdkLDocMetadata;
            TallaRen.SetLDocMetadataResponse retVal = ((TallaRen.IEArchive)(this)).SetLDocMetadata(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginSetLDocMetadata(TallaRen.SetLDocMetadataRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginSetLDocMetadata(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginSetLDocMetadata(System.Xml.XmlElement xdkLDocMetadata, System.AsyncCallback callback, object asyncState)
        {
            TallaRen.SetLDocMetadataRequest inValue = new TallaRen.SetLDocMetadataRequest();
            inValue.Body = new TallaRen.SetLDocMetadataRequestBody();
            inValue.Body.xdkLDocMetadata = xdkLDocMetadata;
            return ((TallaRen.IEArchive)(this)).BeginSetLDocMetadata(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.SetLDocMetadataResponse TallaRen.IEArchive.EndSetLDocMetadata(System.IAsyncResult result)
        {
            return base.Channel.EndSetLDocMetadata(result);
        }
        
        public void EndSetLDocMetadata(System.IAsyncResult result)
        {
            TallaRen.SetLDocMetadataResponse retVal = ((TallaRen.IEArchive)(this)).EndSetLDocMetadata(result);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetSetLDocMetadataSchemaResponse TallaRen.IEArchive.GetSetLDocMetadataSchema(TallaRen.GetSetLDocMetadataSchemaRequest request)
        {
            return base.Channel.GetSetLDocMetadataSchema(request);
        }
        
        public System.Xml.XmlElement GetSetLDocMetadataSchema()
        {
            TallaRen.GetSetLDocMetadataSchemaRequest inValue = new TallaRen.GetSetLDocMetadataSchemaRequest();
            inValue.Body = new TallaRen.GetSetLDocMetadataSchemaRequestBody();
            TallaRen.GetSetLDocMetadataSchemaResponse retVal = ((TallaRen.IEArchive)(this)).GetSetLDocMetadataSchema(inValue);
            return retVal.Body.GetSetLDocMetadataSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetSetLDocMetadataSchema(TallaRen.GetSetLDocMetadataSchemaRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetSetLDocMetadataSchema(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetSetLDocMetadataSchema(System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetSetLDocMetadataSchemaRequest inValue = new TallaRen.GetSetLDocMetadataSchemaRequest();
            inValue.Body = new TallaRen.GetSetLDocMetadataSchemaRequestBody();
            return ((TallaRen.IEArchive)(this)).BeginGetSetLDocMetadataSchema(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetSetLDocMetadataSchemaResponse TallaRen.IEArchive.EndGetSetLDocMetadataSchema(System.IAsyncResult result)
        {
            return base.Channel.EndGetSetLDocMetadataSchema(result);
        }
        
        public System.Xml.XmlElement EndGetSetLDocMetadataSchema(System.IAsyncResult result)
        {
            TallaRen.GetSetLDocMetadataSchemaResponse retVal = ((TallaRen.IEArchive)(this)).EndGetSetLDocMetadataSchema(result);
            return retVal.Body.GetSetLDocMetadataSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetPDocResponse TallaRen.IEArchive.GetPDoc(TallaRen.GetPDocRequest request)
        {
            return base.Channel.GetPDoc(request);
        }
        
        public System.Xml.XmlElement GetPDoc(System.Guid guidPDoc, bool booSignResult)
        {
            TallaRen.GetPDocRequest inValue = new TallaRen.GetPDocRequest();
            inValue.Body = new TallaRen.GetPDocRequestBody();
            inValue.Body.guidPDoc = guidPDoc;
            inValue.Body.booSignResult = booSignResult;
            TallaRen.GetPDocResponse retVal = ((TallaRen.IEArchive)(this)).GetPDoc(inValue);
            return retVal.Body.GetPDocResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetPDoc(TallaRen.GetPDocRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetPDoc(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetPDoc(System.Guid guidPDoc, bool booSignResult, System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetPDocRequest inValue = new TallaRen.GetPDocRequest();
            inValue.Body = new TallaRen.GetPDocRequestBody();
            inValue.Body.guidPDoc = guidPDoc;
            inValue.Body.booSignResult = booSignResult;
            return ((TallaRen.IEArchive)(this)).BeginGetPDoc(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetPDocResponse TallaRen.IEArchive.EndGetPDoc(System.IAsyncResult result)
        {
            return base.Channel.EndGetPDoc(result);
        }
        
        public System.Xml.XmlElement EndGetPDoc(System.IAsyncResult result)
        {
            TallaRen.GetPDocResponse retVal = ((TallaRen.IEArchive)(this)).EndGetPDoc(result);
            return retVal.Body.GetPDocResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetPDocMetadataResponse TallaRen.IEArchive.GetPDocMetadata(TallaRen.GetPDocMetadataRequest request)
        {
            return base.Channel.GetPDocMetadata(request);
        }
        
        public System.Xml.XmlElement GetPDocMetadata(System.Guid guidPDoc, bool booSignResult)
        {
            TallaRen.GetPDocMetadataRequest inValue = new TallaRen.GetPDocMetadataRequest();
            inValue.Body = new TallaRen.GetPDocMetadataRequestBody();
            inValue.Body.guidPDoc = guidPDoc;
            inValue.Body.booSignResult = booSignResult;
            TallaRen.GetPDocMetadataResponse retVal = ((TallaRen.IEArchive)(this)).GetPDocMetadata(inValue);
            return retVal.Body.GetPDocMetadataResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetPDocMetadata(TallaRen.GetPDocMetadataRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetPDocMetadata(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetPDocMetadata(System.Guid guidPDoc, bool booSignResult, System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetPDocMetadataRequest inValue = new TallaRen.GetPDocMetadataRequest();
            inValue.Body = new TallaRen.GetPDocMetadataRequestBody();
            inValue.Body.guidPDoc = guidPDoc;
            inValue.Body.booSignResult = booSignResult;
            return ((TallaRen.IEArchive)(this)).BeginGetPDocMetadata(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetPDocMetadataResponse TallaRen.IEArchive.EndGetPDocMetadata(System.IAsyncResult result)
        {
            return base.Channel.EndGetPDocMetadata(result);
        }
        
        public System.Xml.XmlElement EndGetPDocMetadata(System.IAsyncResult result)
        {
            TallaRen.GetPDocMetadataResponse retVal = ((TallaRen.IEArchive)(this)).EndGetPDocMetadata(result);
            return retVal.Body.GetPDocMetadataResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetPDocSchemaResponse TallaRen.IEArchive.GetPDocSchema(TallaRen.GetPDocSchemaRequest request)
        {
            return base.Channel.GetPDocSchema(request);
        }
        
        public System.Xml.XmlElement GetPDocSchema()
        {
            TallaRen.GetPDocSchemaRequest inValue = new TallaRen.GetPDocSchemaRequest();
            inValue.Body = new TallaRen.GetPDocSchemaRequestBody();
            TallaRen.GetPDocSchemaResponse retVal = ((TallaRen.IEArchive)(this)).GetPDocSchema(inValue);
            return retVal.Body.GetPDocSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetPDocSchema(TallaRen.GetPDocSchemaRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetPDocSchema(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetPDocSchema(System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetPDocSchemaRequest inValue = new TallaRen.GetPDocSchemaRequest();
            inValue.Body = new TallaRen.GetPDocSchemaRequestBody();
            return ((TallaRen.IEArchive)(this)).BeginGetPDocSchema(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetPDocSchemaResponse TallaRen.IEArchive.EndGetPDocSchema(System.IAsyncResult result)
        {
            return base.Channel.EndGetPDocSchema(result);
        }
        
        public System.Xml.XmlElement EndGetPDocSchema(System.IAsyncResult result)
        {
            TallaRen.GetPDocSchemaResponse retVal = ((TallaRen.IEArchive)(this)).EndGetPDocSchema(result);
            return retVal.Body.GetPDocSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetNodesResponse TallaRen.IEArchive.GetNodes(TallaRen.GetNodesRequest request)
        {
            return base.Channel.GetNodes(request);
        }
        
        public System.Xml.XmlElement GetNodes()
        {
            TallaRen.GetNodesRequest inValue = new TallaRen.GetNodesRequest();
            inValue.Body = new TallaRen.GetNodesRequestBody();
            TallaRen.GetNodesResponse retVal = ((TallaRen.IEArchive)(this)).GetNodes(inValue);
            return retVal.Body.GetNodesResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetNodes(TallaRen.GetNodesRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetNodes(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetNodes(System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetNodesRequest inValue = new TallaRen.GetNodesRequest();
            inValue.Body = new TallaRen.GetNodesRequestBody();
            return ((TallaRen.IEArchive)(this)).BeginGetNodes(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetNodesResponse TallaRen.IEArchive.EndGetNodes(System.IAsyncResult result)
        {
            return base.Channel.EndGetNodes(result);
        }
        
        public System.Xml.XmlElement EndGetNodes(System.IAsyncResult result)
        {
            TallaRen.GetNodesResponse retVal = ((TallaRen.IEArchive)(this)).EndGetNodes(result);
            return retVal.Body.GetNodesResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetNodesBelowResponse TallaRen.IEArchive.GetNodesBelow(TallaRen.GetNodesBelowRequest request)
        {
            return base.Channel.GetNodesBelow(request);
        }
        
        public System.Xml.XmlElement GetNodesBelow(System.Guid guidNode)
        {
            TallaRen.GetNodesBelowRequest inValue = new TallaRen.GetNodesBelowRequest();
            inValue.Body = new TallaRen.GetNodesBelowRequestBody();
            inValue.Body.guidNode = guidNode;
            TallaRen.GetNodesBelowResponse retVal = ((TallaRen.IEArchive)(this)).GetNodesBelow(inValue);
            return retVal.Body.GetNodesBelowResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetNodesBelow(TallaRen.GetNodesBelowRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetNodesBelow(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetNodesBelow(System.Guid guidNode, System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetNodesBelowRequest inValue = new TallaRen.GetNodesBelowRequest();
            inValue.Body = new TallaRen.GetNodesBelowRequestBody();
            inValue.Body.guidNode = guidNode;
            return ((TallaRen.IEArchive)(this)).BeginGetNodesBelow(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetNodesBelowResponse TallaRen.IEArchive.EndGetNodesBelow(System.IAsyncResult result)
        {
            return base.Channel.EndGetNodesBelow(result);
        }
        
        public System.Xml.XmlElement EndGetNodesBelow(System.IAsyncResult result)
        {
            TallaRen.GetNodesBelowResponse retVal = ((TallaRen.IEArchive)(this)).EndGetNodesBelow(result);
            return retVal.Body.GetNodesBelowResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetNodesSchemaResponse TallaRen.IEArchive.GetNodesSchema(TallaRen.GetNodesSchemaRequest request)
        {
            return base.Channel.GetNodesSchema(request);
        }
        
        public System.Xml.XmlElement GetNodesSchema()
        {
            TallaRen.GetNodesSchemaRequest inValue = new TallaRen.GetNodesSchemaRequest();
            inValue.Body = new TallaRen.GetNodesSchemaRequestBody();
            TallaRen.GetNodesSchemaResponse retVal = ((TallaRen.IEArchive)(this)).GetNodesSchema(inValue);
            return retVal.Body.GetNodesSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetNodesSchema(TallaRen.GetNodesSchemaRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetNodesSchema(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetNodesSchema(System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetNodesSchemaRequest inValue = new TallaRen.GetNodesSchemaRequest();
            inValue.Body = new TallaRen.GetNodesSchemaRequestBody();
            return ((TallaRen.IEArchive)(this)).BeginGetNodesSchema(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetNodesSchemaResponse TallaRen.IEArchive.EndGetNodesSchema(System.IAsyncResult result)
        {
            return base.Channel.EndGetNodesSchema(result);
        }
        
        public System.Xml.XmlElement EndGetNodesSchema(System.IAsyncResult result)
        {
            TallaRen.GetNodesSchemaResponse retVal = ((TallaRen.IEArchive)(this)).EndGetNodesSchema(result);
            return retVal.Body.GetNodesSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.SearchEventsResponse TallaRen.IEArchive.SearchEvents(TallaRen.SearchEventsRequest request)
        {
            return base.Channel.SearchEvents(request);
        }
        
        public System.Xml.XmlElement SearchEvents(System.Xml.XmlElement xdkSearch)
        {
            TallaRen.SearchEventsRequest inValue = new TallaRen.SearchEventsRequest();
            inValue.Body = new TallaRen.SearchEventsRequestBody();
            inValue.Body.xdkSearch = xdkSearch;
            TallaRen.SearchEventsResponse retVal = ((TallaRen.IEArchive)(this)).SearchEvents(inValue);
            return retVal.Body.SearchEventsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginSearchEvents(TallaRen.SearchEventsRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginSearchEvents(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginSearchEvents(System.Xml.XmlElement xdkSearch, System.AsyncCallback callback, object asyncState)
        {
            TallaRen.SearchEventsRequest inValue = new TallaRen.SearchEventsRequest();
            inValue.Body = new TallaRen.SearchEventsRequestBody();
            inValue.Body.xdkSearch = xdkSearch;
            return ((TallaRen.IEArchive)(this)).BeginSearchEvents(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.SearchEventsResponse TallaRen.IEArchive.EndSearchEvents(System.IAsyncResult result)
        {
            return base.Channel.EndSearchEvents(result);
        }
        
        public System.Xml.XmlElement EndSearchEvents(System.IAsyncResult result)
        {
            TallaRen.SearchEventsResponse retVal = ((TallaRen.IEArchive)(this)).EndSearchEvents(result);
            return retVal.Body.SearchEventsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetSearchEventsSchemaResponse TallaRen.IEArchive.GetSearchEventsSchema(TallaRen.GetSearchEventsSchemaRequest request)
        {
            return base.Channel.GetSearchEventsSchema(request);
        }
        
        public System.Xml.XmlElement GetSearchEventsSchema()
        {
            TallaRen.GetSearchEventsSchemaRequest inValue = new TallaRen.GetSearchEventsSchemaRequest();
            inValue.Body = new TallaRen.GetSearchEventsSchemaRequestBody();
            TallaRen.GetSearchEventsSchemaResponse retVal = ((TallaRen.IEArchive)(this)).GetSearchEventsSchema(inValue);
            return retVal.Body.GetSearchEventsSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetSearchEventsSchema(TallaRen.GetSearchEventsSchemaRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetSearchEventsSchema(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetSearchEventsSchema(System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetSearchEventsSchemaRequest inValue = new TallaRen.GetSearchEventsSchemaRequest();
            inValue.Body = new TallaRen.GetSearchEventsSchemaRequestBody();
            return ((TallaRen.IEArchive)(this)).BeginGetSearchEventsSchema(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetSearchEventsSchemaResponse TallaRen.IEArchive.EndGetSearchEventsSchema(System.IAsyncResult result)
        {
            return base.Channel.EndGetSearchEventsSchema(result);
        }
        
        public System.Xml.XmlElement EndGetSearchEventsSchema(System.IAsyncResult result)
        {
            TallaRen.GetSearchEventsSchemaResponse retVal = ((TallaRen.IEArchive)(this)).EndGetSearchEventsSchema(result);
            return retVal.Body.GetSearchEventsSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetStatisticsResponse TallaRen.IEArchive.GetStatistics(TallaRen.GetStatisticsRequest request)
        {
            return base.Channel.GetStatistics(request);
        }
        
        public System.Xml.XmlElement GetStatistics()
        {
            TallaRen.GetStatisticsRequest inValue = new TallaRen.GetStatisticsRequest();
            inValue.Body = new TallaRen.GetStatisticsRequestBody();
            TallaRen.GetStatisticsResponse retVal = ((TallaRen.IEArchive)(this)).GetStatistics(inValue);
            return retVal.Body.GetStatisticsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetStatistics(TallaRen.GetStatisticsRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetStatistics(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetStatistics(System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetStatisticsRequest inValue = new TallaRen.GetStatisticsRequest();
            inValue.Body = new TallaRen.GetStatisticsRequestBody();
            return ((TallaRen.IEArchive)(this)).BeginGetStatistics(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetStatisticsResponse TallaRen.IEArchive.EndGetStatistics(System.IAsyncResult result)
        {
            return base.Channel.EndGetStatistics(result);
        }
        
        public System.Xml.XmlElement EndGetStatistics(System.IAsyncResult result)
        {
            TallaRen.GetStatisticsResponse retVal = ((TallaRen.IEArchive)(this)).EndGetStatistics(result);
            return retVal.Body.GetStatisticsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetStatisticsSchemaResponse TallaRen.IEArchive.GetStatisticsSchema(TallaRen.GetStatisticsSchemaRequest request)
        {
            return base.Channel.GetStatisticsSchema(request);
        }
        
        public System.Xml.XmlElement GetStatisticsSchema()
        {
            TallaRen.GetStatisticsSchemaRequest inValue = new TallaRen.GetStatisticsSchemaRequest();
            inValue.Body = new TallaRen.GetStatisticsSchemaRequestBody();
            TallaRen.GetStatisticsSchemaResponse retVal = ((TallaRen.IEArchive)(this)).GetStatisticsSchema(inValue);
            return retVal.Body.GetStatisticsSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetStatisticsSchema(TallaRen.GetStatisticsSchemaRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetStatisticsSchema(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetStatisticsSchema(System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetStatisticsSchemaRequest inValue = new TallaRen.GetStatisticsSchemaRequest();
            inValue.Body = new TallaRen.GetStatisticsSchemaRequestBody();
            return ((TallaRen.IEArchive)(this)).BeginGetStatisticsSchema(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetStatisticsSchemaResponse TallaRen.IEArchive.EndGetStatisticsSchema(System.IAsyncResult result)
        {
            return base.Channel.EndGetStatisticsSchema(result);
        }
        
        public System.Xml.XmlElement EndGetStatisticsSchema(System.IAsyncResult result)
        {
            TallaRen.GetStatisticsSchemaResponse retVal = ((TallaRen.IEArchive)(this)).EndGetStatisticsSchema(result);
            return retVal.Body.GetStatisticsSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetPipelineResponse TallaRen.IEArchive.GetPipeline(TallaRen.GetPipelineRequest request)
        {
            return base.Channel.GetPipeline(request);
        }
        
        public System.Xml.XmlElement GetPipeline()
        {
            TallaRen.GetPipelineRequest inValue = new TallaRen.GetPipelineRequest();
            inValue.Body = new TallaRen.GetPipelineRequestBody();
            TallaRen.GetPipelineResponse retVal = ((TallaRen.IEArchive)(this)).GetPipeline(inValue);
            return retVal.Body.GetPipelineResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetPipeline(TallaRen.GetPipelineRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetPipeline(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetPipeline(System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetPipelineRequest inValue = new TallaRen.GetPipelineRequest();
            inValue.Body = new TallaRen.GetPipelineRequestBody();
            return ((TallaRen.IEArchive)(this)).BeginGetPipeline(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetPipelineResponse TallaRen.IEArchive.EndGetPipeline(System.IAsyncResult result)
        {
            return base.Channel.EndGetPipeline(result);
        }
        
        public System.Xml.XmlElement EndGetPipeline(System.IAsyncResult result)
        {
            TallaRen.GetPipelineResponse retVal = ((TallaRen.IEArchive)(this)).EndGetPipeline(result);
            return retVal.Body.GetPipelineResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetPipelineSchemaResponse TallaRen.IEArchive.GetPipelineSchema(TallaRen.GetPipelineSchemaRequest request)
        {
            return base.Channel.GetPipelineSchema(request);
        }
        
        public System.Xml.XmlElement GetPipelineSchema()
        {
            TallaRen.GetPipelineSchemaRequest inValue = new TallaRen.GetPipelineSchemaRequest();
            inValue.Body = new TallaRen.GetPipelineSchemaRequestBody();
            TallaRen.GetPipelineSchemaResponse retVal = ((TallaRen.IEArchive)(this)).GetPipelineSchema(inValue);
            return retVal.Body.GetPipelineSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetPipelineSchema(TallaRen.GetPipelineSchemaRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetPipelineSchema(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetPipelineSchema(System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetPipelineSchemaRequest inValue = new TallaRen.GetPipelineSchemaRequest();
            inValue.Body = new TallaRen.GetPipelineSchemaRequestBody();
            return ((TallaRen.IEArchive)(this)).BeginGetPipelineSchema(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetPipelineSchemaResponse TallaRen.IEArchive.EndGetPipelineSchema(System.IAsyncResult result)
        {
            return base.Channel.EndGetPipelineSchema(result);
        }
        
        public System.Xml.XmlElement EndGetPipelineSchema(System.IAsyncResult result)
        {
            TallaRen.GetPipelineSchemaResponse retVal = ((TallaRen.IEArchive)(this)).EndGetPipelineSchema(result);
            return retVal.Body.GetPipelineSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetLDocQueueResponse TallaRen.IEArchive.GetLDocQueue(TallaRen.GetLDocQueueRequest request)
        {
            return base.Channel.GetLDocQueue(request);
        }
        
        public System.Xml.XmlElement GetLDocQueue()
        {
            TallaRen.GetLDocQueueRequest inValue = new TallaRen.GetLDocQueueRequest();
            inValue.Body = new TallaRen.GetLDocQueueRequestBody();
            TallaRen.GetLDocQueueResponse retVal = ((TallaRen.IEArchive)(this)).GetLDocQueue(inValue);
            return retVal.Body.GetLDocQueueResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetLDocQueue(TallaRen.GetLDocQueueRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetLDocQueue(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetLDocQueue(System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetLDocQueueRequest inValue = new TallaRen.GetLDocQueueRequest();
            inValue.Body = new TallaRen.GetLDocQueueRequestBody();
            return ((TallaRen.IEArchive)(this)).BeginGetLDocQueue(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetLDocQueueResponse TallaRen.IEArchive.EndGetLDocQueue(System.IAsyncResult result)
        {
            return base.Channel.EndGetLDocQueue(result);
        }
        
        public System.Xml.XmlElement EndGetLDocQueue(System.IAsyncResult result)
        {
            TallaRen.GetLDocQueueResponse retVal = ((TallaRen.IEArchive)(this)).EndGetLDocQueue(result);
            return retVal.Body.GetLDocQueueResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetLDocQueueSchemaResponse TallaRen.IEArchive.GetLDocQueueSchema(TallaRen.GetLDocQueueSchemaRequest request)
        {
            return base.Channel.GetLDocQueueSchema(request);
        }
        
        public System.Xml.XmlElement GetLDocQueueSchema()
        {
            TallaRen.GetLDocQueueSchemaRequest inValue = new TallaRen.GetLDocQueueSchemaRequest();
            inValue.Body = new TallaRen.GetLDocQueueSchemaRequestBody();
            TallaRen.GetLDocQueueSchemaResponse retVal = ((TallaRen.IEArchive)(this)).GetLDocQueueSchema(inValue);
            return retVal.Body.GetLDocQueueSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetLDocQueueSchema(TallaRen.GetLDocQueueSchemaRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetLDocQueueSchema(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetLDocQueueSchema(System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetLDocQueueSchemaRequest inValue = new TallaRen.GetLDocQueueSchemaRequest();
            inValue.Body = new TallaRen.GetLDocQueueSchemaRequestBody();
            return ((TallaRen.IEArchive)(this)).BeginGetLDocQueueSchema(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetLDocQueueSchemaResponse TallaRen.IEArchive.EndGetLDocQueueSchema(System.IAsyncResult result)
        {
            return base.Channel.EndGetLDocQueueSchema(result);
        }
        
        public System.Xml.XmlElement EndGetLDocQueueSchema(System.IAsyncResult result)
        {
            TallaRen.GetLDocQueueSchemaResponse retVal = ((TallaRen.IEArchive)(this)).EndGetLDocQueueSchema(result);
            return retVal.Body.GetLDocQueueSchemaResult;
        }
        
        public bool EnqueueLDoc(System.Guid guidLDoc)
        {
            return base.Channel.EnqueueLDoc(guidLDoc);
        }
        
        public System.IAsyncResult BeginEnqueueLDoc(System.Guid guidLDoc, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginEnqueueLDoc(guidLDoc, callback, asyncState);
        }
        
        public bool EndEnqueueLDoc(System.IAsyncResult result)
        {
            return base.Channel.EndEnqueueLDoc(result);
        }
        
        public void DequeueLDoc(System.Guid guidLDoc)
        {
            base.Channel.DequeueLDoc(guidLDoc);
        }
        
        public System.IAsyncResult BeginDequeueLDoc(System.Guid guidLDoc, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginDequeueLDoc(guidLDoc, callback, asyncState);
        }
        
        public void EndDequeueLDoc(System.IAsyncResult result)
        {
            base.Channel.EndDequeueLDoc(result);
        }
        
        public void ClearLDocQueue()
        {
            base.Channel.ClearLDocQueue();
        }
        
        public System.IAsyncResult BeginClearLDocQueue(System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginClearLDocQueue(callback, asyncState);
        }
        
        public void EndClearLDocQueue(System.IAsyncResult result)
        {
            base.Channel.EndClearLDocQueue(result);
        }
        
        public earchive.melrerio.com.services.QueueStatus GetLDocQueueStatus()
        {
            return base.Channel.GetLDocQueueStatus();
        }
        
        public System.IAsyncResult BeginGetLDocQueueStatus(System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetLDocQueueStatus(callback, asyncState);
        }
        
        public earchive.melrerio.com.services.QueueStatus EndGetLDocQueueStatus(System.IAsyncResult result)
        {
            return base.Channel.EndGetLDocQueueStatus(result);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.TransferLDocQueueResponse TallaRen.IEArchive.TransferLDocQueue(TallaRen.TransferLDocQueueRequest request)
        {
            return base.Channel.TransferLDocQueue(request);
        }
        
        public System.Xml.XmlElement TransferLDocQueue(bool booSignResult)
        {
            TallaRen.TransferLDocQueueRequest inValue = new TallaRen.TransferLDocQueueRequest();
            inValue.Body = new TallaRen.TransferLDocQueueRequestBody();
            inValue.Body.booSignResult = booSignResult;
            TallaRen.TransferLDocQueueResponse retVal = ((TallaRen.IEArchive)(this)).TransferLDocQueue(inValue);
            return retVal.Body.TransferLDocQueueResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginTransferLDocQueue(TallaRen.TransferLDocQueueRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginTransferLDocQueue(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginTransferLDocQueue(bool booSignResult, System.AsyncCallback callback, object asyncState)
        {
            TallaRen.TransferLDocQueueRequest inValue = new TallaRen.TransferLDocQueueRequest();
            inValue.Body = new TallaRen.TransferLDocQueueRequestBody();
            inValue.Body.booSignResult = booSignResult;
            return ((TallaRen.IEArchive)(this)).BeginTransferLDocQueue(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.TransferLDocQueueResponse TallaRen.IEArchive.EndTransferLDocQueue(System.IAsyncResult result)
        {
            return base.Channel.EndTransferLDocQueue(result);
        }
        
        public System.Xml.XmlElement EndTransferLDocQueue(System.IAsyncResult result)
        {
            TallaRen.TransferLDocQueueResponse retVal = ((TallaRen.IEArchive)(this)).EndTransferLDocQueue(result);
            return retVal.Body.TransferLDocQueueResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetTransferLDocQueueSchemaResponse TallaRen.IEArchive.GetTransferLDocQueueSchema(TallaRen.GetTransferLDocQueueSchemaRequest request)
        {
            return base.Channel.GetTransferLDocQueueSchema(request);
        }
        
        public System.Xml.XmlElement GetTransferLDocQueueSchema()
        {
            TallaRen.GetTransferLDocQueueSchemaRequest inValue = new TallaRen.GetTransferLDocQueueSchemaRequest();
            inValue.Body = new TallaRen.GetTransferLDocQueueSchemaRequestBody();
            TallaRen.GetTransferLDocQueueSchemaResponse retVal = ((TallaRen.IEArchive)(this)).GetTransferLDocQueueSchema(inValue);
            return retVal.Body.GetTransferLDocQueueSchemaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult TallaRen.IEArchive.BeginGetTransferLDocQueueSchema(TallaRen.GetTransferLDocQueueSchemaRequest request, System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginGetTransferLDocQueueSchema(request, callback, asyncState);
        }
        
        public System.IAsyncResult BeginGetTransferLDocQueueSchema(System.AsyncCallback callback, object asyncState)
        {
            TallaRen.GetTransferLDocQueueSchemaRequest inValue = new TallaRen.GetTransferLDocQueueSchemaRequest();
            inValue.Body = new TallaRen.GetTransferLDocQueueSchemaRequestBody();
            return ((TallaRen.IEArchive)(this)).BeginGetTransferLDocQueueSchema(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TallaRen.GetTransferLDocQueueSchemaResponse TallaRen.IEArchive.EndGetTransferLDocQueueSchema(System.IAsyncResult result)
        {
            return base.Channel.EndGetTransferLDocQueueSchema(result);
        }
        
        public System.Xml.XmlElement EndGetTransferLDocQueueSchema(System.IAsyncResult result)
        {
            TallaRen.GetTransferLDocQueueSchemaResponse retVal = ((TallaRen.IEArchive)(this)).EndGetTransferLDocQueueSchema(result);
            return retVal.Body.GetTransferLDocQueueSchemaResult;
        }
        
        public bool IsRunning()
        {
            return base.Channel.IsRunning();
        }
        
        public System.IAsyncResult BeginIsRunning(System.AsyncCallback callback, object asyncState)
        {
            return base.Channel.BeginIsRunning(callback, asyncState);
        }
        
        public bool EndIsRunning(System.IAsyncResult result)
        {
            return base.Channel.EndIsRunning(result);
        }
    }
}
