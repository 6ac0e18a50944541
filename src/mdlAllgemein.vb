Option Explicit On
Module mdlAllgemein

    Public Enum BGW_Status
        AUS
        LAEUFT
        FERTIG
    End Enum

    Public Enum BGWProgressArt
        MELDUNG
        FORTSCHRITTSANZEIGE
        FEHLER
    End Enum

    ''' <summary>
    ''' What the background worker hands to its ProgressChanged handler.
    ''' </summary>
    Public Class BGWProgress
        Public Art As BGWProgressArt
        Public Meldung As String = ""
        Public Labeltext As String = ""
        Public Counter As Integer
        Public Rekordanzahl As Integer
    End Class

    Public CommonAppDataFolder As String = ""

    Public Meldung As String = ""

    ' Entries reach the log file only while this is True (set in frmHauptform_Load).
    Public Protokollfunktion As Boolean = False

    Public Protokoll As Protokolldatei

    ''' <summary>
    ''' The log file: one line per entry, with its time.
    ''' </summary>
    Public Class Protokolldatei

        Private ReadOnly Writer As IO.StreamWriter

        Public Sub New(ByVal Dateiname As String)
            ' The folder is made here, because on case-sensitive file systems it may differ from
            ' the one made in frmHauptform_Load ("PROTOKOLL" and "Protokoll").
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Dateiname))
            Writer = New IO.StreamWriter(New IO.FileStream(Dateiname, IO.FileMode.Append, IO.FileAccess.Write, IO.FileShare.ReadWrite))
            Writer.AutoFlush = True
        End Sub

        ''' <summary>Stufe is the entry's level; the program writes all its entries with 999.</summary>
        Public Sub WriteEntry(ByVal Text As String, ByVal Stufe As Integer)
            If Not Protokollfunktion Then Exit Sub
            SyncLock Writer
                Writer.WriteLine(Now.ToString & "  " & Text)
            End SyncLock
        End Sub

        ''' <summary>An entry that begins a new step of the program.</summary>
        Public Sub WriteEntryProcedure(ByVal Text As String, ByVal Stufe As Integer)
            WriteEntry("===== " & Text, Stufe)
        End Sub

        Public Sub WriteErrorEntry(ByVal Text As String)
            WriteEntry("FEHLER: " & Text, 999)
        End Sub

        Public Sub Close()
            SyncLock Writer
                Writer.Close()
            End SyncLock
        End Sub

    End Class

    ''' <summary>
    ''' Reads and writes INI files ([Section] and Key=Value lines); section and key ignore case.
    ''' </summary>
    Public Class INIAccess

        Public Function INIRead(ByVal Datei As String, ByVal Section As String, ByVal Key As String, ByVal StandardWert As String) As String
            Dim Zeilen As List(Of String) = Lesen(Datei)
            Dim n As Integer = Suchen(Zeilen, Section, Key, Nothing)
            If n < 0 Then Return StandardWert
            Return Mid(Zeilen(n), InStr(Zeilen(n), "=") + 1).Trim
        End Function

        Public Sub INIWrite(ByVal Datei As String, ByVal Section As String, ByVal Key As String, ByVal Wert As String)
            Dim Zeilen As List(Of String) = Lesen(Datei)
            Dim Einfuegen As Integer
            Dim n As Integer = Suchen(Zeilen, Section, Key, Einfuegen)
            If n >= 0 Then
                Zeilen(n) = Key & "=" & Wert
            ElseIf Einfuegen >= 0 Then
                Zeilen.Insert(Einfuegen, Key & "=" & Wert)
            Else
                Zeilen.Add("[" & Section & "]")
                Zeilen.Add(Key & "=" & Wert)
            End If
            IO.File.WriteAllLines(Datei, Zeilen)
        End Sub

        Private Function Lesen(ByVal Datei As String) As List(Of String)
            If Not IO.File.Exists(Datei) Then Return New List(Of String)
            Return New List(Of String)(IO.File.ReadAllLines(Datei))
        End Function

        ''' <summary>
        ''' The line of the key, or -1. Einfuegen is the line behind the section's last entry, or
        ''' -1 when the section is missing.
        ''' </summary>
        Private Function Suchen(ByVal Zeilen As List(Of String), ByVal Section As String, ByVal Key As String, ByRef Einfuegen As Integer) As Integer
            Einfuegen = -1
            For n As Integer = 0 To Zeilen.Count - 1
                Dim Zeile As String = Zeilen(n).Trim
                If Zeile.StartsWith("[") Then
                    If Einfuegen >= 0 Then Exit For
                    If String.Equals(Zeile, "[" & Section & "]", StringComparison.OrdinalIgnoreCase) Then Einfuegen = n + 1
                ElseIf Einfuegen >= 0 AndAlso Zeile <> "" Then
                    If Zeile.Contains("=") AndAlso String.Equals(Zeile.Split("="c)(0).Trim, Key, StringComparison.OrdinalIgnoreCase) Then Return n
                    Einfuegen = n + 1
                End If
            Next
            Return -1
        End Function

    End Class

    ''' <summary>
    ''' Deletes the files with this extension (case ignored) that were last written more than Tage
    ''' days ago. A missing folder is left alone.
    ''' </summary>
    Public Sub DeleteFilesAfterXDays(ByVal Ordner As String, ByVal Tage As Integer, ByVal Endung As String)
        If Not IO.Directory.Exists(Ordner) Then Exit Sub
        For Each Datei As String In IO.Directory.GetFiles(Ordner)
            If String.Equals(IO.Path.GetExtension(Datei), "." & Endung, StringComparison.OrdinalIgnoreCase) AndAlso IO.File.GetLastWriteTime(Datei) < Now.AddDays(-Tage) Then
                IO.File.Delete(Datei)
            End If
        Next
    End Sub

    ''' <summary>The program's version from its assembly, with the revision only when MitRevision.</summary>
    Public Function GetProgrammversion(ByVal MitRevision As Boolean) As String
        Return Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString(If(MitRevision, 4, 3))
    End Function

    ''' <summary>
    ''' Encrypts a text with AES under a key made from Schluessel; the result is Base64 text.
    ''' </summary>
    Public Function Text_Verschluesseln(ByVal Schluessel As String, ByVal Text As String) As String
        Using Verfahren As Security.Cryptography.Aes = AesVerfahren(Schluessel)
            Using Encryptor As Security.Cryptography.ICryptoTransform = Verfahren.CreateEncryptor
                Dim Daten As Byte() = System.Text.Encoding.UTF8.GetBytes(Text)
                Dim Ergebnis As Byte() = Encryptor.TransformFinalBlock(Daten, 0, Daten.Length)
                Return Convert.ToBase64String(Verfahren.IV.Concat(Ergebnis).ToArray)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Decrypts what Text_Verschluesseln made under the same Schluessel. An empty text gives an
    ''' empty text; a text that cannot be decrypted gives an empty text too, and is written to the
    ''' log file when Protokollieren is True.
    ''' </summary>
    Public Function Text_Entschluesseln(ByVal Schluessel As String, ByVal Text As String, ByVal Protokollieren As Boolean) As String
        If Text = "" Then Return ""
        Try
            Using Verfahren As Security.Cryptography.Aes = AesVerfahren(Schluessel)
                Dim Daten As Byte() = Convert.FromBase64String(Text.Trim)
                Verfahren.IV = Daten.Take(16).ToArray
                Using Decryptor As Security.Cryptography.ICryptoTransform = Verfahren.CreateDecryptor
                    Return System.Text.Encoding.UTF8.GetString(Decryptor.TransformFinalBlock(Daten, 16, Daten.Length - 16))
                End Using
            End Using
        Catch ex As Exception
            If Protokollieren Then Protokoll.WriteErrorEntry("Text_Entschluesseln: " & ex.Message)
            Return ""
        End Try
    End Function

    Private Function AesVerfahren(ByVal Schluessel As String) As Security.Cryptography.Aes
        AesVerfahren = Security.Cryptography.Aes.Create
        AesVerfahren.Key = Security.Cryptography.SHA256.Create.ComputeHash(System.Text.Encoding.UTF8.GetBytes(Schluessel))
    End Function

    Public Function StringNOTDBNull(ByVal Wert As Object, ByVal StandardWert As String) As String
        If Wert Is Nothing OrElse IsDBNull(Wert) Then Return StandardWert
        Return CStr(Wert)
    End Function

    Public Function DateNOTDBNull(ByVal Wert As Object, ByVal StandardWert As Date) As Date
        If Wert Is Nothing OrElse IsDBNull(Wert) Then Return StandardWert
        Return CDate(Wert)
    End Function

End Module
