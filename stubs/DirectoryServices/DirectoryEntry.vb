' STAND-IN: replaces the IIS directory provider of System.DirectoryServices ("IIS://host/...")
' where no IIS can be had. Only the members that IISTools calls. A metabase is kept in memory for
' the life of the process, by host and path; nothing reaches a real IIS host.
Namespace Global.System.DirectoryServices

    Public Class DirectoryEntry
        Implements IDisposable

        ' Committed entries by path, ignoring case as the metabase does.
        Private Shared ReadOnly Metabase As New Dictionary(Of String, DirectoryEntry)(StringComparer.OrdinalIgnoreCase)

        Private ReadOnly Path As String
        Private _SchemaClassName As String
        Private ReadOnly _Properties As New PropertyCollection

        Public Sub New(ByVal path As String)
            Me.Path = path
            Dim stored As DirectoryEntry = Nothing
            SyncLock Metabase
                If Metabase.TryGetValue(path, stored) Then
                    CopyValues(stored, Me)
                ElseIf path.EndsWith("/Schema/AppIsolated", StringComparison.OrdinalIgnoreCase) Then
                    ' AppIsolated is an Integer property unless a caller has stored another syntax.
                    _Properties("Syntax")(0) = "Integer"
                End If
            End SyncLock
        End Sub

        Private Shared Sub CopyValues(ByVal source As DirectoryEntry, ByVal target As DirectoryEntry)
            target._SchemaClassName = source._SchemaClassName
            For Each pair As KeyValuePair(Of String, PropertyValueCollection) In source._Properties
                target._Properties(pair.Key).AddRange(pair.Value)
            Next
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return Path.Substring(Path.LastIndexOf("/"c) + 1)
            End Get
        End Property

        Public ReadOnly Property SchemaClassName() As String
            Get
                Return _SchemaClassName
            End Get
        End Property

        Public ReadOnly Property Properties() As PropertyCollection
            Get
                Return _Properties
            End Get
        End Property

        Public ReadOnly Property Children() As DirectoryEntries
            Get
                Return New DirectoryEntries(Me)
            End Get
        End Property

        ''' <summary>
        ''' Stores a copy of this entry's class and values, so that later entries for the path see them.
        ''' </summary>
        Public Sub CommitChanges()
            Dim stored As New DirectoryEntry(String.Empty)
            CopyValues(Me, stored)
            SyncLock Metabase
                Metabase(Path) = stored
            End SyncLock
        End Sub

        Public Function Invoke(ByVal methodName As String, ByVal ParamArray args() As Object) As Object
            Select Case methodName
                Case "Delete"
                    ' args: the child's class name and its name.
                    SyncLock Metabase
                        Metabase.Remove(Path & "/" & CStr(args(1)))
                    End SyncLock
                Case "AppCreate"
                    ' True asks for an in-process application, which IIS keeps as AppIsolated 0.
                    _Properties("AppIsolated")(0) = If(CBool(args(0)), 0, 1)
                    CommitChanges()
                Case "AppCreate2"
                    _Properties("AppIsolated")(0) = CInt(args(0))
                    CommitChanges()
                Case Else
                    Throw New NotSupportedException(methodName)
            End Select
            Return Nothing
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Public Class DirectoryEntries
            Implements IEnumerable

            Private ReadOnly Parent As DirectoryEntry

            Friend Sub New(ByVal parent As DirectoryEntry)
                Me.Parent = parent
            End Sub

            ''' <summary>
            ''' The new entry is among the parent's children once it is committed.
            ''' </summary>
            Public Function Add(ByVal name As String, ByVal schemaClassName As String) As DirectoryEntry
                Dim child As New DirectoryEntry(Parent.Path & "/" & name)
                child._SchemaClassName = schemaClassName
                Return child
            End Function

            Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
                Dim found As New List(Of DirectoryEntry)
                SyncLock Metabase
                    For Each path As String In Metabase.Keys
                        If String.Compare(path, 0, Parent.Path & "/", 0, Parent.Path.Length + 1, True) = 0 _
                            AndAlso path.IndexOf("/"c, Parent.Path.Length + 1) < 0 Then
                            found.Add(New DirectoryEntry(path))
                        End If
                    Next
                End SyncLock
                Return found.GetEnumerator()
            End Function
        End Class
    End Class

    Public Class PropertyCollection
        Inherits Dictionary(Of String, PropertyValueCollection)

        Public Sub New()
            MyBase.New(StringComparer.OrdinalIgnoreCase)
        End Sub

        ''' <summary>
        ''' A name that holds no values yet gives an empty list.
        ''' </summary>
        Default Public Shadows ReadOnly Property Item(ByVal name As String) As PropertyValueCollection
            Get
                If Not ContainsKey(name) Then Add(name, New PropertyValueCollection)
                Return MyBase.Item(name)
            End Get
        End Property
    End Class

    Public Class PropertyValueCollection
        Inherits List(Of Object)

        Public ReadOnly Property Value() As Object
            Get
                If Count = 0 Then Return Nothing
                If Count = 1 Then Return MyBase.Item(0)
                Return ToArray()
            End Get
        End Property

        ''' <summary>
        ''' Writing the index just past the last value adds it, e.g. index 0 of an empty list.
        ''' </summary>
        Default Public Shadows Property Item(ByVal index As Integer) As Object
            Get
                Return MyBase.Item(index)
            End Get
            Set(ByVal value As Object)
                If index = Count Then Add(value) Else MyBase.Item(index) = value
            End Set
        End Property
    End Class
End Namespace
