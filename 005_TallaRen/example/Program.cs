/*
 * Calls each operation that EArchiveClient exposes, in an order where each step relies on the ones
 * before it: the GUIDs from the two sends feed the reads, the metadata and the queue calls, and
 * the first node's GUID feeds GetNodesBelow. Only the read of an unknown GUID is guarded, so any
 * other fault ends the program.
 */
using System;
using System.ServiceModel;
using System.Xml;
using GamaSystem.EArchive.ServiceA3;
using TallaRen;

// Archives one document through EArchiveClient and reads it back, then walks the queue, the
// schemas and the archive's state, printing what comes back.
// Usage: TallaRen.Example.exe [service address]
class Program
{
    static void Main(string[] args)
    {
        // With no argument the client targets the local default address.
        var address = args.Length > 0 ? args[0] : "http://127.0.0.1:8721/EArchive.svc";
        // BasicHttpBinding with its defaults: SOAP 1.1 over plain HTTP and no security.
        var client = new EArchiveClient(new BasicHttpBinding(), new EndpointAddress(address));
        var xml = new XmlDocument();
        xml.LoadXml("<Invoice><Number>2026-1</Number><Customer>ACME</Customer></Invoice>");

        Guid guid = client.SendLDoc(xml.DocumentElement);
        Console.WriteLine("SendLDoc: " + guid);
        // The same send through the Begin/End pair with no callback or state; EndSendLDoc blocks
        // until the reply arrives and gives a second GUID.
        Guid second = client.EndSendLDoc(client.BeginSendLDoc(xml.DocumentElement, null, null));
        Console.WriteLine("BeginSendLDoc/EndSendLDoc: " + second);
        // Each read passes false for booSignResult.
        Console.WriteLine("GetLDoc: " + client.GetLDoc(guid, false).OuterXml);
        Console.WriteLine("GetLDocMetadata: " + client.GetLDocMetadata(guid, false).OuterXml);
        Console.WriteLine("GetPDoc: " + client.GetPDoc(guid, false).OuterXml);
        Console.WriteLine("GetPDocMetadata: " + client.GetPDocMetadata(guid, false).OuterXml);
        try
        {
            // A GUID that was never sent; a fault carrying an EArchiveException detail is printed,
            // and any other fault propagates.
            client.GetLDoc(Guid.NewGuid(), false);
        }
        catch (FaultException<EArchiveException> fault)
        {
            Console.WriteLine("GetLDoc of an unknown GUID: EArchiveException: " + fault.Message);
        }

        var metadata = new XmlDocument();
        // The metadata names its target document only through the Guid element inside the XML.
        metadata.LoadXml("<LDocMetadata><Guid>" + guid + "</Guid><Customer>ACME</Customer></LDocMetadata>");
        client.SetLDocMetadata(metadata.DocumentElement);
        var search = new XmlDocument();
        search.LoadXml("<Search><Customer>ACME</Customer></Search>");
        Console.WriteLine("SearchLDocs: " + client.SearchLDocs(search.DocumentElement).OuterXml);
        // LoadXml replaces the document's content, so DocumentElement is now the new Search
        // element.
        search.LoadXml("<Search><Operation>SetLDocMetadata</Operation></Search>");
        Console.WriteLine("SearchEvents: " + client.SearchEvents(search.DocumentElement).OuterXml);

        // Concatenation runs left to right, so guid is queued before second.
        Console.WriteLine("EnqueueLDoc: " + client.EnqueueLDoc(guid) + ", " + client.EnqueueLDoc(second));
        Console.WriteLine("GetLDocQueue: " + client.GetLDocQueue().OuterXml);
        Console.WriteLine("GetLDocQueueStatus: " + client.GetLDocQueueStatus());
        // Removing second leaves guid in the queue for TransferLDocQueue.
        client.DequeueLDoc(second);
        Console.WriteLine("DequeueLDoc, then GetLDocQueue: " + client.GetLDocQueue().OuterXml);
        Console.WriteLine("TransferLDocQueue: " + client.TransferLDocQueue(false).OuterXml);
        // second is queued again and then the whole queue is cleared; the status is read after the
        // clear.
        client.EnqueueLDoc(second);
        client.ClearLDocQueue();
        Console.WriteLine("ClearLDocQueue, then GetLDocQueueStatus: " + client.GetLDocQueueStatus());

        Console.WriteLine("GetSendLDocSchema: " + client.GetSendLDocSchema().OuterXml);
        Console.WriteLine("GetSearchLDocsSchema: " + client.GetSearchLDocsSchema().OuterXml);
        Console.WriteLine("GetSearchEventsSchema: " + client.GetSearchEventsSchema().OuterXml);
        Console.WriteLine("GetLDocSchema: " + client.GetLDocSchema().OuterXml);
        Console.WriteLine("GetSetLDocMetadataSchema: " + client.GetSetLDocMetadataSchema().OuterXml);
        Console.WriteLine("GetPDocSchema: " + client.GetPDocSchema().OuterXml);
        Console.WriteLine("GetLDocQueueSchema: " + client.GetLDocQueueSchema().OuterXml);
        Console.WriteLine("GetTransferLDocQueueSchema: " + client.GetTransferLDocQueueSchema().OuterXml);
        Console.WriteLine("GetNodesSchema: " + client.GetNodesSchema().OuterXml);
        Console.WriteLine("GetStatisticsSchema: " + client.GetStatisticsSchema().OuterXml);
        Console.WriteLine("GetPipelineSchema: " + client.GetPipelineSchema().OuterXml);

        XmlElement nodes = client.GetNodes();
        Console.WriteLine("GetNodes: " + nodes.OuterXml);
        // The element indexer returns the first child of that name, so this takes the Guid of the
        // first Node; a missing element gives a NullReferenceException, and text that is not a
        // GUID gives a FormatException.
        Console.WriteLine("GetNodesBelow: " + client.GetNodesBelow(new Guid(nodes["Node"]["Guid"].InnerText)).OuterXml);
        Console.WriteLine("GetStatistics: " + client.GetStatistics().OuterXml);
        Console.WriteLine("GetPipeline: " + client.GetPipeline().OuterXml);
        Console.WriteLine("IsRunning: " + client.IsRunning());
        // Closes the client's channel once every call has returned.
        client.Close();
    }
}
