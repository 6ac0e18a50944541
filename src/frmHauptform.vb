' Logs on to büro+ through BpNT and then, for each article found in the supplier order intake
' table, copies one delivery date into a date-type selection field of the article table that the
' user picks. Login data and the chosen field persist in LiefDat2Artikel.ini, and each start
' writes a new time-stamped log. cmdLogin_Click connects, checks the license and fills the field
' list. cmdStart_Click then starts BGWLiefDat2Artikel and pumps messages until RunWorkerCompleted
' moves the shared BGWLiefdat_Status off LAEUFT. With auto-login checked, TimerAnmelden counts
' down to a Login click, which clicks Start. A finished run reuses the same timer to close the
' window, and lblMeldung's text tells the timer which countdown it is running.
Imports BpNT


Public Class frmHauptform


#Region "Variablendeklaration"

    ' ----------------------------------------------------------------------------------------------------
    Private Anmeldezeit As Integer

    ''' <summary>
    ''' Counts Stop clicks and closing during a run. Above 0, the wait loop in cmdStart_Click keeps
    ''' requesting cancellation; above 3, it stops waiting. LiefDat2Artikel_Abbruch sets it back to
    ''' 0.
    ''' </summary>
    Dim Abbruch_Angefordert_Counter As Integer = 0

#End Region

    ''' <summary>
    ''' Runs on every close, including the timed close after a finished run.
    ''' </summary>
    Private Sub frmHauptform_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim INI As New INIAccess

        Try
            ' Takes the text up to and including the space before the first " - ", then trims it.
            ' For "SEL3    - Info - date" the " - " starts at position 8, so Left gives "SEL3    "
            ' and Trim gives "SEL3". Text without " - " gives position 0 and an empty name.
            BPArtikelSelektionsFeld = Microsoft.VisualBasic.Left(ComboArtikelLiefDat.Text, InStr(ComboArtikelLiefDat.Text, " - ")).Trim
        Catch ex As Exception

        End Try

        ' The placeholder and an empty result both leave the saved ARTIKELSEL setting untouched.
        If BPArtikelSelektionsFeld <> "-----" And BPArtikelSelektionsFeld <> "" Then
            INI.INIWrite(CommonAppDataFolder & "\LiefDat2Artikel.ini", "EINSTELLUNGEN", "ARTIKELSEL", ComboArtikelLiefDat.Text)
        End If

        ' Closing counts as a Stop click, so a run in cmdStart_Click ends as aborted. A running
        ' worker still uses the log and the büro+ tables: the window waits for its
        ' RunWorkerCompleted before both are closed.
        Abbruch_Angefordert_Counter += 1
        If BGWLiefDat2Artikel.IsBusy Then BGWLiefDat2Artikel.CancelAsync()
        Do While BGWLiefDat2Artikel.IsBusy
            System.Windows.Forms.Application.DoEvents()
        Loop
        Protokoll.Close()

        BPAPP_ComObject_loeschen(True)


    End Sub

    Private Sub frmHauptform_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim INI As New INIAccess
        Dim ProtokollDateiname As String
        Dim EncodedString As String = ""


        ' Builds the program folder below the machine-wide application data folder; the INI file,
        ' the log folder and the license folder all live there.
        CommonAppDataFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)
        CommonAppDataFolder = System.IO.Path.Combine(CommonAppDataFolder, "Allerex")
        CommonAppDataFolder = System.IO.Path.Combine(CommonAppDataFolder, "LiefDat2Artikel")

        If Not System.IO.Directory.Exists(CommonAppDataFolder & "\PROTOKOLL") Then
            System.IO.Directory.CreateDirectory(CommonAppDataFolder & "\PROTOKOLL")
        End If
        If Not System.IO.Directory.Exists(CommonAppDataFolder & "\Lizenz") Then
            System.IO.Directory.CreateDirectory(CommonAppDataFolder & "\Lizenz")
        End If

        DeleteFilesAfterXDays(CommonAppDataFolder & "\Protokoll", 9, "TXT")

        ProtokollDateiname = "\Protokoll"
        ProtokollDateiname = ProtokollDateiname & " " & Now.ToString & ".txt"

        ' Now.ToString holds colons in its time part, which file names may not contain; the
        ' replace turns 14:30:05 into 14-30-05.
        ProtokollDateiname = Replace(ProtokollDateiname, ":", "-")
        ' The path becomes <folder>\Protokoll\Protokoll <time stamp>.txt, so every start gets its
        ' own log.
        Protokoll = New Protokolldatei(CommonAppDataFolder & "\Protokoll" & ProtokollDateiname)
        Protokollfunktion = True

        Protokoll.WriteEntry("LiefDat2Artikel: Das Programm wurde gestartet.", 999)
        Protokoll.WriteEntry("Programmversion: " & GetProgrammversion(False), 999)

        txtBPAnmeldename.Text = INI.INIRead(CommonAppDataFolder & "\LiefDat2Artikel.ini", "BPANMELDUNG", "ANMELDENAME", "")

        EncodedString = INI.INIRead(CommonAppDataFolder & "\LiefDat2Artikel.ini", "BPANMELDUNG", "KENNWORT", "")
        ' The password is kept encrypted in the INI and is decrypted here with the same key
        ' cmdLogin_Click uses to encrypt it.
        txtBPKennwort.Text = Text_Entschluesseln("<ENCRYPTION_KEY>", EncodedString, False)

        txtBPMandant.Text = INI.INIRead(CommonAppDataFolder & "\LiefDat2Artikel.ini", "BPANMELDUNG", "MANDANT", "")
        txtBPFirmenname.Text = INI.INIRead(CommonAppDataFolder & "\LiefDat2Artikel.ini", "BPANMELDUNG", "FIRMENNAME", "")

        ' Meldung is a shared message variable: here it holds the help text, and later the login
        ' and worker steps reuse it.
        Meldung = "Die Tabelle 'Lieferantenbestelleingang' wird durchlaufen." & vbNewLine
        Meldung = Meldung & "Zu jedem gefunden Artikel wird das Lieferdatum in das Selektionsfeld des entsprechenden Artikels eingetragen." & vbNewLine
        Meldung = Meldung & "Es wird immer nur das Datum eingetragen, dass am nächsten in der Zukunft liegt," & vbNewLine
        Meldung = Meldung & "auch wenn der Artikel mehrfach im Bestelleingang gefunden wird." & vbNewLine
        Meldung = Meldung & "Vorhandene Werte im Selektionsfeld des Artikels werden dabei überschrieben." & vbNewLine
        Meldung = Meldung & "Selektionsfelder eines Artikels, der NICHT im 'Bestelleingang' steht werden nicht angetastet." & vbNewLine
        Meldung = Meldung & "Ist das identische Datum bereits beim Artikel hinterlegt bleibt der Artikel unangetastet." & vbNewLine & vbNewLine
        Meldung = Meldung & "Copyright 2020 - Allerex GmbH - www.hersteller.example"

        lblHinweis.Text = Meldung

    End Sub

