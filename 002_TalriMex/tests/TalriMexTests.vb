Imports System.IO
Imports System.Threading
Imports Xunit

''' <summary>
''' Runs TalriMex.exe as a user does (its Main kills its own process) against the stand-in of
''' stubs/talrimex on the port that the shipped App.config names.
''' </summary>
Public Class TalriMexTests
    Implements IDisposable

    ''' <summary>
    ''' Trimming a trailing "/" lets NoArgumentPrintsVersionAndFolder find ExeDir in the printed
    ''' output whether or not the printed folder ends with a separator.
    ''' </summary>
    Private ReadOnly ExeDir As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
    ''' <summary>
    ''' A fresh folder name for each test instance, so stored files never carry over between tests;
    ''' it is never created here, which FinesAsyncOpensTheFileAndEndsWithoutLookup relies on when it
    ''' asserts the folder is absent.
    ''' </summary>
    Private ReadOnly Store As String = Path.Combine(Path.GetTempPath(), "talrimex-store-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Stub As Process

    Public Sub New()
        ' Climbs five levels from the build output folder to reach stubs/talrimex/server.py, so
        ' this depends on how deep the output folder sits.
        Dim stubScript As String = Path.GetFullPath(Path.Combine(ExeDir, "..", "..", "..", "..", "..", "stubs", "talrimex", "server.py"))
        ' The script path and the store path are quoted so that spaces in either survive as single
        ' arguments; 8711 must match the port the program is configured to call.
        Stub = Process.Start(New ProcessStartInfo("python3", """" & stubScript & """ 8711 """ & Store & """") With {.UseShellExecute = False})
        ' Polls up to 50 times, 100 ms apart (about 5 seconds), until the server accepts
        ' connections; if it never does, the loop just ends and the tests fail later inside Run.
        For i As Integer = 1 To 50
            Try
                ' Connecting and closing at once is only a readiness check.
                Using c As New Net.Sockets.TcpClient("127.0.0.1", 8711)
                End Using
                Exit For
            Catch ex As Net.Sockets.SocketException
                Thread.Sleep(100)
            End Try
        Next
        ' Clears result files from earlier runs so that Result reads only what this test's run
        ' produced; File.Delete does not throw when the file is absent.
        File.Delete(Path.Combine(ExeDir, "tmpPP.xml"))
        File.Delete(Path.Combine(ExeDir, "tmpPPFin.xml"))
    End Sub

    ''' <summary>
    ''' Waiting for exit frees port 8711 before the next test's constructor starts another server.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Stub.Kill()
        Stub.WaitForExit()
    End Sub

    ''' <summary>
    ''' Output is read to the end before waiting, so a full pipe buffer cannot block the child; the
    ''' test fails if the program runs longer than 60 seconds.
    ''' </summary>
    Private Function Run(arguments As String) As String
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(ExeDir, "TalriMex.exe") & """ " & arguments) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = ExeDir}
        Using p As Process = Process.Start(info)
            Dim output As String = p.StandardOutput.ReadToEnd()
            Assert.True(p.WaitForExit(60000))
            Return output
        End Using
    End Function

    Private Function Result(name As String) As String
        Return File.ReadAllText(Path.Combine(ExeDir, name))
    End Function

    <Fact>
    Public Sub RegisterLookupWritesMatchesUpToMaxRecWithQuotesDoubled()
        ' The whole "#"-joined string is quoted so it reaches the program as one argument; the
        ' expected name shows the apostrophe doubled.
        Run("""Ws=A#naziv=O'Brien#MaxRec=5""")
        Assert.Contains("<PrsData><Popolno_ime>Pekarna O''Brien d.o.o.</Popolno_ime>", Result("tmpPP.xml"))
        ' Two names contain Novak, but with MaxRec=1 only the first is kept.
        Run("""Ws=A#naziv=Novak#MaxRec=1""")
        Dim xml As String = Result("tmpPP.xml")
        Assert.Contains("Kovinarstvo Novak", xml)
        Assert.DoesNotContain("Mizarstvo Novak", xml)
    End Sub

    <Fact>
    Public Sub RegisterLookupWithoutMatchWritesWrappedMessage()
        Run("""Ws=A#naziv=nobody#maticna=1#MaxRec=5""")
        Assert.Contains("<PrsData><Popolno_ime>Ni zadetkov!</Popolno_ime></PrsData></PrsFind>", Result("tmpPP.xml"))
    End Sub

    <Fact>
    Public Sub PartnerLookupWritesPartners()
        Run("""Ws=F#naziv=horvat""")
        Dim xml As String = Result("tmpPPFin.xml")
        Assert.Contains("<PartnerNaziv1>Gradbenik Horvat d.d.</PartnerNaziv1>", xml)
        Assert.DoesNotContain("Kovinarstvo", xml)
    End Sub

    <Fact>
    Public Sub TaxpayerLookupJoinsAccountsWithHashAndEscapesTheName()
        Run("""Ws=I#IskalniNiz=12345678""")
        ' Every account is followed by "#", including the last one.
        Assert.Contains("<TRR>SI56020100012345678#SI56047000000123456#</TRR>", Result("tmpPPFin.xml"))
        Run("""Ws=I#IskalniNiz=99999999""")
        ' Loading as XML shows that "&" was escaped; a raw "&" would make LoadXml throw.
        Dim doc As New Xml.XmlDocument()
        doc.LoadXml(Result("tmpPPFin.xml"))
        Assert.Equal("Gradbenik Horvat & sinovi d.d.", doc.SelectSingleNode("//PartnerNaziv1").InnerText)
        Run("""Ws=I#IskalniNiz=nobody""")
        Assert.Contains("<PartnerNaziv1>Ni zadetkov!</PartnerNaziv1>", Result("tmpPPFin.xml"))
    End Sub

    <Fact>
    Public Sub DpiHandsTheFileToTheServiceOnlyWithTheAccessCode()
        Dim source As String = Path.Combine(Path.GetTempPath(), "dpi-" & Guid.NewGuid().ToString("N") & ".xml")
        File.WriteAllText(source, "<Dpi>1</Dpi>")
        Run("""Ws=DPI#DpiPotInIme=" & source & "#DpiPotInImeHraniKot=wrong.xml#p=other""")
        Assert.False(File.Exists(Path.Combine(Store, "wrong.xml")))
        Run("""Ws=DPI#DpiPotInIme=" & source & "#DpiPotInImeHraniKot=Stored.xml#p=YOUR_ACCESS_CODE""")
        ' Single() also proves that the earlier run with the wrong code stored nothing.
        Assert.Equal("Stored.xml", Path.GetFileName(Directory.GetFiles(Store).Single()))
        Assert.Equal("<Dpi>1</Dpi>", File.ReadAllText(Path.Combine(Store, "Stored.xml")))
    End Sub

    <Fact>
    Public Sub FinesAsyncOpensTheFileAndEndsWithoutLookup()
        Dim source As String = Path.GetTempFileName()
        Run("""Ws=FINESASYNC#DpiPotInIme=" & source & "#p=your_access_code""")
        Assert.False(File.Exists(Path.Combine(ExeDir, "tmpPPFin.xml")))
        Assert.False(Directory.Exists(Store))
    End Sub

    <Fact>
    Public Sub NoArgumentPrintsVersionAndFolder()
        Dim output As String = Run("")
        Assert.Contains("Version 1.0", output)
        Assert.Contains(ExeDir, output)
    End Sub
End Class
