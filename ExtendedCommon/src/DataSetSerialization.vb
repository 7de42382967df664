Imports System.Xml.Serialization
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Text
Imports System.IO

''' <summary>
''' provides methods to serialize/deserialize datasets
''' </summary>
''' <remarks>
''' datasets inherently do not serialize correctly. the dataset class needs to implement ISerializable.
''' 
''' providing serialization is delicate business because a dataset may not successfully serialize 
''' if the dataTable cannot correctly bind to it. these functions are provided as a convenience, but
''' should not be relied on to succeed. IE: make sure the target dataSet can correctly serialize.
''' </remarks>
Public NotInheritable Class DataSetSerialization
    ''' <summary>
    ''' One shared encoder serves both directions, so text written by Serialize decodes the same way
    ''' in Deserialize.
    ''' </summary>
    Private Shared encoder As UTF8Encoding = New UTF8Encoding
    Private Sub New()
    End Sub

    ''' <summary>
    ''' serialize a dataset to a string
    ''' </summary>
    ''' <typeparam name="t"></typeparam>
    ''' <param name="dataSet"></param>
    ''' <remarks>
    ''' serialize a dataset to a text format suitable to send on the wire, store in a DB, view in watches
    ''' </remarks>
    Public Shared Function Serialize(Of t As DataSet)(ByVal dataSet As t) As String
        Dim BinaryStream As MemoryStream = New MemoryStream
        ' DiffGram keeps current and original row values and row states, so pending changes
        ' survive the round trip. No schema is written, so the target type must already define the
        ' tables.
        dataSet.WriteXml(BinaryStream, XmlWriteMode.DiffGram)
        Return encoder.GetString(BinaryStream.ToArray)
    End Function
    ''' <summary>
    ''' deserialize a string into a dataSet
    ''' </summary>
    ''' <typeparam name="t"></typeparam>
    ''' <param name="SerializedDataset"></param>
    ''' <remarks>
    ''' takes a string serialized by Serialize()
    ''' </remarks>
    Public Shared Function Deserialize(Of t As DataSet)(ByVal SerializedDataSet As String) As t
        Return Deserialize(Of t)(SerializedDataSet, True)
    End Function
    ''' <summary>
    ''' takes a string serialized by Serialize()
    ''' </summary>
    ''' <typeparam name="t"></typeparam>
    ''' <param name="SerializedDataset"></param>
    ''' <param name="enforceConstaints"></param>
    ''' <remarks></remarks>
    Public Shared Function Deserialize(Of t As DataSet)(ByVal SerializedDataSet As String, ByVal enforceConstaints As Boolean) As t
        Dim bytes() As Byte = Encoder.GetBytes(SerializedDataSet)
        Dim BinaryStream As MemoryStream = New MemoryStream
        BinaryStream.Write(bytes, 0, bytes.Length)
        ' Rewind after writing so ReadXml starts at the first byte.
        BinaryStream.Position = 0

        ' t needs a public parameterless constructor, or Activator throws here.
        Dim dataSet As t = CType(Activator.CreateInstance(GetType(t)), t)
        ' Must be set before ReadXml; with False, rows breaking keys or relations load without
        ' error.
        dataSet.EnforceConstraints = enforceConstaints
        dataSet.ReadXml(BinaryStream, XmlReadMode.DiffGram)
        Return dataSet
    End Function
End Class
