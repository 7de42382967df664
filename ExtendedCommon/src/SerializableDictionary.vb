' Adds XML serialization to a generic Dictionary. Each pair is written as an item element holding
' a key element and a value element, each serialized by an XmlSerializer for its type. ReadXml
' reverses WriteXml and adds pairs through the base Add. The protected constructor keeps the base
' binary-serialization path available.
Imports System.Reflection.Emit

Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Schema
Imports System.Runtime.Serialization

'''<summary>
''' Generic dictionary with XML schema
''' </summary>
''' <typeparam name="TKey"></typeparam>
''' <typeparam name="TValue"></typeparam>
<Serializable()>
<XmlRoot("dictionary")>
Public Class SerializableDictionary(Of TKey, TValue)
    Inherits Dictionary(Of TKey, TValue)
    Implements IXmlSerializable
#Region "Constructors - MyBase"

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(capacity As Integer)
        MyBase.New(capacity)
    End Sub
    Public Sub New(capacity As Integer, comparer As IEqualityComparer(Of TKey))
        MyBase.New(capacity, comparer)
    End Sub
    Public Sub New(dictionary As IDictionary(Of TKey, TValue))
        MyBase.New(dictionary)
    End Sub
    Public Sub New(dictionary As IDictionary(Of TKey, TValue), comparer As IEqualityComparer(Of TKey))
        MyBase.New(dictionary, comparer)
    End Sub
    Public Sub New(comparer As IEqualityComparer(Of TKey))
        MyBase.New(comparer)
    End Sub
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub
#End Region

#Region "XML Schema Methods"

    Public Function GetSchema() As XmlSchema Implements IXmlSerializable.GetSchema
        Return Nothing
    End Function

    Public Sub ReadXml(reader As XmlReader) Implements IXmlSerializable.ReadXml
        Dim keySerializer = New XmlSerializer(GetType(TKey))
        Dim valueSerializer = New XmlSerializer(GetType(TValue))

        ' An empty element has no end tag. The flag is captured before Read moves past the start
        ' tag, so an empty dictionary returns without calling ReadEndElement.
        Dim wasEmpty As Boolean = reader.IsEmptyElement
        reader.Read()

        If wasEmpty Then
            Return
        End If

        While reader.NodeType <> XmlNodeType.EndElement
            reader.ReadStartElement("item")

            reader.ReadStartElement("key")
            Dim key = CType(keySerializer.Deserialize(reader), TKey)
            reader.ReadEndElement()

            reader.ReadStartElement("value")
            Dim value = CType(valueSerializer.Deserialize(reader), TValue)
            reader.ReadEndElement()

            ' Base Add throws on a duplicate key, so a document that repeats a key fails partway,
            ' with the earlier pairs already added.
            MyBase.Add(key, value)

            reader.ReadEndElement()
            ' MoveToContent skips whitespace, so the loop test sees either the next item or the
            ' wrapper's end tag. The final ReadEndElement consumes that end tag.
            reader.MoveToContent()
        End While
        reader.ReadEndElement()
    End Sub


    ''' <summary>
    ''' Writes no wrapper element, since the caller writes it ("dictionary" by default from
    ''' XmlRoot). This matches the wrapper that ReadXml expects around the items.
    ''' </summary>
    Public Sub WriteXml(writer As XmlWriter) Implements IXmlSerializable.WriteXml
        Dim keySerializer = New XmlSerializer(GetType(TKey))
        Dim valueSerializer = New XmlSerializer(GetType(TValue))

        For Each key As TKey In MyBase.Keys
            writer.WriteStartElement("item")

            writer.WriteStartElement("key")
            keySerializer.Serialize(writer, key)
            writer.WriteEndElement()

            writer.WriteStartElement("value")
            Dim value = Me(key)
            valueSerializer.Serialize(writer, value)
            writer.WriteEndElement()

            writer.WriteEndElement()
        Next
    End Sub

#End Region


End Class
