Public Class ResourceItem
    Public Name As String
    Public Comment As String
    Public Value As Object
    Public Locked As Boolean
    Public LockedReason As LockedReason

    ''' <summary>
    ''' Value is an Object, so emptiness is judged by MainForm.ValueNullOrEmpty.
    ''' </summary>
    Public ReadOnly Property ValueEmpty() As Boolean
        Get
            Return MainForm.ValueNullOrEmpty(Value)
        End Get
    End Property
End Class
