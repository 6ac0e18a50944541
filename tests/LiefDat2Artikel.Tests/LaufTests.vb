''' <summary>
''' Runs the whole transfer from the form. Each test gets a logged-in form from Umgebung.Angemeldet,
''' passing the text of a selection-field entry, clicks Start, and checks the article table, the log
''' text or the INI file. Umgebung.WaehrendDesLaufs lets a test act while the run is going, so a
''' second Start or a Close can be checked against the running worker.
''' </summary>
Public Class LaufTests
    Implements IDisposable

    ''' <summary>
    ''' Written as a combo entry: the padded field name, its caption and its type name; the INI
    ''' check compares only the first four characters.
    ''' </summary>
    Private Const Feld As String = "SEL1    - Lieferdatum - DateTime"
    Private ReadOnly U As New Umgebung

    <Fact>
    Public Sub Start_SchreibtDasFruehesteLieferdatumJeArtikel()
        Dim Form As frmHauptform = U.Angemeldet(Feld)

        Form.cmdStart.PerformClick()

        Assert.Equal("alles abgearbeitet - Programm wird gleich beendet...", Form.lblMeldung.Text)
        Dim Artikel As DataTable = U.Tabelle("Artikel")
        ' Each article must end up with the earliest delivery date found for it; the second
        ' already had that date, as its log line shows.
        Assert.Equal(#3/10/2037#, Artikel.Rows(0)("Sel1"))
        Assert.Equal(#4/1/2037#, Artikel.Rows(1)("Sel1"))
        Assert.Equal(#1/5/2037#, Artikel.Rows(2)("Sel1"))
        Dim Protokolltext As String = U.Protokolltext()
        Assert.Contains("ArtNr: A100 - Lieferdatum: 10.03.2037 00:00:00 gesetzt.", Protokolltext)
        Assert.Contains("ArtNr: A200 - Lieferdatum: 01.04.2037 00:00:00 war schon gesetzt.", Protokolltext)
        ' An order line for an unknown article is only logged; the run still finishes.
        Assert.Contains("Der Artikel: X999 ist nicht vorhanden", Protokolltext)
        Assert.Equal("SEL1", INIWert("EINSTELLUNGEN", "ARTIKELSEL").Substring(0, 4))
    End Sub

    <Fact>
    Public Sub Start_WaehrendDesLaufsStartetKeinenZweitenLauf()
        Dim Form As frmHauptform = U.Angemeldet(Feld)
        Umgebung.WaehrendDesLaufs(Form, AddressOf Form.cmdStart.PerformClick)

        Form.cmdStart.PerformClick()

        ' Exactly one start entry in the log proves that the click made during the run did not
        ' start a second worker.
        Assert.Single(Text.RegularExpressions.Regex.Matches(U.Protokolltext(), "Lieferdaten werden gesucht"))
    End Sub

    <Fact>
    Public Sub Schliessen_WaehrendDesLaufsWartetAufDenLauf()
        Dim Form As frmHauptform = U.Angemeldet(Feld)
        Umgebung.WaehrendDesLaufs(Form, AddressOf Form.Close)

        ' The Close made during the run must bring up no message; the log may show either end of
        ' the worker, because timing decides which.
        Assert.Empty(Umgebung.Meldungen(AddressOf Form.cmdStart.PerformClick))

        Assert.True(Form.IsDisposed)
        Assert.Matches("BGWLiefDat2Artikel: (ABBRUCH|FERTIG)", U.Protokolltext())
    End Sub

    <Fact>
    Public Sub Start_LeererBestelleingangEndetRot()
        Dim DS As New DataSet
        DS.ReadXml(Path.Combine(U.Daten, "BpNT.xml"), XmlReadMode.ReadSchema)
        ' Empties the order table in the data file before login, so the run finds nothing, ends
        ' red and enables Login and Start again.
        DS.Tables("Bestelleingang").Clear()
        DS.WriteXml(Path.Combine(U.Daten, "BpNT.xml"), XmlWriteMode.WriteSchema)
        Dim Form As frmHauptform = U.Angemeldet(Feld)

        Form.cmdStart.PerformClick()

        Assert.Equal(Color.LightCoral, Form.lblMeldung.BackColor)
        Assert.True(Form.cmdLogin.Enabled)
        Assert.True(Form.cmdStart.Enabled)
        Assert.Contains("Kann keinen Lieferantenbestelleingang finden.", U.Protokolltext())
    End Sub

    <Fact>
    Public Sub Start_OhneSelektionsfeldWirdAbgewiesen()
        Dim Form As frmHauptform = U.Angemeldet("-----")

        ' The entry "-----" counts as no selection field, so Start shows only this message and
        ' never enables Abbruch.
        Assert.Equal({"Kein gültiges Selektionsfeld hinterlegt!"}, Umgebung.Meldungen(AddressOf Form.cmdStart.PerformClick))
        Assert.False(Form.cmdAbbruch.Enabled)
    End Sub

    <Fact>
    Public Sub Stop_NachDemLaufHaeltDasBeendenAn()
        Dim Form As frmHauptform = U.Angemeldet(Feld)
        Form.cmdStart.PerformClick()
        ' A finished run arms TimerAnmelden to end the program, as the run's final message says;
        ' Abbruch must stop it and reset the buttons.
        Assert.True(Form.TimerAnmelden.Enabled)

        Form.cmdAbbruch.PerformClick()

        Assert.False(Form.TimerAnmelden.Enabled)
        Assert.True(Form.cmdStart.Enabled)
        Assert.Equal("Anmelden", Form.cmdLogin.Text)
    End Sub

    <Fact>
    Public Sub Schliessen_SpeichertNurEinGewaehltesSelektionsfeld()
        Dim Form As frmHauptform = U.Hauptform()
        Form.ComboArtikelLiefDat.Items.AddRange({"-----", Feld})
        Form.ComboArtikelLiefDat.SelectedIndex = 0
        Form.Close()
        ' With "-----" selected, closing stores an empty value; only a real field entry is written
        ' back.
        Assert.Equal("", INIWert("EINSTELLUNGEN", "ARTIKELSEL"))

        Form = U.Hauptform()
        Form.ComboArtikelLiefDat.Items.AddRange({"-----", Feld})
        Form.ComboArtikelLiefDat.SelectedIndex = 1
        Form.Close()
        Assert.Equal(Feld, INIWert("EINSTELLUNGEN", "ARTIKELSEL"))
    End Sub

    Private Function INIWert(ByVal Section As String, ByVal Key As String) As String
        Return New INIAccess().INIRead(Umgebung.INIDatei, Section, Key, "")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        U.Dispose()
    End Sub

End Class
