''' <summary>
''' Calls a few of the library's jobs as a caller would and prints what they return.
''' </summary>
Module Program
    Sub Main()
        Console.WriteLine(Extended.Common.String.Camel2Sentence("recentFilesCount"))
        Console.WriteLine(Extended.Common.String.EnglishPlural("box") & ", " & Extended.Common.String.EnglishPlural("city"))
        Console.WriteLine(Extended.Common.String.CountInstances("banana", "an"))

        Dim formatter As New VerbalDateFormatter
        ' Tomorrow at midnight plus 14.5 hours, which is 14:30 tomorrow.
        Console.WriteLine(formatter.GetVerbalDate(Date.Today.AddDays(1).AddHours(14.5)))
        Console.WriteLine(formatter.GetVerbalDate(Date.Today.AddDays(-2)))

        Dim positions As New IndexedDictionary(Of String, Integer)
        positions.Add("first", 1)
        positions.Add("second", 2)
        ' The Integer overload removes by position, not by key, so this drops "first", the entry
        ' at insertion index 0.
        positions.Remove(0)
        ' With "first" gone, position 0 now holds "second", so this prints 2.
        Console.WriteLine(positions.Item(0))

        Dim recent As New List(Of RecentItem)
        recent.Add(New RecentItem("Strings.resx", "Bundle", "/tmp/Strings.resx"))
        Dim xml As String = Serialization.Serialize(recent)
        Console.WriteLine(xml)
        ' The XML is read back into a list, and index 0 is the only item added above.
        Console.WriteLine(Serialization.Deserialize(Of List(Of RecentItem))(xml)(0).Caption)
    End Sub
End Module
