Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.Xml
Imports Xunit

''' <summary>
''' The form's jobs under the display that the README's test command gives. Load reads the process's
''' command line, so it runs in FormProbe's own process; signing runs here through the form's code,
''' with a certificate that add-signing-cert.sh puts into the user's store.
''' </summary>
Public Class ObraRixTests

    Private Shared ReadOnly BaseDir As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' Computed once, when the class is first used, and shared by all tests.
    ''' </summary>
    Private Shared ReadOnly Signer As X509Certificate2 = FindOrAddSigner()
    ''' <summary>
    ''' The trailing "/" lets Folder &amp; name build paths directly; the form output then shows a
    ''' "\" appended after it.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "obrarix-" & Guid.NewGuid().ToString("N")) & "/"
    ''' <summary>
    ''' Collects "caption|text" from every message box closed during Click.
    ''' </summary>
    Private ReadOnly Boxes As New List(Of String)

    Public Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    ''' <summary>
    ''' Makes two attempts. If no valid certificate with a private key and more than a day left is
    ''' found, it runs the script and searches again. A miss on the second attempt runs the script
    ''' once more and then throws.
    ''' </summary>
    Private Shared Function FindOrAddSigner() As X509Certificate2
        For attempt As Integer = 1 To 2
            Dim store As New X509Store(StoreName.My, StoreLocation.CurrentUser)
            store.Open(OpenFlags.ReadOnly)
            For Each cert As X509Certificate2 In store.Certificates.Find(X509FindType.FindBySubjectName, "ObraRix test signer", True)
                If cert.HasPrivateKey AndAlso cert.NotAfter > Now.AddDays(1) Then Return cert
            Next
            Process.Start("bash", """" & Path.Combine(BaseDir, "..", "..", "..", "add-signing-cert.sh") & """").WaitForExit()
        Next
        Throw New InvalidOperationException("No signing certificate in the user's store")
    End Function

    ''' <summary>
    ''' Starts this test assembly itself, whose Main is FormProbe, so the form's Load sees these
    ''' arguments as the process command line.
    ''' </summary>
    Private Function Probe(arguments As String) As String
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(BaseDir, "ObraRix.Tests.exe") & """ " & arguments) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(info)
            Dim output As String = p.StandardOutput.ReadToEnd()
            Assert.True(p.WaitForExit(60000))
            Return output
        End Using
    End Function

    Private Function NewForm() As FormPodpisovanjeXml
        Dim form As New FormPodpisovanjeXml()
        form.TextBoxMapaZaPodpisat.Text = Folder
        form.TextSerijskaCertifikata.Text = Signer.SerialNumber
        Return form
    End Function

    ''' <summary>
    ''' Writes LF line endings and uses the file name as the ID, so each invoice differs.
    ''' </summary>
    Private Sub WriteInvoice(name As String)
        File.WriteAllText(Folder & name, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf & "<Invoice>" & vbLf & "  <ID>" & name & "</ID>" & vbLf & "</Invoice>" & vbLf)
    End Sub

    ''' <summary>
    ''' PreserveWhitespace keeps the whitespace the digest covered. The check verifies only the
    ''' signature against Signer's key, without building a chain. It also requires the signature to
    ''' carry X509 data in its KeyInfo.
    ''' </summary>
    Private Function Signed(name As String) As Boolean
        Dim doc As New XmlDocument With {.PreserveWhitespace = True}
        doc.Load(Folder & name)
        Dim signatures As XmlNodeList = doc.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)
        If signatures.Count = 0 Then Return False
        Dim check As New SignedXml(doc)
        check.LoadXml(CType(signatures(0), XmlElement))
        Return check.CheckSignature(Signer, True) AndAlso check.KeyInfo.OfType(Of KeyInfoX509Data)().Any()
    End Function

    Private Sub Click(form As FormPodpisovanjeXml, handler As String)
        Dim timer As Windows.Forms.Timer = CloseMessageBoxes(form, AddressOf Boxes.Add)
        ' Invokes the private handler with a null sender; the running timer closes any modal box,
        ' so this call returns.
        GetType(FormPodpisovanjeXml).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {Nothing, EventArgs.Empty})
        timer.Dispose()
    End Sub

    <Fact>
    Public Sub ArgumentsFillFolderAndFileAndDisableSingleFileControls()
        Dim output As String = Probe("""PodpisovanjeXML=True#Mapa=" & Folder & "#Datoteka=IFA1.xml""")
        Assert.Contains("Mapa:" & Folder & "\", output)
        Assert.Contains("Datoteka:IFA1.xml", output)
        Assert.Contains("SingleFileEnabled:False,False,False,False", output)
        ' At least one certificate must be listed.
        Assert.DoesNotContain("Certificates:0", output)
        Assert.Matches("Serial:[0-9A-F]+", output)
    End Sub

    <Fact>
    Public Sub NoArgumentShowsDefaultFolderWithSingleFileControlsEnabled()
        Dim output As String = Probe("")
        Assert.Contains("Mapa:C:\Velbetix.Xp\eRacuni\Izdani_eRacuni\", output)
        Assert.Contains("SingleFileEnabled:True,True,True,True", output)
    End Sub

    <Fact>
    Public Sub OtherArgumentsShowUsageAndEndTheProgram()
        Dim output As String = Probe("other")
        Assert.Contains("MessageBox:Version 1.0|PodpisovanjeXML=True#Mapa=<mapa>#Datoteka=<datoteka>", output)
        ' No "Mapa:" line means Shown never fired, so the program ended before showing the form.
        Assert.DoesNotContain("Mapa:", output)
    End Sub

    <Fact>
    Public Sub SignSignsTheFileOnceAndSavesTheCopyWhenChecked()
        WriteInvoice("IFA1.xml")
        WriteInvoice("IFA2.xml")
        Dim form As FormPodpisovanjeXml = NewForm()
        form.TextBoxDatotekaZaPodpisat.Text = "IFA1.xml"
        Click(form, "SignWithCerButton_Click")
        Assert.True(Signed("IFA1.xml"))
        Click(form, "SignWithCerButton_Click")
        ' On the second click the file is already signed and is counted as 0 of 1 signed.
        Assert.Contains("Podpisovanje XML|Že podpisan dokument " & Folder & "\IFA1.xml ne bo ponovno podpisan.", Boxes)
        Assert.Equal("Podpisovanje XML|Podpisano (0/1).", Boxes.Last())

        form.CheckPodpisanDokumentShranivNovoDatoteko.Checked = True
        ' With the box checked, the signature goes into a new IFA2Podpisan.XML and the source
        ' stays unsigned.
        Assert.True(form.PodpisiXml("IFA2.xml"))
        Assert.True(Signed("IFA2Podpisan.XML"))
        Assert.False(Signed("IFA2.xml"))
    End Sub

    <Fact>
    Public Sub SignAllSignsEveryUnsignedIfaFileAndClosesWhenAllWereSigned()
        WriteInvoice("IFA1.xml")
        WriteInvoice("ifa2.xml")
        WriteInvoice("IFA3Podpisan.xml")
        WriteInvoice("other.xml")
        Dim form As FormPodpisovanjeXml = NewForm()
        Click(form, "ButtonPodpisiVse_Click")
        ' Matching ignores case (ifa2.xml counts) and skips files already named Podpisan and
        ' non-IFA files; 2 of 2 signed means the form closes.
        Assert.Equal({"Podpisovanje XML|Podpisano (2/2)."}, Boxes)
        Assert.True(Signed("IFA1.xml") And Signed("ifa2.xml"))
        Assert.False(Signed("IFA3Podpisan.xml") Or Signed("other.xml"))
        Assert.True(form.IsDisposed)

        WriteInvoice("IFA4.xml")
        form = NewForm()
        Click(form, "ButtonPodpisiVse_Click")
        ' There are three candidates now: IFA1 and ifa2 are already signed, so only IFA4 is
        ' signed, giving 1/3, and the form stays open.
        Assert.Equal("Podpisovanje XML|Podpisano (1/3).", Boxes.Last())
        Assert.False(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub SignAllReportsAMissingFolder()
        Dim form As FormPodpisovanjeXml = NewForm()
        form.TextBoxMapaZaPodpisat.Text = Folder & "missing"
        Click(form, "ButtonPodpisiVse_Click")
        Assert.Equal({"Podpisovanje XML|Mapa " & Folder & "missing\ ne obstoja!"}, Boxes)
    End Sub

    <Fact>
    Public Sub ExitClosesTheForm()
        Dim form As FormPodpisovanjeXml = NewForm()
        Click(form, "ButtonIzhod_Click")
        Assert.True(form.IsDisposed)
    End Sub
End Class
