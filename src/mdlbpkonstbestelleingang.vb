''' <summary>
''' Creates the Bestelleingang data set from BPapp once, then binds its ArtNr field, using name
''' markers in BPTabelleInitialisiert so repeated calls skip finished steps.
''' </summary>
Module mdlbpkonstBestelleingang
    'Hiermit soll BPNT_Bestelleingang und alle Felder aus BPNT.Bestelleingang entstehen

    Public BPBestelleingang As BpNT.AutoDataSet

    Public BPBestelleingang_ArtNr As BpNT.AutoField = Nothing

    Public Sub BPKonstBestelleingang_init()
        ' If the data set is Nothing or has no ArtNr field, the error is ignored and the field
        ' stays Nothing.
        On Error Resume Next
        BPBestelleingang_ArtNr = BPBestelleingang.Fields("ArtNr")
    End Sub


    Public Function BPBestelleingang_Initialisieren(Optional ByVal MitInit As Boolean = True) As Boolean

        If BPTabelleInitialisiert.Contains("BESTELLEINGANG") Then

        Else
            Try
                BPBestelleingang = BPapp.DataSetInfos("Bestelleingang").CreateDataSet
            Catch Ex As Exception
                Meldung = "Fehler beim Versuch die Tabelle Bestelleingang zu initialisieren." & vbCrLf
                Meldung += Ex.Message
                Protokoll.WriteEntry("BPBestelleingang_Initialisieren: " & Meldung, 999)
                MsgBox(Meldung, MsgBoxStyle.Critical, "Fehler beim Zugriff auf " & BPProgrammversion)
                ' No marker is added on failure, so a later call tries again.
                Return False
            End Try
            BPTabelleInitialisiert.Add("BESTELLEINGANG")
            '... und noch auf den ersten Satz positionieren
            BPBestelleingang.First()
        End If
        ' A separate marker lets a call with MitInit False open the set, while a later True call
        ' still binds the fields once.
        If MitInit And (Not BPTabelleInitialisiert.Contains("BESTELLEINGANG_INIT")) Then
            BPKonstBestelleingang_init()
            BPTabelleInitialisiert.Add("BESTELLEINGANG_INIT")
        End If
        Return True
    End Function


End Module
