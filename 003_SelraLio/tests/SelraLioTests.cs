/*
 * End-to-end tests of SelraLio.exe. xUnit builds a new instance for each test, and its constructor
 * copies the program, NLog.dll and NLog.config into a private temp folder, starts both Python
 * servers with their state kept in that folder, and writes a config aimed at the exchange server.
 * A test runs the program with a connection string and a number, then checks rows through Query
 * and the files left in the queue folder. Dispose stops both servers.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Xunit;

// Runs SelraLio.exe as a user does against the exchange service's and SQL Server's stand-ins, each
// started here on a free port, and reads their state afterwards.
public class SelraLioTests : IDisposable
{
    static readonly string Stubs = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs"));
    readonly string dir = Path.Combine(Path.GetTempPath(), "selralio-" + Guid.NewGuid().ToString("N"));
    readonly string queue;
    readonly string connString;
    readonly List<Process> stubs = new List<Process>();

    public SelraLioTests()
    {
        Directory.CreateDirectory(dir);
        foreach (string file in new[] { "SelraLio.exe", "NLog.dll", "NLog.config" })
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, file), Path.Combine(dir, file));
        // Both servers start before the config and the connection string are built, because those
        // need the ports that Start returns.
        int exchange = Start("exchange", Path.Combine(dir, "queue")), sql = Start("sqlserver", Path.Combine(dir, "SelraLio.db"));
        // The queue subfolder that the download tests count and check.
        queue = Path.Combine(dir, "queue", "S100");
        // "Server=host,port" is SqlClient's form for giving a port; with Pooling=false each Query
        // opens and closes a real connection.
        connString = "Server=127.0.0.1," + sql + ";Database=SelraLio;User Id=sa;Password=x;Encrypt=false;Pooling=false";
        // url and uploadUrl share the exchange port; the unreachable-service test rewrites only
        // uploadUrl's port.
        File.WriteAllText(Path.Combine(dir, "SelraLio.exe.config"), "<?xml version=\"1.0\"?><configuration><appSettings>" +
            $"<add key=\"url\" value=\"http://127.0.0.1:{exchange}/Service.ashx\" /><add key=\"uploadUrl\" value=\"http://127.0.0.1:{exchange}/Upload.ashx\" />" +
            "</appSettings></configuration>");
    }

    int Start(string stub, string state)
    {
        var listener = new TcpListener(IPAddress.Loopback, 0);
        listener.Start();
        int port = ((IPEndPoint)listener.LocalEndpoint).Port;
        listener.Stop();
        stubs.Add(Process.Start(new ProcessStartInfo("python3", $"\"{Path.Combine(Stubs, stub, "server.py")}\" {port} \"{state}\"") { UseShellExecute = false }));
        for (int i = 0; i < 50; i++)
        {
            try { using (new TcpClient("127.0.0.1", port)) break; }
            catch (SocketException) { Thread.Sleep(100); }
        }
        return port;
    }

    public void Dispose()
    {
        foreach (var stub in stubs)
        {
            stub.Kill();
            stub.WaitForExit();
        }
    }

    /// <summary>
    /// Only standard output is captured; it is read to the end before the wait, so the child cannot
    /// stall on a full pipe.
    /// </summary>
    string Run(params string[] args)
    {
        var info = new ProcessStartInfo("mono", "\"" + Path.Combine(dir, "SelraLio.exe") + "\" " + string.Join(" ", args.Select(a => "\"" + a + "\"")))
        {
            UseShellExecute = false, RedirectStandardOutput = true, WorkingDirectory = dir,
        };
        using (var process = Process.Start(info))
        {
            string output = process.StandardOutput.ReadToEnd();
            Assert.True(process.WaitForExit(120000));
            return output;
        }
    }

    /// <summary>
    /// Runs any statement and returns every row as an object array; UPDATE and DROP give an empty
    /// list.
    /// </summary>
    List<object[]> Query(string sql)
    {
        using (var connection = new SqlConnection(connString))
        using (var command = new SqlCommand(sql, connection))
        {
            connection.Open();
            using (var reader = command.ExecuteReader())
            {
                var rows = new List<object[]>();
                while (reader.Read())
                {
                    var row = new object[reader.FieldCount];
                    // SQL NULL arrives as DBNull.Value.
                    reader.GetValues(row);
                    rows.Add(row);
                }
                return rows;
            }
        }
    }

    [Fact]
    public void UploadSendsTheUsersRowsOldestFirstWithTheirScanAndDeletesThoseAnsweredOk()
    {
        Run(connString, "7");
        // After the run with 7, only the rows with Zaporedje 13 and 14 remain, read as long
        // values.
        Assert.Equal(new long[] { 13, 14 }, Query("SELECT Zaporedje FROM terPrejetiRacuniIzmenjava ORDER BY Zaporedje").Select(r => (long)r[0]));
        var stored = Query("SELECT strXML, Posnetek FROM terPrejetiRacuniXml ORDER BY Id");
        // The third and fourth stored rows by Id carry the uploaded XML; the fourth has no scan,
        // so its Posnetek is DBNull.
        Assert.Equal("<Invoice><ID>L-11</ID><Partner>Čebelarstvo Žnidar</Partner></Invoice>", stored[2][0]);
        Assert.Equal("%PDF-1.4\n% L-11\n", System.Text.Encoding.ASCII.GetString((byte[])stored[2][1]));
        Assert.Equal("<Invoice><ID>L-12</ID></Invoice>", stored[3][0]);
        Assert.Equal(DBNull.Value, stored[3][1]);
    }

    [Fact]
    public void UploadKeepsARowThatTheServiceDoesNotAnswerOk()
    {
        Query("UPDATE tfsNastavitev SET StrankaID = ''");
        string output = Run(connString, "7");
        Assert.Contains("Something went wrong, not marking as transferred. Actual response: ERROR: the post holds no xml or StrankaID", output);
        // No row is deleted: all four stay.
        Assert.Equal(4, Query("SELECT Zaporedje FROM terPrejetiRacuniIzmenjava").Count);
    }

    [Fact]
    public void UploadServiceUnreachableKeepsTheRowsAndStillDownloads()
    {
        string config = Path.Combine(dir, "SelraLio.exe.config");
        var listener = new TcpListener(IPAddress.Loopback, 0);
        listener.Start();
        int closed = ((IPEndPoint)listener.LocalEndpoint).Port;
        listener.Stop();
        // The pattern matches only the digits before /Upload, e.g. :5123/Upload.ashx becomes the
        // closed port, while url keeps the live one.
        File.WriteAllText(config, System.Text.RegularExpressions.Regex.Replace(File.ReadAllText(config), @"\d+/Upload", closed + "/Upload"));
        // The download still finishes while the upload service cannot be reached.
        Assert.Contains("FOR FINISHED; download finished...", Run(connString, "7"));
        Assert.Equal(4, Query("SELECT Zaporedje FROM terPrejetiRacuniIzmenjava").Count);
    }

    [Fact]
    public void DownloadStoresEachQueuedInvoiceAndDeletesItOnTheServiceOnceStored()
    {
        string output = Run(connString, "9");
        Assert.Contains("FOR FINISHED; download finished...", output);
        Assert.Contains("FOR FINISHED; download finished...", File.ReadAllText(Path.Combine(dir, "SelraLio.log")));
        var stored = Query("SELECT strXML, Posnetek FROM terPrejetiRacuniXml ORDER BY Id");
        // Two queued invoices are stored; ordered by Id, the first is X-1 together with its PDF
        // scan.
        Assert.Equal(2, stored.Count);
        Assert.Equal("<Invoice><ID>X-1</ID><Supplier>Dobavitelj d.o.o.</Supplier></Invoice>", stored[0][0]);
        Assert.Equal("%PDF-1.4\n% X-1\n", System.Text.Encoding.ASCII.GetString((byte[])stored[0][1]));
        // Each invoice is deleted on the service once stored, which leaves the queue folder empty.
        Assert.Empty(Directory.GetFiles(queue));
    }

    [Fact]
    public void DownloadLeavesAnInvoiceQueuedWhenStoringFails()
    {
        // Without the table storing fails, and both queued files must remain.
        Query("DROP TABLE terPrejetiRacuniXml");
        Run(connString, "9");
        Assert.True(File.Exists(Path.Combine(queue, "1.xml")));
        Assert.True(File.Exists(Path.Combine(queue, "2.xml")));
    }

    [Fact]
    public void WrongArgumentsReportTheMessageAndCallNothing()
    {
        // One argument alone, and a connection string that cannot work, both give the same
        // message.
        Assert.Contains("Manjka parameter connection string ali UporabnikID.", Run(connString));
        Assert.Contains("Manjka parameter connection string ali UporabnikID.", Run("Server=x", "7"));
        // Nothing changed: four rows and four queued files remain.
        Assert.Equal(4, Query("SELECT Zaporedje FROM terPrejetiRacuniIzmenjava").Count);
        Assert.Equal(4, Directory.GetFiles(queue).Length);
    }
}
