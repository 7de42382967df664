''' <summary>
''' Why an entry can't be edited as text.
''' </summary>
Public Enum LockedReason
    None
    ''' <summary>Its value is not a String.</summary>
    NotString
    ''' <summary>A Windows Forms designer entry, whose name starts with "&gt;&gt;".</summary>
    FormsDesigner
End Enum
