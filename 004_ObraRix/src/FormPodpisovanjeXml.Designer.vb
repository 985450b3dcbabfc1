<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPodpisovanjeXml
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBoxDatotekaZaPodpisat = New System.Windows.Forms.TextBox()
        Me.ButtonPodpisiVse = New System.Windows.Forms.Button()
        Me.CheckPodpisanDokumentShranivNovoDatoteko = New System.Windows.Forms.CheckBox()
        Me.ListViewVsiCertifikati = New System.Windows.Forms.ListView()
        Me.Izdal = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SerijskaStevilka = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.VeljaDo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TextSerijskaCertifikata = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SignWithCerButton = New System.Windows.Forms.Button()
        Me.TextBoxMapaZaPodpisat = New System.Windows.Forms.TextBox()
        Me.ButtonIzhod = New System.Windows.Forms.Button()
        Me.ButtonPrebrskajFile = New System.Windows.Forms.Button()
        Me.ButtonPrebrskajMapo = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 238)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(142, 17)
        Me.Label7.TabIndex = 36
        Me.Label7.Text = "Datoteka za podpisat"
        '
        'TextBoxDatotekaZaPodpisat
        '
        Me.TextBoxDatotekaZaPodpisat.Location = New System.Drawing.Point(157, 235)
        Me.TextBoxDatotekaZaPodpisat.Name = "TextBoxDatotekaZaPodpisat"
        Me.TextBoxDatotekaZaPodpisat.Size = New System.Drawing.Size(336, 22)
        Me.TextBoxDatotekaZaPodpisat.TabIndex = 35
        '
        'ButtonPodpisiVse
        '
        Me.ButtonPodpisiVse.Location = New System.Drawing.Point(579, 290)
        Me.ButtonPodpisiVse.Name = "ButtonPodpisiVse"
        Me.ButtonPodpisiVse.Size = New System.Drawing.Size(194, 31)
        Me.ButtonPodpisiVse.TabIndex = 34
        Me.ButtonPodpisiVse.Text = "Podpiši vse"
        Me.ButtonPodpisiVse.UseVisualStyleBackColor = True
        '
        'CheckPodpisanDokumentShranivNovoDatoteko
        '
        Me.CheckPodpisanDokumentShranivNovoDatoteko.AutoSize = True
        Me.CheckPodpisanDokumentShranivNovoDatoteko.Location = New System.Drawing.Point(12, 344)
        Me.CheckPodpisanDokumentShranivNovoDatoteko.Name = "CheckPodpisanDokumentShranivNovoDatoteko"
        Me.CheckPodpisanDokumentShranivNovoDatoteko.Size = New System.Drawing.Size(303, 21)
        Me.CheckPodpisanDokumentShranivNovoDatoteko.TabIndex = 33
        Me.CheckPodpisanDokumentShranivNovoDatoteko.Text = "Podpisan dokument shrani v novo datoteko"
        Me.CheckPodpisanDokumentShranivNovoDatoteko.UseVisualStyleBackColor = True
        '
        'ListViewVsiCertifikati
        '
        Me.ListViewVsiCertifikati.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Izdal, Me.SerijskaStevilka, Me.VeljaDo})
        Me.ListViewVsiCertifikati.FullRowSelect = True
        Me.ListViewVsiCertifikati.HideSelection = False
        Me.ListViewVsiCertifikati.Location = New System.Drawing.Point(12, 25)
        Me.ListViewVsiCertifikati.MultiSelect = False
        Me.ListViewVsiCertifikati.Name = "ListViewVsiCertifikati"
        Me.ListViewVsiCertifikati.Size = New System.Drawing.Size(761, 130)
        Me.ListViewVsiCertifikati.TabIndex = 32
        Me.ListViewVsiCertifikati.UseCompatibleStateImageBehavior = False
        Me.ListViewVsiCertifikati.View = System.Windows.Forms.View.Details
        '
        'Izdal
        '
        Me.Izdal.Text = "Izdal"
        Me.Izdal.Width = 300
        '
        'SerijskaStevilka
        '
        Me.SerijskaStevilka.Text = "Serijska številka"
        Me.SerijskaStevilka.Width = 300
        '
        'VeljaDo
        '
        Me.VeljaDo.Text = "Velja do"
        Me.VeljaDo.Width = 150
        '
        'TextSerijskaCertifikata
        '
        Me.TextSerijskaCertifikata.Location = New System.Drawing.Point(157, 175)
        Me.TextSerijskaCertifikata.Name = "TextSerijskaCertifikata"
        Me.TextSerijskaCertifikata.Size = New System.Drawing.Size(336, 22)
        Me.TextSerijskaCertifikata.TabIndex = 31
        Me.TextSerijskaCertifikata.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(9, 175)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(107, 17)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Izbrani certifikat"
        Me.Label6.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 297)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 17)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "Mapa za podpisat"
        '
        'SignWithCerButton
        '
        Me.SignWithCerButton.Location = New System.Drawing.Point(579, 231)
        Me.SignWithCerButton.Name = "SignWithCerButton"
        Me.SignWithCerButton.Size = New System.Drawing.Size(194, 31)
        Me.SignWithCerButton.TabIndex = 25
        Me.SignWithCerButton.Text = "Podpiši"
        Me.SignWithCerButton.UseVisualStyleBackColor = True
        '
        'TextBoxMapaZaPodpisat
        '
        Me.TextBoxMapaZaPodpisat.Location = New System.Drawing.Point(157, 294)
        Me.TextBoxMapaZaPodpisat.Name = "TextBoxMapaZaPodpisat"
        Me.TextBoxMapaZaPodpisat.Size = New System.Drawing.Size(336, 22)
        Me.TextBoxMapaZaPodpisat.TabIndex = 24
        '
        'ButtonIzhod
        '
        Me.ButtonIzhod.Location = New System.Drawing.Point(579, 344)
        Me.ButtonIzhod.Name = "ButtonIzhod"
        Me.ButtonIzhod.Size = New System.Drawing.Size(194, 31)
        Me.ButtonIzhod.TabIndex = 37
        Me.ButtonIzhod.Text = "Izhod"
        Me.ButtonIzhod.UseVisualStyleBackColor = True
        '
        'ButtonPrebrskajFile
        '
        Me.ButtonPrebrskajFile.Location = New System.Drawing.Point(499, 231)
        Me.ButtonPrebrskajFile.Name = "ButtonPrebrskajFile"
        Me.ButtonPrebrskajFile.Size = New System.Drawing.Size(34, 31)
        Me.ButtonPrebrskajFile.TabIndex = 38
        Me.ButtonPrebrskajFile.Text = "..."
        Me.ButtonPrebrskajFile.UseVisualStyleBackColor = True
        '
        'ButtonPrebrskajMapo
        '
        Me.ButtonPrebrskajMapo.Location = New System.Drawing.Point(499, 290)
        Me.ButtonPrebrskajMapo.Name = "ButtonPrebrskajMapo"
        Me.ButtonPrebrskajMapo.Size = New System.Drawing.Size(34, 31)
        Me.ButtonPrebrskajMapo.TabIndex = 39
        Me.ButtonPrebrskajMapo.Text = "..."
        Me.ButtonPrebrskajMapo.UseVisualStyleBackColor = True
        '
        'FormPodpisovanjeXml
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(791, 390)
        Me.Controls.Add(Me.ButtonPrebrskajMapo)
        Me.Controls.Add(Me.ButtonPrebrskajFile)
        Me.Controls.Add(Me.ButtonIzhod)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TextBoxDatotekaZaPodpisat)
        Me.Controls.Add(Me.ButtonPodpisiVse)
        Me.Controls.Add(Me.CheckPodpisanDokumentShranivNovoDatoteko)
        Me.Controls.Add(Me.ListViewVsiCertifikati)
        Me.Controls.Add(Me.TextSerijskaCertifikata)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.SignWithCerButton)
        Me.Controls.Add(Me.TextBoxMapaZaPodpisat)
        Me.Name = "FormPodpisovanjeXml"
        Me.Text = "Podpisovanje XML"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBoxDatotekaZaPodpisat As System.Windows.Forms.TextBox
    Friend WithEvents ButtonPodpisiVse As System.Windows.Forms.Button
    Friend WithEvents CheckPodpisanDokumentShranivNovoDatoteko As System.Windows.Forms.CheckBox
    Friend WithEvents ListViewVsiCertifikati As System.Windows.Forms.ListView
    Friend WithEvents Izdal As System.Windows.Forms.ColumnHeader
    Friend WithEvents SerijskaStevilka As System.Windows.Forms.ColumnHeader
    Friend WithEvents VeljaDo As System.Windows.Forms.ColumnHeader
    Friend WithEvents TextSerijskaCertifikata As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents SignWithCerButton As System.Windows.Forms.Button
    Friend WithEvents TextBoxMapaZaPodpisat As System.Windows.Forms.TextBox
    Friend WithEvents ButtonIzhod As System.Windows.Forms.Button
    Friend WithEvents ButtonPrebrskajFile As System.Windows.Forms.Button
    Friend WithEvents ButtonPrebrskajMapo As System.Windows.Forms.Button
End Class
