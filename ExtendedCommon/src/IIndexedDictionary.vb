''' <summary>
''' A dictionary whose entries can also be reached by their position in insertion order.
''' </summary>
Public Interface IIndexedDictionary(Of TKey, TValue)
    Inherits IDictionary(Of TKey, TValue)

    Overloads Property Item(ByVal index As Integer) As TValue
    Overloads Function Remove(ByVal index As Integer) As Boolean
End Interface