#Region "Auto anmelden"

    ''' <summary>
    ''' Each tick lowers Anmeldezeit by one. The label text that cmdStart_Click sets after a
    ''' finished run selects the closing countdown; otherwise this is the auto-login countdown.
    ''' Example: chkAutoLogin sets 10, so the tenth tick reaches 0 and clicks Login.
    ''' </summary>
    Private Sub TimerAnmelden_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerAnmelden.Tick

        Anmeldezeit -= 1

        If lblMeldung.Text = "alles abgearbeitet - Programm wird gleich beendet..." Then
            cmdLogin.Text = "Beenden in: " & Anmeldezeit.ToString & " Sek."

            If Anmeldezeit = 0 Then
                Me.Close()
            End If
        Else
            cmdLogin.Text = "Anmelden in: " & Anmeldezeit.ToString & " Sek."

            If Anmeldezeit = 0 Then
                ' The timer is stopped before the click so it cannot fire again during the login,
                ' which may itself click Start and block there.
                TimerAnmelden.Stop()
                cmdLogin.PerformClick()
            End If
        End If

    End Sub

    Private Sub cmdProtokollordnerÖffnen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProtokollordnerÖffnen.Click
        Dim PSI As New ProcessStartInfo

        PSI.FileName = CommonAppDataFolder & "\Protokoll"
        PSI.WindowStyle = ProcessWindowStyle.Normal
        Process.Start(PSI)
    End Sub

    ''' <summary>
    ''' Checking starts a ten-step countdown. Unchecking only disables the timer and resets the
    ''' caption; the next check starts again from 10.
    ''' </summary>
    Private Sub chkAutoLogin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoLogin.CheckedChanged

        If chkAutoLogin.Checked = True Then
            Anmeldezeit = 10
            TimerAnmelden.Enabled = True
            TimerAnmelden.Start()
        Else
            TimerAnmelden.Enabled = False
            cmdLogin.Text = "Anmelden"
        End If
    End Sub

#End Region


#Region "büro+ anmelden"

    ''' <summary>
    ''' Re-reads the company name for the entered Mandant. If that fails, the box keeps its old
    ''' text.
    ''' </summary>
    Private Sub cmdBPFirmenname_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBPFirmenname.Click
        Me.Cursor = Cursors.WaitCursor
        ' ----- Mandant wurde geändert, daher sollten die Kundendaten sich auch ändern.
        If BPgetKundendaten() = False Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        txtBPFirmenname.Enabled = True
        txtBPFirmenname.Text = StringNOTDBNull(BPKundendaten.Firmenname, "")
        txtBPFirmenname.Enabled = False

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Logs on with the four text boxes, checks the license, fills the field list and saves the
    ''' login data. Only full success leaves a green message; both failure paths end at the red
    ''' message below.
    ''' </summary>
    Private Sub cmdLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLogin.Click

        Dim INI As New INIAccess
        Dim SelFeldcombo As String = ""
        Dim SelFeldLiefDat As String = ""
        Dim n As Integer = 0

        cmdLogin.Text = "Anmelden"

        cmdLogin.Enabled = False

        Cursor.Current = Cursors.WaitCursor

        If BPInitialisieren(txtBPAnmeldename.Text, txtBPKennwort.Text, txtBPMandant.Text, txtBPFirmenname.Text, "NEXT") = False Then
            Cursor.Current = Cursors.Default
            cmdLogin.Enabled = True
            ' Unchecking auto-login keeps the countdown from retrying a failed login.
            chkAutoLogin.Checked = False

            Meldung = "Die Anmeldung hat nicht funktioniert - bitte Daten prüfen."
        Else
            Cursor.Current = Cursors.Default

            Call Lizenzcheck()

            If Lizenz = False Then
                Meldung = "Keine gültige Lizenzdatei gefunden."
                cmdStart.Enabled = False
                MessageBox.Show("Keine gültige Lizenzdatei gefunden.")
                ' Opens the license folder so a license file can be placed there; Start stays
                ' disabled.
                cmdLizenzordner.PerformClick()

            Else
                cmdStart.Enabled = True
                BPArtikel_Initialisieren(False)
                BPBestelleingang_Initialisieren(False)

                ComboArtikelLiefDat.Enabled = True
                lblArtikelLiefDat.Enabled = True

                ComboArtikelLiefDat.Items.Clear()
                ComboArtikelLiefDat.Items.Add("-----")

                ' Only selection fields whose type contains "date", in any letter case, are
                ' offered, since the worker writes Date values into the chosen field.
                For Each entry As DictionaryEntry In BPSelFeldArtikel
                    BPSelFeld = entry.Value

                    If BPSelFeld.Fieldtype.ToLower.Contains("date") Then
                        ' Each entry reads "SEL<nr>", padding spaces, " - ", info, " - ", type.
                        ' With a one-character number three spaces follow, so " - " starts at
                        ' position 8 for the parsing in FormClosing and cmdStart_Click.
                        SelFeldcombo = "SEL" & BPSelFeld.SelNumber & Space(4 - Len(BPSelFeld.SelNumber)) & " - " & BPSelFeld.Fieldinfo & " - " & BPSelFeld.Fieldtype
                        ComboArtikelLiefDat.Items.Add(SelFeldcombo)
                    End If
                Next

                SelFeldLiefDat = INI.INIRead(CommonAppDataFolder & "\LiefDat2Artikel.ini", "EINSTELLUNGEN", "ARTIKELSEL", "")

                ' A saved setting without " - " leaves the placeholder selected.
                If InStr(SelFeldLiefDat, " - ") > 0 Then
                    BPArtikelSelektionsFeld = Microsoft.VisualBasic.Left(SelFeldLiefDat, InStr(SelFeldLiefDat, " - "))
                    BPArtikelSelektionsFeld = BPArtikelSelektionsFeld.Trim

                    For n = 0 To ComboArtikelLiefDat.Items.Count - 1
                        SelFeldLiefDat = ComboArtikelLiefDat.Items(n).ToString
                        ' The trailing space keeps "SEL1" from matching "SEL10". If nothing
                        ' matches, no item is selected, because the list was just rebuilt.
                        If SelFeldLiefDat.StartsWith(BPArtikelSelektionsFeld & " ") Then
                            ComboArtikelLiefDat.SelectedIndex = n
                            Exit For
                        End If
                    Next
                Else
                    ComboArtikelLiefDat.SelectedIndex = 0
                End If
                ' -----------------------------------------------------------------------------
                ' ----- Die Anmeldeinformationen speichern
                INI.INIWrite(CommonAppDataFolder & "\LiefDat2Artikel.ini", "BPANMELDUNG", "ANMELDENAME", txtBPAnmeldename.Text)
                INI.INIWrite(CommonAppDataFolder & "\LiefDat2Artikel.ini", "BPANMELDUNG", "KENNWORT", Text_Verschluesseln("<ENCRYPTION_KEY>", txtBPKennwort.Text))
                INI.INIWrite(CommonAppDataFolder & "\LiefDat2Artikel.ini", "BPANMELDUNG", "MANDANT", txtBPMandant.Text)
                INI.INIWrite(CommonAppDataFolder & "\LiefDat2Artikel.ini", "BPANMELDUNG", "FIRMENNAME", txtBPFirmenname.Text)

                Meldung = "Die Anmeldung an büro+ hat geklappt."

                Protokoll.WriteEntry(Meldung, 999)
                lblMeldung.Text = Meldung
                lblMeldung.Visible = True
                lblMeldung.BackColor = Color.LightGreen

                cmdStart.Enabled = True
                ' Auto-login is locked once logged on, so the checkbox cannot restart the login
                ' countdown.
                chkAutoLogin.Enabled = False
                If chkAutoLogin.Checked = True Then
                    ' With auto-login this goes straight into a run, and this call returns only
                    ' after cmdStart_Click has finished waiting for the worker.
                    cmdStart.PerformClick()
                End If


                ' Leaving here keeps the green message; the failure paths fall through to the red
                ' one.
                Exit Sub
            End If
        End If

        lblMeldung.Text = Meldung
        lblMeldung.Visible = True
        lblMeldung.BackColor = Color.LightCoral

    End Sub

