' Stand-in for BpNT's table cursor and its fields and indices (büro+ is a host program and is not
' rebuilt here). It walks one DataTable of the stand-in's data file; Post writes the file back.
Public Class AutoDataSet

    Private Enum Modus
        Lesen
        Bearbeiten
        Schluessel
    End Enum

    Private ReadOnly mApp As Application
    Friend ReadOnly Tabelle As DataTable
    Private mPosition As Integer
    Private mModus As Modus = Modus.Lesen
    Private mIndex As UniqueConstraint
    Private ReadOnly mSchluessel As New Dictionary(Of DataColumn, Object)

    Public ReadOnly Property Fields As AutoFields
    Public ReadOnly Property Indices As AutoIndices

    Friend Sub New(ByVal App As Application, ByVal Tabelle As DataTable)
        mApp = App
        Me.Tabelle = Tabelle
        Fields = New AutoFields(Me)
        Indices = New AutoIndices(Me)
    End Sub

    ''' <summary>The stand-in sets no ranges, so the whole table is always in view.</summary>
    Public ReadOnly Property IsRanged As Boolean
        Get
            Return False
        End Get
    End Property

    Public Sub CancelRange()
    End Sub

    Public ReadOnly Property RecordCount As Integer
        Get
            Return Tabelle.Rows.Count
        End Get
    End Property

    Public ReadOnly Property Eof As Boolean
        Get
            Return mPosition >= Tabelle.Rows.Count
        End Get
    End Property

    Public Sub First()
        mPosition = 0
        mModus = Modus.Lesen
    End Sub

    Public Sub [Next]()
        If Not Eof Then mPosition += 1
        mModus = Modus.Lesen
    End Sub

    Friend Sub IndexWaehlen(ByVal Index As UniqueConstraint)
        mIndex = Index
    End Sub

    ''' <summary>Field values set from now on fill the search key of the selected index.</summary>
    Public Sub SetKey()
        If mIndex Is Nothing Then Throw New InvalidOperationException("Kein Index gewählt.")
        mSchluessel.Clear()
        mModus = Modus.Schluessel
    End Sub

    ''' <summary>Goes to the record whose index fields equal the key; False leaves the position.</summary>
    Public Function GotoKey() As Boolean
        mModus = Modus.Lesen
        For n As Integer = 0 To Tabelle.Rows.Count - 1
            Dim Passt As Boolean = True
            For Each Spalte As DataColumn In mIndex.Columns
                Dim Wert As Object = Nothing
                If Not mSchluessel.TryGetValue(Spalte, Wert) OrElse Not Tabelle.Rows(n)(Spalte).Equals(Convert.ChangeType(Wert, Spalte.DataType)) Then
                    Passt = False
                End If
            Next
            If Passt Then
                mPosition = n
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub Edit()
        If Eof Then Throw New InvalidOperationException("Kein aktueller Datensatz.")
        mModus = Modus.Bearbeiten
    End Sub

    Public Sub Post()
        If mModus <> Modus.Bearbeiten Then Throw New InvalidOperationException("Datensatz wird nicht bearbeitet.")
        mModus = Modus.Lesen
        mApp.Speichern()
    End Sub

    Friend Function Lesen(ByVal Spalte As DataColumn) As Object
        If mModus = Modus.Schluessel Then
            Dim Wert As Object = Nothing
            Return If(mSchluessel.TryGetValue(Spalte, Wert), Wert, DBNull.Value)
        End If
        If Eof Then Return DBNull.Value
        Return Tabelle.Rows(mPosition)(Spalte)
    End Function

    Friend Sub Schreiben(ByVal Spalte As DataColumn, ByVal Wert As Object)
        Select Case mModus
            Case Modus.Schluessel
                mSchluessel(Spalte) = Wert
            Case Modus.Bearbeiten
                Tabelle.Rows(mPosition)(Spalte) = If(Wert, DBNull.Value)
            Case Else
                Throw New InvalidOperationException("Datensatz wird nicht bearbeitet.")
        End Select
    End Sub

End Class

''' <summary>The fields of an AutoDataSet, by name (case is ignored) or in table order.</summary>
Public Class AutoFields
    Implements IEnumerable

    Private ReadOnly mDataSet As AutoDataSet

    Friend Sub New(ByVal DataSet As AutoDataSet)
        mDataSet = DataSet
    End Sub

    Default Public ReadOnly Property Item(ByVal Name As String) As AutoField
        Get
            If Not mDataSet.Tabelle.Columns.Contains(Name) Then Throw New ArgumentException("Unbekanntes Feld: " & Name)
            Return New AutoField(mDataSet, mDataSet.Tabelle.Columns(Name))
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Dim Liste As New List(Of AutoField)
        For Each Spalte As DataColumn In mDataSet.Tabelle.Columns
            Liste.Add(New AutoField(mDataSet, Spalte))
        Next
        Return Liste.GetEnumerator
    End Function

End Class

''' <summary>One field of the current record, or of the search key after SetKey.</summary>
Public Class AutoField

    Private ReadOnly mDataSet As AutoDataSet
    Private ReadOnly mSpalte As DataColumn

    Friend Sub New(ByVal DataSet As AutoDataSet, ByVal Spalte As DataColumn)
        mDataSet = DataSet
        mSpalte = Spalte
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return mSpalte.ColumnName
        End Get
    End Property

    ''' <summary>The field's description, kept as the column's caption in the data file.</summary>
    Public ReadOnly Property Info As String
        Get
            Return mSpalte.Caption
        End Get
    End Property

    ''' <summary>The field's type, as the name of the column's data type (for example DateTime).</summary>
    Public ReadOnly Property FieldType As String
        Get
            Return mSpalte.DataType.Name
        End Get
    End Property

    Public Property Value As Object
        Get
            Return mDataSet.Lesen(mSpalte)
        End Get
        Set(ByVal Wert As Object)
            mDataSet.Schreiben(mSpalte, Wert)
        End Set
    End Property

    Public ReadOnly Property Text As String
        Get
            Return Value.ToString
        End Get
    End Property

    Public Property AsString As String
        Get
            Return Text
        End Get
        Set(ByVal Wert As String)
            Value = Wert
        End Set
    End Property

End Class

''' <summary>The indices of an AutoDataSet: the unique constraints of its table, by name.</summary>
Public Class AutoIndices

    Private ReadOnly mDataSet As AutoDataSet

    Friend Sub New(ByVal DataSet As AutoDataSet)
        mDataSet = DataSet
    End Sub

    Default Public ReadOnly Property Item(ByVal Name As String) As AutoIndex
        Get
            Dim Index As UniqueConstraint = TryCast(mDataSet.Tabelle.Constraints(Name), UniqueConstraint)
            If Index Is Nothing Then Throw New ArgumentException("Unbekannter Index: " & Name)
            Return New AutoIndex(mDataSet, Index)
        End Get
    End Property

End Class

Public Class AutoIndex

    Private ReadOnly mDataSet As AutoDataSet
    Private ReadOnly mIndex As UniqueConstraint

    Friend Sub New(ByVal DataSet As AutoDataSet, ByVal Index As UniqueConstraint)
        mDataSet = DataSet
        mIndex = Index
    End Sub

    Public Sub [Select]()
        mDataSet.IndexWaehlen(mIndex)
    End Sub

End Class
