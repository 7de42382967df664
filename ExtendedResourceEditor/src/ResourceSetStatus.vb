''' <summary>
''' Where a culture's set stands against its file; saving acts on New, Changed and Deleted sets.
''' </summary>
Public Enum ResourceSetStatus
    Unchanged
    [New]
    Changed
    Deleted
End Enum
