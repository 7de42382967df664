' Creates, checks and removes IIS virtual directories under the root of web site 1 on a host,
' using the IIS metabase provider of System.DirectoryServices. The constructor probes the schema
' once and stores whether AppIsolated is Boolean-typed. CreateVirtualDir later uses that flag to
' choose which properties to write and which application-creation method to call.
' VirtualDirGetEntry is the lookup that the exists, delete and create paths all share.
' CreateVirtualDir rolls back what it created if any step fails.
Imports System
Imports System.text
Imports System.DirectoryServices
Imports System.Runtime.InteropServices

Public Class IISTools
    Dim IISAdmin As DirectoryEntry
    ''' <summary>
    ''' True when the schema's AppIsolated syntax is BOOLEAN. It is set once in the constructor and
    ''' read only by CreateVirtualDir.
    ''' </summary>
    Dim IISUnderNT As Boolean
    Public Sub New(ByVal hostName As String)
        If String.IsNullOrEmpty(hostName) Then
            Throw New ArgumentNullException("hostName")
        End If
        Dim schema As DirectoryEntry = New DirectoryEntry("IIS://" & hostName & "/Schema/AppIsolated")
        ' The value is upper-cased, so any casing of Boolean matches. The schema entry is disposed
        ' at once because only this flag is kept.
        IISUnderNT = schema.Properties("Syntax").Value.ToString().ToUpper() = "BOOLEAN"
        schema.Dispose()
        IISAdmin = New DirectoryEntry("IIS://" & hostName & "/W3SVC/1/Root")
    End Sub
    Public Function VirtualDirExists(ByVal AppName As String) As Boolean
        Return Not (VirtualDirGetEntry(AppName) Is Nothing)
    End Function
    Public Sub VirtualDirDelete(ByVal AppName As String)
        ' The entry is looked up first, so a missing name raises an exception instead of reaching
        ' Delete. The parent then deletes the entry by schema class and name and commits.
        Dim Vdir As DirectoryEntry = VirtualDirGetEntry(AppName)
        If Vdir IsNot Nothing Then
            'IIS 4 appears to automatically purge any related metabases
            IISAdmin.Invoke("Delete", Vdir.SchemaClassName, AppName)
            IISAdmin.CommitChanges()
        Else
            Throw New Exception("Virtual directory '" & AppName & "' not found")
        End If
    End Sub

    ''' <summary>
    ''' The match ignores case. Children that don't match are disposed as the loop passes them. The
    ''' matching entry is returned open, and the caller must dispose it. Returns Nothing when no
    ''' child matches.
    ''' </summary>
    Public Function VirtualDirGetEntry(ByVal AppName As String) As DirectoryEntry
        For Each child As DirectoryEntry In IISAdmin.Children
            If String.Compare(child.Name, AppName, True) = 0 Then
                Return child
            End If
            child.Dispose()
        Next
        Return Nothing
    End Function
    Public Sub CreateVirtualDir(ByVal InstallType As VirtualDirInstallType, ByVal Configuration As VirtualDirProperties)
        If Configuration Is Nothing Then
            Throw New ArgumentNullException("Configuration")
        End If
        Configuration.Validate()
        Dim CreatedDir As Boolean
        Dim Vdir As DirectoryEntry = Nothing
        Dim DirectoryCreated As Boolean
        Try
            If Not IO.Directory.Exists(Configuration.PhysicalPath) Then
                If Configuration.CreatePath Then
                    CreatedDir = True
                    IO.Directory.CreateDirectory(Configuration.PhysicalPath)
                Else
                    Throw New IO.DirectoryNotFoundException("Path '" & Configuration.PhysicalPath & "' not found")
                End If
            End If
            Vdir = VirtualDirGetEntry(Configuration.AppName)
            ' CreateNewOnly leaves an existing entry untouched and UpdateOnly skips a missing one.
            ' Both return without error, after the physical-folder step above has already run.
            If Vdir IsNot Nothing AndAlso InstallType = VirtualDirInstallType.CreateNewOnly Then
                Return
            End If
            If Vdir Is Nothing AndAlso InstallType = VirtualDirInstallType.UpdateOnly Then
                Return
            End If
            'i'm not sure what the implications of this are
            'ISS 4 should update any existing data or create a new metabase entry if the same data wasnt there
            If Vdir Is Nothing Then
                ' DirectoryCreated records that the entry is new. The catch block removes it from
                ' the metabase only in that case, so an entry that already existed is never
                ' deleted.
                Vdir = IISAdmin.Children.Add(Configuration.AppName, "IIsWebVirtualDir")
                DirectoryCreated = True
            End If
            ' Each property's first value is overwritten, so updating an existing entry replaces
            ' its settings with those in Configuration.
            Vdir.Properties("Path")(0) = Configuration.PhysicalPath
            Vdir.Properties("AppFriendlyName")(0) = Configuration.AppName
            Vdir.Properties("EnableDirBrowsing")(0) = Configuration.EnableDirBrowsing
            Vdir.Properties("AccessRead")(0) = Configuration.AccessRead
            Vdir.Properties("AccessExecute")(0) = Configuration.AccessExecute
            Vdir.Properties("AccessWrite")(0) = Configuration.AccessWrite
            Vdir.Properties("AccessScript")(0) = Configuration.AccessScript
            Vdir.Properties("AuthNTLM")(0) = Configuration.AuthIntegrated
            Vdir.Properties("AuthAnonymous")(0) = Configuration.AuthAnonymous
            Vdir.Properties("EnableDefaultDoc")(0) = Configuration.EnableDefaultDoc
            Vdir.Properties("DefaultDoc")(0) = Configuration.DefaultDoc
            If Not IISUnderNT Then
                Vdir.Properties("AspEnableParentPaths")(0) = Configuration.AspEnableParentPaths
            End If
            Vdir.CommitChanges()

            If IISUnderNT Then
                ' Under a Boolean schema only a flag is passed. OutProc gives CBool(1 <> 1) =
                ' False, while InProc (0) and Pooled (2) both give True. Otherwise AppCreate2
                ' receives the enum's integer; for example, Pooled passes 2.
                Vdir.Invoke("AppCreate", New Object() {CBool(Configuration.AppProtection <> AppProtectionType.OutProc)})
            Else
                Vdir.Invoke("AppCreate2", New Object() {CInt(Configuration.AppProtection)})
            End If
        Catch ex As Exception
            ' Rollback errors are swallowed so that the original exception is the one rethrown.
            ' The folder is removed only if this call created it.
            Try
                If CreatedDir Then
                    IO.Directory.Delete(Configuration.PhysicalPath)
                End If
                If DirectoryCreated Then
                    'IIS 4 appears to automatically purge any related metabases
                    IISAdmin.Invoke("Delete", Vdir.SchemaClassName, Configuration.AppName)
                    IISAdmin.CommitChanges()
                End If
            Catch
            End Try
            Throw ex
        End Try

    End Sub

    Public Enum AppProtectionType
        InProc = 0
        OutProc = 1
        Pooled = 2
    End Enum

    Public Enum VirtualDirInstallType
        UpdateOrCreateNew
        UpdateOnly
        CreateNewOnly
    End Enum
    ''' <summary>
    ''' Settings copied onto the metabase entry. The field defaults apply unless the caller
    ''' overrides them.
    ''' </summary>
    Public Class VirtualDirProperties
        Public AppName As String
        Public PhysicalPath As String
        Public CreatePath As Boolean = False
        Public EnableDirBrowsing As Boolean = False
        Public AccessRead As Boolean = True
        Public AccessExecute As Boolean = True
        Public AccessWrite As Boolean = False
        Public AccessScript As Boolean = True
        Public AuthIntegrated As Boolean = False
        Public AuthAnonymous As Boolean = True
        Public EnableDefaultDoc As Boolean = True
        Public DefaultDoc As String = "default.htm,index.htm,default.aspx,default.asp"
        Public AspEnableParentPaths As Boolean = True
        Public AppProtection As AppProtectionType = AppProtectionType.OutProc
        Public Sub New()
        End Sub
        Public Sub New(ByVal AppName As String, ByVal PhysicalPath As String)
            Me.AppName = AppName
            Me.PhysicalPath = PhysicalPath
        End Sub

        ''' <summary>
        ''' AppName and PhysicalPath must be non-empty, and DefaultDoc must be non-empty only when
        ''' EnableDefaultDoc is True. Each failure throws ArgumentNullException naming the field.
        ''' </summary>
        Friend Sub Validate()
            If String.IsNullOrEmpty(AppName) Then
                Throw New ArgumentNullException("AppName")
            End If
            If String.IsNullOrEmpty(PhysicalPath) Then
                Throw New ArgumentNullException("PhysicalPath")
            End If
            If String.IsNullOrEmpty(DefaultDoc) And EnableDefaultDoc Then
                Throw New ArgumentNullException("DefaultDoc")
            End If
        End Sub
    End Class

End Class
