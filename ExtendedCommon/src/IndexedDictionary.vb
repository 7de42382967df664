''' <summary>
''' Keeps key/value pairs reachable both by key and by insertion position. A Dictionary holds the
''' values, and a List records the keys in the order they were added. Every add and remove updates
''' both, so List(i) names the key of the i-th surviving entry. Positional members turn the index
''' into a key through the List and then read or write through the Dictionary. Enumeration, Keys and
''' Values come straight from the Dictionary, so their order is the Dictionary's and is not taken
''' from the List.
''' </summary>
Public Class IndexedDictionary(Of TKey, TValue)
    Implements IIndexedDictionary(Of TKey, TValue)

    Private Dictionary As New Dictionary(Of TKey, TValue)
    ''' <summary>
    ''' Insertion-ordered keys, kept in step with Dictionary so that an integer index maps to a key.
    ''' </summary>
    Private List As New List(Of TKey)

    Public Overloads Sub Add(ByVal item As System.Collections.Generic.KeyValuePair(Of TKey, TValue)) Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of TKey, TValue)).Add
        ' Dictionary.Add runs first because it throws on a duplicate or null key, so the List is
        ' left untouched and the two collections stay matched.
        Dictionary.Add(item.Key, item.Value)
        List.Add(item.Key)
    End Sub

    Public Overloads Sub Add(ByVal key As TKey, ByVal value As TValue) Implements IIndexedDictionary(Of TKey, TValue).Add
        ' Same ordering as the pair overload, for the same reason.
        Dictionary.Add(key, value)
        List.Add(key)
    End Sub

    Public Sub Clear() Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of TKey, TValue)).Clear
        Dictionary.Clear()
        List.Clear()
    End Sub

    Public Function Contains(ByVal item As System.Collections.Generic.KeyValuePair(Of TKey, TValue)) As Boolean Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of TKey, TValue)).Contains
        ' Only the key is tested, and the pair's value is not compared.
        Return Dictionary.ContainsKey(item.Key)
    End Function

    Public Sub CopyTo(ByVal array() As System.Collections.Generic.KeyValuePair(Of TKey, TValue), ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of TKey, TValue)).CopyTo
        Throw New NotSupportedException
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of TKey, TValue)).Count
        Get
            ' The Dictionary's count equals the List's length as long as every change goes through
            ' both.
            Return Dictionary.Count
        End Get
    End Property

    Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of TKey, TValue)).IsReadOnly
        Get
            Return False
        End Get
    End Property

    Public Overloads Function Remove(ByVal item As System.Collections.Generic.KeyValuePair(Of TKey, TValue)) As Boolean Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of TKey, TValue)).Remove
        ' The pair's value is ignored. List.Remove searches linearly and returns False for a
        ' missing key, so removing an absent key changes neither collection.
        List.Remove(item.Key)
        Return Dictionary.Remove(item.Key)
    End Function

    Public Overloads Function Remove(ByVal key As TKey) As Boolean Implements IIndexedDictionary(Of TKey, TValue).Remove
        List.Remove(key)
        Return Dictionary.Remove(key)
    End Function

    Public Overloads Function Remove(ByVal index As Integer) As Boolean Implements IIndexedDictionary(Of TKey, TValue).Remove
        ' An out-of-range index throws from the List. After removal, later keys shift down by one:
        ' with keys a, b, c, Remove(0) drops a and b becomes index 0.
        Dim key As TKey = List(index)
        Return Me.Remove(key)
    End Function

    Public Function ContainsKey(ByVal key As TKey) As Boolean Implements IIndexedDictionary(Of TKey, TValue).ContainsKey
        Return Dictionary.ContainsKey(key)
    End Function

    Public Overloads Property Item(ByVal key As TKey) As TValue Implements IIndexedDictionary(Of TKey, TValue).Item
        Get
            Return Dictionary.Item(key)
        End Get
        Set(value As TValue)
            Dictionary.Item(key) = value
        End Set
    End Property

    Public Overloads Property Item(ByVal index As Integer) As TValue Implements IIndexedDictionary(Of TKey, TValue).Item
        Get
            ' The index resolves to a key through the List, and the value is then fetched by that
            ' key.
            Return Dictionary.Item(List.Item(index))
        End Get
        Set(value As TValue)
            ' Replaces the value only, so the entry keeps its position.
            Dictionary.Item(List.Item(index)) = value
        End Set
    End Property

    Public ReadOnly Property Keys() As System.Collections.Generic.ICollection(Of TKey) Implements IIndexedDictionary(Of TKey, TValue).Keys
        Get
            Return Dictionary.Keys
        End Get
    End Property

    Public Function TryGetValue(ByVal key As TKey, ByRef value As TValue) As Boolean Implements System.Collections.Generic.IDictionary(Of TKey, TValue).TryGetValue
        Return Dictionary.TryGetValue(key, value)
    End Function

    Public ReadOnly Property Values() As System.Collections.Generic.ICollection(Of TValue) Implements System.Collections.Generic.IDictionary(Of TKey, TValue).Values
        Get
            Return Dictionary.Values
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of System.Collections.Generic.KeyValuePair(Of TKey, TValue)) Implements System.Collections.Generic.IEnumerable(Of System.Collections.Generic.KeyValuePair(Of TKey, TValue)).GetEnumerator
        ' Pairs come in the Dictionary's enumeration order.
        Return Dictionary.GetEnumerator()
    End Function

    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Dictionary.GetEnumerator()
    End Function
End Class
