' Stores named string settings as records in an ordered dictionary keyed by name, and groups such
' stores in a collection keyed by each store's name. SetEntry and AddEntry insert a record or
' update the existing one in place. AddNumbered appends records whose names come from a running
' counter. GetValue, GetRecordAt and ToStringArray read the records back in insertion order.
' SettingEntryCollection refuses a second store with an existing name, so names stay unique in it.
Option Strict On
Option Explicit On
Imports System.Reflection
Imports App.Collections
Imports Configuration.Entries
Imports Results

Namespace Configuration.Entries
''' <summary>
''' Predstavlja objekat za skladištenje podataka.
''' </summary>
Partial Friend NotInheritable Class SettingEntry

    ''' <summary>
    ''' Holds ResultInfo records keyed by name; GetRecordAt and ToStringArray follow the order in
    ''' which records were added.
    ''' </summary>
    Private entries As OrderedDictionary
    Private entryName As String
    Private defaultValue As String
    ''' <summary>
    ''' Suffix for the next numbered record; it only increases, so removing a numbered record never
    ''' frees its number for reuse.
    ''' </summary>
    Private counter As Integer

    Sub New(name As String, value As String)
        entries = New OrderedDictionary
        entryName = ""
        defaultValue = Nothing
        counter = 0
        RegisterInstance(Me)
        ' Name and default are assigned after RegisterInstance, so during that call the name is
        ' still empty and the default is Nothing.
        entryName = name
        defaultValue = value
    End Sub

    Sub New(name As String)
        Me.New(name, Nothing)
    End Sub

    Public ReadOnly Property GetName As String
        Get
            Return entryName
        End Get
    End Property

    Public ReadOnly Property GetDefaultValue As String
        Get
            Return defaultValue
        End Get
    End Property

    Public ReadOnly Property GetCount() As Integer
        Get
            Return entries.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns the record's Value, which SetEntry and AddEntry fill. Returns Nothing when the name
    ''' is absent.
    ''' </summary>
    Public Function GetValue(name As String) As String
        Dim result As String = Nothing
        Dim item As ResultInfo = Nothing
        ' Checking first keeps the cast off a missing entry; an absent name simply yields Nothing.
        If HasEntry(name) Then
            item = CType(entries(name), ResultInfo)
            result = item.Value
        End If
        Return result
    End Function

    Public Function GetRecordAt(index As Integer) As ResultInfo
        Return CType(entries.ValueAt(index), ResultInfo)
    End Function

    Public Function ToStringArray() As String()
        Dim items As New ArrayList
        Dim item As ResultInfo = Nothing
        Dim i As Integer = 0
        Do While i < entries.Count
            item = CType(entries.ValueAt(i), ResultInfo)
            ' Numbered records are skipped, so only names added through SetEntry or AddEntry
            ' appear.
            If item.Kind = EntryKind.Named Then
                items.Add(item.Name)
            End If
            i += 1
        Loop
        ' With no Named records the upper bound is -1, which gives an empty array; e.g. three
        ' Numbered records give length 0.
        Dim result As String() = New String(items.Count - 1) {}
        items.CopyTo(result, 0)
        Return result
    End Function

    Public Function HasEntry(name As String) As Boolean
        ' Absence means the indexer returned Nothing; stored values are always non-null ResultInfo
        ' objects, so this holds for every name that was added.
        Return Not (entries(name) Is Nothing)
    End Function

    ''' <summary>
    ''' A new record is created as Named with the given source; an existing record keeps its kind
    ''' and changes only value and source.
    ''' </summary>
    Public Sub SetEntry(name As String, value As String, source As String)
        Dim item As ResultInfo = Nothing
        If Not HasEntry(name) Then
            item = New ResultInfo(name, value, EntryKind.Named, source)
            entries.Add(name, item)
        Else
            item = CType(entries(name), ResultInfo)
            item.Value = value
            item.Source = source
        End If
    End Sub

    Public Sub AddEntry(name As String, value As String)
        Dim item As ResultInfo = Nothing
        If Not HasEntry(name) Then
            item = New ResultInfo(name, value, EntryKind.Named, Nothing)
            entries.Add(name, item)
        Else
            item = CType(entries(name), ResultInfo)
            item.Value = value
            ' Unlike SetEntry, an update here sets the source to this entry's default value, while
            ' a new record starts with no source.
            item.Source = defaultValue
        End If
    End Sub

    Public Sub AddNumbered(source As String)
        ' The name is a decoded prefix plus the counter, so successive calls give suffixes 0, 1,
        ' 2, and GetValue can read these records by that name.
        Dim name As String = Messages.StringDecoder.GetString(24596) & counter
        Dim item As ResultInfo = New ResultInfo(name, Nothing, EntryKind.Numbered, source)
        entries.Add(name, item)
        ' The counter advances only after Add returns, so each record's suffix matches its
        ' creation order.
        counter += 1
    End Sub

    Public Sub AddNextEntry()
        AddNumbered(Nothing)
    End Sub

    ''' <summary>
    ''' Brisemo zadatu promjenljivu.
    ''' </summary>
    Public Sub RemoveEntry(name As String)
        ' Unknown names are ignored, so removing the same name twice has no effect.
        If HasEntry(name) Then
            entries.Remove(name)
        End If
    End Sub

End Class

End Namespace

Namespace Configuration.Collections
''' <summary>
''' Predstavlja listu objekata za skladištenje podataka.
''' </summary>
<DefaultMember("Item")>
Partial Friend Class SettingEntryCollection
    Implements IEnumerable, ICollection

    Private items As OrderedDictionary

    Public ReadOnly Property GetEntryAt(index As Integer) As SettingEntry
        Get
            Return CType(items.ValueAt(index), SettingEntry)
        End Get
    End Property

    Public ReadOnly Property GetEntryByName(name As String) As SettingEntry
        Get
            Return CType(items(name), SettingEntry)
        End Get
    End Property

    ''' <summary>
    ''' Count, SyncRoot and IsSynchronized all report the state of the underlying dictionary.
    ''' </summary>
    Public ReadOnly Property Count As Integer Implements ICollection.Count
        Get
            Return items.Count
        End Get
    End Property

    Public ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
        Get
            Return items.SyncRoot
        End Get
    End Property

    Public ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
        Get
            Return items.IsSynchronized
        End Get
    End Property

    Public Sub Add(entry As SettingEntry)
        ' The key is the entry's current name, so two stores with the same name cannot both be
        ' added.
        If items.Contains(entry.GetName) Then Throw New ArgumentException(Messages.StringDecoder.GetString(24616))
        items.Add(entry.GetName, entry)
    End Sub

    Public Sub Remove(name As String)
        items.Remove(name)
    End Sub

    Public Sub CopyTo(target As Array, index As Integer) Implements ICollection.CopyTo
        items.CopyTo(target, index)
    End Sub

    Public Sub CopyEntriesTo(target As SettingEntry(), index As Integer)
        DirectCast(items, ICollection).CopyTo(target, index)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return CType(items.GetEntryEnumerator(), IEnumerator)
    End Function

    Public Sub New()
        items = New OrderedDictionary
        RegisterInstance(Me)
    End Sub

End Class
End Namespace
