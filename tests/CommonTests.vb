Imports System.Data

''' <summary>
''' xUnit tests for the DataSet and generic serialization helpers, SerializableDictionary,
''' IndexedDictionary, RecentItem equality, the string helpers and VerbalDateFormatter.
''' </summary>
Public Class CommonTests

    ''' <summary>
    ''' A DataSet type that defines its table, as DiffGram reading needs.
    ''' </summary>
    Public Class OrdersDataSet
        Inherits DataSet

        ''' <summary>
        ''' Creates the Orders table with an Integer Id and a String Name, so every instance starts
        ''' with the same schema.
        ''' </summary>
        Public Sub New()
            Dim table As DataTable = Tables.Add("Orders")
            table.Columns.Add("Id", GetType(Integer))
            table.Columns.Add("Name", GetType(String))
            ' The primary key puts a unique constraint on Id, so two rows with Id 1 break it when
            ' constraints are enforced.
            table.PrimaryKey = New DataColumn() {table.Columns("Id")}
        End Sub
    End Class

    <Fact>
    Public Sub DataSetSerializationKeepsPendingChanges()
        Dim orders As New OrdersDataSet
        orders.Tables("Orders").Rows.Add(1, "first")
        ' AcceptChanges turns the first row from Added to Unchanged and fixes "first" as its
        ' Original version. Without it the edit below would leave the row Added, with no Original
        ' version to compare.
        orders.AcceptChanges()
        orders.Tables("Orders").Rows(0)("Name") = "changed"

        ' The Serialize output is read back as the derived type. The asserts then show that the
        ' text carries the row state and both the current and Original values.
        Dim copy As OrdersDataSet = DataSetSerialization.Deserialize(Of OrdersDataSet)(DataSetSerialization.Serialize(orders))

        Dim row As DataRow = copy.Tables("Orders").Rows(0)
        Assert.Equal(DataRowState.Modified, row.RowState)
        Assert.Equal("changed", row("Name"))
        Assert.Equal("first", row("Name", DataRowVersion.Original))
    End Sub

    <Fact>
    Public Sub DataSetSerializationEnforcesConstraintsOnlyWhenAsked()
        Dim orders As New OrdersDataSet
        ' Constraints are switched off on the source so that the second Rows.Add with Id 1 is
        ' accepted instead of raising ConstraintException.
        orders.EnforceConstraints = False
        orders.Tables("Orders").Rows.Add(1, "first")
        orders.Tables("Orders").Rows.Add(1, "same key")
        Dim text As String = DataSetSerialization.Serialize(orders)

        ' Passing False reads both duplicate rows back. The overload without that argument
        ' enforces constraints, so the same text throws.
        Assert.Equal(2, DataSetSerialization.Deserialize(Of OrdersDataSet)(text, False).Tables("Orders").Rows.Count)
        Assert.Throws(Of ConstraintException)(Function() DataSetSerialization.Deserialize(Of OrdersDataSet)(text))
    End Sub

    <Fact>
    Public Sub SerializationRoundTripsXmlNodeAndBinary()
        ' One dictionary goes through three routes: XmlNode, typed binary and untyped binary.
        Dim items As New SerializableDictionary(Of String, Integer)
        items.Add("one", 1)

        Dim node As Xml.XmlNode = Serialization.SerializeXMLDoc(items)
        ' The Deserialize overload that takes an XmlNode reads back what SerializeXMLDoc produced.
        Assert.Equal(1, Serialization.Deserialize(Of SerializableDictionary(Of String, Integer))(node)("one"))

        Dim typed As SerializableDictionary(Of String, Integer) = Serialization.Deserialize(Of SerializableDictionary(Of String, Integer))(Serialization.SerializeBinary(items))
        Assert.Equal(1, typed("one"))
        ' CObj selects the Object overload of SerializeBinary. The non-generic Deserialize returns
        ' Object, which must be cast before indexing.
        Dim untyped As Object = Serialization.Deserialize(Serialization.SerializeBinary(CObj(items)))
        Assert.Equal(1, CType(untyped, SerializableDictionary(Of String, Integer))("one"))
        ' Both overloads return just the bytes the formatter wrote.
        Dim written As New IO.MemoryStream
        ' MemoryStream.ToArray returns only the bytes written, not the spare buffer capacity, so
        ' the comparisons below are exact.
        Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        formatter.Serialize(written, items)
        Assert.Equal(written.ToArray(), Serialization.SerializeBinary(items))
        Assert.Equal(written.ToArray(), Serialization.SerializeBinary(CObj(items)))

        ' The Object overload of Serialize is paired with the Deserialize that takes a runtime
        ' Type, so the caller casts the result itself.
        Dim text As String = Serialization.Serialize(CObj(New List(Of String) From {"a"}))
        Assert.Equal("a", CType(Serialization.Deserialize(text, GetType(List(Of String))), List(Of String))(0))
    End Sub

    <Fact>
    Public Sub SerializationPassesNothingAndEmptyThrough()
        ' Each serialize route returns Nothing for a Nothing input instead of throwing.
        Assert.Null(Serialization.Serialize(Of List(Of String))(Nothing))
        Assert.Null(Serialization.SerializeXMLDoc(Of List(Of String))(Nothing))
        Assert.Null(Serialization.SerializeBinary(Of List(Of String))(Nothing))
        ' An empty string, a Nothing node and a Nothing byte array each deserialize to Nothing.
        ' The CType casts pick which overload receives the Nothing.
        Assert.Null(Serialization.Deserialize(Of List(Of String))(""))
        Assert.Null(Serialization.Deserialize(Of List(Of String))(CType(Nothing, Xml.XmlNode)))
        Assert.Null(Serialization.Deserialize(Of List(Of String))(CType(Nothing, Byte())))
    End Sub

    ''' <summary>
    ''' The Name field comes after the dictionary, so it is read back only if dictionary reading
    ''' leaves the reader on the next element.
    ''' </summary>
    Public Class Holder
        Public Items As New SerializableDictionary(Of String, Integer)
        Public Name As String
    End Class

    <Fact>
    Public Sub SerializableDictionaryIsReadBackByXmlSerializer()
        Dim holder As New Holder With {.Name = "after"}
        holder.Items.Add("one", 1)
        holder.Items.Add("two", 2)
        ' Both the entries and the field after the dictionary must survive the XmlSerializer round
        ' trip.
        Dim copy As Holder = Serialization.Deserialize(Of Holder)(Serialization.Serialize(holder))
        Assert.Equal(2, copy.Items("two"))
        Assert.Equal("after", copy.Name)

        ' An empty dictionary is one element without an end tag; what follows it must still be read.
        holder.Items.Clear()
        copy = Serialization.Deserialize(Of Holder)(Serialization.Serialize(holder))
        Assert.Empty(copy.Items)
        Assert.Equal("after", copy.Name)
    End Sub

    <Fact>
    Public Sub IndexedDictionaryKeepsPositions()
        Dim items As New IndexedDictionary(Of String, Integer)
        items.Add("a", 1)
        items.Add("b", 2)
        items.Add("c", 3)
        ' Remove with an Integer argument removes by position, here "a", and returns True. The
        ' later entries shift down: "b" to 0 and "c" to 1.
        Assert.True(items.Remove(0))
        Assert.Equal(2, items.Item(0))
        Assert.Equal(3, items.Item(1))

        ' A duplicate key is refused without disturbing the positions.
        Assert.Throws(Of ArgumentException)(Sub() items.Add("b", 9))
        ' After the refused duplicate, "d" is appended at position 2, after "b" and "c", and the
        ' count is 3.
        items.Add("d", 4)
        Assert.Equal(3, items.Count)
        Assert.Equal(4, items.Item(2))
    End Sub

    <Fact>
    Public Sub RecentItemsCompareByIdAndTypeAndSerialize()
        ' The constructor arguments are caption, type and ID, as Caption and the ID comparisons
        ' below show.
        Dim list As New List(Of RecentItem) From {New RecentItem("Strings.resx", "Bundle", "/data/Strings.resx")}
        ' This item differs in caption and in the case of its ID, yet it still counts as equal.
        ' Caption is ignored, and the ID is compared without regard to case.
        Assert.Contains(New RecentItem("other caption", "Bundle", "/DATA/strings.RESX"), list)
        ' A type that differs only in case makes the items unequal, so the type comparison is
        ' case-sensitive.
        Assert.DoesNotContain(New RecentItem("Strings.resx", "bundle", "/data/Strings.resx"), list)
        Assert.DoesNotContain(New RecentItem("Strings.resx", "Bundle", "/data/Other.resx"), list)

        Dim copy As List(Of RecentItem) = Serialization.Deserialize(Of List(Of RecentItem))(Serialization.Serialize(list))
        ' Caption plays no part in equality, so the Equal check below alone would not prove that
        ' it survived the round trip.
        Assert.Equal("Strings.resx", copy(0).Caption)
        Assert.Equal(list(0), copy(0))
    End Sub

    <Fact>
    Public Sub StringHelpers()
        ' A space is added before a capital that follows a lowercase letter. A run of capitals
        ' such as "HTMLT" gets no inner spaces, and existing spaces are not doubled.
        Assert.Equal("parse HTMLText now", Extended.Common.String.Camel2Sentence("parseHTMLText now"))
        Assert.Equal("Recent Files", Extended.Common.String.Camel2Sentence("RecentFiles"))
        Assert.Null(Extended.Common.String.Camel2Sentence(Nothing))

        ' A final "y" becomes "ies" and a final "x" takes "es"; any other ending takes "s". An
        ' all-capital word gets a capital suffix, and an empty word stays empty.
        Assert.Equal("cities", Extended.Common.String.EnglishPlural("city"))
        Assert.Equal("CITIES", Extended.Common.String.EnglishPlural("CITY"))
        Assert.Equal("boxes", Extended.Common.String.EnglishPlural("box"))
        Assert.Equal("BOXES", Extended.Common.String.EnglishPlural("BOX"))
        Assert.Equal("cats", Extended.Common.String.EnglishPlural("cat"))
        Assert.Equal("CATS", Extended.Common.String.EnglishPlural("CAT"))
        Assert.Equal("", Extended.Common.String.EnglishPlural(""))

        ' The check ignores case and returns False for Nothing. An argument longer than one
        ' character raises ArgumentException.
        Assert.True(Extended.Common.String.CharIsEnglishVowel("a"))
        Assert.True(Extended.Common.String.CharIsEnglishVowel("E"))
        Assert.False(Extended.Common.String.CharIsEnglishVowel("b"))
        Assert.False(Extended.Common.String.CharIsEnglishVowel(Nothing))
        Assert.Throws(Of ArgumentException)(Function() Extended.Common.String.CharIsEnglishVowel("ae"))

        ' Matches do not overlap: "aaa" contains "aa" only once. An empty pattern raises
        ' ArgumentNullException, while empty text simply gives 0.
        Assert.Equal(2, Extended.Common.String.CountInstances("banana", "an"))
        Assert.Equal(1, Extended.Common.String.CountInstances("aaa", "aa"))
        Assert.Equal(0, Extended.Common.String.CountInstances("", "a"))
        Assert.Throws(Of ArgumentNullException)(Function() Extended.Common.String.CountInstances("text", ""))
    End Sub

    <Fact>
    Public Sub VerbalDateFormatterNamesDaysAroundToday()
        ' Offsets from -2 to +2 days get words, 4 and 5 days get "Next" or "Last" with the
        ' weekday, and 9 days falls back to the short date. Midnight adds no time.
        Dim formatter As New VerbalDateFormatter
        Dim today As Date = Date.Today
        Assert.Equal("Today", formatter.GetVerbalDate(today))
        Assert.Equal("Tomorrow", formatter.GetVerbalDate(today.AddDays(1)))
        Assert.Equal("Day after tomorrow", formatter.GetVerbalDate(today.AddDays(2)))
        Assert.Equal("Yesterday", formatter.GetVerbalDate(today.AddDays(-1)))
        Assert.Equal("Day before yesterday", formatter.GetVerbalDate(today.AddDays(-2)))
        Assert.Equal("Next " & today.AddDays(4).ToString("dddd"), formatter.GetVerbalDate(today.AddDays(4)))
        Assert.Equal("Last " & today.AddDays(-4).ToString("dddd"), formatter.GetVerbalDate(today.AddDays(-4)))
        Assert.Equal(today.AddDays(9).ToString("d"), formatter.GetVerbalDate(today.AddDays(9)))

        ' A non-midnight time is added as 24-hour HH:mm; 14.5 hours gives 14:30, and 485 minutes
        ' gives 8 h 5 min, so 08:05. Named days join the time with " at "; a plain date joins it
        ' with a space only.
        Assert.Equal("Today at 14:30", formatter.GetVerbalDate(today.AddHours(14.5)))
        Assert.Equal("Last " & today.AddDays(-5).ToString("dddd") & " at 08:05", formatter.GetVerbalDate(today.AddDays(-5).AddMinutes(485)))
        Assert.Equal(today.AddDays(-9).ToString("d") & " 14:30", formatter.GetVerbalDate(today.AddDays(-9).AddHours(14.5)))
        ' With InsertAt off, named days also join the time with a space only.
        formatter.InsertAt = False
        Assert.Equal("Tomorrow 14:30", formatter.GetVerbalDate(today.AddDays(1).AddHours(14.5)))
    End Sub
End Class
