using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using Xunit;

// help, dl, dlonly, dlfiles and customrequest, which Program hands to BuiltInCommandSet.
public class BuiltInCommandSetTests : IDisposable
{
    readonly Wrapper wrapper = new Wrapper();

    public void Dispose() => wrapper.Dispose();

    [Fact]
    public void HelpListsEachCommandWithItsParameters()
    {
        wrapper.Run("help");
        Assert.Contains("dlfiles - Downloads stored files by their ids.", wrapper.Output);
        Assert.Contains("    ids - Comma-separated file ids.", wrapper.Output);
        Assert.Contains("customrequest - ", wrapper.Output);
    }

    [Fact]
    public void DlonlyDownloadsAndDlAlsoMarksWithTheNextBatchNumber()
    {
        string folder = Directory.CreateDirectory(Path.Combine(wrapper.Dir, "dl")).FullName;
        Assert.Contains("Dl;OK;pf-1;File/6f1c2b7e-3d4a-4c59-9b1e-2a7d5c8e9f01", wrapper.SignedIn("dlonly", "Prejet", folder));
        Assert.StartsWith("<?xml", File.ReadAllText(Path.Combine(folder, "PF261201101500_pf-1_ID101_000_Faktura.xml")));
        Assert.StartsWith("%PDF", File.ReadAllText(Path.Combine(folder, "PF261201101500_pf-1_ID101_001_racun.pdf")));
        Assert.Contains("\"Status\": \"Prejet\"", wrapper.Run("getdata", "PF_eRacuni"));

        Assert.EndsWith("Data.Modify;OK;pf-1", wrapper.Run("dl", "Prejet", folder));
        string rows = wrapper.Run("getdata", "PF_eRacuni");
        Assert.DoesNotContain("\"Status\": \"Prejet\"", rows);
        Assert.Contains("\"StObdPrevzemaERP\": 42", rows);
        Assert.Contains("PrevzemERP, št. obdelave: 42 (dl)", wrapper.Run("getdata", "PF_eRacuni_WF_Zgod"));
        Assert.EndsWith("Dl;OK;No data for given request!", wrapper.Run("dl", "Prejet", folder));
        Assert.EndsWith("Dl;ERROR; Given destination directory does not exist.", wrapper.Run("dl", "Prejet", folder + "-missing"));
    }

    [Fact]
    public void DlfilesDownloadsTheFilesAndReportsAnUnknownId()
    {
        string response = wrapper.SignedIn("dlfiles", wrapper.Dir, "0b9e8d7c-6a5f-4e3d-8c2b-1a0f9e8d7c6b");
        Assert.EndsWith("Dl;OK;0b9e8d7c-6a5f-4e3d-8c2b-1a0f9e8d7c6b", response);
        Assert.StartsWith("%PDF", File.ReadAllText(Path.Combine(wrapper.Dir, "0b9e8d7c-6a5f-4e3d-8c2b-1a0f9e8d7c6b")));
        Assert.EndsWith("(404) File not found: 11111111-2222-3333-4444-555555555555", wrapper.Run("dlfiles", wrapper.Dir, "11111111-2222-3333-4444-555555555555"));
    }

    [Fact]
    public void CustomrequestSendsOneCallOrABatchAndReportsAFileWithoutMethod()
    {
        string single = wrapper.Write("single.json", "{\"method\":\"Data.Modify\",\"params\":{\"entity\":\"Partnerji\",\"filter\":\"Id = 'p-1'\",\"values\":{\"Naziv\":\"ACME novo\"}}}");
        Assert.Contains("\"count\": 1", wrapper.SignedIn("customrequest", single));
        string batch = wrapper.Write("batch.json", "[{\"method\":\"Data.GetEntityData\",\"params\":{\"entity\":\"Partnerji\",\"filter\":\"Id = 'p-1'\"}}," +
                                                   "{\"method\":\"Data.GetEntityData\",\"params\":{\"entity\":\"IF_eRacuni\",\"filter\":\"Id = 'if-2'\"}}]");
        string response = wrapper.Run("customrequest", batch);
        Assert.Contains("\"Naziv\": \"ACME novo\"", response);
        Assert.Contains("\"Status\": \"Poslan\"", response);
        string wrong = wrapper.Write("wrong.json", "{\"params\":{}}");
        Assert.EndsWith("CustomRequest;ERROR;Given json is not in adequate format! Details: could not retrieve \"method\" parameter.", wrapper.Run("customrequest", wrong));
    }

    [Fact]
    public void CsvResponseWritesEveryColumnWithAndWithoutMarkup()
    {
        const string request = "{\"method\":\"Data.GetEntityData\",\"params\":{\"entity\":\"Partnerji\",\"filter\":\"Id = 'p-1' OR Id = 'p-2'\",\"select\":\"Id, STATUS_DB, Naziv\"}}";
        using (var csv = new Wrapper(new Dictionary<string, string> { { "ResponseType", "csv" } }))
        {
            string marked = csv.SignedIn("customrequest", csv.Write("r.json", request));
            Assert.EndsWith("<headData>Id;STATUS_DB;Naziv;</headData>\n<bodyData>\n<rowData>p-1;;ACME d.o.o.;</rowData>\n<rowData>p-2;NOV;Beta d.d.;</rowData>\n</bodyData>", marked.Replace("\r\n", "\n"));
            Assert.Contains("\"message\": \"Method not found\"", csv.Run("customrequest", csv.Write("e.json", "{\"method\":\"Data.NoSuchMethod\",\"params\":{}}")));
        }
        using (var csv = new Wrapper(new Dictionary<string, string> { { "ResponseType", "csv" }, { "IncludeResponseMarkup", "false" } }))
        {
            string plain = csv.SignedIn("customrequest", csv.Write("r.json", request));
            Assert.EndsWith("Id;STATUS_DB;Naziv;\np-1;;ACME d.o.o.;\np-2;NOV;Beta d.d.;", plain.Replace("\r\n", "\n"));
        }
    }

    [Fact]
    public void AHandledCommandErrorAndAnUnknownFirstArgumentAreReported()
    {
        Assert.EndsWith("Dl;ERROR;Too few arguments provided!", wrapper.SignedIn("dlfiles", wrapper.Dir));
        Assert.EndsWith("Default behavior not implemented, use a valid argument instead!", wrapper.Run("nosuchcommand"));
    }
}
