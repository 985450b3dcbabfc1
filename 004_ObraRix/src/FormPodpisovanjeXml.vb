' Signs XML files with an enveloped XML digital signature, using a certificate from the current
' user's Personal store. On load the form reads the command line with GetPart:
' "PodpisovanjeXML=True#Mapa=...#Datoteka=..." disables the single-file controls and fills the
' folder and file boxes, no arguments leaves everything editable, and anything else shows the
' syntax and kills the process. It then lists the usable certificates and selects the first, which
' copies its serial number into TextSerijskaCertifikata. Both signing buttons call PodpisiXml,
' which reads that serial and the folder box, so the folder must end with a backslash (FixPath)
' before each call.
Imports System.Windows.Forms

Public Class FormPodpisovanjeXml

    Private Sub FormPodpisovanjeXml_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim argCmd As String
        ' Command() returns everything after the program name as one string, so an empty string
        ' means the form was started without arguments.
        If Command().Length > 0 Then
            argCmd = Command().ToString()

            ' The inner GetPart takes the text after the key and the outer one cuts it at the next
            ' "#": "PodpisovanjeXML=True#Mapa=D:\x#Datoteka=a.xml" gives "True". Split uses text
            ' comparison, so the key itself is matched without regard to case.
            If GetPart(GetPart(argCmd, "PodpisovanjeXML=", 2), "#", 1).Trim() = "True" Then
                ' In this mode only ButtonPodpisiVse can sign, because the single-file button is
                ' disabled, while the folder browse button stays enabled.
                TextBoxDatotekaZaPodpisat.Enabled = False
                ButtonPrebrskajFile.Enabled = False
                SignWithCerButton.Enabled = False
                CheckPodpisanDokumentShranivNovoDatoteko.Enabled = False
                TextBoxMapaZaPodpisat.Text = GetPart(GetPart(argCmd, "Mapa=", 2), "#", 1).Trim()
                TextBoxDatotekaZaPodpisat.Text = GetPart(GetPart(argCmd, "Datoteka=", 2), "#", 1).Trim()
                ' Fnz replaces Nothing, DBNull or "", so a missing Mapa gets the default folder.
                TextBoxMapaZaPodpisat.Text = FixPath(Fnz(TextBoxMapaZaPodpisat.Text, "C:\Velbetix.Xp\eRacuni\Izdani_eRacuni\"))
                TextBoxDatotekaZaPodpisat.Text = Fnz(TextBoxDatotekaZaPodpisat.Text, "")
            Else
                ' With "Še kaj druga=True" nothing is set here, so the controls keep their
                ' designer values.
                If GetPart(GetPart(argCmd, "Še kaj druga=", 2), "#", 1).Trim() = "True" Then

                Else
                    ' Any other argument shows the expected syntax and ends the process at once
                    ' with Kill, so none of the remaining load steps run.
                    MsgBox("PodpisovanjeXML=True#Mapa=<mapa>#Datoteka=<datoteka>", MsgBoxStyle.OkOnly, "Version 1.0")
                    Process.GetCurrentProcess().Kill()
                End If
            End If
        Else
            TextBoxDatotekaZaPodpisat.Enabled = True
            ButtonPrebrskajFile.Enabled = True
            TextBoxMapaZaPodpisat.Text = "C:\Velbetix.Xp\eRacuni\Izdani_eRacuni\"
            TextBoxDatotekaZaPodpisat.Text = ""
            CheckPodpisanDokumentShranivNovoDatoteko.Enabled = True
        End If

        'Izpolnjevanje dropdowna Vsi certifikati iz trgovine MY (Personal)
        CheckPodpisanDokumentShranivNovoDatoteko.Checked = False
        ' Cleared so that, when no certificate qualifies, PodpisiXml has no serial to search for.
        TextSerijskaCertifikata.Text = ""

        Dim argStoreMY As New Security.Cryptography.X509Certificates.X509Store( _
            Security.Cryptography.X509Certificates.StoreName.My, _
            Security.Cryptography.X509Certificates.StoreLocation.CurrentUser)

        argStoreMY.Open(Security.Cryptography.X509Certificates.OpenFlags.ReadOnly)
        Dim argCert As Security.Cryptography.X509Certificates.X509Certificate2

        For Each argCert In argStoreMY.Certificates
            ' A certificate is listed only while Now lies between NotBefore and NotAfter and
            ' TestirajCerifikat can find it again and read its key. The row columns are issuer,
            ' serial and expiry, and column 1 is the one copied by the selection handler.
            If argCert.NotAfter >= Now() And argCert.NotBefore <= Now() And TestirajCerifikat(argCert.SerialNumber) Then
                Dim row() As String = {argCert.Issuer, argCert.SerialNumber, argCert.NotAfter}
                ListViewVsiCertifikati.Items.Add(New ListViewItem(row))
            End If
        Next
        argStoreMY.Close()

        If (ListViewVsiCertifikati.Items.Count > 0) Then
            ListViewVsiCertifikati.Items(0).Selected = True
            ' Called directly so that TextSerijskaCertifikata holds the first certificate's serial
            ' as soon as loading ends.
            ListViewVsiCertifikati_SelectedIndexChanged(sender, e)
        End If
        ButtonIzhod.Select()
    End Sub
    ''' <summary>
    ''' SelectedItems(0) throws when no item is selected, and the empty catch then keeps the serial
    ''' that was last shown.
    ''' </summary>
    Private Sub ListViewVsiCertifikati_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListViewVsiCertifikati.SelectedIndexChanged
        Try
            TextSerijskaCertifikata.Text = ListViewVsiCertifikati.SelectedItems(0).SubItems(1).Text
        Catch ex As Exception
            'Implicitno pusti izbrano prvo vrednost dropdown liste!
        End Try
    End Sub

    Private Sub SignWithCerButton_Click(sender As Object, e As EventArgs) Handles SignWithCerButton.Click

        ' As for the batch, PodpisiXml joins the folder directly to the file name.
        TextBoxMapaZaPodpisat.Text = FixPath(TextBoxMapaZaPodpisat.Text)
        ' When this fails, PodpisiXml has already shown its own message, so only the 0/1 count is
        ' added here.
        If PodpisiXml(TextBoxDatotekaZaPodpisat.Text) Then
            MsgBox("Podpisano (1/1).", MsgBoxStyle.OkOnly, Text)
        Else
            MsgBox("Podpisano (0/1).", MsgBoxStyle.Critical, Text)
        End If

    End Sub

    Private Sub ButtonPodpisiVse_Click(sender As Object, e As EventArgs) Handles ButtonPodpisiVse.Click

        TextBoxMapaZaPodpisat.Text = FixPath(TextBoxMapaZaPodpisat.Text)

        If My.Computer.FileSystem.DirectoryExists(TextBoxMapaZaPodpisat.Text) = False Then
            MsgBox("Mapa " & TextBoxMapaZaPodpisat.Text & " ne obstoja!", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        Dim argDirInfo As IO.DirectoryInfo
        Dim argFileInfo As IO.FileInfo

        argDirInfo = New System.IO.DirectoryInfo(TextBoxMapaZaPodpisat.Text)
        Dim argFileDatoteke() As IO.FileInfo = argDirInfo.GetFiles("*.xml")

        ' argNdel counts files that were signed and saved, and argNvse counts the files that were
        ' attempted.
        Dim argNdel As Integer = 0
        Dim argNvse As Integer = 0

        For Each argFileInfo In argFileDatoteke
            ' Skips names that contain "Podpisan" anywhere, in any case, which is the suffix of
            ' signed copies, and names that do not start with "IFA" in any case. For example,
            ' "ifa12.xml" is signed, while "IFA12Podpisan.xml" and "racun.xml" are skipped.
            If InStr(argFileInfo.Name, "Podpisan", CompareMethod.Text) > 0 Or UCase(Strings.Left(argFileInfo.Name, 3)) <> "IFA" Then
                'Če je datoteka že podpisana izpusti
            Else
                argNvse += 1
                If PodpisiXml(argFileInfo.Name) Then
                    argNdel += 1
                End If
            End If
        Next

        ' The form closes only when every attempt succeeded, and this includes 0/0 when no file
        ' qualified. A file that is already signed counts as a failure and keeps the form open.
        If argNdel = argNvse Then
            MsgBox("Podpisano (" & argNdel & "/" & argNvse & ").", MsgBoxStyle.OkOnly, Me.Text)
            Close()
        Else
            MsgBox("Podpisano (" & argNdel & "/" & argNvse & ").", MsgBoxStyle.Critical, Me.Text)
        End If

    End Sub

    ''' <summary>
    ''' Returns True when a certificate with this serial is found with validOnly set to True and its
    ''' PrivateKey can be read into an RSA variable. Any exception from the lookup, from indexing an
    ''' empty result or from key access returns False.
    ''' </summary>
    Function TestirajCerifikat(argSerialNumber As String) As Boolean
        Dim argRSA As Security.Cryptography.RSA = Nothing
        Dim argCertificateKolekcija As Security.Cryptography.X509Certificates.X509Certificate2Collection
        Dim argCerSeleted As Security.Cryptography.X509Certificates.X509Certificate2 = Nothing
        Dim argStoreMy As Security.Cryptography.X509Certificates.X509Store = Nothing

        Try

            argStoreMy = New Security.Cryptography.X509Certificates.X509Store( _
                        Security.Cryptography.X509Certificates.StoreName.My, _
                        Security.Cryptography.X509Certificates.StoreLocation.CurrentUser)

            argStoreMy.Open(Security.Cryptography.X509Certificates.OpenFlags.ReadOnly)
            argCertificateKolekcija = argStoreMy.Certificates.Find(Security.Cryptography.X509Certificates.X509FindType.FindBySerialNumber, argSerialNumber, True)
            argCerSeleted = argCertificateKolekcija(0)
            argRSA = argCerSeleted.PrivateKey

            Return True

        Catch ex As Exception
            Return False
        Finally
            ' The Finally block also runs after Return True, so the store is closed on every path.
            If argStoreMy IsNot Nothing Then argStoreMy.Close()
        End Try

    End Function

    ''' <summary>
    ''' Returns True only after the file has been signed and saved. The path is the folder box text
    ''' joined directly to argDatotekaZaPodpisat, and the serial comes from TextSerijskaCertifikata,
    ''' so both must be set before the call.
    ''' </summary>
    Function PodpisiXml(ByVal argDatotekaZaPodpisat As String) As Boolean
        PodpisiXml = False

        Dim argRSA As Security.Cryptography.RSA = Nothing
        Dim argCertificateKolekcija As Security.Cryptography.X509Certificates.X509Certificate2Collection
        Dim argDoc As Xml.XmlDocument = Nothing
        Dim argSignedXml As Security.Cryptography.Xml.SignedXml = Nothing
        Dim argReference As Security.Cryptography.Xml.Reference = Nothing
        Dim argC14 As Security.Cryptography.Xml.XmlDsigC14NTransform = Nothing
        Dim argEvelopedSignature As Security.Cryptography.Xml.XmlDsigEnvelopedSignatureTransform = Nothing
        Dim argKeyInfo As Security.Cryptography.Xml.KeyInfo = Nothing
        Dim argXmlDigitalSignature As Xml.XmlElement = Nothing
        Dim argCerSeleted As Security.Cryptography.X509Certificates.X509Certificate2 = Nothing
        Dim argStoreMy As Security.Cryptography.X509Certificates.X509Store = Nothing

        Try

            argStoreMy = New Security.Cryptography.X509Certificates.X509Store( _
                        Security.Cryptography.X509Certificates.StoreName.My, _
                        Security.Cryptography.X509Certificates.StoreLocation.CurrentUser)

            argStoreMy.Open(Security.Cryptography.X509Certificates.OpenFlags.ReadOnly)
            ' Uses the same search as TestirajCerifikat, so a certificate listed at load is
            ' normally found again here.
            argCertificateKolekcija = argStoreMy.Certificates.Find(Security.Cryptography.X509Certificates.X509FindType.FindBySerialNumber, TextSerijskaCertifikata.Text, True)
            argCerSeleted = argCertificateKolekcija(0)
            argRSA = argCerSeleted.PrivateKey

            argDoc = New Xml.XmlDocument()
            ' Whitespace is kept through loading, signing and saving, and the digest covers it, so
            ' the saved bytes match what was signed.
            argDoc.PreserveWhitespace = True
            ' With no resolver, external DTDs and entities are not fetched while the document
            ' loads.
            argDoc.XmlResolver = Nothing

            argDoc.Load(TextBoxMapaZaPodpisat.Text & argDatotekaZaPodpisat)

            ' An earlier signature is detected by a text search for "</Signature>", without regard
            ' to case. The result is False, so the batch counts the file as not signed.
            If InStr(argDoc.InnerXml, "</Signature>", CompareMethod.Text) > 0 Then
                MsgBox("Že podpisan dokument " & TextBoxMapaZaPodpisat.Text & argDatotekaZaPodpisat & " ne bo ponovno podpisan.", MsgBoxStyle.OkOnly, Me.Text)
                PodpisiXml = False

            Else

                argSignedXml = New Security.Cryptography.Xml.SignedXml(argDoc)
                argSignedXml.SigningKey = argRSA

                argReference = New Security.Cryptography.Xml.Reference()
                ' An empty URI makes the reference cover the whole document.
                argReference.Uri = ""

                argC14 = New Security.Cryptography.Xml.XmlDsigC14NTransform
                argReference.AddTransform(argC14)

                ' The enveloped transform leaves the Signature element out of its own digest, and
                ' the signature is later placed inside the signed document.
                argEvelopedSignature = New Security.Cryptography.Xml.XmlDsigEnvelopedSignatureTransform
                argReference.AddTransform(argEvelopedSignature)

                argSignedXml.AddReference(argReference)

                argKeyInfo = New Security.Cryptography.Xml.KeyInfo()
                ' Embeds the signing certificate in KeyInfo, so a verifier can take the public key
                ' from the file itself.
                argKeyInfo.AddClause(New Security.Cryptography.Xml.KeyInfoX509Data(argCerSeleted))

                argSignedXml.KeyInfo = argKeyInfo
                argSignedXml.ComputeSignature()

                argXmlDigitalSignature = argSignedXml.GetXml()
                ' GetXml builds the element outside argDoc, so ImportNode is needed before it can
                ' be appended as the last child of the root.
                argDoc.DocumentElement.AppendChild(argDoc.ImportNode(argXmlDigitalSignature, True))

                If TypeOf argDoc.FirstChild Is Xml.XmlDeclaration Then
                End If

                If CheckPodpisanDokumentShranivNovoDatoteko.Checked = True Then
                    ' Replace with text comparison changes every ".xml" in any case: "IFA1.xml" is
                    ' saved as "IFA1Podpisan.XML". A name without ".xml" is left unchanged, so the
                    ' source file is overwritten.
                    argDoc.Save(TextBoxMapaZaPodpisat.Text & Replace(argDatotekaZaPodpisat, ".XML", "Podpisan.XML", 1, -1, CompareMethod.Text))
                Else
                    ' Without the checkbox, the signed document replaces the source file.
                    argDoc.Save(TextBoxMapaZaPodpisat.Text & argDatotekaZaPodpisat)
                End If

                PodpisiXml = True
            End If

        Catch ex As Exception
            ' An exception with this HResult shows no message, while any other shows its text.
            ' Both paths return False.
            If ex.HResult = -2147023673 Then

            Else
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
            End If

        Finally
            If argStoreMy IsNot Nothing Then argStoreMy.Close()
        End Try

    End Function

    Private Sub ButtonPrebrskajFile_Click(sender As Object, e As EventArgs) Handles ButtonPrebrskajFile.Click
        Dim argBrowse As New System.Windows.Forms.OpenFileDialog()

        argBrowse.Title = "Odpri XML dokument"
        argBrowse.InitialDirectory = TextBoxMapaZaPodpisat.Text
        argBrowse.Filter = "All files (*.xml)|*.xml|All files (*.*)|*.*"
        ' Index 2 preselects the second filter, which shows all files.
        argBrowse.FilterIndex = 2
        argBrowse.RestoreDirectory = False

        If argBrowse.ShowDialog() = DialogResult.OK Then
            ' Keeps the file name: "C:\a\b.xml" gives "b.xml". The chosen folder is not copied, so
            ' signing still uses the folder box.
            TextBoxDatotekaZaPodpisat.Text = IO.Path.GetFileName(argBrowse.FileName)
        End If

    End Sub

    Private Sub ButtonPrebrskajMapo_Click(sender As Object, e As EventArgs) Handles ButtonPrebrskajMapo.Click
        Dim argBrowse As FolderBrowserDialog = New FolderBrowserDialog()

        With argBrowse
            .ShowNewFolderButton = True
            ' The dialog opens at the current folder, and the result goes through FixPath so that
            ' later path joins work.
            .SelectedPath = TextBoxMapaZaPodpisat.Text
        End With

        If argBrowse.ShowDialog() = DialogResult.OK Then
            TextBoxMapaZaPodpisat.Text = FixPath(argBrowse.SelectedPath)
        End If

    End Sub

    Private Sub ButtonIzhod_Click(sender As Object, e As EventArgs) Handles ButtonIzhod.Click
        Close()
    End Sub

    ''' <summary>
    ''' Returns the piece at position intElementNo, counted from 1, after splitting on strDelimiter,
    ''' or "" when there are too few delimiters. For example, GetPart("a#b#c", "#", 2) gives "b",
    ''' and GetPart("a", "#", 2) gives "" because CharCount returns 0, which is less than 1. Any
    ''' exception is shown in a message box and the result stays "".
    ''' </summary>
    Public Function GetPart(ByVal strTemp As String, ByVal strDelimiter As String, ByVal intElementNo As Integer) As String
        GetPart = ""
        Dim arrTemp() As String
        Try
            If CharCount(strTemp, strDelimiter) < intElementNo - 1 Then
                Exit Function
            End If
            arrTemp = Split(strTemp, strDelimiter, , CompareMethod.Text)
            GetPart = arrTemp(intElementNo - 1)
        Catch ex As Exception
            MsgBox("Funkcija GetPart je naletela na težavo." & vbCrLf & vbCrLf & "Exception: " & ex.Message, MsgBoxStyle.OkOnly, "GetPart()")
        End Try
    End Function

    ''' <summary>
    ''' Slides a window the length of Chars over each start position and counts every position that
    ''' compares equal, so overlapping matches all count: "aaa" with "aa" gives 2. An empty
    ''' OrigString returns 0, and a Chars longer than OrigString leaves the loop empty.
    ''' </summary>
    Public Function CharCount(ByVal OrigString As String, ByVal Chars As String, Optional ByVal CaseSensitive As Boolean = False) As Long
        ' OrigString - the original string to look through
        ' Char - the character(s) to search for within the string
        ' CaseSensitive - true if case-sensitive; false if not
        ' e.g.:
        '
        ' Print CharCount("The tree is green, the sun is yellow", "e", True)
        ' will return 4
        '
        ' Print CharCount("The tree is green, the sun is yellow", "he", False)
        ' will return 7
        '
        Dim start As Long
        Dim length As Long
        Dim i As Long
        Dim substr As String
        Dim totalCount As Long
        Dim vbCompareMode As Byte

        If OrigString = "" Then
            ' Nothing passed, obviously
            Exit Function
        End If
        length = Len(OrigString)
        start = Len(Chars)
        'We need to start searching such that an extra whole word is not searched
        start = length - start + 1
        'At this point, all we care about is vbCompareMode being either Binary if Case Sensitive or Text if Not Case Sensitive, so it
        'does not matter that we limit it to Text or Binary.  Since it is less resource intensive to test against a boolean like this IIf
        'does, instead of using Select Case we will use this to set the vbCompareMode.
        vbCompareMode = IIf(CaseSensitive, vbBinaryCompare, vbTextCompare)

        ' For each position in the string...].
        For i = 1 To start

            'We need to limit the substr to searching for the length of the Chars, otherwise, it starts searching from that point until
            'the end of the string!
            substr = Mid$(OrigString, i, Len(Chars))
            ' Any match?
            If StrComp(substr, Chars, vbCompareMode) = 0 Then
                totalCount = totalCount + 1
            End If
        Next i

        CharCount = totalCount
    End Function

    ''' <summary>
    ''' Returns argKajCePrazen for Nothing, DBNull or an empty string, and otherwise returns the
    ''' value converted to String.
    ''' </summary>
    Function Fnz(ByVal argString As Object, ByVal argKajCePrazen As String) As String
        If argString Is Nothing OrElse IsDBNull(argString) OrElse CStr(argString) = "" Then
            Return argKajCePrazen
        Else
            Return argString
        End If
    End Function

    ''' <summary>
    ''' Adds a trailing backslash unless one is already there: "C:\a" becomes "C:\a\", "C:\a\" is
    ''' unchanged, and "" becomes "\".
    ''' </summary>
    Function FixPath(ByVal path As String) As String
        If Strings.Right(path, 1) <> "\" Then
            Return path & "\"
        End If
        Return path
    End Function

End Class
