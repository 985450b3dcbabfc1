using System;
using System.IO;
using System.Net;
using System.Reflection;
using System.Threading;
using Xunit;

// The sign-in and data commands, run as a user does against the document server's stand-in.
public class SessionAndDataTests : IDisposable
{
    readonly Wrapper wrapper = new Wrapper();

    public void Dispose() => wrapper.Dispose();

    [Fact]
    public void NoArgumentWritesTheUsage()
    {
        Assert.StartsWith("Argument missing! Available are: authenticate, signout,", wrapper.Run());
    }

    [Fact]
    public void AuthenticateWithConfigCredentialsStoresTheCookieAndASecondRunReusesIt()
    {
        Assert.Contains("Authentication;OK;Session successfully initiated for user 'demo'", wrapper.Run("authenticate"));
        Assert.Contains("\"Name\":\"obnolix.e3.session\"", File.ReadAllText(wrapper.CookieFile));
        Assert.Equal("Authentication;OK;User.Name:Demo User;Organization.Title:Demo d.o.o.", wrapper.Run("authenticate"));
    }

    [Fact]
    public void AuthenticateWritesToTheResponsePathGivenWhichMustExist()
    {
        string given = wrapper.Write("given.txt", "");
        wrapper.Run("authenticate", given);
        Assert.Contains("Authentication;OK;Session successfully initiated", File.ReadAllText(given));
        Assert.Equal("Given file doesn't exists", wrapper.Run("authenticate", Path.Combine(wrapper.Dir, "missing.txt")));
    }

    [Fact]
    public void AuthenticateWithCredentialsInArgumentsChecksThePassword()
    {
        string given = wrapper.Write("given.txt", "");
        wrapper.Run("authenticate", "demo", "wrong", given);
        Assert.Contains("Authentication;ERROR;Invalid username or password.", File.ReadAllText(given));
        Assert.False(File.Exists(wrapper.CookieFile));
        Assert.Contains("Authentication;OK;Session successfully initiated for user 'demo'", wrapper.Run("authenticate", "demo", "demo-pass"));
    }

    [Fact]
    public void DataCommandWithoutSessionReportsNotAuthenticated()
    {
        Assert.Equal("Authentication;ERROR;Not authenticated!", wrapper.Run("getdata", "Partnerji"));
    }

    [Fact]
    public void SignoutEndsTheSessionAndRemovesTheCookie()
    {
        wrapper.Run("authenticate");
        string cookie = File.ReadAllText(wrapper.CookieFile);
        Assert.Equal("Signout;OK;Session successfully terminated", wrapper.Run("signout"));
        Assert.False(File.Exists(wrapper.CookieFile));
        File.WriteAllText(wrapper.CookieFile, cookie);
        Assert.Equal("Authentication;ERROR;Not authenticated!", wrapper.Run("getdata", "Partnerji"));
    }

    [Fact]
    public void VersionReportsTheAssemblyAndTheServersVersion()
    {
        string assembly = AssemblyName.GetAssemblyName(Path.Combine(wrapper.Dir, "Obnolix.ApiWrapper.exe")).Version.ToString();
        Assert.Equal("Version;OK;Current:" + assembly + ";Actual:1.0.0.30", wrapper.Run("version"));
    }

    [Fact]
    public void GetdataWritesTheRowsAndRejectsAnotherFormat()
    {
        string response = wrapper.SignedIn("getdata", "Partnerji", "full");
        Assert.Contains("Data.GetData;OK;Partnerji", response);
        Assert.Contains("\"Naziv\": \"Beta d.d.\"", response);
        Assert.EndsWith("Data.GetData;ERROR;Invalid GetEntityData API format type!", wrapper.Run("getdata", "Partnerji", "xml"));
    }

    [Fact]
    public void FileUploadsAndWithStackRecordsTheUpload()
    {
        string path = wrapper.Write("scan.txt", "scanned");
        string response = wrapper.SignedIn("file", path, "stack[k1,erp]");
        string id = response.Substring(response.IndexOf("UploadFile;OK;", StringComparison.Ordinal) + 14, 36);
        Assert.Equal("scanned", new WebClient().DownloadString(wrapper.Url("File/" + id)));
        string rows = wrapper.Run("getdata", "OTH_UploadDownloadExternalFiles");
        Assert.Contains("\"FileLocation\": \"File/" + id + "\"", rows);
        Assert.Contains("\"Source\": \"erp\"", rows);
        Assert.EndsWith("File;ERROR;Parameter \"stack\" not in valid format.", wrapper.Run("file", path, "stack"));
    }

    [Fact]
    public void DatacreateCreatesTheRowFromTheKvFile()
    {
        string kv = wrapper.Write("kv.txt", "\"Naziv\":\"Novi partner\",\"STATUS_DB\":\"NOV\"");
        Assert.Contains("IFCreate;OK;", wrapper.SignedIn("datacreate", "Partnerji", kv));
        Assert.Contains("\"Naziv\": \"Novi partner\"", wrapper.Run("getdata", "Partnerji"));
    }

    [Fact]
    public void OpenStartsTheBrowserWithThePageAndASessionTransferNonce()
    {
        wrapper.SignedIn("open", "#/Data/IF_eRacuni");
        string log = Path.Combine(wrapper.Dir, "urls.txt");
        for (int i = 0; i < 50 && !File.Exists(log); i++)
            Thread.Sleep(100);
        Assert.Matches(@"^http://127\.0\.0\.1:\d+/obnolix/#/Data/IF_eRacuni\?session-transfer-nonce=[0-9a-f]{32}\s*$", File.ReadAllText(log));
    }

    [Fact]
    public void TolocaldbExportsTheUnmarkedRowsOnceAndMarksThem()
    {
        string response = wrapper.SignedIn("tolocaldb", "Partnerji", "sql");
        Assert.Contains("INSERT INTO Partnerji (Id, Naziv, STATUS_DB) VALUES ('p-1', 'ACME d.o.o.', NULL);", response);
        Assert.Contains("VALUES ('p-2', 'Beta d.d.', 'NOV');", response);
        Assert.DoesNotContain("Gama", response);
        Assert.Contains("Data.GetTableData;OK;No data for given request!", wrapper.Run("tolocaldb", "Partnerji", "sql"));
    }

    [Fact]
    public void IerNiokListsRejectedFailedAndStatuslessInvoices()
    {
        Assert.EndsWith("IFStatus;Zavrnjen;if-1\r\nIFStatus;;if-3\r\nIFStatus;Napaka pri pošiljanju;if-4", wrapper.SignedIn("ier_niok"));
    }

    [Fact]
    public void AddtologAppendsAndConsolePrints()
    {
        string first = wrapper.SignedIn("getdata", "Partnerji");
        Assert.Equal(first + "\r\n\r\n" + first, wrapper.Append("getdata", "Partnerji", "addtolog"));
        wrapper.Run("version", "console");
        Assert.Contains("Version;OK;Current:", wrapper.Output);
    }
}
