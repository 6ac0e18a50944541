' Stand-in for the application object of büro+'s COM library BpNT (büro+ is a host program and is
' not rebuilt here). It keeps the installation in one DataSet XML file with its schema, BpNT.xml, in
' the folder named by the environment variable BPNT_DATEN, else in BpNTDaten beside this library.
Public Class Application

    Private ReadOnly mDatei As String
    Private ReadOnly mDaten As New DataSet
    Private mAngemeldet As Boolean

    Public Sub New()
        Dim Ordner As String = Environment.GetEnvironmentVariable("BPNT_DATEN")
        If String.IsNullOrEmpty(Ordner) Then
            Ordner = Path.Combine(Path.GetDirectoryName(GetType(Application).Assembly.Location), "BpNTDaten")
        End If
        mDatei = Path.Combine(Ordner, "BpNT.xml")
        mDaten.ReadXml(mDatei, XmlReadMode.ReadSchema)
    End Sub

    ''' <summary>Customer data of the installation (table Kundendaten), readable without a login.</summary>
    Public ReadOnly Property Kundendaten(ByVal Name As String) As String
        Get
            Return mDaten.Tables("Kundendaten").Rows(0)(Name).ToString
        End Get
    End Property

    ''' <summary>Logs in; throws with the reason when the company, Mandant, user or password is wrong.</summary>
    Public Sub Init(ByVal Firma As String, ByVal Mandant As String, ByVal Benutzer As String, ByVal Kennwort As String)
        mAngemeldet = False
        If Firma <> Kundendaten("Firmenname") Then
            Throw New ArgumentException("Unbekannte Firma: " & Firma)
        End If
        If mDaten.Tables("Mandanten").Rows.Find(Mandant) Is Nothing Then
            Throw New ArgumentException("Unbekannter Mandant: " & Mandant)
        End If
        Dim Zeile As DataRow = mDaten.Tables("Benutzer").Rows.Find(Benutzer)
        If Zeile Is Nothing OrElse Zeile("Kennwort").ToString <> Kennwort Then
            Throw New UnauthorizedAccessException("Anmeldename oder Kennwort falsch.")
        End If
        mAngemeldet = True
    End Sub

    Public ReadOnly Property DataSetInfos(ByVal Name As String) As DataSetInfo
        Get
            If Not mAngemeldet Then Throw New InvalidOperationException("Nicht angemeldet.")
            If Not mDaten.Tables.Contains(Name) Then Throw New ArgumentException("Unbekannte Tabelle: " & Name)
            Return New DataSetInfo(Me, mDaten.Tables(Name))
        End Get
    End Property

    ''' <summary>Writes all tables back to the data file.</summary>
    Friend Sub Speichern()
        SyncLock mDaten
            mDaten.WriteXml(mDatei, XmlWriteMode.WriteSchema)
        End SyncLock
    End Sub

End Class

''' <summary>Stand-in for BpNT's description of one table.</summary>
Public Class DataSetInfo

    Private ReadOnly mApp As Application
    Private ReadOnly mTabelle As DataTable

    Friend Sub New(ByVal App As Application, ByVal Tabelle As DataTable)
        mApp = App
        mTabelle = Tabelle
    End Sub

    Public Function CreateDataSet() As AutoDataSet
        Return New AutoDataSet(mApp, mTabelle)
    End Function

End Class
