/*
 * Integration tests for EArchiveClient. The constructor launches a Python server script on a fixed
 * local port, polls until it accepts TCP connections, then builds a BasicHttpBinding client
 * against its EArchive.svc URL. Dispose aborts the client and kills the server, so every test gets
 * a fresh process and empty archive. Each test builds request elements with the Xml helper, calls
 * client operations, and checks the returned GUIDs or XML.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net.Sockets;
using System.ServiceModel;
using System.Threading;
using System.Xml;
using earchive.melrerio.com.services;
using GamaSystem.EArchive.ServiceA3;
using TallaRen;
using Xunit;

// Each test runs EArchiveClient against its own stubs/earchive stand-in, started and stopped here.
public class EArchiveClientTests : IDisposable
{
    /// <summary>
    /// Passed to the script as its only argument and built into the endpoint URL, so both sides
    /// must agree on it.
    /// </summary>
    const int Port = 8723;
    readonly Process stub;
    readonly EArchiveClient client;

    public EArchiveClientTests()
    {
        // Walks five directories up from the test output directory, so the script path depends on
        // the build output layout.
        var script = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/earchive/server.py"));
        // The script path is wrapped in quotes so a path with spaces stays one argument.
        stub = Process.Start(new ProcessStartInfo("python3", "\"" + script + "\" " + Port) { UseShellExecute = false });
        // Polls at most 50 times with 100 ms sleeps, about five seconds; if the port never opens
        // the loop just ends and the constructor carries on.
        for (int i = 0; i < 50; i++)
        {
            // A successful connect means the server is listening; the using disposes the probe
            // connection before break leaves the loop.
            try { using (new TcpClient("127.0.0.1", Port)) break; }
            catch (SocketException) { Thread.Sleep(100); }
        }
        client = new EArchiveClient(new BasicHttpBinding(), new EndpointAddress("http://127.0.0.1:" + Port + "/EArchive.svc"));
    }

    public void Dispose()
    {
        // Abort rather than Close, so teardown neither waits on nor throws from a faulted channel.
        client.Abort();
        stub.Kill();
        // Waiting for exit lets the port be released before the next test's constructor starts a
        // new server.
        stub.WaitForExit();
    }

    /// <summary>
    /// Parses the text into a new XmlDocument and returns its root element; malformed text throws
    /// XmlException.
    /// </summary>
    static XmlElement Xml(string text)
    {
        var doc = new XmlDocument();
        doc.LoadXml(text);
        return doc.DocumentElement;
    }

    [Fact]
    public void SendLDocArchivesSyncAndThroughBeginEnd()
    {
        Guid sync = client.SendLDoc(Xml("<Invoice><Number>1</Number></Invoice>"));
        // Begin with no callback or state, then End waits for and returns the same kind of GUID as
        // the synchronous call.
        Guid async = client.EndSendLDoc(client.BeginSendLDoc(Xml("<Invoice><Number>2</Number></Invoice>"), null, null));
        Assert.NotEqual(Guid.Empty, sync);
        Assert.NotEqual(sync, async);
        Assert.Equal("2", client.GetLDoc(async, false)["Number"].InnerText);
    }

    [Fact]
    public void ReadsTheDocumentBackWithMetadataAndFaultsOnAnUnknownGuid()
    {
        Guid guid = client.SendLDoc(Xml("<Invoice><Number>7</Number></Invoice>"));
        Assert.Equal("<Invoice><Number>7</Number></Invoice>", client.GetLDoc(guid, true).OuterXml);
        Assert.Equal("<Invoice><Number>7</Number></Invoice>", client.GetPDoc(guid, false).OuterXml);
        Assert.Equal(guid.ToString(), client.GetLDocMetadata(guid, false)["Guid"].InnerText);
        Assert.Equal(guid.ToString(), client.GetPDocMetadata(guid, false)["Guid"].InnerText);
        // A freshly generated GUID was never sent, so the server answers with a typed
        // EArchiveException fault.
        Assert.Throws<FaultException<EArchiveException>>(() => client.GetLDocMetadata(Guid.NewGuid(), false));
    }

    [Fact]
    public void SetLDocMetadataMakesTheDocumentFoundBySearchAndLogsTheEvent()
    {
        Guid acme = client.SendLDoc(Xml("<Invoice/>"));
        // A second, untagged document makes the single search hit meaningful.
        client.SendLDoc(Xml("<Invoice/>"));
        client.SetLDocMetadata(Xml("<LDocMetadata><Guid>" + acme + "</Guid><Customer>ACME</Customer></LDocMetadata>"));
        Assert.Equal("ACME", client.GetLDocMetadata(acme, false)["Customer"].InnerText);
        XmlElement found = client.SearchLDocs(Xml("<Search><Customer>ACME</Customer></Search>"));
        Assert.Equal(1, found.ChildNodes.Count);
        Assert.Equal(acme.ToString(), found["LDoc"]["Guid"].InnerText);
        XmlElement events = client.SearchEvents(Xml("<Search><Operation>SetLDocMetadata</Operation></Search>"));
        Assert.Equal(acme.ToString(), events["Event"]["Guid"].InnerText);
    }

    [Fact]
    public void QueueIsFilledReadDequeuedTransferredAndCleared()
    {
        Guid first = client.SendLDoc(Xml("<A/>")), second = client.SendLDoc(Xml("<B/>"));
        // Sending alone does not enqueue anything.
        Assert.Equal(QueueStatus.Empty, client.GetLDocQueueStatus());
        Assert.True(client.EnqueueLDoc(first) && client.EnqueueLDoc(second));
        Assert.Equal(QueueStatus.Ready, client.GetLDocQueueStatus());
        Assert.Equal(2, client.GetLDocQueue().ChildNodes.Count);
        client.DequeueLDoc(first);
        // With first dequeued, the transfer returns only second, carrying its <B/> body inside the
        // LDoc element, and empties the queue.
        XmlElement moved = client.TransferLDocQueue(false);
        Assert.Equal(second.ToString(), moved["LDoc"]["Guid"].InnerText);
        Assert.NotNull(moved["LDoc"]["B"]);
        Assert.Equal(QueueStatus.Empty, client.GetLDocQueueStatus());
        client.EnqueueLDoc(first);
        // Clearing removes the entry that was just re-enqueued, leaving zero children.
        client.ClearLDocQueue();
        Assert.Equal(0, client.GetLDocQueue().ChildNodes.Count);
    }

    [Fact]
    public void EverySchemaOperationGivesAnXmlSchema()
    {
        XmlElement[] schemas =
        {
            client.GetSendLDocSchema(), client.GetSearchLDocsSchema(), client.GetSearchEventsSchema(),
            client.GetLDocSchema(), client.GetSetLDocMetadataSchema(), client.GetPDocSchema(),
            client.GetLDocQueueSchema(), client.GetTransferLDocQueueSchema(), client.GetNodesSchema(),
            client.GetStatisticsSchema(), client.GetPipelineSchema(),
        };
        foreach (XmlElement schema in schemas)
        {
            Assert.Equal("schema", schema.LocalName);
            Assert.Equal("http://www.w3.org/2001/XMLSchema", schema.NamespaceURI);
        }
    }

    [Fact]
    public void ReportsNodesStatisticsPipelineAndRunning()
    {
        Guid guid = client.SendLDoc(Xml("<Invoice/>"));
        // The first Node's Guid serves as the root passed to GetNodesBelow.
        Guid root = new Guid(client.GetNodes()["Node"]["Guid"].InnerText);
        Assert.Equal(guid.ToString(), client.GetNodesBelow(root)["LDoc"]["Guid"].InnerText);
        Assert.Equal("Statistics", client.GetStatistics().LocalName);
        Assert.Equal("Pipeline", client.GetPipeline().LocalName);
        Assert.True(client.IsRunning());
    }
}
