Imports System.DirectoryServices
Imports System.IO

''' <summary>
''' Runs IISTools against the stand-in IIS provider of stubs/; each test uses its own host.
''' </summary>
Public Class IISToolsTests
    Implements IDisposable

    ''' <summary>
    ''' Dispose checks that the folder exists because some tests end without ever creating it.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
    End Sub

    <Fact>
    Public Sub CreatesUpdatesAndDeletesVirtualDirectories()
        Directory.CreateDirectory(Folder)
        Dim tools As New IISTools("create-host")
        Dim settings As New IISTools.VirtualDirProperties("Shop", Folder) With {.AppProtection = IISTools.AppProtectionType.Pooled}
        tools.CreateVirtualDir(IISTools.VirtualDirInstallType.UpdateOrCreateNew, settings)

        ' Looking up "SHOP" finds "Shop", so name lookup ignores case.
        Dim entry As DirectoryEntry = tools.VirtualDirGetEntry("SHOP")
        Assert.Equal("IIsWebVirtualDir", entry.SchemaClassName)
        Assert.Equal(Folder, entry.Properties("Path").Value)
        ' Unset properties are written with defaults: no write access, a four-name default
        ' document list and parent paths enabled. Pooled protection is stored as AppIsolated 2.
        Assert.Equal(False, entry.Properties("AccessWrite").Value)
        Assert.Equal("default.htm,index.htm,default.aspx,default.asp", entry.Properties("DefaultDoc").Value)
        Assert.Equal(True, entry.Properties("AspEnableParentPaths").Value)
        Assert.Equal(2, entry.Properties("AppIsolated").Value)

        ' A second UpdateOrCreateNew call updates the existing entry. InProc is stored as 0.
        settings.AccessWrite = True
        settings.AppProtection = IISTools.AppProtectionType.InProc
        tools.CreateVirtualDir(IISTools.VirtualDirInstallType.UpdateOrCreateNew, settings)
        entry = tools.VirtualDirGetEntry("Shop")
        Assert.Equal(True, entry.Properties("AccessWrite").Value)
        Assert.Equal(0, entry.Properties("AppIsolated").Value)

        tools.VirtualDirDelete("Shop")
        Assert.False(tools.VirtualDirExists("Shop"))
        ' Deleting a missing entry throws. Assert.Throws requires exactly System.Exception here,
        ' not a subclass.
        Assert.Throws(Of Exception)(Sub() tools.VirtualDirDelete("Shop"))
    End Sub

    <Fact>
    Public Sub BooleanSyntaxUsesAppCreate()
        ' The AppIsolated property on this host is declared Boolean in the schema, which changes
        ' what gets written.
        Dim schema As New DirectoryEntry("IIS://nt-host/Schema/AppIsolated")
        schema.Properties("Syntax")(0) = "Boolean"
        schema.CommitChanges()
        Directory.CreateDirectory(Folder)
        Dim tools As New IISTools("nt-host")

        tools.CreateVirtualDir(IISTools.VirtualDirInstallType.UpdateOrCreateNew, New IISTools.VirtualDirProperties("Out", Folder))
        tools.CreateVirtualDir(IISTools.VirtualDirInstallType.UpdateOrCreateNew, New IISTools.VirtualDirProperties("Pooled", Folder) With {.AppProtection = IISTools.AppProtectionType.Pooled})

        ' Under the Boolean syntax, the default protection gives 1 and Pooled gives 0, and
        ' AspEnableParentPaths is not written.
        Assert.Equal(1, tools.VirtualDirGetEntry("Out").Properties("AppIsolated").Value)
        Assert.Equal(0, tools.VirtualDirGetEntry("Pooled").Properties("AppIsolated").Value)
        Assert.Null(tools.VirtualDirGetEntry("Out").Properties("AspEnableParentPaths").Value)
    End Sub

    <Fact>
    Public Sub InstallTypesLimitWhatIsWritten()
        Directory.CreateDirectory(Folder)
        Dim tools As New IISTools("install-host")
        tools.CreateVirtualDir(IISTools.VirtualDirInstallType.CreateNewOnly, New IISTools.VirtualDirProperties("Shop", Folder))
        ' CreateNewOnly leaves an existing entry as it is, so the AccessWrite True of the second
        ' call is ignored.
        tools.CreateVirtualDir(IISTools.VirtualDirInstallType.CreateNewOnly, New IISTools.VirtualDirProperties("Shop", Folder) With {.AccessWrite = True})
        Assert.Equal(False, tools.VirtualDirGetEntry("Shop").Properties("AccessWrite").Value)

        ' UpdateOnly does nothing when the entry is missing.
        tools.CreateVirtualDir(IISTools.VirtualDirInstallType.UpdateOnly, New IISTools.VirtualDirProperties("Blog", Folder))
        Assert.False(tools.VirtualDirExists("Blog"))
    End Sub

    <Fact>
    Public Sub RefusesIncompleteSettingsAndMissingFolders()
        Dim tools As New IISTools("error-host")
        Dim create As Action(Of IISTools.VirtualDirProperties) = Sub(settings) tools.CreateVirtualDir(IISTools.VirtualDirInstallType.UpdateOrCreateNew, settings)

        ' Each missing or empty setting is reported by its ParamName. The checks run before the
        ' folder is created, even with CreatePath set.
        Assert.Equal("AppName", Assert.Throws(Of ArgumentNullException)(Sub() create(New IISTools.VirtualDirProperties(Nothing, Folder) With {.CreatePath = True})).ParamName)
        Assert.Equal("PhysicalPath", Assert.Throws(Of ArgumentNullException)(Sub() create(New IISTools.VirtualDirProperties("Shop", ""))).ParamName)
        Assert.Equal("DefaultDoc", Assert.Throws(Of ArgumentNullException)(Sub() create(New IISTools.VirtualDirProperties("Shop", Folder) With {.CreatePath = True, .DefaultDoc = ""})).ParamName)
        Assert.False(Directory.Exists(Folder))

        ' Without CreatePath, a missing folder raises DirectoryNotFoundException and no entry is
        ' created.
        Assert.Throws(Of DirectoryNotFoundException)(Sub() create(New IISTools.VirtualDirProperties("Shop", Folder)))
        Assert.False(tools.VirtualDirExists("Shop"))

        ' With CreatePath set, the folder is created first and then the entry.
        create(New IISTools.VirtualDirProperties("Shop", Folder) With {.CreatePath = True})
        Assert.True(Directory.Exists(Folder))
        Assert.True(tools.VirtualDirExists("Shop"))
    End Sub
End Class
