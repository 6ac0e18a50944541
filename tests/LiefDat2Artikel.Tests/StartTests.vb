''' <summary>
''' Tests the main form's start-up. The first test writes login data to the INI file, with the
''' password encrypted, and checks that the form shows it decrypted, creates the licence folder and
''' logs the start. The second test checks that the auto-login countdown starts and that a keypress
''' stops it. Each test builds its environment through the Umgebung field.
''' </summary>
Public Class StartTests
    Implements IDisposable

    Private ReadOnly U As New Umgebung

    <Fact>
    Public Sub Start_OeffnetProtokollUndHoltAnmeldedatenAusDerINIDatei()
        Dim INI As New INIAccess
        Directory.CreateDirectory(Umgebung.AppOrdner)
        INI.INIWrite(Umgebung.INIDatei, "BPANMELDUNG", "ANMELDENAME", "Admin")
        ' The password is written only in encrypted form, so the form has to decrypt it to show
        ' "geheim".
        INI.INIWrite(Umgebung.INIDatei, "BPANMELDUNG", "KENNWORT", Text_Verschluesseln("<ENCRYPTION_KEY>", "geheim"))
        INI.INIWrite(Umgebung.INIDatei, "BPANMELDUNG", "MANDANT", "Muster")
        INI.INIWrite(Umgebung.INIDatei, "BPANMELDUNG", "FIRMENNAME", "Muster Handel GmbH")
        Assert.DoesNotContain("geheim", File.ReadAllText(Umgebung.INIDatei))

        Dim Form As frmHauptform = U.Hauptform()

        Assert.Contains("Lieferantenbestelleingang", Form.lblHinweis.Text)
        Assert.Equal("Admin", Form.txtBPAnmeldename.Text)
        Assert.Equal("geheim", Form.txtBPKennwort.Text)
        Assert.Equal("Muster", Form.txtBPMandant.Text)
        Assert.Equal("Muster Handel GmbH", Form.txtBPFirmenname.Text)
        Assert.True(Directory.Exists(Path.Combine(Umgebung.AppOrdner, "Lizenz")))
        Assert.Contains("LiefDat2Artikel: Das Programm wurde gestartet.", U.Protokolltext())
    End Sub

    <Fact>
    Public Sub AutoLogin_ZaehltVonZehnUndTastendruckHaeltAn()
        Dim Form As frmHauptform = U.Hauptform(AutoLogin:=True)
        Dim Ende As Date = Now.AddSeconds(5)
        ' Pumps the message loop so the login timer can tick, and gives up after five seconds if
        ' the caption never changes.
        Do Until Form.cmdLogin.Text <> "Anmelden" OrElse Now > Ende
            Windows.Forms.Application.DoEvents()
        Loop
        ' The countdown starts at ten, so the first tick leaves 9 seconds.
        Assert.Equal("Anmelden in: 9 Sek.", Form.cmdLogin.Text)

        ' OnKeyDown is protected, so reflection raises the key event on the mandant box as a real
        ' keypress would.
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Form.txtBPMandant, {New KeyEventArgs(Keys.A)})

        Assert.False(Form.TimerAnmelden.Enabled)
        Assert.False(Form.chkAutoLogin.Checked)
        Assert.Equal("Anmelden", Form.cmdLogin.Text)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit makes a new instance for each test, so this cleanup runs after every test.
        U.Dispose()
    End Sub

End Class
