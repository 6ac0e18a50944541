''' <summary>
''' Checks INI access and old-file deletion against real files under the temp folder, each test
''' deleting what it made afterwards.
''' </summary>
Public Class AllgemeinTests

    <Fact>
    Public Sub INIDatei_SchreibtUndLiestEintraegeNebenAnderen()
        Dim Datei As String = Path.GetTempFileName
        Dim INI As New INIAccess
        INI.INIWrite(Datei, "BPANMELDUNG", "ANMELDENAME", "Admin")
        INI.INIWrite(Datei, "EINSTELLUNGEN", "ARTIKELSEL", "SEL1")
        INI.INIWrite(Datei, "BPANMELDUNG", "MANDANT", "Muster")
        ' Section and key differ only in case, so Suchen finds the existing ANMELDENAME line and
        ' overwrites it (now with the lowercase key) instead of adding a second section.
        INI.INIWrite(Datei, "bpanmeldung", "anmeldename", "Neu")

        Assert.Equal("Neu", INI.INIRead(Datei, "BPANMELDUNG", "ANMELDENAME", ""))
        Assert.Equal("Muster", INI.INIRead(Datei, "BPANMELDUNG", "MANDANT", ""))
        Assert.Equal("SEL1", INI.INIRead(Datei, "EINSTELLUNGEN", "ARTIKELSEL", ""))
        Assert.Equal("fehlt", INI.INIRead(Datei, "EINSTELLUNGEN", "MANDANT", "fehlt"))
        ' Five lines: MANDANT was inserted behind ANMELDENAME, before [EINSTELLUNGEN], and the
        ' case-different write replaced a line instead of adding one.
        Assert.Equal(5, File.ReadAllLines(Datei).Length)
        File.Delete(Datei)
    End Sub

    <Fact>
    Public Sub AlteProtokolleWerdenGeloeschtNeueBleiben()
        Dim Ordner As String = Path.Combine(Path.GetTempPath, Path.GetRandomFileName)
        Directory.CreateDirectory(Ordner)
        Dim Alt As String = Path.Combine(Ordner, "alt.txt")
        Dim Neu As String = Path.Combine(Ordner, "neu.txt")
        Dim Anders As String = Path.Combine(Ordner, "alt.ini")
        For Each Datei As String In {Alt, Neu, Anders}
            File.WriteAllText(Datei, "")
        Next
        File.SetLastWriteTime(Alt, Now.AddDays(-10))
        File.SetLastWriteTime(Neu, Now.AddDays(-8))
        File.SetLastWriteTime(Anders, Now.AddDays(-10))

        ' With 9 days the cutoff falls between the 10- and 8-day-old files; "TXT" still matches
        ' ".txt" because case is ignored, and alt.ini stays for its extension.
        DeleteFilesAfterXDays(Ordner, 9, "TXT")

        Assert.False(File.Exists(Alt))
        Assert.True(File.Exists(Neu))
        Assert.True(File.Exists(Anders))
        Directory.Delete(Ordner, True)
    End Sub

End Class
