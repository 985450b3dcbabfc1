Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Started by the tests as "mono ObraRix.Tests.exe arguments": the form's Load reads the process's
''' own command line, so it is opened here under the arguments given. Prints the form's state once
''' shown, or the message boxes it meets (which it closes), and ends.
''' </summary>
Module FormProbe

    Sub Main()
        Dim form As New FormPodpisovanjeXml()
        Dim timer As Timer = CloseMessageBoxes(form, Sub(box) Console.WriteLine("MessageBox:" & box))
        AddHandler form.Shown,
            Sub()
                Console.WriteLine("Mapa:" & form.TextBoxMapaZaPodpisat.Text)
                Console.WriteLine("Datoteka:" & form.TextBoxDatotekaZaPodpisat.Text)
                Console.WriteLine("SingleFileEnabled:" & form.TextBoxDatotekaZaPodpisat.Enabled & "," & form.ButtonPrebrskajFile.Enabled & "," & form.SignWithCerButton.Enabled & "," & form.CheckPodpisanDokumentShranivNovoDatoteko.Enabled)
                Console.WriteLine("Certificates:" & form.ListViewVsiCertifikati.Items.Count)
                Console.WriteLine("Serial:" & form.TextSerijskaCertifikata.Text)
                form.Close()
            End Sub
        Application.Run(form)
    End Sub

    ''' <summary>
    ''' Closes every open form but keep while a modal message box runs its loop, and hands on its
    ''' caption and text ("caption|text"; Mono's message box keeps the text in msgbox_text).
    ''' </summary>
    Function CloseMessageBoxes(keep As Form, seen As Action(Of String)) As Timer
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If open IsNot keep Then
                        Dim text As FieldInfo = open.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        seen(open.Text & "|" & If(text Is Nothing, "", CStr(text.GetValue(open))))
                        open.Close()
                    End If
                Next
            End Sub
        timer.Start()
        Return timer
    End Function
End Module
