' Keeps key/value pairs in insertion order by storing each pair twice: a Hashtable answers key
' lookups and an ArrayList of DictionaryEntry values holds position. The Item setter, Add, Clear,
' Insert3, Remove, RemoveAt2 and SetValueAt each update both stores. Positional members work on
' the list, while the Item getter and Contains read the hash. The enumerator class walks the same
' ArrayList by index, yielding entries in list order.
Namespace App.Collections

Friend NotInheritable Class OrderedDictionary
    Implements IDictionary

    ''' <summary>
    ''' Key lookup store; its keys and values must match those in entries.
    ''' </summary>
    Private hash As New Hashtable
    ''' <summary>
    ''' Ordered store of DictionaryEntry values; an entry's index here is the position seen by Keys,
    ''' Values, ValueAt and enumeration.
    ''' </summary>
    Private entries As New ArrayList

    Public ReadOnly Property Count() As Integer Implements ICollection.Count
        Get
            Return entries.Count
        End Get
    End Property

    Public ReadOnly Property IsFixedSize() As Boolean Implements IDictionary.IsFixedSize
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsReadOnly() As Boolean Implements IDictionary.IsReadOnly
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' An index outside 0 to Count-1 is rejected by the ArrayList itself, not by a check here.
    ''' </summary>
    Public Function ValueAt(ByVal key As Integer) As Object
        Dim entry As DictionaryEntry = DirectCast(entries(key), DictionaryEntry)
        Return entry.Value
    End Function

    ''' <summary>
    ''' Replaces a value but keeps its key and place, e.g. with entries a,b,c, SetValueAt(1, v)
    ''' changes b in both stores and leaves the order a,b,c.
    ''' </summary>
    Public Sub SetValueAt(ByVal key As Integer, ByVal value As Object)
        If key >= 0 AndAlso key < Me.Count Then
            Dim entry As DictionaryEntry = DirectCast(entries(key), DictionaryEntry)
            Dim entryKey As Object = entry.Key
            ' DictionaryEntry is a structure, so the slot gets a new entry rather than an edited
            ' copy.
            entries(key) = New DictionaryEntry(entryKey, value)
            hash(entryKey) = value
        Else
            Throw New ArgumentOutOfRangeException("key")
        End If
    End Sub

    Default Public Property Item(ByVal key As Object) As Object Implements IDictionary.Item
        Set(ByVal value As Object)
            ' An existing key keeps its position; only a new key is appended, through Add.
            If Me.Contains(key) Then
                hash(key) = value
                ' IndexOfKey scans the list, so updating an existing key costs time in proportion
                ' to Count.
                entries(IndexOfKey(key)) = New DictionaryEntry(key, value)
            Else
                Me.Add(key, value)
            End If
        End Set
        Get
            ' Read from the Hashtable, so a missing key gives Nothing instead of throwing.
            Return hash(key)
        End Get
    End Property

    ''' <summary>
    ''' Each call builds a new list, so the result is a snapshot in insertion order.
    ''' </summary>
    Public ReadOnly Property Keys() As ICollection Implements IDictionary.Keys
        Get
            Dim k As New ArrayList()

            For i As Integer = 0 To entries.Count - 1
                Dim entry As DictionaryEntry = DirectCast(entries(i), DictionaryEntry)
                k.Add(entry.Key)
            Next

            Return k
        End Get
    End Property

    Public ReadOnly Property Values() As ICollection Implements IDictionary.Values
        Get
            Dim result As New ArrayList()

            For i As Integer = 0 To entries.Count - 1
                Dim entry As DictionaryEntry = DirectCast(entries(i), DictionaryEntry)
                result.Add(entry.Value)
            Next

            Return result
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements ICollection.SyncRoot
        Get
            Return Me
        End Get
    End Property

    Public Sub Add(ByVal key As Object, ByVal value As Object) Implements IDictionary.Add
        ' Hashtable.Add throws on a duplicate key before the list is touched, so no second entry
        ' is appended.
        hash.Add(key, value)
        entries.Add(New DictionaryEntry(key, value))
    End Sub

    Public Sub Clear() Implements IDictionary.Clear
        hash.Clear()
        entries.Clear()
    End Sub

    Public Function Contains(ByVal key As Object) As Boolean Implements IDictionary.Contains
        Return hash.Contains(key)
    End Function

    ''' <summary>
    ''' Both CopyTo overloads copy from the Hashtable, so the destination follows hash order, not
    ''' insertion order.
    ''' </summary>
    Public Sub CopyTo(ByVal dest As Array, ByVal index As Integer) Implements ICollection.CopyTo
        hash.CopyTo(dest, index)
    End Sub

    Public Sub CopyTo(ByVal dest() As DictionaryEntry, ByVal index As Integer)
        hash.CopyTo(dest, index)
    End Sub

    Public Sub Insert3(ByVal index As Integer, ByVal key As Object, ByVal value As Object)
        ' An index equal to Count appends at the end; a duplicate key throws in hash.Add before
        ' the list changes.
        If index <= Me.Count Then
            hash.Add(key, value)
            entries.Insert(index, New DictionaryEntry(key, value))
        Else
            Throw New ArgumentOutOfRangeException("index")
        End If
    End Sub

    Public Sub Remove(ByVal key As Object) Implements IDictionary.Remove
        ' A missing key is ignored rather than raising an error.
        If Not hash.Contains(key) Then Return
        hash.Remove(key)
        ' IndexOfKey scans only entries, so removing from the hash first does not stop it finding
        ' the position.
        entries.RemoveAt(IndexOfKey(key))
    End Sub

    Public Sub RemoveAt2(ByVal index As Integer)
        If index < Me.Count Then
            ' The key is read from the list entry so both stores drop the same pair.
            hash.Remove(DirectCast(entries(index), DictionaryEntry).Key)
            entries.RemoveAt(index)
        Else
            Throw New ArgumentOutOfRangeException("index")
        End If
    End Sub

    ''' <summary>
    ''' All three enumerator methods wrap the same list; the two interface ones are private and
    ''' reached through IDictionary, IEnumerable or For Each.
    ''' </summary>
    Public Function GetEntryEnumerator() As IEnumerator
        Return New Enumerators.OrderedDictionaryEnumerator(entries)
    End Function

    Private Function GetDictionaryEnumerator() As IDictionaryEnumerator Implements IDictionary.GetEnumerator
        Return New Enumerators.OrderedDictionaryEnumerator(entries)
    End Function

    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return New Enumerators.OrderedDictionaryEnumerator(entries)
    End Function

    Private Function IndexOfKey(ByVal key As Object) As Integer
        For i As Integer = 0 To Me.Count - 1
            Dim entry As DictionaryEntry = DirectCast(entries(i), DictionaryEntry)
            ' Matching uses the stored key's Equals, so a key found in the hash is found here too.
            If entry.Key.Equals(key) Then Return i
        Next

        Return -1
    End Function

End Class
End Namespace

Namespace App.Collections.Enumerators

''' <summary>
''' Holds the dictionary's own ArrayList, so changes made while enumerating show up at the next
''' read.
''' </summary>
Friend NotInheritable Class OrderedDictionaryEnumerator
    Implements IEnumerator, IDictionaryEnumerator

    Private position As Integer
    Private entries As ArrayList

    Friend Sub New(ByVal l As ArrayList)
        position = -1
        entries = l
    End Sub

    Private ReadOnly Property CurrentValue() As Object Implements IEnumerator.Current
        Get
            ' Reading before the first MoveNext (position -1) or past the last entry throws.
            If position < 0 OrElse position >= entries.Count Then Throw New InvalidOperationException()
            Return entries(position)
        End Get
    End Property

    Public Function CurrentEntry() As DictionaryEntry
        If position < 0 OrElse position >= entries.Count Then Throw New InvalidOperationException()
        Return DirectCast(entries(position), DictionaryEntry)
    End Function

    Public ReadOnly Property Entry() As DictionaryEntry Implements IDictionaryEnumerator.Entry
        Get
            Return CurrentEntry()
        End Get
    End Property

    Public ReadOnly Property Key() As Object Implements IDictionaryEnumerator.Key
        Get
            ' Key and Value go through CurrentEntry, so they share its range check.
            Return Entry.Key
        End Get
    End Property

    Public ReadOnly Property Value() As Object Implements IDictionaryEnumerator.Value
        Get
            Return Entry.Value
        End Get
    End Property

    Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
        ' Position keeps rising past the end, so after MoveNext returns False the current members
        ' throw until Reset sets it back to -1.
        position += 1

        If position >= entries.Count Then Return False

        Return True
    End Function

    Public Sub Reset() Implements IEnumerator.Reset
        position = -1
    End Sub

End Class
End Namespace
