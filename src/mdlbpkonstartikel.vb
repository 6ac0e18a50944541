Module mdlbpkonstArtikel
    'Hiermit soll BPNT_Artikel und die Liste der Selektionsfelder aus BPNT.Artikel entstehen

    Public BPArtikel As BpNT.AutoDataSet

    ''' <summary>A selection field Sel&lt;n&gt; of the article table.</summary>
    Public Class BPSelFeldInfo
        Public SelNumber As String
        Public Fieldinfo As String
        Public Fieldtype As String
    End Class

    ' The selection fields of the article table by their number, filled when the table is opened.
    Public BPSelFeldArtikel As New SortedList

    Public BPSelFeld As BPSelFeldInfo

    Public Sub BPKonstArtikel_SelFelder()
        BPSelFeldArtikel.Clear()
        For Each Feld As BpNT.AutoField In BPArtikel.Fields
            If Feld.Name.ToUpper.StartsWith("SEL") AndAlso IsNumeric(Mid(Feld.Name, 4)) Then
                BPSelFeld = New BPSelFeldInfo
                BPSelFeld.SelNumber = Mid(Feld.Name, 4)
                BPSelFeld.Fieldinfo = Feld.Info
                BPSelFeld.Fieldtype = Feld.FieldType
                BPSelFeldArtikel.Add(CInt(BPSelFeld.SelNumber), BPSelFeld)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Opens the article table once. MitInit keeps the call form of BPBestelleingang_Initialisieren;
    ''' the article table binds no fields.
    ''' </summary>
    Public Function BPArtikel_Initialisieren(Optional ByVal MitInit As Boolean = True) As Boolean

        If BPTabelleInitialisiert.Contains("ARTIKEL") Then

        Else
            Try
                BPArtikel = BPapp.DataSetInfos("Artikel").CreateDataSet
            Catch Ex As Exception
                Meldung = "Fehler beim Versuch die Tabelle Artikel zu initialisieren." & vbCrLf
                Meldung += Ex.Message
                Protokoll.WriteEntry("BPArtikel_Initialisieren: " & Meldung, 999)
                MsgBox(Meldung, MsgBoxStyle.Critical, "Fehler beim Zugriff auf " & BPProgrammversion)
                Return False
            End Try
            BPTabelleInitialisiert.Add("ARTIKEL")
            '... und noch auf den ersten Satz positionieren
            BPArtikel.First()
            BPKonstArtikel_SelFelder()
        End If
        Return True
    End Function

End Module
