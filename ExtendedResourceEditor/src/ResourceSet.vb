''' <summary>
''' One culture's copy of the resources, with its entries in file order.
''' </summary>
Public Class ResourceSet
    Inherits ResourceFile

    Public Status As ResourceSetStatus
    Public Items As New Common.IndexedDictionary(Of String, ResourceItem)

    ''' <summary>
    ''' The culture chooser shows each set by its culture's display name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return CultureInfo.DisplayName
    End Function
End Class