#End Region

#Region "LiefDat2Artikel Hauptfunktion"

    ''' <summary>
    ''' Dient zum Abbruch und resetten des Formulars
    ''' </summary>
    Sub LiefDat2Artikel_Abbruch()
        cmdAbbruch.Enabled = False
        cmdLogin.Enabled = True
        cmdStart.Enabled = True

        ' Resetting to 0 matters, because cmdStart_Click treats any count above 0 in its next run
        ' as a stop request.
        Abbruch_Angefordert_Counter = 0
    End Sub

    ''' <summary>
    ''' While the closing countdown runs, Stop cancels the close instead of a run and re-enables
    ''' Login and Start, leaving the counter alone.
    ''' </summary>
    Private Sub cmdAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbbruch.Click
        If lblMeldung.Text = "alles abgearbeitet - Programm wird gleich beendet..." Then
            cmdLogin.Text = "Anmelden"
            cmdLogin.Enabled = True
            TimerAnmelden.Enabled = False
            cmdStart.Enabled = True
            Exit Sub
        End If

        Abbruch_Angefordert_Counter += 1

        If BGWLiefDat2Artikel.IsBusy Then
            BGWLiefDat2Artikel.CancelAsync()
        End If

        ' From the fourth click on, a worker that is still busy is disposed and replaced by a
        ' fresh, unstarted one with the same settings. Because the field is WithEvents, the
        ' Handles clauses attach to the new object.
        If Abbruch_Angefordert_Counter > 3 Then
            If BGWLiefDat2Artikel.IsBusy Then
                BGWLiefDat2Artikel.Dispose()
                BGWLiefDat2Artikel = New System.ComponentModel.BackgroundWorker
                BGWLiefDat2Artikel.WorkerReportsProgress = True
                BGWLiefDat2Artikel.WorkerSupportsCancellation = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread and returns only after the worker reports back. It pumps messages with
    ''' DoEvents, so Stop clicks and progress updates still arrive meanwhile.
    ''' </summary>
    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        Dim INI As New INIAccess

        ' The placeholder or an empty choice is refused before anything is saved or started.
        If ComboArtikelLiefDat.Text.Trim = "-----" Or ComboArtikelLiefDat.Text.Trim = "" Then
            MessageBox.Show("Kein gültiges Selektionsfeld hinterlegt!")
            Exit Sub
        End If

        Try
            ' Same parsing as in FormClosing.
            BPArtikelSelektionsFeld = Microsoft.VisualBasic.Left(ComboArtikelLiefDat.Text, InStr(ComboArtikelLiefDat.Text, " - ")).Trim
        Catch ex As Exception

        End Try

        ' The full combo text is saved, so cmdLogin_Click can find the entry again by its SEL
        ' prefix.
        INI.INIWrite(CommonAppDataFolder & "\LiefDat2Artikel.ini", "EINSTELLUNGEN", "ARTIKELSEL", ComboArtikelLiefDat.Text)

        Protokoll.WriteEntry("Das Selektionsfeld: " & BPArtikelSelektionsFeld & " wird verwendet.", 999)


        cmdAbbruch.Enabled = True
        ' Start stays disabled while the run lasts, so a second click cannot start a second worker.
        cmdStart.Enabled = False
        ' The loop below waits on this shared status, and only RunWorkerCompleted changes it from
        ' LAEUFT to FERTIG or AUS.
        BGWLiefdat_Status = BGW_Status.LAEUFT

        If BGWLiefDat2Artikel.IsBusy Then
            BGWLiefDat2Artikel.Dispose()
            BGWLiefDat2Artikel = New System.ComponentModel.BackgroundWorker
            BGWLiefDat2Artikel.WorkerReportsProgress = True
            BGWLiefDat2Artikel.WorkerSupportsCancellation = True
        End If

        BGWLiefDat2Artikel.RunWorkerAsync()

        ' Each pass re-sends CancelAsync once a stop was requested. Above three requests the wait
        ' ends even though the status is still LAEUFT.
        Do Until BGWLiefdat_Status <> BGW_Status.LAEUFT

            If Abbruch_Angefordert_Counter > 0 Then
                BGWLiefDat2Artikel.CancelAsync()
            End If

            If Abbruch_Angefordert_Counter > 3 Then
                Exit Do
            End If


            System.Windows.Forms.Application.DoEvents()
        Loop

        ' Status AUS (from a cancel, an error or result 50), or a worker still marked LAEUFT,
        ' resets the buttons.
        If BGWLiefdat_Status <> BGW_Status.FERTIG Then
            LiefDat2Artikel_Abbruch()
            Exit Sub
        End If


        ' A stop request that came while the worker was finishing still counts: the form is reset
        ' and no auto-close starts.
        If Abbruch_Angefordert_Counter > 0 Then
            LiefDat2Artikel_Abbruch()
            Exit Sub
        End If

        ' TimerAnmelden_Tick and cmdAbbruch_Click compare against this exact label text to know
        ' that the closing countdown is active.
        lblMeldung.Text = "alles abgearbeitet - Programm wird gleich beendet..."
        Protokoll.WriteEntry("Alles abgearbeitet - Programm wird beendet.", 999)
        TimerAnmelden.Enabled = True
        cmdLogin.Enabled = False
        ' Ten ticks until the form closes, unless Stop is clicked first.
        Anmeldezeit = 10
        cmdStart.Enabled = False

    End Sub

    ''' <summary>
    ''' Runs on the worker thread in two phases: it first collects one delivery date per article
    ''' from the order intake, then writes each into the chosen article field. Result 50 means the
    ''' intake table has no records and 100 means the pass completed; a cancel leaves without
    ''' setting a result.
    ''' </summary>
    Private Sub BGWLiefDat2Artikel_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGWLiefDat2Artikel.DoWork
        Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        Dim BGWProgress As New BGWProgress
        Dim Lieferdatum As Date = Now
        Dim Artikelliste As New Hashtable
        Dim Artikelnummer As String = ""
        Dim count As Integer = 0
        Dim Rekordanzahl As Integer = 0
        Dim BisherigesLieferdatum As Date = "01.01.1900"

        Artikelliste.Clear()

        Protokoll.WriteEntryProcedure("Lieferdaten werden gesucht...", 999)


        ' -------------------------------------------------------------------------------------------------------------------------------------------------
        ' ---------- Alle Lieferantenbestelleingänge durchgehen
        BGWProgress.Art = BGWProgressArt.MELDUNG
        ' This first report carries no counter; ProgressChanged only shows the shared Meldung for
        ' it.
        BGWProgress.Meldung = Meldung
        worker.ReportProgress(0, BGWProgress)

        ' Any range on the table is removed so First and Eof walk every record.
        If BPBestelleingang.IsRanged Then BPBestelleingang.CancelRange()
        BPBestelleingang.First()

        Rekordanzahl = BPBestelleingang.RecordCount
        If Rekordanzahl = 0 Then
            Meldung = "Kann keinen Lieferantenbestelleingang finden."
            Protokoll.WriteErrorEntry(Meldung)

            ' Any result other than 100 makes RunWorkerCompleted color the label red and set AUS.
            e.Result = 50
            Exit Sub
        End If
        count = 0

        Protokoll.WriteEntry("-------------------------------", 999)
        Protokoll.WriteEntry("Lieferantenbestelleingang wird durchsucht", 999)

        Do Until BPBestelleingang.Eof = True
            Try
                Artikelnummer = StringNOTDBNull(BPBestelleingang.Fields.Item("ArtNr").Text, "")
                ' Year 1900 marks a missing date: DateNOTDBNull defaults to it, and rows with that
                ' year, or without an article number, add nothing.
                Lieferdatum = DateNOTDBNull(BPBestelleingang.Fields.Item("LiefDat").Value, #1/1/1900#)
            Catch ex As Exception

            End Try

            If Artikelnummer = "" Then
                ' ----- Keine Artikelnummer
            ElseIf Not Lieferdatum.Year = 1900 Then
                ' ----- Es gibt einen Lieferdatum 
                Protokoll.WriteEntry("ArtNr: " & Artikelnummer & " - Lieferdatum: " & Lieferdatum.ToString & " gefunden", 999)

                ' Keeps the delivery date nearest in the future per article. Of two dates on the
                ' same side of today the earlier one is kept; of a past and a future date the
                ' future one. Example: 15.03. is stored first and 10.03. comes later, so 10.03.
                ' replaces it. An equal date keeps the first entry, because the test is strict.
                If Artikelliste.Contains(Artikelnummer) = False Then
                    Artikelliste.Add(Artikelnummer, Lieferdatum)
                Else
                    BisherigesLieferdatum = Artikelliste.Item(Artikelnummer)
                    If If((BisherigesLieferdatum < Today) = (Lieferdatum < Today), BisherigesLieferdatum > Lieferdatum, BisherigesLieferdatum < Lieferdatum) Then
                        Protokoll.WriteEntry("Jüngeres Lieferdatum gefunden.", 999)
                        Artikelliste.Remove(Artikelnummer)
                        Artikelliste.Add(Artikelnummer, Lieferdatum)
                    End If
                End If
            End If


            ' ----- Abbruch durch den Benutzer
            If worker.CancellationPending Then e.Cancel = True : Exit Sub

            ' Phase one reports as MELDUNG, so the progress bar stays hidden and only the shared
            ' message is shown.
            count += 1
            ' ----- descrete progress change - tell the gui thread, other slow-computed things
            BGWProgress.Art = BGWProgressArt.MELDUNG
            BGWProgress.Labeltext = "Bestelleingang durchsuchen"
            BGWProgress.Counter = count
            BGWProgress.Rekordanzahl = Rekordanzahl
            worker.ReportProgress(0, BGWProgress)

            BPBestelleingang.Next()
        Loop

        ' --------------------------------------------------------------------------------------------------------
        ' ----- Wenn keine Lieferdaten gefunden wurden, gibt es nichts einzutragen

        count = 0
        ' Phase two counts distinct articles, not intake rows.
        Rekordanzahl = Artikelliste.Count

        If Rekordanzahl = 0 Then
            Protokoll.WriteEntry("Keine Lieferdaten gefunden, die einzutragen wären", 999)
            ' Jumping to ProgrammEnde still sets 100, so finding nothing counts as a finished run.
            GoTo ProgrammEnde
        End If


        ' --------------------------------------------------------------------------------------------------------
        ' ----- Die Datumszahlen in die Artikeldatei schreiben

        Protokoll.WriteEntry("-------------------------------", 999)
        Try
            Protokoll.WriteEntry("Artikeldaten werden gesetzt - Tabelle Artikel, Selektionsfeld: " & BPArtikelSelektionsFeld, 999)
        Catch ex As Exception

        End Try



        ' Hashtable order is unspecified, so articles are written in no particular order.
        For Each entry As DictionaryEntry In Artikelliste

            Protokoll.WriteEntry("Beim Artikel: " & entry.Key.ToString & " wird das Datum: " & StringNOTDBNull(entry.Value, "") & " neu gesetzt.", 999)

            ' Selecting the Nr index, calling SetKey, assigning ArtNr and calling GotoKey together
            ' look the article up; GotoKey is False when no such article exists.
            BPArtikel.Indices.Item("Nr").Select()
            BPArtikel.SetKey()
            BPArtikel.Fields.Item("ArtNr").AsString = entry.Key.ToString

            If BPArtikel.GotoKey = True Then
                Try
                    ' A stored null reads as year 1900 and so differs from every collected date,
                    ' and the field is written. An equal date causes no Edit or Post.
                    If DateNOTDBNull(BPArtikel.Fields.Item(BPArtikelSelektionsFeld.Trim).Value, #1/1/1900#) <> CDate(entry.Value) Then
                        BPArtikel.Edit()
                        BPArtikel.Fields.Item(BPArtikelSelektionsFeld.Trim).Value = CDate(entry.Value)
                        BPArtikel.Post()

                        Protokoll.WriteEntry("ArtNr: " & entry.Key.ToString & " - Lieferdatum: " & CDate(entry.Value).ToString & " gesetzt.", 999)

                    Else
                        Protokoll.WriteEntry("ArtNr: " & entry.Key.ToString & " - Lieferdatum: " & CDate(entry.Value).ToString & " war schon gesetzt.", 999)
                    End If
                Catch ex As Exception
                    ' A failure on one article is logged, and the loop goes on with the next
                    ' article.
                    Protokoll.WriteErrorEntry(ex.Message)
                End Try
            Else
                Meldung = "Der Artikel: " & entry.Key.ToString & " ist nicht vorhanden - wäre wieder lieferbar ab: " & StringNOTDBNull(entry.Value, "")
                Protokoll.WriteErrorEntry(Meldung)
            End If
            ' Cancellation is checked after each article, so articles already posted stay written.
            If worker.CancellationPending Then e.Cancel = True : Exit Sub

            count = count + 1
            ' ----- descrete progress change - tell the gui thread, other slow-computed things
            BGWProgress.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
            BGWProgress.Labeltext = "Lieferdatum zuweisen"
            BGWProgress.Counter = count
            BGWProgress.Rekordanzahl = Rekordanzahl
            ' Example: article 25 of 200 gives 12.5, which CInt rounds to 12.
            worker.ReportProgress(CInt(count * 100 / Rekordanzahl), BGWProgress)

        Next

ProgrammEnde:
        e.Result = 100

    End Sub

    Private Sub BGWLiefDat2Artikel_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BGWLiefDat2Artikel.ProgressChanged

        Dim BGWProgress As BGWProgress = CType(e.UserState, BGWProgress)

        If BGWProgress.Art = BGWProgressArt.FORTSCHRITTSANZEIGE Then
            If PBarFortschritt.Visible = False Then
                PBarFortschritt.Visible = True
                lblMeldung.Visible = True
                Me.Refresh()
            End If
            ' The label and the bar change only for the first item, every 50th item and the last;
            ' for 120 articles that is 1, 50, 100 and 120.
            If BGWProgress.Counter = 1 Or BGWProgress.Counter Mod 50 = 0 Or BGWProgress.Counter = BGWProgress.Rekordanzahl Then
                lblMeldung.Text = BGWProgress.Labeltext & " - " & BGWProgress.Counter & "/" & BGWProgress.Rekordanzahl
                PBarFortschritt.Value = e.ProgressPercentage
            End If

        ElseIf BGWProgress.Art = BGWProgressArt.FEHLER Then
            Protokoll.WriteErrorEntry(BGWProgress.Meldung)
        ElseIf BGWProgress.Art = BGWProgressArt.MELDUNG Then
            ' Shows the shared Meldung, not BGWProgress.Meldung.
            lblMeldung.Text = Meldung
        End If
    End Sub

    ''' <summary>
    ''' Sets BGWLiefdat_Status, which ends the wait loop in cmdStart_Click: FERTIG only for result
    ''' 100, AUS for an error, a cancel or any other result.
    ''' </summary>
    Private Sub BGWLiefDat2Artikel_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGWLiefDat2Artikel.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            Meldung = "Ein Fehler ist bei 'LiefDat2Artikel' aufgetreten. Bitte wiederholen Sie den Vorgang mit PROTOKOLL und mailen das Protokoll zur Überprüfung an Allerex." & vbNewLine
            Meldung = Meldung & e.Error.Message
            Protokoll.WriteErrorEntry("BGWLiefDat2Artikel_RunWorkerCompleted: " & Meldung)
            BGWLiefdat_Status = BGW_Status.AUS
            ' This handler runs inside the DoEvents call of cmdStart_Click, so that loop resumes
            ' only after the message box is closed.
            MessageBox.Show(Meldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

            Exit Sub
        End If

        If e.Cancelled = True Then
            BGWLiefdat_Status = BGW_Status.AUS
            Protokoll.WriteEntry("BGWLiefDat2Artikel: ABBRUCH", 999)
            Exit Sub
        ElseIf CInt(e.Result) = 100 Then
            BGWLiefdat_Status = BGW_Status.FERTIG
            Protokoll.WriteEntry("BGWLiefDat2Artikel: FERTIG", 999)
            Exit Sub
        Else
            lblMeldung.BackColor = Color.LightCoral
            BGWLiefdat_Status = BGW_Status.AUS
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Typing into or clicking on any login field stops the auto-login countdown.
    ''' </summary>
    Private Sub txtBPAnmeldename_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBPAnmeldename.KeyDown
        TimerStop()
    End Sub

    Private Sub txtBPKennwort_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBPKennwort.KeyDown
        TimerStop()
    End Sub

    Private Sub txtBPMandant_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBPMandant.KeyDown
        TimerStop()
    End Sub


    Private Sub txtBPAnmeldename_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtBPAnmeldename.MouseClick
        TimerStop()
    End Sub

    Private Sub txtBPKennwort_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtBPKennwort.MouseClick
        TimerStop()
    End Sub

    Private Sub txtBPMandant_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtBPMandant.MouseClick
        TimerStop()
    End Sub

    ''' <summary>
    ''' Unchecking chkAutoLogin also fires its CheckedChanged handler, which disables the timer once
    ''' more and resets the caption.
    ''' </summary>
    Sub TimerStop()

        TimerAnmelden.Enabled = False
        cmdLogin.Text = "Anmelden"
        chkAutoLogin.Checked = False
    End Sub


#End Region

    ''' <summary>
    ''' Also opened automatically when cmdLogin_Click finds no valid license.
    ''' </summary>
    Private Sub cmdLizenzordner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLizenzordner.Click
        Dim PSI As New ProcessStartInfo

        PSI.FileName = CommonAppDataFolder & "\Lizenz"
        PSI.WindowStyle = ProcessWindowStyle.Normal
        Process.Start(PSI)
    End Sub

End Class
