<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHauptform
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHauptform))
        Me.PBarFortschritt = New System.Windows.Forms.ProgressBar()
        Me.lblMeldung = New System.Windows.Forms.Label()
        Me.lblHinweis = New System.Windows.Forms.Label()
        Me.chkAutoLogin = New System.Windows.Forms.CheckBox()
        Me.cmdLogin = New System.Windows.Forms.Button()
        Me.cmdBPFirmenname = New System.Windows.Forms.Button()
        Me.lblBPFirmenname = New System.Windows.Forms.Label()
        Me.lblBPMandant = New System.Windows.Forms.Label()
        Me.lblBPKennwort = New System.Windows.Forms.Label()
        Me.lblBPAnmeldename = New System.Windows.Forms.Label()
        Me.txtBPFirmenname = New System.Windows.Forms.TextBox()
        Me.txtBPMandant = New System.Windows.Forms.TextBox()
        Me.txtBPKennwort = New System.Windows.Forms.TextBox()
        Me.txtBPAnmeldename = New System.Windows.Forms.TextBox()
        Me.ComboArtikelLiefDat = New System.Windows.Forms.ComboBox()
        Me.lblArtikelLiefDat = New System.Windows.Forms.Label()
        Me.grpBoxBueroPlus = New System.Windows.Forms.GroupBox()
        Me.TimerAnmelden = New System.Windows.Forms.Timer(Me.components)
        Me.BGWLiefDat2Artikel = New System.ComponentModel.BackgroundWorker()
        Me.cmdAbbruch = New System.Windows.Forms.Button()
        Me.cmdLizenzordner = New System.Windows.Forms.Button()
        Me.cmdProtokollordnerÖffnen = New System.Windows.Forms.Button()
        Me.cmdStart = New System.Windows.Forms.Button()
        Me.grpBoxBueroPlus.SuspendLayout()
        Me.SuspendLayout()
        '
        'PBarFortschritt
        '
        Me.PBarFortschritt.Location = New System.Drawing.Point(15, 434)
        Me.PBarFortschritt.Name = "PBarFortschritt"
        Me.PBarFortschritt.Size = New System.Drawing.Size(516, 19)
        Me.PBarFortschritt.TabIndex = 37
        Me.PBarFortschritt.Visible = False
        '
        'lblMeldung
        '
        Me.lblMeldung.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMeldung.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMeldung.Location = New System.Drawing.Point(15, 328)
        Me.lblMeldung.Name = "lblMeldung"
        Me.lblMeldung.Size = New System.Drawing.Size(367, 103)
        Me.lblMeldung.TabIndex = 36
        Me.lblMeldung.Text = "Meldung"
        Me.lblMeldung.Visible = False
        '
        'lblHinweis
        '
        Me.lblHinweis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblHinweis.Location = New System.Drawing.Point(12, 9)
        Me.lblHinweis.Name = "lblHinweis"
        Me.lblHinweis.Size = New System.Drawing.Size(521, 148)
        Me.lblHinweis.TabIndex = 34
        Me.lblHinweis.Text = "Funktionsweise"
        '
        'chkAutoLogin
        '
        Me.chkAutoLogin.AutoSize = True
        Me.chkAutoLogin.Checked = True
        Me.chkAutoLogin.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoLogin.Location = New System.Drawing.Point(389, 71)
        Me.chkAutoLogin.Name = "chkAutoLogin"
        Me.chkAutoLogin.Size = New System.Drawing.Size(94, 17)
        Me.chkAutoLogin.TabIndex = 20
        Me.chkAutoLogin.Text = "Autoanmelden"
        Me.chkAutoLogin.UseVisualStyleBackColor = True
        '
        'cmdLogin
        '
        Me.cmdLogin.Location = New System.Drawing.Point(389, 97)
        Me.cmdLogin.Name = "cmdLogin"
        Me.cmdLogin.Size = New System.Drawing.Size(130, 32)
        Me.cmdLogin.TabIndex = 32
        Me.cmdLogin.Text = "Anmelden"
        Me.cmdLogin.UseVisualStyleBackColor = True
        '
        'cmdBPFirmenname
        '
        Me.cmdBPFirmenname.Location = New System.Drawing.Point(351, 97)
        Me.cmdBPFirmenname.Name = "cmdBPFirmenname"
        Me.cmdBPFirmenname.Size = New System.Drawing.Size(32, 20)
        Me.cmdBPFirmenname.TabIndex = 27
        Me.cmdBPFirmenname.Text = "..."
        Me.cmdBPFirmenname.UseVisualStyleBackColor = True
        '
        'lblBPFirmenname
        '
        Me.lblBPFirmenname.AutoSize = True
        Me.lblBPFirmenname.Location = New System.Drawing.Point(23, 100)
        Me.lblBPFirmenname.Name = "lblBPFirmenname"
        Me.lblBPFirmenname.Size = New System.Drawing.Size(64, 13)
        Me.lblBPFirmenname.TabIndex = 30
        Me.lblBPFirmenname.Text = "Firmenname"
        Me.lblBPFirmenname.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBPMandant
        '
        Me.lblBPMandant.AutoSize = True
        Me.lblBPMandant.Location = New System.Drawing.Point(38, 74)
        Me.lblBPMandant.Name = "lblBPMandant"
        Me.lblBPMandant.Size = New System.Drawing.Size(49, 13)
        Me.lblBPMandant.TabIndex = 29
        Me.lblBPMandant.Text = "Mandant"
        Me.lblBPMandant.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBPKennwort
        '
        Me.lblBPKennwort.AutoSize = True
        Me.lblBPKennwort.Location = New System.Drawing.Point(35, 48)
        Me.lblBPKennwort.Name = "lblBPKennwort"
        Me.lblBPKennwort.Size = New System.Drawing.Size(52, 13)
        Me.lblBPKennwort.TabIndex = 26
        Me.lblBPKennwort.Text = "Kennwort"
        Me.lblBPKennwort.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBPAnmeldename
        '
        Me.lblBPAnmeldename.AutoSize = True
        Me.lblBPAnmeldename.Location = New System.Drawing.Point(13, 21)
        Me.lblBPAnmeldename.Name = "lblBPAnmeldename"
        Me.lblBPAnmeldename.Size = New System.Drawing.Size(74, 13)
        Me.lblBPAnmeldename.TabIndex = 25
        Me.lblBPAnmeldename.Text = "Anmeldename"
        Me.lblBPAnmeldename.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtBPFirmenname
        '
        Me.txtBPFirmenname.Enabled = False
        Me.txtBPFirmenname.Location = New System.Drawing.Point(93, 97)
        Me.txtBPFirmenname.Name = "txtBPFirmenname"
        Me.txtBPFirmenname.Size = New System.Drawing.Size(252, 20)
        Me.txtBPFirmenname.TabIndex = 24
        '
        'txtBPMandant
        '
        Me.txtBPMandant.Location = New System.Drawing.Point(93, 71)
        Me.txtBPMandant.Name = "txtBPMandant"
        Me.txtBPMandant.Size = New System.Drawing.Size(290, 20)
        Me.txtBPMandant.TabIndex = 23
        '
        'txtBPKennwort
        '
        Me.txtBPKennwort.Location = New System.Drawing.Point(93, 45)
        Me.txtBPKennwort.Name = "txtBPKennwort"
        Me.txtBPKennwort.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtBPKennwort.Size = New System.Drawing.Size(290, 20)
        Me.txtBPKennwort.TabIndex = 22
        '
        'txtBPAnmeldename
        '
        Me.txtBPAnmeldename.Location = New System.Drawing.Point(93, 19)
        Me.txtBPAnmeldename.Name = "txtBPAnmeldename"
        Me.txtBPAnmeldename.Size = New System.Drawing.Size(290, 20)
        Me.txtBPAnmeldename.TabIndex = 21
        '
        'ComboArtikelLiefDat
        '
        Me.ComboArtikelLiefDat.Enabled = False
        Me.ComboArtikelLiefDat.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboArtikelLiefDat.FormattingEnabled = True
        Me.ComboArtikelLiefDat.Location = New System.Drawing.Point(157, 303)
        Me.ComboArtikelLiefDat.Name = "ComboArtikelLiefDat"
        Me.ComboArtikelLiefDat.Size = New System.Drawing.Size(370, 22)
        Me.ComboArtikelLiefDat.TabIndex = 40
        '
        'lblArtikelLiefDat
        '
        Me.lblArtikelLiefDat.AutoSize = True
        Me.lblArtikelLiefDat.Enabled = False
        Me.lblArtikelLiefDat.Location = New System.Drawing.Point(22, 306)
        Me.lblArtikelLiefDat.Name = "lblArtikelLiefDat"
        Me.lblArtikelLiefDat.Size = New System.Drawing.Size(129, 13)
        Me.lblArtikelLiefDat.TabIndex = 41
        Me.lblArtikelLiefDat.Text = "Selfeld Lieferdatum Artikel"
        '
        'grpBoxBueroPlus
        '
        Me.grpBoxBueroPlus.Controls.Add(Me.cmdLizenzordner)
        Me.grpBoxBueroPlus.Controls.Add(Me.txtBPAnmeldename)
        Me.grpBoxBueroPlus.Controls.Add(Me.lblBPAnmeldename)
        Me.grpBoxBueroPlus.Controls.Add(Me.txtBPKennwort)
        Me.grpBoxBueroPlus.Controls.Add(Me.lblBPKennwort)
        Me.grpBoxBueroPlus.Controls.Add(Me.txtBPMandant)
        Me.grpBoxBueroPlus.Controls.Add(Me.lblBPMandant)
        Me.grpBoxBueroPlus.Controls.Add(Me.chkAutoLogin)
        Me.grpBoxBueroPlus.Controls.Add(Me.cmdProtokollordnerÖffnen)
        Me.grpBoxBueroPlus.Controls.Add(Me.txtBPFirmenname)
        Me.grpBoxBueroPlus.Controls.Add(Me.lblBPFirmenname)
        Me.grpBoxBueroPlus.Controls.Add(Me.cmdLogin)
        Me.grpBoxBueroPlus.Controls.Add(Me.cmdBPFirmenname)
        Me.grpBoxBueroPlus.Location = New System.Drawing.Point(8, 160)
        Me.grpBoxBueroPlus.Name = "grpBoxBueroPlus"
        Me.grpBoxBueroPlus.Size = New System.Drawing.Size(525, 137)
        Me.grpBoxBueroPlus.TabIndex = 42
        Me.grpBoxBueroPlus.TabStop = False
        Me.grpBoxBueroPlus.Text = "büro+"
        '
        'TimerAnmelden
        '
        Me.TimerAnmelden.Enabled = True
        Me.TimerAnmelden.Interval = 1000
        '
        'BGWLiefDat2Artikel
        '
        Me.BGWLiefDat2Artikel.WorkerReportsProgress = True
        Me.BGWLiefDat2Artikel.WorkerSupportsCancellation = True
        '
        'cmdAbbruch
        '
        Me.cmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAbbruch.Enabled = False
        Me.cmdAbbruch.Image = My.Resources.Resources.button_fewer
        Me.cmdAbbruch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdAbbruch.Location = New System.Drawing.Point(475, 360)
        Me.cmdAbbruch.Name = "cmdAbbruch"
        Me.cmdAbbruch.Size = New System.Drawing.Size(56, 37)
        Me.cmdAbbruch.TabIndex = 38
        Me.cmdAbbruch.Text = "Stop"
        Me.cmdAbbruch.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdAbbruch.UseVisualStyleBackColor = True
        '
        'cmdLizenzordner
        '
        Me.cmdLizenzordner.Image = My.Resources.Resources.key
        Me.cmdLizenzordner.Location = New System.Drawing.Point(489, 58)
        Me.cmdLizenzordner.Name = "cmdLizenzordner"
        Me.cmdLizenzordner.Size = New System.Drawing.Size(31, 26)
        Me.cmdLizenzordner.TabIndex = 34
        Me.cmdLizenzordner.UseVisualStyleBackColor = True
        '
        'cmdProtokollordnerÖffnen
        '
        Me.cmdProtokollordnerÖffnen.Image = My.Resources.Resources.folder_star
        Me.cmdProtokollordnerÖffnen.Location = New System.Drawing.Point(488, 19)
        Me.cmdProtokollordnerÖffnen.Name = "cmdProtokollordnerÖffnen"
        Me.cmdProtokollordnerÖffnen.Size = New System.Drawing.Size(31, 26)
        Me.cmdProtokollordnerÖffnen.TabIndex = 33
        Me.cmdProtokollordnerÖffnen.UseVisualStyleBackColor = True
        '
        'cmdStart
        '
        Me.cmdStart.Enabled = False
        Me.cmdStart.Image = My.Resources.Resources.ok
        Me.cmdStart.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdStart.Location = New System.Drawing.Point(388, 360)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(70, 37)
        Me.cmdStart.TabIndex = 39
        Me.cmdStart.Text = "Start"
        Me.cmdStart.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdStart.UseVisualStyleBackColor = True
        '
        'frmHauptform
        '
        Me.AcceptButton = Me.cmdLogin
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdAbbruch
        Me.ClientSize = New System.Drawing.Size(546, 471)
        Me.Controls.Add(Me.grpBoxBueroPlus)
        Me.Controls.Add(Me.lblArtikelLiefDat)
        Me.Controls.Add(Me.ComboArtikelLiefDat)
        Me.Controls.Add(Me.cmdStart)
        Me.Controls.Add(Me.cmdAbbruch)
        Me.Controls.Add(Me.PBarFortschritt)
        Me.Controls.Add(Me.lblMeldung)
        Me.Controls.Add(Me.lblHinweis)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHauptform"
        Me.Text = "Bestellung - Lieferdatum in Artikelselektionsfeld eintragen"
        Me.grpBoxBueroPlus.ResumeLayout(False)
        Me.grpBoxBueroPlus.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents cmdAbbruch As System.Windows.Forms.Button
    Friend WithEvents PBarFortschritt As System.Windows.Forms.ProgressBar
    Friend WithEvents lblMeldung As System.Windows.Forms.Label
    Friend WithEvents cmdProtokollordnerÖffnen As System.Windows.Forms.Button
    Friend WithEvents lblHinweis As System.Windows.Forms.Label
    Friend WithEvents chkAutoLogin As System.Windows.Forms.CheckBox
    Friend WithEvents cmdLogin As System.Windows.Forms.Button
    Friend WithEvents cmdBPFirmenname As System.Windows.Forms.Button
    Friend WithEvents lblBPFirmenname As System.Windows.Forms.Label
    Friend WithEvents lblBPMandant As System.Windows.Forms.Label
    Friend WithEvents lblBPKennwort As System.Windows.Forms.Label
    Friend WithEvents lblBPAnmeldename As System.Windows.Forms.Label
    Friend WithEvents txtBPFirmenname As System.Windows.Forms.TextBox
    Friend WithEvents txtBPMandant As System.Windows.Forms.TextBox
    Friend WithEvents txtBPKennwort As System.Windows.Forms.TextBox
    Friend WithEvents txtBPAnmeldename As System.Windows.Forms.TextBox
    Friend WithEvents ComboArtikelLiefDat As System.Windows.Forms.ComboBox
    Friend WithEvents lblArtikelLiefDat As System.Windows.Forms.Label
    Friend WithEvents grpBoxBueroPlus As System.Windows.Forms.GroupBox
    Friend WithEvents TimerAnmelden As System.Windows.Forms.Timer
    Friend WithEvents BGWLiefDat2Artikel As System.ComponentModel.BackgroundWorker
    Friend WithEvents cmdLizenzordner As System.Windows.Forms.Button

End Class
