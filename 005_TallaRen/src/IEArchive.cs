using System.Net.Security;
using System.ServiceModel;
using GamaSystem.EArchive.ServiceA3;

namespace TallaRen
{

[System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0")]
[ServiceContractAttribute(Namespace="http://earchive.gama-system.com/services", ConfigurationName="IEArchive")]
public interface IEArchive
{
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/EnqueueLDoc", ReplyAction="http://earchive.gama-system.com/services/IEArchive/EnqueueLDocResponse")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/EnqueueLDocEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/EnqueueLDocEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveFunctionalityException), Action="http://earchive.gama-system.com/services/IEArchive/EnqueueLDocEArchiveFunctionalityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/EnqueueLDocEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/EnqueueLDocEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    bool EnqueueLDoc(System.Guid guidLDoc);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/EnqueueLDoc", ReplyAction="http://earchive.gama-system.com/services/IEArchive/EnqueueLDocResponse")]
    System.IAsyncResult BeginEnqueueLDoc(System.Guid guidLDoc, System.AsyncCallback callback, object asyncState);
    
    bool EndEnqueueLDoc(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/SendLDoc", ReplyAction="http://earchive.gama-system.com/services/IEArchive/SendLDocResponse")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/SendLDocEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchivePipelineUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/SendLDocEArchivePipelineUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchivePipelineUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/SendLDocEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveFunctionalityException), Action="http://earchive.gama-system.com/services/IEArchive/SendLDocEArchiveFunctionalityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveMetadataException), Action="http://earchive.gama-system.com/services/IEArchive/SendLDocEArchiveMetadataExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveMetadataException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/SendLDocEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/SendLDocEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    SendLDocResponse SendLDoc(SendLDocRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/SendLDoc", ReplyAction="http://earchive.gama-system.com/services/IEArchive/SendLDocResponse")]
    System.IAsyncResult BeginSendLDoc(SendLDocRequest request, System.AsyncCallback callback, object asyncState);
    
    SendLDocResponse EndSendLDoc(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetSendLDocSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetSendLDocSchemaResponse")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetSendLDocSchemaEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetSendLDocSchemaEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSchemaUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetSendLDocSchemaEArchiveSchemaUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSchemaUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetSendLDocSchemaEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetSendLDocSchemaEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetSendLDocSchemaResponse GetSendLDocSchema(GetSendLDocSchemaRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetSendLDocSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetSendLDocSchemaResponse")]
    System.IAsyncResult BeginGetSendLDocSchema(GetSendLDocSchemaRequest request, System.AsyncCallback callback, object asyncState);
    
    GetSendLDocSchemaResponse EndGetSendLDocSchema(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/SearchLDocs", ReplyAction="http://earchive.gama-system.com/services/IEArchive/SearchLDocsResponse")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/SearchLDocsEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveFunctionalityException), Action="http://earchive.gama-system.com/services/IEArchive/SearchLDocsEArchiveFunctionalityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/SearchLDocsEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/SearchLDocsEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/SearchLDocsEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveMetadataException), Action="http://earchive.gama-system.com/services/IEArchive/SearchLDocsEArchiveMetadataExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveMetadataException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    SearchLDocsResponse SearchLDocs(SearchLDocsRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/SearchLDocs", ReplyAction="http://earchive.gama-system.com/services/IEArchive/SearchLDocsResponse")]
    System.IAsyncResult BeginSearchLDocs(SearchLDocsRequest request, System.AsyncCallback callback, object asyncState);
    
    SearchLDocsResponse EndSearchLDocs(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetSearchLDocsSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetSearchLDocsSchemaResponse")]
    [FaultContract(typeof(EArchiveSchemaUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetSearchLDocsSchemaEArchiveSchemaUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSchemaUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetSearchLDocsSchemaEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetSearchLDocsSchemaEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetSearchLDocsSchemaEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetSearchLDocsSchemaEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetSearchLDocsSchemaResponse GetSearchLDocsSchema(GetSearchLDocsSchemaRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetSearchLDocsSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetSearchLDocsSchemaResponse")]
    System.IAsyncResult BeginGetSearchLDocsSchema(GetSearchLDocsSchemaRequest request, System.AsyncCallback callback, object asyncState);
    
    GetSearchLDocsSchemaResponse EndGetSearchLDocsSchema(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/DequeueLDoc", ReplyAction="http://earchive.gama-system.com/services/IEArchive/DequeueLDocResponse")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/DequeueLDocEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/DequeueLDocEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/DequeueLDocEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/DequeueLDocEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveFunctionalityException), Action="http://earchive.gama-system.com/services/IEArchive/DequeueLDocEArchiveFunctionalityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    void DequeueLDoc(System.Guid guidLDoc);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/DequeueLDoc", ReplyAction="http://earchive.gama-system.com/services/IEArchive/DequeueLDocResponse")]
    System.IAsyncResult BeginDequeueLDoc(System.Guid guidLDoc, System.AsyncCallback callback, object asyncState);
    
    void EndDequeueLDoc(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/ClearLDocQueue", ReplyAction="http://earchive.gama-system.com/services/IEArchive/ClearLDocQueueResponse")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/ClearLDocQueueEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/ClearLDocQueueEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveFunctionalityException), Action="http://earchive.gama-system.com/services/IEArchive/ClearLDocQueueEArchiveFunctionalityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/ClearLDocQueueEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/ClearLDocQueueEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    void ClearLDocQueue();
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/ClearLDocQueue", ReplyAction="http://earchive.gama-system.com/services/IEArchive/ClearLDocQueueResponse")]
    System.IAsyncResult BeginClearLDocQueue(System.AsyncCallback callback, object asyncState);
    
    void EndClearLDocQueue(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueStatus", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueStatusResponse")]
    [FaultContract(typeof(EArchiveFunctionalityException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueStatusEArchiveFunctionalityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueStatusEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueStatusEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueStatusEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueStatusEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    earchive.melrerio.com.services.QueueStatus GetLDocQueueStatus();
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueStatus", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueStatusResponse")]
    System.IAsyncResult BeginGetLDocQueueStatus(System.AsyncCallback callback, object asyncState);
    
    earchive.melrerio.com.services.QueueStatus EndGetLDocQueueStatus(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueue", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueResponse")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveFunctionalityException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueEArchiveFunctionalityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetLDocQueueResponse GetLDocQueue(GetLDocQueueRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueue", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueResponse")]
    System.IAsyncResult BeginGetLDocQueue(GetLDocQueueRequest request, System.AsyncCallback callback, object asyncState);
    
    GetLDocQueueResponse EndGetLDocQueue(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueSchemaResponse")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueSchemaEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueSchemaEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueSchemaEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueSchemaEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSchemaUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueSchemaEArchiveSchemaUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSchemaUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetLDocQueueSchemaResponse GetLDocQueueSchema(GetLDocQueueSchemaRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetLDocQueueSchemaResponse")]
    System.IAsyncResult BeginGetLDocQueueSchema(GetLDocQueueSchemaRequest request, System.AsyncCallback callback, object asyncState);
    
    GetLDocQueueSchemaResponse EndGetLDocQueueSchema(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/TransferLDocQueue", ReplyAction="http://earchive.gama-system.com/services/IEArchive/TransferLDocQueueResponse")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/TransferLDocQueueEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveFunctionalityException), Action="http://earchive.gama-system.com/services/IEArchive/TransferLDocQueueEArchiveFunctionalityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/TransferLDocQueueEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/TransferLDocQueueEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/TransferLDocQueueEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    TransferLDocQueueResponse TransferLDocQueue(TransferLDocQueueRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/TransferLDocQueue", ReplyAction="http://earchive.gama-system.com/services/IEArchive/TransferLDocQueueResponse")]
    System.IAsyncResult BeginTransferLDocQueue(TransferLDocQueueRequest request, System.AsyncCallback callback, object asyncState);
    
    TransferLDocQueueResponse EndTransferLDocQueue(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetTransferLDocQueueSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetTransferLDocQueueSchemaResponse")]
    [FaultContract(typeof(EArchiveSchemaUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetTransferLDocQueueSchemaEArchiveSchemaUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSchemaUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetTransferLDocQueueSchemaEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetTransferLDocQueueSchemaEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetTransferLDocQueueSchemaEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetTransferLDocQueueSchemaEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetTransferLDocQueueSchemaResponse GetTransferLDocQueueSchema(GetTransferLDocQueueSchemaRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetTransferLDocQueueSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetTransferLDocQueueSchemaResponse")]
    System.IAsyncResult BeginGetTransferLDocQueueSchema(GetTransferLDocQueueSchemaRequest request, System.AsyncCallback callback, object asyncState);
    
    GetTransferLDocQueueSchemaResponse EndGetTransferLDocQueueSchema(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetLDoc", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetLDocResponse")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveFunctionalityException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocEArchiveFunctionalityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetLDocResponse GetLDoc(GetLDocRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetLDoc", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetLDocResponse")]
    System.IAsyncResult BeginGetLDoc(GetLDocRequest request, System.AsyncCallback callback, object asyncState);
    
    GetLDocResponse EndGetLDoc(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetLDocMetadata", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetLDocMetadataResponse")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocMetadataEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocMetadataEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveFunctionalityException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocMetadataEArchiveFunctionalityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocMetadataEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocMetadataEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetLDocMetadataResponse GetLDocMetadata(GetLDocMetadataRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetLDocMetadata", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetLDocMetadataResponse")]
    System.IAsyncResult BeginGetLDocMetadata(GetLDocMetadataRequest request, System.AsyncCallback callback, object asyncState);
    
    GetLDocMetadataResponse EndGetLDocMetadata(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetLDocSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetLDocSchemaResponse")]
    [FaultContract(typeof(EArchiveSchemaUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocSchemaEArchiveSchemaUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSchemaUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocSchemaEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocSchemaEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocSchemaEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetLDocSchemaEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetLDocSchemaResponse GetLDocSchema(GetLDocSchemaRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetLDocSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetLDocSchemaResponse")]
    System.IAsyncResult BeginGetLDocSchema(GetLDocSchemaRequest request, System.AsyncCallback callback, object asyncState);
    
    GetLDocSchemaResponse EndGetLDocSchema(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/SetLDocMetadata", ReplyAction="http://earchive.gama-system.com/services/IEArchive/SetLDocMetadataResponse")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/SetLDocMetadataEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/SetLDocMetadataEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveFunctionalityException), Action="http://earchive.gama-system.com/services/IEArchive/SetLDocMetadataEArchiveFunctionalityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/SetLDocMetadataEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/SetLDocMetadataEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveMetadataException), Action="http://earchive.gama-system.com/services/IEArchive/SetLDocMetadataEArchiveMetadataExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveMetadataException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    SetLDocMetadataResponse SetLDocMetadata(SetLDocMetadataRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/SetLDocMetadata", ReplyAction="http://earchive.gama-system.com/services/IEArchive/SetLDocMetadataResponse")]
    System.IAsyncResult BeginSetLDocMetadata(SetLDocMetadataRequest request, System.AsyncCallback callback, object asyncState);
    
    SetLDocMetadataResponse EndSetLDocMetadata(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetSetLDocMetadataSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetSetLDocMetadataSchemaResponse")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetSetLDocMetadataSchemaEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetSetLDocMetadataSchemaEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetSetLDocMetadataSchemaEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSchemaUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetSetLDocMetadataSchemaEArchiveSchemaUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSchemaUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetSetLDocMetadataSchemaEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetSetLDocMetadataSchemaResponse GetSetLDocMetadataSchema(GetSetLDocMetadataSchemaRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetSetLDocMetadataSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetSetLDocMetadataSchemaResponse")]
    System.IAsyncResult BeginGetSetLDocMetadataSchema(GetSetLDocMetadataSchemaRequest request, System.AsyncCallback callback, object asyncState);
    
    GetSetLDocMetadataSchemaResponse EndGetSetLDocMetadataSchema(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetPDoc", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetPDocResponse")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetPDocEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetPDocEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetPDocEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveFunctionalityException), Action="http://earchive.gama-system.com/services/IEArchive/GetPDocEArchiveFunctionalityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetPDocEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetPDocResponse GetPDoc(GetPDocRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetPDoc", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetPDocResponse")]
    System.IAsyncResult BeginGetPDoc(GetPDocRequest request, System.AsyncCallback callback, object asyncState);
    
    GetPDocResponse EndGetPDoc(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetPDocMetadata", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetPDocMetadataResponse")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetPDocMetadataEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveFunctionalityException), Action="http://earchive.gama-system.com/services/IEArchive/GetPDocMetadataEArchiveFunctionalityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetPDocMetadataEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetPDocMetadataEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetPDocMetadataEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetPDocMetadataResponse GetPDocMetadata(GetPDocMetadataRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetPDocMetadata", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetPDocMetadataResponse")]
    System.IAsyncResult BeginGetPDocMetadata(GetPDocMetadataRequest request, System.AsyncCallback callback, object asyncState);
    
    GetPDocMetadataResponse EndGetPDocMetadata(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetPDocSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetPDocSchemaResponse")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetPDocSchemaEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSchemaUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetPDocSchemaEArchiveSchemaUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSchemaUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetPDocSchemaEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetPDocSchemaEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetPDocSchemaEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetPDocSchemaResponse GetPDocSchema(GetPDocSchemaRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetPDocSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetPDocSchemaResponse")]
    System.IAsyncResult BeginGetPDocSchema(GetPDocSchemaRequest request, System.AsyncCallback callback, object asyncState);
    
    GetPDocSchemaResponse EndGetPDocSchema(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetNodes", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetNodesResponse")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetNodesEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetNodesEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveFunctionalityException), Action="http://earchive.gama-system.com/services/IEArchive/GetNodesEArchiveFunctionalityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetNodesEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetNodesEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetNodesResponse GetNodes(GetNodesRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetNodes", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetNodesResponse")]
    System.IAsyncResult BeginGetNodes(GetNodesRequest request, System.AsyncCallback callback, object asyncState);
    
    GetNodesResponse EndGetNodes(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetNodesBelow", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetNodesBelowResponse")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetNodesBelowEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetNodesBelowEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetNodesBelowEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveFunctionalityException), Action="http://earchive.gama-system.com/services/IEArchive/GetNodesBelowEArchiveFunctionalityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetNodesBelowEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetNodesBelowResponse GetNodesBelow(GetNodesBelowRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetNodesBelow", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetNodesBelowResponse")]
    System.IAsyncResult BeginGetNodesBelow(GetNodesBelowRequest request, System.AsyncCallback callback, object asyncState);
    
    GetNodesBelowResponse EndGetNodesBelow(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetNodesSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetNodesSchemaResponse")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetNodesSchemaEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSchemaUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetNodesSchemaEArchiveSchemaUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSchemaUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetNodesSchemaEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetNodesSchemaEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetNodesSchemaEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetNodesSchemaResponse GetNodesSchema(GetNodesSchemaRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetNodesSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetNodesSchemaResponse")]
    System.IAsyncResult BeginGetNodesSchema(GetNodesSchemaRequest request, System.AsyncCallback callback, object asyncState);
    
    GetNodesSchemaResponse EndGetNodesSchema(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/SearchEvents", ReplyAction="http://earchive.gama-system.com/services/IEArchive/SearchEventsResponse")]
    [FaultContract(typeof(EArchiveFunctionalityException), Action="http://earchive.gama-system.com/services/IEArchive/SearchEventsEArchiveFunctionalityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/SearchEventsEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/SearchEventsEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/SearchEventsEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveMetadataException), Action="http://earchive.gama-system.com/services/IEArchive/SearchEventsEArchiveMetadataExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveMetadataException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/SearchEventsEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    SearchEventsResponse SearchEvents(SearchEventsRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/SearchEvents", ReplyAction="http://earchive.gama-system.com/services/IEArchive/SearchEventsResponse")]
    System.IAsyncResult BeginSearchEvents(SearchEventsRequest request, System.AsyncCallback callback, object asyncState);
    
    SearchEventsResponse EndSearchEvents(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetSearchEventsSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetSearchEventsSchemaResponse")]
    [FaultContract(typeof(EArchiveSchemaUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetSearchEventsSchemaEArchiveSchemaUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSchemaUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetSearchEventsSchemaEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetSearchEventsSchemaEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetSearchEventsSchemaEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetSearchEventsSchemaEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetSearchEventsSchemaResponse GetSearchEventsSchema(GetSearchEventsSchemaRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetSearchEventsSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetSearchEventsSchemaResponse")]
    System.IAsyncResult BeginGetSearchEventsSchema(GetSearchEventsSchemaRequest request, System.AsyncCallback callback, object asyncState);
    
    GetSearchEventsSchemaResponse EndGetSearchEventsSchema(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetStatistics", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetStatisticsResponse")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetStatisticsEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveFunctionalityException), Action="http://earchive.gama-system.com/services/IEArchive/GetStatisticsEArchiveFunctionalityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetStatisticsEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetStatisticsEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetStatisticsEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetStatisticsResponse GetStatistics(GetStatisticsRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetStatistics", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetStatisticsResponse")]
    System.IAsyncResult BeginGetStatistics(GetStatisticsRequest request, System.AsyncCallback callback, object asyncState);
    
    GetStatisticsResponse EndGetStatistics(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetStatisticsSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetStatisticsSchemaResponse")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetStatisticsSchemaEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetStatisticsSchemaEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetStatisticsSchemaEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetStatisticsSchemaEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSchemaUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetStatisticsSchemaEArchiveSchemaUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSchemaUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetStatisticsSchemaResponse GetStatisticsSchema(GetStatisticsSchemaRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetStatisticsSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetStatisticsSchemaResponse")]
    System.IAsyncResult BeginGetStatisticsSchema(GetStatisticsSchemaRequest request, System.AsyncCallback callback, object asyncState);
    
    GetStatisticsSchemaResponse EndGetStatisticsSchema(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetPipeline", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetPipelineResponse")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetPipelineEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetPipelineEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveFunctionalityException), Action="http://earchive.gama-system.com/services/IEArchive/GetPipelineEArchiveFunctionalityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveFunctionalityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetPipelineEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetPipelineEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetPipelineResponse GetPipeline(GetPipelineRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetPipeline", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetPipelineResponse")]
    System.IAsyncResult BeginGetPipeline(GetPipelineRequest request, System.AsyncCallback callback, object asyncState);
    
    GetPipelineResponse EndGetPipeline(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetPipelineSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetPipelineSchemaResponse")]
    [FaultContract(typeof(EArchiveSchemaUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetPipelineSchemaEArchiveSchemaUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSchemaUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/GetPipelineSchemaEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveException), Action="http://earchive.gama-system.com/services/IEArchive/GetPipelineSchemaEArchiveExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveStorageUnavailableException), Action="http://earchive.gama-system.com/services/IEArchive/GetPipelineSchemaEArchiveStorageUnavailableExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveStorageUnavailableException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [FaultContract(typeof(EArchiveUnknownException), Action="http://earchive.gama-system.com/services/IEArchive/GetPipelineSchemaEArchiveUnknownExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveUnknownException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    GetPipelineSchemaResponse GetPipelineSchema(GetPipelineSchemaRequest request);
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/GetPipelineSchema", ReplyAction="http://earchive.gama-system.com/services/IEArchive/GetPipelineSchemaResponse")]
    System.IAsyncResult BeginGetPipelineSchema(GetPipelineSchemaRequest request, System.AsyncCallback callback, object asyncState);
    
    GetPipelineSchemaResponse EndGetPipelineSchema(System.IAsyncResult result);
    
    [OperationContract(ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/IsRunning", ReplyAction="http://earchive.gama-system.com/services/IEArchive/IsRunningResponse")]
    [FaultContract(typeof(EArchiveSecurityException), Action="http://earchive.gama-system.com/services/IEArchive/IsRunningEArchiveSecurityExceptionFault", ProtectionLevel=ProtectionLevel.EncryptAndSign, Name="EArchiveSecurityException", Namespace="http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3")]
    [TransactionFlow(TransactionFlowOption.Allowed)]
    bool IsRunning();
    
    [OperationContract(AsyncPattern=true, ProtectionLevel=ProtectionLevel.EncryptAndSign, Action="http://earchive.gama-system.com/services/IEArchive/IsRunning", ReplyAction="http://earchive.gama-system.com/services/IEArchive/IsRunningResponse")]
    System.IAsyncResult BeginIsRunning(System.AsyncCallback callback, object asyncState);
    
    bool EndIsRunning(System.IAsyncResult result);
}
}
