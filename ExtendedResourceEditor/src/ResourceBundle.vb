Public Class ResourceBundle
    Inherits Common.IndexedDictionary(Of String, ResourceSet)

    Public Base As ResourceSet

    Sub CultureRemove(ByVal key As String)
        ' Only flags the set; its entry stays in the dictionary.
        Item(key).Status = ResourceSetStatus.Deleted
    End Sub

    Function CultureExists(ByVal key As String) As Boolean
        ' Deleted sets keep their key, so ContainsKey alone isn't enough.
        Return ContainsKey(key) AndAlso Item(key).Status <> ResourceSetStatus.Deleted
    End Function

    Function CultureAdd(ByVal key As String) As ResourceSet
        Dim newSet As New ResourceSet
        newSet.Culture = key
        newSet.Status = ResourceSetStatus.New
        ' A set that was removed but not yet saved still holds the key, so it is replaced.
        If ContainsKey(key) Then Item(key) = newSet Else Add(key, newSet)
        Return newSet
    End Function
End Class
