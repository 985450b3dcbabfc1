Option Explicit On
Option Infer Off


Imports System.Xml
Imports System.IO
Imports System.Xml.XPath


Module Module1

    ''' <summary>
    ''' Start and end of a PrsFind document with one Popolno_ime element; the A branch wraps a
    ''' no-hit or error message between them so the reader of tmpPP.xml gets the message in the same
    ''' shape as a real result.
    ''' </summary>
    Private Const lsStrDostopNiMogocStartA = "<PrsFind xmlns=""http://www.ajpes.si/xml_sheme/prs-info/PrsDataFind"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance""><PrsData><Popolno_ime>"
    Private Const lsStrDostopNiMogocEndA = "</Popolno_ime></PrsData></PrsFind>"
    Private Const lsStrDostopNiMogocStartF = "<PP_Partner><Partner><PartnerNaziv1>"
    Private Const lsStrDostopNiMogocEndF = "</PartnerNaziv1></Partner></PP_Partner>"


    Sub Main()
        '/* eksplicitno zdruzevanje! */
        Try

            '/* ------------------------------------ zacetna definicija    V A R I A B L E   --------------------------------------- */

            '/* podatki iz parametrov */
            Dim lsStrIskalniNiz As String = ""
            ' Search fields for the company; a key missing from the command line leaves its field
            ' empty, because GetPart returns an empty string when the key is not found.
            Dim lsStrFirma_davcna As String = ""
            Dim lsStrFirma_maticna As String = ""
            Dim lsStrFirma_naziv As String = ""
            Dim lsStrFirma_naslov As String = ""
            Dim lsStrFirma_posta As String = ""
            Dim lsStrFirma_hisnastevilka As String = ""

            '/* ista imena spremenljivk kot v FINESI */
            Dim lsStrMaxRec As String = "10"

            '/* --------------------------- T.i. vstopni parametri ki jih podas starsevski program */
            Dim lsStrCmd As String = ""
            ' Login name, access code and the branch selector; Ws is compared upper-cased, so Ws=a
            ' and Ws=A pick the same branch.
            Dim lsStr_u As String = ""
            Dim lsStr_p As String = ""
            Dim lsStr_Ws As String = ""

            '/* rezultat klica iskalnika podatkov */
            Dim lsStr_Rezultat As String = ""
            '/* Rezultat, ki naj se pokaze uporabniku */
            Dim lsStrRezultat As String = ""

            ' Declared with upper bound 3, so it has four slots; only 0 to 2 are filled before it
            ' is handed to PrsDataFind.
            Dim lsArryZaAjpesEvidencaDostopov(3) As String     '/* 0-uporabnik, 1-geslo, 2-program ki zahteva dostop. */
            Dim lbRezultat As Boolean = False

            ' Path of the input file for the DPI and FINESASYNC branches, and the name under which
            ' HraniDpi stores its content.
            Dim DpiPotInIme As String = ""
            Dim DpiPotInImeHraniKot As String = ""

            '/* ------------------------------------ komanda ki jo poslje nadrejeni program za izvedbo akcije   C M D    C M D    L I N I J A ------------------------------- */
            If (Microsoft.VisualBasic.Command.Length > 0) Then
                ' Values keep their letter case; key lookup in GetPart is case-insensitive.
                lsStrCmd = Microsoft.VisualBasic.Command

                ' Worked example: for the line 'Ws=DPI#DpiPotInIme=c:\a.txt#p=x' the inner GetPart
                ' splits on 'DpiPotInIme=' and takes element 2, 'c:\a.txt#p=x', and the outer one
                ' cuts at '#' and takes element 1, 'c:\a.txt'. A value with no trailing '#' runs
                ' to the end of the line.
                DpiPotInIme = Module1.GetPart(Module1.GetPart(lsStrCmd, "DpiPotInIme=", 2), "#", 1).Trim
                DpiPotInImeHraniKot = Module1.GetPart(Module1.GetPart(lsStrCmd, "DpiPotInImeHraniKot=", 2), "#", 1).Trim

                lsStrIskalniNiz = Module1.GetPart(Module1.GetPart(lsStrCmd, "IskalniNiz=", 2), "#", 1).Trim
                lsStrFirma_naziv = Module1.GetPart(Module1.GetPart(lsStrCmd, "naziv=", 2), "#", 1).Trim
                lsStrFirma_maticna = Module1.GetPart(Module1.GetPart(lsStrCmd, "maticna=", 2), "#", 1).Trim
                lsStrFirma_davcna = Module1.GetPart(Module1.GetPart(lsStrCmd, "davcna=", 2), "#", 1).Trim
                lsStrFirma_naslov = Module1.GetPart(Module1.GetPart(lsStrCmd, "naslov=", 2), "#", 1).Trim
                lsStrFirma_posta = Module1.GetPart(Module1.GetPart(lsStrCmd, "posta=", 2), "#", 1).Trim
                lsStrFirma_hisnastevilka = Module1.GetPart(Module1.GetPart(lsStrCmd, "hisnastevilka=", 2), "#", 1).Trim

                ' If MaxRec is absent this becomes an empty string and replaces the default "10",
                ' since the whole parse block runs whenever there are arguments.
                lsStrMaxRec = Module1.GetPart(Module1.GetPart(lsStrCmd, "MaxRec=", 2), "#", 1).Trim

                ' Keys are matched as plain substrings, so the value taken is the text after the
                ' first place 'u=' occurs anywhere in the command line, up to the next '#'.
                lsStr_u = Module1.GetPart(Module1.GetPart(lsStrCmd, "u=", 2), "#", 1).Trim
                lsStr_p = Module1.GetPart(Module1.GetPart(lsStrCmd, "p=", 2), "#", 1).Trim
                lsStr_Ws = Module1.GetPart(Module1.GetPart(lsStrCmd, "Ws=", 2), "#", 1).Trim

            Else
                ' With no arguments the program only reports its version and folder and then kills
                ' its own process, so nothing below runs.
                Console.WriteLine("Version 1.0")
                Console.WriteLine(My.Application.Info.DirectoryPath)
                System.Diagnostics.Process.GetCurrentProcess.Kill()
            End If

            '/* ---------------------------------------------------------------- ds ------------------------------------------------------------------------ */
            If (lsStr_Ws.ToUpper = "FINESASYNC" And Not String.IsNullOrEmpty(DpiPotInIme) And lsStr_p.ToUpper = "YOUR_ACCESS_CODE".ToUpper) Then

                ' Reached only when Ws is FINESASYNC, a DpiPotInIme path is given and p matches
                ' the access code ignoring letter case.
                Dim FinServis_Servis As New TalriMex.VelbetixWebServisReference.Service1

                ' Opening the reader throws if the file cannot be opened; that lands in the outer
                ' Catch and shows a message box.
                Dim sFileP As New StreamReader(DpiPotInIme, Text.Encoding.GetEncoding("UTF-8"))
                sFileP.Close()

                '/* Konec programa */
                System.Diagnostics.Process.GetCurrentProcess.Kill()
                Exit Sub
            End If

            '/* --------------------------------------------------------------------- dpi ----------------------------------------------------------------- */
            If (lsStr_Ws.ToUpper = "DPI" And Not String.IsNullOrEmpty(DpiPotInIme) And lsStr_p.ToUpper = "YOUR_ACCESS_CODE".ToUpper) Then

                ' Same gate as the FINESASYNC branch, but for Ws=DPI.
                Dim FinServis_Servis As New TalriMex.VelbetixWebServisReference.Service1

                Using sFileP As New StreamReader(DpiPotInIme, Text.Encoding.GetEncoding("UTF-8"))
                    ' Sends the whole file, decoded as UTF-8, to HraniDpi under the name from
                    ' DpiPotInImeHraniKot; the Using block closes the file before the process is
                    ' killed.
                    Dim sted As Boolean = FinServis_Servis.HraniDpi(DpiPotInImeHraniKot, sFileP.ReadToEnd())
                End Using

                '/* Konec programa */
                System.Diagnostics.Process.GetCurrentProcess.Kill()
                Exit Sub
            End If

            '/* ------------------------------------------------------------------------------------------------------------------------------------------ */
            '/* ------------------------------------------------------------------------------------------------------------------------------------------ */

            '/* ------------------------------------------------------------- WebServices 1. --------------------------------------------------------------- */
            If (lsStr_Ws.ToUpper = "A") Then
                Try
                    lsArryZaAjpesEvidencaDostopov(0) = lsStr_u
                    lsArryZaAjpesEvidencaDostopov(1) = lsStr_p

                    '9 - VELBETIX F
                    '18 - Vname

                    '  8 @PPMN - E
                    '153 @PPEM - E

                    '  6 @PPMN - U
                    '152 @PPEM - U

                    '156 @PPMNS - E
                    '157 @PPMNS - U

                    lsArryZaAjpesEvidencaDostopov(2) = "PRS_MN_E"

                    '/* -------------------------------------------------------------------------------------------- Iskalnik PRS MATICNA STEVILKA -------------------------------------------------------------------------------------- */
                    Dim ServisAJPES_A As New TalriMex.si.ajpes.www.PrsInfo
                    ' Arguments are positional; the empty strings and the 0 fill parameters this
                    ' branch does not search on. lsStr_Rezultat is read back after the call as the
                    ' reply text, and lbRezultat tells whether data was found.
                    lbRezultat = ServisAJPES_A.PrsDataFind _
                        (
                        lsStr_Rezultat,
                        lsStrFirma_naziv, lsStrFirma_maticna, lsStrFirma_davcna, lsStrFirma_naslov, lsStrFirma_hisnastevilka, "", "", lsStrFirma_posta, "", "", "", 0, lsStrMaxRec, lsArryZaAjpesEvidencaDostopov
                        )

                    If (lbRezultat = False) Then
                        ' On a failed lookup, a reply of exactly 'Ni zadetkov!' or one starting
                        ' with 'Napaka!' is wrapped in the PrsFind shape; any other failure text
                        ' is written as it is.
                        If ((lsStr_Rezultat = "Ni zadetkov!") Or (lsStr_Rezultat.StartsWith("Napaka!"))) Then
                            lsStr_Rezultat = lsStrDostopNiMogocStartA & lsStr_Rezultat & lsStrDostopNiMogocEndA
                        End If
                    End If

                    ' Every single quote is doubled before writing, starting at position 1, with
                    ' -1 meaning all occurrences; e.g. d'o becomes d''o. The file is overwritten
                    ' on each run.
                    Call ZapisiStream(My.Application.Info.DirectoryPath & "\tmpPP.xml", Replace(lsStr_Rezultat, "'", "''", 1, -1, CompareMethod.Text))

                Catch ex As Exception
                    ' Err.Number is filled from the caught exception, and only 5 writes the
                    ' fallback file. Any other exception removes tmpPP.xml, so no result of an
                    ' earlier run is left to read.
                    If Err.Number = 5 Then  '/* invalid procedure call or argument - lahko je "padec" dostopa do oblaka ce je na FTP uporabnik arhiviral datoteke */
                        ' An ArgumentException maps to Err.Number 5 in VB; the file then gets a
                        ' fixed PrsFind message tagged (A) in place of a result.
                        Call ZapisiStream(My.Application.Info.DirectoryPath & "\tmpPP.xml", "<PrsFind xmlns=""http://www.ajpes.si/xml_sheme/prs-info/PrsDataFind"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance""><PrsData><Popolno_ime>Dostop do javno objavljenih podatkov ni mogoč. (A)</Popolno_ime></PrsData></PrsFind>")
                    Else
                        File.Delete(My.Application.Info.DirectoryPath & "\tmpPP.xml")
                    End If
                End Try
            End If

            '/* ------------------------------------------------------------- WebServices 2. --------------------------------------------------------------- */
            If (lsStr_Ws.ToUpper = "F") Then
                Try
                    '/* -------------------------------------------------------------------------------------- Iskalnik PP VELBETIX F --------------------------------------------------------------------------------- */
                    Dim FinServis_Servis As New TalriMex.VelbetixWebServisReference.Service1
                    ' Reset here because VrniPP fills it with the reply text that is checked
                    ' below.
                    lsStr_Rezultat = ""

                    ' Only naziv, maticna, davcna and naslov are passed; posta, hisnastevilka and
                    ' MaxRec play no part in this branch.
                    lbRezultat = FinServis_Servis.VrniPP(lsStr_Rezultat, lsStrFirma_naziv, lsStrFirma_maticna, lsStrFirma_davcna, lsStrFirma_naslov)

                    If (lbRezultat = False) Then
                        ' Only the exact no-hit reply is wrapped here; unlike branch A, a reply
                        ' starting with 'Napaka!' is written unwrapped.
                        If ((lsStr_Rezultat = "Ni zadetkov!")) Then
                            lsStr_Rezultat = lsStrDostopNiMogocStartF & lsStr_Rezultat & lsStrDostopNiMogocEndF
                        End If
                    End If

                    Call ZapisiStream(My.Application.Info.DirectoryPath & "\tmpPPFin.xml", Replace(lsStr_Rezultat, "'", "''", 1, -1, CompareMethod.Text))
                Catch ex As Exception
                    If Err.Number = 5 Then    '/* invalid procedure call or argument - lahko je "padec" dostopa do oblaka ce je na FTP uporabnik arhiviral datoteke */
                        ' The Err.Number 5 fallback uses the PP_Partner shape tagged (F); any
                        ' other exception deletes tmpPPFin.xml.
                        Call ZapisiStream(My.Application.Info.DirectoryPath & "\tmpPPFin.xml", "<PP_Partner><Partner><PartnerNaziv1>Dostop do javno objavljenih podatkov ni mogoč. (F)</PartnerNaziv1></Partner></PP_Partner>")
                    Else
                        File.Delete(My.Application.Info.DirectoryPath & "\tmpPPFin.xml")
                    End If
                End Try
            End If

            '/* -------------------------------------------------------------------------------------------------------------------------------------------- */
            '/* -------------------------------------------------------------------------------------- Iskalnik2 DDV --------------------------------------------------------------------------------- */
            If (lsStr_Ws.ToUpper = "I") Then
                Try
                    lsStr_Rezultat = ""

                    Dim objIskalnik As New com.zentalix.ddv.Iskalnik2
                    ' Isci searches with IskalniNiz alone, so the other company fields are ignored
                    ' in this branch; each entry of the returned Object array is cast to
                    ' xmlZavezanec below.
                    Dim _vracajocaKol() As Object = objIskalnik.Isci(lsStrIskalniNiz)

                    ' An empty array marks a miss: the no-hit text is kept and later wrapped in
                    ' the PP_Partner shape instead of the document built below.
                    If _vracajocaKol.Length > 0 Then
                        lbRezultat = True
                    Else
                        lsStr_Rezultat = "Ni zadetkov!"
                        lbRezultat = False
                    End If

                    Dim _magR As String = "<PP_Partner>"
                    Dim _vracajocaObj As Object
                    For Each _vracajocaObj In _vracajocaKol

                        ' Implicit conversion from Object; an entry of another type throws
                        ' InvalidCastException, which this branch's Catch handles.
                        Dim _zavezanec As com.zentalix.ddv.xmlZavezanec = _vracajocaObj

                        _magR &= "<Partner>"

                        ' The number fields and the VAT flag are inserted without escaping, while
                        ' name and street go through a text node.
                        _magR &= "<Maticna>" & _zavezanec.xmlMaticnaStevilka & "</Maticna>"

                        _magR &= "<PartnerDavcnaStevilka>" & _zavezanec.xmlDavcnaStevilka & "</PartnerDavcnaStevilka>"

                        _magR &= "<Zavezanec>" & _zavezanec.xmlZavezanecZaDDV & "</Zavezanec>"

                        _magR &= "<Sektor></Sektor>"

                        ' CreateTextNode(...).OuterXml escapes characters such as & and <, so a
                        ' name 'A & B' becomes 'A &amp; B' and the document stays parseable.
                        _magR &= "<PartnerNaziv1>" & New XmlDocument().CreateTextNode(_zavezanec.xmlNaziv).OuterXml & "</PartnerNaziv1>"

                        _magR &= "<PartnerNaziv2></PartnerNaziv2>"

                        _magR &= "<PartnerNaziv3></PartnerNaziv3>"

                        _magR &= "<PartnerUlica>" & New XmlDocument().CreateTextNode(_zavezanec.xmlNaslov).OuterXml & "</PartnerUlica>"

                        _magR &= "<PostaIDP></PostaIDP>"

                        _magR &= "<PostaID></PostaID>"

                        _magR &= "<TRR>"
                        ' Late-bound access through the Object variable; each account number is
                        ' followed by '#', so accounts X and Y give 'X#Y#' and no accounts give an
                        ' empty TRR element.
                        For Each _tr As com.zentalix.ddv.xmlTransakcijskiRacun In _vracajocaObj.xmlTransakcijskiRacuni
                            _magR &= _tr.xmlTRR & "#"
                        Next
                        _magR &= "</TRR>"

                        _magR &= "</Partner>"

                    Next


                    ' The closing tag is added only on a hit; on a miss the '<PP_Partner>' opened
                    ' in _magR is discarded.
                    If lbRezultat = True Then
                        _magR &= "</PP_Partner>"
                        lsStr_Rezultat = _magR
                    Else
                        lsStr_Rezultat = lsStrDostopNiMogocStartF & lsStr_Rezultat & lsStrDostopNiMogocEndF
                    End If

                    ' Quotes are doubled after the XML is built, so apostrophes inside escaped
                    ' names are doubled too.
                    Call ZapisiStream(My.Application.Info.DirectoryPath & "\tmpPPFin.xml", Replace(lsStr_Rezultat, "'", "''", 1, -1, CompareMethod.Text))
                Catch ex As Exception
                    If Err.Number = 5 Then    '/* invalid procedure call or argument - lahko je "padec" dostopa do oblaka ce je na FTP uporabnik arhiviral datoteke */
                        ' Same (F)-tagged fallback as branch F, so the text in tmpPPFin.xml alone
                        ' does not show which of the two services failed.
                        Call ZapisiStream(My.Application.Info.DirectoryPath & "\tmpPPFin.xml", "<PP_Partner><Partner><PartnerNaziv1>Dostop do javno objavljenih podatkov ni mogoč. (F)</PartnerNaziv1></Partner></PP_Partner>")
                    Else
                        File.Delete(My.Application.Info.DirectoryPath & "\tmpPPFin.xml")
                    End If
                End Try
            End If




            ' Ends the process after whichever branch ran; a Ws value that matches no branch
            ' writes or removes no file.
            System.Diagnostics.Process.GetCurrentProcess.Kill()
        Catch ex As Exception
            ' Err is filled from the caught exception, so the box shows its description with the
            ' error number as title, and the same text goes to the console.
            MsgBox(Err.Description, , Err.Number)
            Console.Write(Err.Description)
        End Try
    End Sub


    ''' <summary>
    ''' Creates or overwrites the file (append is False) in UTF-8 and writes the text followed by a
    ''' line break. The function returns its default False, and every caller discards it with Call.
    ''' </summary>
    Function ZapisiStream(ByVal argPotInImeDatoteke As String, ByVal argStr As String) As Boolean
        Dim sFileP As StreamWriter
        Dim strEncoding As String = "UTF-8"
        sFileP = New StreamWriter(argPotInImeDatoteke, False, Text.Encoding.GetEncoding(strEncoding))

        ' /* prenesem podatke v datoteko */
        sFileP.WriteLine(argStr)
        sFileP.Close()

    End Function
    'GetPart -- function to get part of a string,  passing 3 parameters
    'strTemp is the string to parse
    'strDelimiter is the character to parse with
    'intElementNo is the element number to find
    Function GetPart(ByVal strTemp As String, ByVal strDelimiter As String, ByVal intElementNo As Integer) As String
        ' Returns the 1-based intElementNo-th piece of strTemp split on strDelimiter, ignoring
        ' letter case, or an empty string if there are too few pieces. E.g. GetPart("u=ana#p=x",
        ' "#", 2): CharCount finds 1 delimiter, not below 1, Split gives ["u=ana", "p=x"] and
        ' "p=x" is returned.
        Dim strTempArray() As String
        Dim strGetPart As String = ""


        'errorhandler
        Try
            ' Needs at least intElementNo-1 delimiters; asking for element 2 when the key is
            ' absent returns "" without splitting. CharCount counts overlapping matches while
            ' Split does not, so for a delimiter like '##' the guard can pass and the index can
            ' still fail into the Catch.
            If CharCount(strTemp, strDelimiter) < intElementNo - 1 Then
            Else
                'parse
                strTempArray = Split(strTemp, strDelimiter, -1, CompareMethod.Text)

                'text to string
                strGetPart = strTempArray(intElementNo - 1)
            End If

        Catch ex As Exception


            'error handler and message
            MsgBox("Funkcija GetPart je naletela na težavo." _
                   & vbCrLf & vbCrLf & "Exception: " & ex.Message,
                   vbOKOnly, "GetPart()")
        End Try


        ' After an exception a message box is shown and the empty initial value is returned, e.g.
        ' for intElementNo 0, whose index -1 is out of range.
        Return strGetPart
    End Function

    'CharCount -- function to find how many times a character
    'Appears in a given string
    'It takes the parameters in, one has an optional parameter
    'd=delimiter

    Function CharCount(ByVal OrigString As String, _
            ByVal Chars As String, Optional ByVal CaseSensitive _
            As Boolean = False) As Long
        ' Counts occurrences of Chars in OrigString by moving a window one position at a time, so
        ' overlapping matches count: 'aaa' with 'aa' gives 2.
        Dim dVal As Byte

        Dim nCount As Long
        Dim i As Long, iMax As Long, iCnt As Long, sResult As String


        ' An empty OrigString, and Nothing, which VB string comparison treats as equal to "", take
        ' the empty Case and return 0.
        Select Case OrigString

            Case ""

            ' If Chars is longer than OrigString, iMax drops to zero or below, the loop does not
            ' run, and the result is 0.
            Case Else
                'getting length of orgstring
                iMax = Len(OrigString)

                'counting the length of delimiter
                iCnt = Len(Chars)
                'text length minus string length
                iMax = iMax - iCnt + 1

                'Text to binary? if case
                dVal = IIf(CaseSensitive, vbBinaryCompare, _
                    vbTextCompare)


                'checking every character until not delimiter
                For i = 1 To iMax
                    sResult = Mid$(OrigString, i, iCnt)
                    ' Matches use vbTextCompare, so 'U=' in the text counts as a match for 'u='.
                    If StrComp(sResult, Chars, vbTextCompare) = 0 Then
                        nCount = nCount + 1

                    End If

                Next

                'return count
                CharCount = nCount

        End Select

    End Function


End Module
