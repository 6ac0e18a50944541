Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What each test starts from: a copy of the BpNT stand-in's sample installation, no INI file
''' and no licence file, and the program's shared state as at a fresh start. Dispose closes the
''' forms, deletes what the test made and puts back an INI or licence file that was there.
''' </summary>
Public Class Umgebung
    Implements IDisposable

    Public Shared ReadOnly AppOrdner As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Allerex", "LiefDat2Artikel")
    Public Shared ReadOnly INIDatei As String = Path.Combine(AppOrdner, "LiefDat2Artikel.ini")
    Public Shared ReadOnly Lizenzdatei As String = Path.Combine(AppOrdner, "Lizenz", "LIEFDAT2ARTIKEL.CS")

    Public ReadOnly Daten As String = Path.Combine(Path.GetTempPath, Path.GetRandomFileName)
    Private ReadOnly Gesichert As New Dictionary(Of String, Byte())
    Private ReadOnly Vorher As New HashSet(Of String)
    Private ReadOnly Formulare As New List(Of frmHauptform)

    Public Sub New()
        Directory.CreateDirectory(Daten)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BpNTDaten", "BpNT.xml"), Path.Combine(Daten, "BpNT.xml"))
        Environment.SetEnvironmentVariable("BPNT_DATEN", Daten)
        If Directory.Exists(AppOrdner) Then Vorher.UnionWith(Directory.GetFiles(AppOrdner, "*", SearchOption.AllDirectories))
        For Each Datei As String In {INIDatei, Lizenzdatei}
            If File.Exists(Datei) Then
                Gesichert(Datei) = File.ReadAllBytes(Datei)
                File.Delete(Datei)
            End If
        Next
        BPAPP_ComObject_loeschen(False)
        BPKundendaten = Nothing
        Lizenz = False
    End Sub

    ''' <summary>The main form, loaded through its own Load handler, with the auto login off.</summary>
    Public Function Hauptform(Optional ByVal AutoLogin As Boolean = False) As frmHauptform
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
        Dim Form As New frmHauptform
        Formulare.Add(Form)
        Form.Show()
        Form.chkAutoLogin.Checked = AutoLogin
        Return Form
    End Function

    ''' <summary>
    ''' The state behind the licence check: logged in to the sample installation, both tables
    ''' opened with the program's own functions, Start enabled and the field chosen.
    ''' </summary>
    Public Function Angemeldet(ByVal Feld As String) As frmHauptform
        Dim Form As frmHauptform = Hauptform()
        Assert.True(BPInitialisieren("Admin", "geheim", "Muster", "Muster Handel GmbH", "NEXT"))
        Assert.True(BPArtikel_Initialisieren(False))
        Assert.True(BPBestelleingang_Initialisieren(False))
        Form.ComboArtikelLiefDat.Items.Add(Feld)
        Form.ComboArtikelLiefDat.SelectedIndex = 0
        Form.cmdStart.Enabled = True
        Return Form
    End Function

    ''' <summary>The sample installation's data as the stand-in keeps it on disk.</summary>
    Public Function Tabelle(ByVal Name As String) As DataTable
        Dim DS As New DataSet
        DS.ReadXml(Path.Combine(Daten, "BpNT.xml"), XmlReadMode.ReadSchema)
        Return DS.Tables(Name)
    End Function

    ''' <summary>All that the log files of this test hold.</summary>
    Public Function Protokolltext() As String
        Protokoll.Close()
        Return String.Join("", Directory.GetFiles(AppOrdner, "Protokoll *.txt", SearchOption.AllDirectories).Where(Function(D) Not Vorher.Contains(D)).Select(Function(D) File.ReadAllText(D)))
    End Function

    ''' <summary>Runs Aktion, closes each message box that it opens and returns their texts.</summary>
    Public Shared Function Meldungen(ByVal Aktion As Action) As List(Of String)
        Dim Texte As New List(Of String)
        Dim Uhr As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler Uhr.Tick, Sub()
                                 For Each Box As Form In Application.OpenForms.Cast(Of Form).Where(Function(F) Not TypeOf F Is frmHauptform).ToList
                                     Texte.Add(CStr(Box.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Box)))
                                     Box.Close()
                                 Next
                             End Sub
        Uhr.Start()
        Aktion()
        Uhr.Dispose()
        Return Texte
    End Function

    ''' <summary>Runs Aktion once, when the worker's first progress report reaches the form.</summary>
    Public Shared Sub WaehrendDesLaufs(ByVal Form As frmHauptform, ByVal Aktion As Action)
        Dim Erledigt As Boolean = False
        AddHandler Form.BGWLiefDat2Artikel.ProgressChanged, Sub()
                                                                If Not Erledigt Then Erledigt = True : Aktion()
                                                            End Sub
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each Form As frmHauptform In Formulare
            If Not Form.IsDisposed Then Form.Close()
        Next
        Protokollfunktion = False
        For Each Datei As String In Directory.GetFiles(AppOrdner, "*", SearchOption.AllDirectories)
            If Not Vorher.Contains(Datei) Then File.Delete(Datei)
        Next
        For Each Eintrag As KeyValuePair(Of String, Byte()) In Gesichert
            File.WriteAllBytes(Eintrag.Key, Eintrag.Value)
        Next
        Directory.Delete(Daten, True)
    End Sub

End Class
