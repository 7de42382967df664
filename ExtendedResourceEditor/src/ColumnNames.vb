''' <summary>
''' Gathers six column name strings as constants, each equal to its own member name, grouped as
''' local and base pairs.
''' </summary>
Public NotInheritable Class ColumnNames
    Public Const Icon As String = "Icon"
    Public Const Key As String = "Key"

    Public Const LocalValue As String = "LocalValue"
    Public Const LocalComment As String = "LocalComment"

    Public Const BaseComment As String = "BaseComment"
    Public Const BaseValue As String = "BaseValue"
End Class
