Module mdlbpAllgemein
    'Hiermit soll die Verbindung zu büro+ (BpNT) entstehen

    Public BPapp As BpNT.Application

    ' Shown in the titles of error messages; BPInitialisieren adds the program (for example NEXT).
    Public BPProgrammversion As String = "büro+"

    ' Keys of the tables already opened, for example "BESTELLEINGANG" and "BESTELLEINGANG_INIT".
    Public BPTabelleInitialisiert As New List(Of String)

    Public Structure BPKundendatenTyp
        Public Version As String
        Public Firmenname As String
        Public Postleitzahl As String
        Public Kundennummer As String
    End Structure

    Public BPKundendaten As BPKundendatenTyp

    ''' <summary>
    ''' Logs in to büro+ with a new BpNT application object. False on a wrong login, with the
    ''' reason in the log file.
    ''' </summary>
    Public Function BPInitialisieren(ByVal Anmeldename As String, ByVal Kennwort As String, ByVal Mandant As String, ByVal Firmenname As String, ByVal Programm As String) As Boolean
        ' Tables opened under an earlier login are opened again under the new one.
        BPAPP_ComObject_loeschen(False)
        BPProgrammversion = "büro+ " & Programm
        Try
            BPapp = New BpNT.Application
            BPapp.Init(Firmenname, Mandant, Anmeldename, Kennwort)
        Catch Ex As Exception
            Protokoll.WriteEntry("BPInitialisieren: Anmeldung von " & Anmeldename & " bei Mandant " & Mandant & " fehlgeschlagen: " & Ex.Message, 999)
            Return False
        End Try
        Protokoll.WriteEntry("BPInitialisieren: " & Anmeldename & " ist bei Mandant " & Mandant & " angemeldet.", 999)
        Return True
    End Function

    ''' <summary>
    ''' Reads the customer data of the büro+ installation into BPKundendaten; no login needed.
    ''' </summary>
    Public Function BPgetKundendaten() As Boolean
        Try
            If BPapp Is Nothing Then BPapp = New BpNT.Application
            BPKundendaten.Version = BPapp.Kundendaten("Version")
            BPKundendaten.Firmenname = BPapp.Kundendaten("Firmenname")
            BPKundendaten.Postleitzahl = BPapp.Kundendaten("Postleitzahl")
            BPKundendaten.Kundennummer = BPapp.Kundendaten("Kundennummer")
        Catch Ex As Exception
            Meldung = "Fehler beim Versuch die Kundendaten zu lesen." & vbCrLf
            Meldung += Ex.Message
            Protokoll.WriteEntry("BPgetKundendaten: " & Meldung, 999)
            MsgBox(Meldung, MsgBoxStyle.Critical, "Fehler beim Zugriff auf " & BPProgrammversion)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Releases the büro+ object and forgets the tables opened through it; MitGC also collects
    ''' the garbage, so that the object is freed at once.
    ''' </summary>
    Public Sub BPAPP_ComObject_loeschen(ByVal MitGC As Boolean)
        If BPapp IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(BPapp) Then
            Runtime.InteropServices.Marshal.ReleaseComObject(BPapp)
        End If
        BPapp = Nothing
        BPTabelleInitialisiert.Clear()
        If MitGC Then
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End If
    End Sub

End Module
