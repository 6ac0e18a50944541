' Checks whether a license file in the shared application data folder matches the customer record,
' and stores the result in the module-wide Lizenz flag for other code to read. Lizenzcheck loads
' customer data when needed, decrypts the file text, extracts three labelled values and compares
' each exactly with the record. Any mismatch is logged and shown as a side-by-side comparison,
' while a missing file only leaves the flag False.
Option Explicit On
Module mdlLiefDat2Artikel

    Public BGWLiefdat_Status As mdlAllgemein.BGW_Status

    Public BPArtikelSelektionsFeld As String = ""

    ''' <summary>
    ''' Reset to False at the start of every Lizenzcheck call and set True only when all three
    ''' values match.
    ''' </summary>
    Public Lizenz As Boolean = False
    Public Sub Lizenzcheck()

        Dim strLizenzdatei As String
        Dim strText As String
        Dim intLagePos As Integer
        Dim blnfehler As Boolean
        Dim blnFehlerFN As Boolean
        Dim blnFehlerKDNR As Boolean
        Dim blnfehlerPLZ As Boolean
        Dim strFN As String
        Dim strPLZ As String
        Dim strKDNR As String
        Dim strVersion As String

        strLizenzdatei = mdlAllgemein.CommonAppDataFolder & "\Lizenz\LIEFDAT2ARTIKEL.CS"


        strText = ""
        Lizenz = False
        strFN = ""
        strPLZ = ""
        strKDNR = ""
        strVersion = ""
        ' An empty Version is taken to mean the customer data has not been loaded yet, so it is
        ' fetched only on first need.
        If BPKundendaten.Version = "" Then
            BPgetKundendaten()
        End If
        blnfehler = False
        blnfehlerPLZ = False
        blnFehlerFN = False
        blnFehlerKDNR = False
        If IO.File.Exists(strLizenzdatei) Then

            strText = My.Computer.FileSystem.ReadAllText(strLizenzdatei)
            ' After decryption, each label must be followed by its value and a carriage return.
            strText = Text_Entschluesseln("LICENSE_KEY_PLACEHOLDER", strText, True)

            intLagePos = InStr(strText, "FIRMENNAME:")
            If intLagePos > 0 Then
                ' 11 is the length of "FIRMENNAME:", so a label found at position 5 yields a value
                ' starting at 16, which is then cut before the next carriage return; the
                ' comparison is exact, so case and spaces count.
                strFN = Mid(strText, intLagePos + 11)
                intLagePos = InStr(strFN, Chr(13))
                strFN = Left(strFN, intLagePos - 1)
                If strFN <> BPKundendaten.Firmenname Then
                    blnFehlerFN = True
                End If
            Else
                blnFehlerFN = True
            End If

            intLagePos = InStr(strText, "POSTLEITZAHL:")
            If intLagePos > 0 Then
                ' 13 is the length of "POSTLEITZAHL:", the same length as "KUNDENNUMMER:" below.
                strPLZ = Mid(strText, intLagePos + 13)
                intLagePos = InStr(strPLZ, Chr(13))
                strPLZ = Left(strPLZ, intLagePos - 1)
                If strPLZ <> BPKundendaten.Postleitzahl Then
                    blnfehlerPLZ = True
                End If
            Else
                blnfehlerPLZ = True
            End If

            intLagePos = InStr(strText, "KUNDENNUMMER:")
            If intLagePos > 0 Then
                strKDNR = Mid(strText, intLagePos + 13)
                intLagePos = InStr(strKDNR, Chr(13))
                strKDNR = Left(strKDNR, intLagePos - 1)
                If strKDNR <> BPKundendaten.Kundennummer Then
                    blnFehlerKDNR = True
                End If
            Else
                blnFehlerKDNR = True
            End If

            ' All three values are extracted before any jump, so the report below can show every
            ' value, not just the first mismatch.
            If blnFehlerFN = True Then
                GoTo fehlerhafteLizenz
            End If

            If blnfehlerPLZ = True Then
                GoTo fehlerhafteLizenz
            End If


            If blnFehlerKDNR = True Then
                GoTo fehlerhafteLizenz
            End If

            If blnfehler = True Then
                GoTo fehlerhafteLizenz
            End If

            Lizenz = True
            Exit Sub
        Else
            ' With no file, no mismatch flag is set, so the label below skips the message and only
            ' clears Lizenz.
            GoTo fehlerhafteLizenz
        End If


fehlerhafteLizenz:
        ' The report appears only when a file existed and at least one value differed or its label
        ' was absent.
        If blnfehlerPLZ = True Or blnFehlerKDNR = True Or blnFehlerFN = True Then
            Meldung = "Die Lizenzdatei passt nicht zu den Kundendaten im büro+" & vbCr
            Meldung = Meldung & "Folgende Informationen sind hinterlegt:" & vbCr
            Meldung = Meldung & "Die zusätzlichen * Zeichen dienen nur der Abgrenzung um eventuell Leerzeichen zu finden." & vbCr
            Meldung = Meldung & "Lizenzdatei" & Space(40) & "BP-Kundendaten" & vbCr
            Meldung = Meldung & "-------------" & Space(40) & "-------------------------" & vbCr
            Meldung = Meldung & "*" & strKDNR & "*" & Space(47) & "*" & BPKundendaten.Kundennummer & "*" & vbCr
            Meldung = Meldung & "*" & strPLZ & "*" & Space(47) & "*" & BPKundendaten.Postleitzahl & "*" & vbCr
            Meldung = Meldung & "*" & strFN & "*" & Space(10) & "*" & BPKundendaten.Firmenname & "*" & vbCr
            ' The log entry is written before the modal box, so it is recorded even while the box
            ' waits for the user.
            Protokoll.WriteEntry("Lizenzcheck: " & Meldung, 999)
            MessageBox.Show(Meldung, "Falsche Lizenz", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
        Lizenz = False
    End Sub


End Module
