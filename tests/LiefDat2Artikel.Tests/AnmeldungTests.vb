''' <summary>
''' Drives login and licence checks through frmHauptform and the module functions. xUnit makes a new
''' instance for each test, so every test gets its own Umgebung in U and disposes it afterwards.
''' </summary>
Public Class AnmeldungTests
    Implements IDisposable

    Private ReadOnly U As New Umgebung

    <Fact>
    Public Sub Firmenname_KommtAusDenKundendatenVonBueroPlus()
        Dim Form As frmHauptform = U.Hauptform()
        Form.cmdBPFirmenname.PerformClick()
        Assert.Equal("Muster Handel GmbH", Form.txtBPFirmenname.Text)
    End Sub

    <Fact>
    Public Sub Anmeldung_NimmtDenBenutzerAnUndWeistFalschesKennwortAb()
        Dim Form As frmHauptform = U.Hauptform(AutoLogin:=True)
        Assert.True(BPInitialisieren("Admin", "geheim", "Muster", "Muster Handel GmbH", "NEXT"))
        ' After a good login the article table opens, and BPKonstArtikel_SelFelder collects every
        ' Sel<n> field sorted by its number, with the column caption and the data type name.
        Assert.True(BPArtikel_Initialisieren(False))
        Assert.Equal({"1 Lieferdatum DateTime", "2 Farbe String", "3 Wiedervorlage DateTime"}, BPSelFeldArtikel.Values.Cast(Of BPSelFeldInfo).Select(Function(F) F.SelNumber & " " & F.Fieldinfo & " " & F.Fieldtype))
        ' A wrong password makes Init throw; BPInitialisieren catches it and returns False, having
        ' already released the object of the previous login.
        Assert.False(BPInitialisieren("Admin", "falsch", "Muster", "Muster Handel GmbH", "NEXT"))

        Form.txtBPAnmeldename.Text = "Admin"
        Form.txtBPKennwort.Text = "falsch"
        Form.txtBPMandant.Text = "Muster"
        Form.txtBPFirmenname.Text = "Muster Handel GmbH"
        Form.cmdLogin.PerformClick()

        Assert.Equal("Die Anmeldung hat nicht funktioniert - bitte Daten prüfen.", Form.lblMeldung.Text)
        Assert.Equal(Color.LightCoral, Form.lblMeldung.BackColor)
        Assert.False(Form.chkAutoLogin.Checked)
        Assert.False(Form.cmdStart.Enabled)
    End Sub

    <Fact>
    Public Sub Lizenzcheck_OhneDateiUndMitFremderDateiKeineLizenz()
        U.Hauptform()
        Assert.Empty(Umgebung.Meldungen(AddressOf Lizenzcheck))
        Assert.False(Lizenz)

        ' The file is encrypted by Text_Verschluesseln with vbCr-separated lines, but its company
        ' differs from the customer data, so Lizenzcheck must reject it with a single message
        ' naming that company.
        File.WriteAllText(Umgebung.Lizenzdatei, Text_Verschluesseln("LICENSE_KEY_PLACEHOLDER", "FIRMENNAME:Andere GmbH" & vbCr & "POSTLEITZAHL:12345" & vbCr & "KUNDENNUMMER:100200" & vbCr))
        Dim Texte As List(Of String) = Umgebung.Meldungen(AddressOf Lizenzcheck)

        Assert.False(Lizenz)
        Assert.Contains("*Andere GmbH*", Assert.Single(Texte))
        Assert.Contains("Lizenzcheck: Die Lizenzdatei passt nicht zu den Kundendaten", U.Protokolltext())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        U.Dispose()
    End Sub

End Class
