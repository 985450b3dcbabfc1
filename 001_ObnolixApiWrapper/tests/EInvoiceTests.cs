using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text.RegularExpressions;
using System.Threading;
using Xunit;

// ieracun, ieracuncustom and perxmltodb against the stand-in, on the UBL invoice of its seed.
public class EInvoiceTests : IDisposable
{
    static readonly string Invoice = Path.Combine(Wrapper.Stubs, "obnolix", "data", "files", "6f1c2b7e-3d4a-4c59-9b1e-2a7d5c8e9f01", "invoice.xml");
    readonly Wrapper wrapper = new Wrapper(new Dictionary<string, string> { { "AttachmentListPath", "priloge.txt" } });

    public void Dispose() => wrapper.Dispose();

    static string Created(string response) => Regex.Match(response, "IFCreate;OK;([0-9a-f-]{36})").Groups[1].Value;

    string Rows(string entity) => wrapper.Run("getdata", entity).Replace("\r\n", "\n");

    [Fact]
    public void IeracunUploadsCreatesParsesAndChecksTheSignature()
    {
        string response = wrapper.SignedIn("ieracun", Invoice);
        string id = Created(response);
        Assert.Matches("UploadXML;OK;File/[0-9a-f-]{36}\r\nIFCreate;OK;" + id + "\r\nIFParse;OK;" + id +
                       "\r\nIFParseChild;OK;IF_eRacuni_Postavke;2\r\nSignatureCheck;OK;NOTSIGNED;" + id + "$", response);
        string rows = Rows("IF_eRacuni");
        Assert.Contains("\"Status\": \"Nov\"", rows);
        Assert.Contains("\"StevilkaRacuna\": \"E-1\"", rows);
        Assert.Contains("\"Naziv\": \"Zvezek\"", wrapper.Run("getdata", "IF_eRacuni_Postavke"));
    }

    [Fact]
    public void IeracunMergesTheKvFileAndNumbersTheScansConvertingTheMarkedOne()
    {
        string kv = wrapper.Write("kv.txt", "\"Opomba\":\"iz KV\"");
        string scans = wrapper.Write("a.pdf", "pdf") + "," + wrapper.Write("b.docx", "docx") + "!c";
        string response = wrapper.SignedIn("ieracun", Invoice, "V#" + kv, "S#" + scans, "E#IF_eRacuni", "F#Racun");
        Assert.Equal(2, Regex.Matches(response, "IFPrilogeCreate;OK;").Count);
        Assert.Contains("SignatureCheck;OK;", response);
        Assert.Contains("\"Opomba\": \"iz KV\"", Rows("IF_eRacuni"));
        string attachments = Rows("IF_eRacuni_Priloge");
        Assert.Matches("\"Zap_st\": 1,\n\\s*\"Naziv_priloge\": \"a.pdf\"", attachments);
        Assert.Matches("\"Zap_st\": 2,\n\\s*\"Naziv_priloge\": \"b.pdf\"", attachments);
        string pdf = Regex.Match(attachments, "\"b.pdf\",\n.*\n\\s*\"MestoPriloge\": \"File/([0-9a-f-]{36})").Groups[1].Value;
        Assert.StartsWith("%PDF", new WebClient().DownloadString(wrapper.Url("File/" + pdf)));
    }

    [Fact]
    public void IeracunReadsTheAttachmentListForABareScanArgumentAndReportsAMissingKvFileOrAFailedConversion()
    {
        wrapper.Write("priloge.txt", wrapper.Write("c.pdf", "pdf"));
        string id = Created(wrapper.SignedIn("ieracun", Invoice, "S#", "F#customInvoice"));
        Assert.Contains("\"Status\": \"Ni eračun\"", Rows("IF_eRacuni"));
        Assert.Contains("\"Naziv_priloge\": \"c.pdf\"", Rows("IF_eRacuni_Priloge"));
        Assert.EndsWith("Given file doesn't exists", wrapper.Run("ieracun", Invoice, "V#" + Path.Combine(wrapper.Dir, "missing.txt")));
        Assert.Contains("File;ERROR;Internal error occured during conversion to pdf.", wrapper.Run("ieracun", Invoice, "S#" + wrapper.Write("empty.docx", "") + "!c"));
    }

    [Fact]
    public void AutosendSignsAnUnsignedInvoiceAndSendsASignedOneMarkingIt()
    {
        string response = wrapper.SignedIn("ieracun", Invoice, "autosend", "open");
        string id = Created(response);
        Assert.Contains("SignatureCheck;OK;NOTSIGNED;" + id + "\r\nSignature;OK;\r\nSend;OK;" + id, response);
        string rows = Rows("IF_eRacuni");
        Assert.Contains("\"Status\": \"Pripravljen\"", rows);
        Assert.Contains("\"Poslano\": ", rows);
        string log = Path.Combine(wrapper.Dir, "urls.txt");
        for (int i = 0; i < 50 && !File.Exists(log); i++)
            Thread.Sleep(100);
        Assert.Contains("/obnolix/#/Data/IF_eRacuni?id=" + id + "&session-transfer-nonce=", File.ReadAllText(log));

        string file = Regex.Match(response, "UploadXML;OK;File/([0-9a-f-]{36})").Groups[1].Value;
        string signed = wrapper.Write("signed.xml", new WebClient().DownloadString(wrapper.Url("File/" + file)));
        response = wrapper.Run("ieracun", signed, "autosend");
        id = Created(response);
        Assert.Contains("SignatureCheck;OK;SIGNED;" + id + "\r\nShemaCheck;OK;XSDVALID;" + id + "\r\nSend;OK;" + id, response);
        Assert.DoesNotContain("Signature;OK;", response);
        Assert.Contains("\"JePodpisan\": true", Rows("IF_eRacuni"));
    }

    [Fact]
    public void IeracuncustomWritesThePlainCreationResult()
    {
        string response = wrapper.SignedIn("ieracuncustom", Invoice);
        Assert.Contains("\"Status\": \"Nov\"", response);
        Assert.Contains("\"IzvorPrejema\": \"DAW-ERP\"", response);
        Assert.DoesNotContain("UploadXML", response);
    }

    [Fact]
    public void PerxmltodbImportsParsesAndMarksEachInvoiceOnce()
    {
        string response = wrapper.SignedIn("perxmltodb", "Prejet", wrapper.Dir, wrapper.Dir);
        Assert.Contains("Perxmltodb;OK;UJPnetInvoiceImporter\r\nXmlParse;OK;File/6f1c2b7e-3d4a-4c59-9b1e-2a7d5c8e9f01\r\nData.Modify;OK;pf-1", response);
        Assert.Equal(2, Regex.Matches(response, "Data.Modify;OK;").Count);
        string rows = wrapper.Run("getdata", "PF_eRacuni");
        Assert.DoesNotContain("\"Status\": \"Prejet\"", rows);
        Assert.Equal(3, Regex.Matches(rows, "\"Status\": \"Prevzet-ERP\"").Count);
        Assert.Equal(2, Regex.Matches(wrapper.Run("getdata", "PF_eRacuni_WF_Zgod"), "št. obdelave: 42 \\(perxmltodb\\)").Count);
        Assert.EndsWith("Perxmltodb;OK;No data for given request!", wrapper.Run("perxmltodb", "Prejet", wrapper.Dir, wrapper.Dir));
    }
}
