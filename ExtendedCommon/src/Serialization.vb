''' <summary>
''' Converts objects to and from XML text, XmlDocument nodes and BinaryFormatter byte arrays through
''' shared methods, and the private constructor keeps the class from being instantiated. Each
''' serializer writes into a MemoryStream, and each stream-based deserializer fills one and rewinds
''' it to position 0 before reading. Serializing picks the type from the object's runtime type,
''' while the generic deserializers use the type argument, so a value saved from a derived instance
''' must be read back with that derived type. The generic overloads return Nothing for null input
''' (and for an empty string), but the untyped ones in the ObjToString region have no such check.
''' </summary>
Public NotInheritable Class Serialization
  Private Sub New()
  End Sub


#Region "Xml"

  Public Shared Function Serialize(Of T)(ByVal obj As T) As String
    If obj Is Nothing Then Return Nothing
    Dim ms As New IO.MemoryStream
    ' obj.GetType is used rather than T, so a variable typed as a base class that holds a derived
    ' instance produces the derived type's root element.
    Dim serializer As New Xml.Serialization.XmlSerializer(obj.GetType)
    serializer.Serialize(ms, obj)
    ' The bytes are decoded as UTF-8, the same encoding the string overload of Deserialize uses to
    ' turn the text back into bytes.
    Dim utf8 As New Text.UTF8Encoding
    Return utf8.GetString(ms.ToArray)
  End Function

  Public Shared Function Serialize(Of t)(ByVal obj As t, ByVal extraTypes() As Type) As String
    If obj Is Nothing Then Return Nothing
    Dim ms As New IO.MemoryStream
    ' extraTypes lets the serializer handle members whose runtime types cannot be found from the
    ' root type alone.
    Dim serializer As New Xml.Serialization.XmlSerializer(obj.GetType, extraTypes)
    serializer.Serialize(ms, obj)
    Dim utf8 As New Text.UTF8Encoding
    Return utf8.GetString(ms.ToArray)
  End Function

  Public Shared Function SerializeXMLDoc(Of t)(ByVal obj As t) As Xml.XmlNode
    If obj Is Nothing Then Return Nothing
    Dim strm As New IO.MemoryStream
    Dim serializer As New Xml.Serialization.XmlSerializer(obj.GetType)
    serializer.Serialize(strm, obj)

    ' Rewind so that doc.Load reads from the start; left at the end, it would see no content.
    strm.Position = 0
    Dim doc As New Xml.XmlDocument
    doc.Load(strm)
    Return doc
  End Function

  Public Shared Function SerializeBinary(Of t)(ByVal obj As t) As Byte()
    If obj Is Nothing Then Return Nothing
    Dim ms As New IO.MemoryStream

    Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
    formatter.Serialize(ms, obj)
    Return ms.ToArray
  End Function

  Public Shared Function Deserialize(Of t)(ByVal serializedObject As String) As t
    ' For a value type t, Nothing becomes its default value, for example 0 for Integer.
    If String.IsNullOrEmpty(serializedObject) Then
      Return Nothing
    Else
      Dim ms As New IO.MemoryStream
      Dim utf8 As New Text.UTF8Encoding
      Dim tmp() As Byte = utf8.GetBytes(serializedObject)
      ms.Write(tmp, 0, tmp.Length)
      ' Writing leaves the position at the end, so the stream is rewound before the serializer
      ' reads it.
      ms.Position = 0

      ' The root element must match t, so text produced by Serialize from a derived instance needs
      ' t to be that derived type.
      Dim deserializer As New Xml.Serialization.XmlSerializer(GetType(t))
      Dim o As Object = deserializer.Deserialize(ms)
      Return CType(o, t)
    End If
  End Function

  Public Shared Function Deserialize(Of t)(ByVal serializedObject As Xml.XmlNode) As t
    If serializedObject Is Nothing Then
      Return Nothing
    Else
      Dim nodeReader As New Xml.XmlNodeReader(serializedObject)
      Dim deserializer As New Xml.Serialization.XmlSerializer(GetType(t))

      Dim obj As t = CType(deserializer.Deserialize(nodeReader), t)
      Return obj
    End If
  End Function

  Public Shared Function Deserialize(Of t)(ByVal serializedObject() As Byte) As t
    If serializedObject Is Nothing Then
      Return Nothing
    Else
      Dim ms As New IO.MemoryStream
      ms.Write(serializedObject, 0, serializedObject.Length)

      ' Rewinding is required here for the same reason as in the string overload.
      ms.Position = 0
      Dim bin As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
      Dim o As Object = bin.Deserialize(ms)
      Return CType(o, t)
    End If
  End Function

#End Region

#Region "ObjToString"

  Public Shared Function Serialize(ByVal obj As Object) As String
    Dim ms As New IO.MemoryStream
    ' There is no null check, so obj.GetType throws a NullReferenceException when obj is Nothing.
    Dim serializer As New Xml.Serialization.XmlSerializer(obj.GetType)
    serializer.Serialize(ms, obj)
    Dim utf8 As New Text.UTF8Encoding
    Return utf8.GetString(ms.ToArray)
  End Function

  Public Shared Function SerializeBinary(ByVal obj As Object) As Byte()
    Dim ms As New IO.MemoryStream
    Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
    formatter.Serialize(ms, obj)
    Return ms.ToArray
  End Function

  ''' <summary>
  ''' Untyped counterpart of Deserialize(Of t)(String) with no empty-input guard, so callers must
  ''' pass XML produced for the same type.
  ''' </summary>
  Public Shared Function Deserialize(ByVal serializedObject As String, ByVal type As Type) As Object

    Dim ms As New IO.MemoryStream
    Dim utf8 As New Text.UTF8Encoding
    Dim tmp() As Byte = utf8.GetBytes(serializedObject)
    ms.Write(tmp, 0, tmp.Length)
    ms.Position = 0

    Dim deserializer As New Xml.Serialization.XmlSerializer(type)
    Return deserializer.Deserialize(ms)

  End Function

  ''' <summary>
  ''' Reads arrays from either SerializeBinary overload and returns Object, which the caller must
  ''' cast.
  ''' </summary>
  Public Shared Function Deserialize(ByVal serializedObject() As Byte) As Object
    Dim ms As New IO.MemoryStream
    ms.Write(serializedObject, 0, serializedObject.Length)

    ms.Position = 0
    Dim bin As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
    Return bin.Deserialize(ms)
  End Function

#End Region
End Class
