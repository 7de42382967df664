''' <summary>
''' represents an item to display in the recent history menu
''' </summary>
Public Class RecentItem
    Implements IEquatable(Of RecentItem)

    Private _Type As String
    Private _ID As String

    Private _Caption As String

    ''' <summary>
    ''' A parameterless constructor lets XmlSerializer create instances when reading a saved list.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal Caption As String, ByVal Type As String, ByVal ID As String)
        Me.Caption = Caption
        Me.Type = Type
        Me.ID = ID
    End Sub

    'keep a reference to the menu item
    <Xml.Serialization.XmlIgnore()> _
    Public Property MenuItem As Object

    ''' <summary>
    ''' the type of the item, each application can use this to
    ''' simplify what they need to create this item
    ''' </summary>
    Public Property Type() As String
        Get
            Return _Type
        End Get
        Set(ByVal value As String)
            _Type = value
        End Set
    End Property

    ''' <summary>
    ''' the caption text used to generate the menu item
    ''' </summary>
    Public Property Caption() As String
        Get
            Return _Caption
        End Get
        Set(ByVal value As String)
            _Caption = value
        End Set
    End Property

    ''' <summary>
    ''' a custom id used to reference what this item represents.
    ''' </summary>
    Public Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal value As String)
            _ID = value
        End Set
    End Property

    ''' <summary>
    ''' Two items are equal when ID matches ignoring case and Type matches exactly; Caption and
    ''' MenuItem play no part. List methods such as Contains and IndexOf use this overload through
    ''' IEquatable.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As RecentItem) As Boolean Implements IEquatable(Of RecentItem).Equals
        ' Nothing never equals an item.
        If other Is Nothing Then Return False

        If String.Compare(ID, other.ID, True) = 0 And String.Compare(Type, other.Type, False) = 0 Then
            Return True
        Else
            Return False
        End If

    End Function
End Class
