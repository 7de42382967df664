Imports System.ComponentModel.Design
Imports System.IO
Imports System.Resources
Imports Extended.ResourceEditor

''' <summary>
''' Drives the editor's main window on bundles made in a temporary folder. The tests share the
''' user settings, so they stay in this one class and run one after another.
''' </summary>
Public Class EditorTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new class instance for each test, so each test gets its own random temporary
    ''' folder.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Settings points to the shared default instance. It is reset both in the constructor and in
    ''' Dispose, so each test starts from defaults and leaves none behind.
    ''' </summary>
    Private ReadOnly Settings As ResourceEditor.My.MySettings = ResourceEditor.My.MySettings.Default
    Private ReadOnly BaseFile As String

    ''' <summary>
    ''' The base file covers each row case: plain strings, a string with a comment, a Point (not a
    ''' string), a key starting with "&gt;&gt;", and a key without underscores.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Folder)
        Settings.Reset()
        BaseFile = WriteResx("Strings.resx",
            New ResXDataNode("Main_Title_Text", "Welcome"),
            New ResXDataNode("Main_Title_Tip", "Start here") With {.Comment = "Shown on hover"},
            New ResXDataNode("Main_Location", New Point(10, 20)),
            New ResXDataNode(">>$this.Name", "MainForm"),
            New ResXDataNode("Help", "Help text"))
        ' This German culture file, named after the base file, gives one translated and commented
        ' row, so "de" is the only culture at open.
        WriteResx("Strings.de.resx", New ResXDataNode("Main_Title_Text", "Willkommen") With {.Comment = "Greeting"})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Settings.Reset()
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>
    ''' The Using block closes the writer, so the file is complete before the editor opens it. The
    ''' full path is returned for OpenBundle.
    ''' </summary>
    Private Function WriteResx(ByVal name As String, ByVal ParamArray nodes() As ResXDataNode) As String
        Dim fileName As String = Path.Combine(Folder, name)
        Using writer As New ResXResourceWriter(fileName)
            For Each node As ResXDataNode In nodes
                writer.AddResource(node)
            Next
        End Using
        Return fileName
    End Function

    ''' <summary>
    ''' UseResXDataNodes makes the reader return ResXDataNode entries instead of resolved values, so
    ''' comments can be checked. Dictionary.Add throws if a key appears twice.
    ''' </summary>
    Private Shared Function ReadResx(ByVal fileName As String) As Dictionary(Of String, ResXDataNode)
        Dim nodes As New Dictionary(Of String, ResXDataNode)
        Using reader As New ResXResourceReader(fileName)
            reader.UseResXDataNodes = True
            For Each entry As DictionaryEntry In reader
                nodes.Add(CStr(entry.Key), CType(entry.Value, ResXDataNode))
            Next
        End Using
        Return nodes
    End Function

    ''' <summary>
    ''' Single throws when the key has no row or more than one, so each lookup also checks that the
    ''' key is unique in the grid.
    ''' </summary>
    Private Shared Function Row(ByVal form As MainForm, ByVal key As String) As DataGridViewRow
        Return form.Grid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(ColumnNames.Key).Value) = key)
    End Function

    ''' <summary>
    ''' Returns the keys of the visible rows in grid order, which the filter and settings tests
    ''' compare as arrays.
    ''' </summary>
    Private Shared Function VisibleKeys(ByVal form As MainForm) As String()
        Return form.Grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Visible).Select(Function(r) CStr(r.Cells(ColumnNames.Key).Value)).ToArray()
    End Function

    <Fact>
    Public Sub StartOpensTheMainWindow()
        ' This default instance is not in a Using block, so Finally disposes it even when an
        ' assertion fails.
        Dim form As MainForm = ResourceEditor.My.MyProject.Forms.MainForm
        Try
            form.Show()
            Assert.Equal(New String() {ColumnNames.Icon, ColumnNames.Key, ColumnNames.LocalValue, ColumnNames.LocalComment, ColumnNames.BaseComment, ColumnNames.BaseValue},
                         form.Grid.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.Name).ToArray())
            ' Save is disabled while no bundle is open.
            Assert.False(form.SaveMenuItem.Enabled)
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub OpenShowsBaseRowsWithTheCultureAndLocks()
        ' With designer items shown, the ">>$this.Name" row is visible and can be checked.
        Settings.HideVSFormItems = False
        Using form As New MainForm
            form.Show()
            form.OpenBundle(BaseFile)

            ' Rows follow the entry order of the base file.
            Assert.Equal(New String() {"Main_Title_Text", "Main_Title_Tip", "Main_Location", ">>$this.Name", "Help"}, VisibleKeys(form))
            Assert.Equal("de", form.CurrentSet.Culture)
            Assert.Equal(ResourceSetStatus.Unchanged, form.CurrentSet.Status)
            Assert.Equal("Willkommen", Row(form, "Main_Title_Text").Cells(ColumnNames.LocalValue).Value)
            Assert.Equal("Greeting", Row(form, "Main_Title_Text").Cells(ColumnNames.LocalComment).Value)
            Assert.Equal("Shown on hover", Row(form, "Main_Title_Tip").Cells(ColumnNames.BaseComment).Value)

            ' The Point entry is locked as NotString and the ">>" key as FormsDesigner. Locked
            ' rows get a read-only local value and the locked icon.
            Assert.Equal(LockedReason.NotString, CType(Row(form, "Main_Location").Tag, ResourceItem).LockedReason)
            Assert.Equal(LockedReason.FormsDesigner, CType(Row(form, ">>$this.Name").Tag, ResourceItem).LockedReason)
            Assert.True(Row(form, "Main_Location").Cells(ColumnNames.LocalValue).ReadOnly)
            Assert.False(Row(form, "Help").Cells(ColumnNames.LocalValue).ReadOnly)
            ' The base value is read-only even on an editable row. A row with no local value gets
            ' the untranslated icon.
            Assert.True(Row(form, "Help").Cells(ColumnNames.BaseValue).ReadOnly)
            Assert.Same(MainForm.LockedImage, Row(form, "Main_Location").Cells(ColumnNames.Icon).Value)
            Assert.Same(MainForm.UntranslatedImage, Row(form, "Help").Cells(ColumnNames.Icon).Value)
            Assert.NotSame(MainForm.UntranslatedImage, Row(form, "Main_Title_Text").Cells(ColumnNames.Icon).Value)
        End Using
    End Sub

    <Fact>
    Public Sub EditsAreSavedToTheCultureFile()
        ' The French file holds a locked Point and a translated Help. The base bytes are captured
        ' to prove later that saving leaves the base file untouched.
        WriteResx("Strings.fr.resx", New ResXDataNode("Main_Location", New Point(1, 2)), New ResXDataNode("Help", "Aide"))
        Dim baseBytes() As Byte = File.ReadAllBytes(BaseFile)
        Using form As New MainForm
            form.Show()
            form.OpenBundle(BaseFile)
            ' Choosing the "fr" item in the combo box makes it the current set, which replaces the
            ' local columns with the French values.
            form.CultureComboBox.SelectedItem = form.Bundle.Item("fr")
            Assert.Equal("Aide", Row(form, "Help").Cells(ColumnNames.LocalValue).Value)

            Row(form, "Main_Title_Tip").Cells(ColumnNames.LocalValue).Value = "Commencez ici"
            Row(form, "Main_Title_Tip").Cells(ColumnNames.LocalComment).Value = "Au survol"
            ' Setting DBNull clears the translation. Help then shows as untranslated and is left
            ' out of the saved file.
            Row(form, "Help").Cells(ColumnNames.LocalValue).Value = DBNull.Value
            Assert.Equal(ResourceSetStatus.Changed, form.CurrentSet.Status)
            Assert.NotSame(MainForm.UntranslatedImage, Row(form, "Main_Title_Tip").Cells(ColumnNames.Icon).Value)
            Assert.Same(MainForm.UntranslatedImage, Row(form, "Help").Cells(ColumnNames.Icon).Value)

            form.SaveBundle()
            Assert.Equal(ResourceSetStatus.Unchanged, form.CurrentSet.Status)
        End Using

        ' The file is read after the form is disposed, so only the saved content is checked.
        Dim saved As Dictionary(Of String, ResXDataNode) = ReadResx(Path.Combine(Folder, "Strings.fr.resx"))
        ' The keys are sorted so the check does not depend on write order. Help was cleared and
        ' Main_Title_Text never had a French value; the locked Main_Location is kept.
        Assert.Equal(New String() {"Main_Location", "Main_Title_Tip"}, saved.Keys.OrderBy(Function(k) k).ToArray())
        ' The CType picks the GetValue overload that takes a type resolution service.
        Assert.Equal("Commencez ici", saved("Main_Title_Tip").GetValue(CType(Nothing, ITypeResolutionService)))
        Assert.Equal("Au survol", saved("Main_Title_Tip").Comment)
        Assert.Equal(New Point(1, 2), saved("Main_Location").GetValue(CType(Nothing, ITypeResolutionService)))
        Assert.Equal(baseBytes, File.ReadAllBytes(BaseFile))
    End Sub

    <Fact>
    Public Sub CulturesAreAddedAndRemoved()
        Dim frenchFile As String = Path.Combine(Folder, "Strings.fr-FR.resx")
        Using form As New MainForm
            form.Show()
            form.OpenBundle(BaseFile)

            ' A non-Nothing return means the culture was refused. Both an existing culture and
            ' "xx-Nowhere" are refused, and the bundle still holds only "de".
            Assert.NotNull(form.AddCulture("de"))
            Assert.NotNull(form.AddCulture("xx-Nowhere"))
            Assert.Equal(1, form.Bundle.Count)

            ' Nothing means the culture was added. It then becomes the selected item and the
            ' current set.
            Assert.Null(form.AddCulture("fr-FR"))
            Assert.Same(form.Bundle.Item("fr-FR"), form.CultureComboBox.SelectedItem)
            Assert.Equal("fr-FR", form.CurrentSet.Culture)
            form.SaveBundle()
            Assert.True(File.Exists(frenchFile))

            ' RemoveCulture acts on the current set, here "fr-FR". Its file is deleted only by the
            ' later SaveBundle, which also drops the key from the bundle.
            form.RemoveCulture()
            Assert.False(form.Bundle.CultureExists("fr-FR"))
            ' A removed culture can be added back before the save.
            Assert.Null(form.AddCulture("fr-FR"))
            Assert.True(form.Bundle.CultureExists("fr-FR"))
            form.RemoveCulture()
            ' Only "de" remains in the combo box after the removal.
            Assert.Equal(1, form.CultureComboBox.Items.Count)
            form.SaveBundle()
            Assert.False(File.Exists(frenchFile))
            Assert.False(form.Bundle.ContainsKey("fr-FR"))
        End Using
    End Sub

    <Fact>
    Public Sub KeyTreeFiltersTheGrid()
        Settings.HideVSFormItems = False
        Using form As New MainForm
            form.Show()
            form.OpenBundle(BaseFile)
            ' Keys are grouped at each underscore. Node names hold the key prefix, so
            ' Nodes("Main_Title") finds the Title level, and keys without underscores are leaves
            ' under the root.
            Dim root As TreeNode = form.KeyTree.Nodes(0)
            Assert.Equal(New String() {"Main", ">>$this.Name", "Help"}, root.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())

            ' A branch shows every key under its prefix, a leaf shows only its key, and the root
            ' shows all five keys.
            form.KeyTree.SelectedNode = root.Nodes("Main").Nodes("Main_Title")
            Assert.Equal(New String() {"Main_Title_Text", "Main_Title_Tip"}, VisibleKeys(form))
            form.KeyTree.SelectedNode = root.Nodes("Main").Nodes("Main_Title").Nodes("Main_Title_Tip")
            Assert.Equal(New String() {"Main_Title_Tip"}, VisibleKeys(form))
            form.KeyTree.SelectedNode = root
            Assert.Equal(5, VisibleKeys(form).Length)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsShapeTheWindow()
        Using form As New MainForm
            form.Show()
            form.OpenBundle(BaseFile)
            ' Settings are changed after the bundle is open, so nothing changes until
            ' ApplySettings is called.
            Settings.HideLocked = False
            Settings.HideVSFormItems = True
            Settings.BaseCommentColumnVisible = False
            Settings.LocalCommentColumnVisible = True
            Settings.TreeViewVisible = False
            Settings.FontSize = 14
            form.ApplySettings()
            ' Designer items are hidden while locked rows are shown, so only ">>$this.Name"
            ' disappears.
            Assert.Equal(New String() {"Main_Title_Text", "Main_Title_Tip", "Main_Location", "Help"}, VisibleKeys(form))
            Assert.False(form.Grid.Columns(ColumnNames.BaseComment).Visible)
            Assert.True(form.Grid.Columns(ColumnNames.LocalComment).Visible)
            ' Hiding the tree view collapses the first panel of the splitter.
            Assert.True(form.Split.Panel1Collapsed)
            Assert.Equal(14, form.Grid.Font.Size)

            Settings.HideLocked = True
            form.ApplySettings()
            ' With HideLocked on, Main_Location is hidden as well.
            Assert.Equal(New String() {"Main_Title_Text", "Main_Title_Tip", "Help"}, VisibleKeys(form))
        End Using
    End Sub

    <Fact>
    Public Sub SettingsDialogSavesOnOkAndDropsOnCancel()
        ' OK keeps what was changed while the dialog was open.
        Using dialog As New SettingsForm
            dialog.Show()
            Settings.HideLocked = True
            dialog.OK_Button.PerformClick()
        End Using
        Using dialog As New SettingsForm
            dialog.Show()
            ' The grid edits the shared Settings object itself. Cancel must therefore restore the
            ' values from when the dialog opened, which leaves HideLocked True.
            Assert.Same(Settings, dialog.SettingsGrid.SelectedObject)
            Settings.HideLocked = False
            dialog.Cancel_Button.PerformClick()
        End Using
        Assert.True(Settings.HideLocked)
    End Sub

    <Fact>
    Public Sub RecentFilesKeepTheNewestBundles()
        Dim files As New List(Of String)
        ' One more bundle is written than the list holds, so the oldest one must fall off.
        For i As Integer = 1 To Settings.RecentFilesCount + 1
            files.Add(WriteResx("Bundle" & i & ".resx", New ResXDataNode("Key", "Value " & i)))
        Next
        Using form As New MainForm
            form.Show()
            For Each fileName As String In files
                form.OpenBundle(fileName)
            Next
            ' Opening files(3) again moves it to the front instead of adding a duplicate.
            form.OpenBundle(files(3))

            ' Expected is newest first, with files(3) moved to the top and the list cut to
            ' RecentFilesCount. With N+1 files, the oldest file, files(0), is dropped.
            Dim expected As List(Of String) = files.AsEnumerable().Reverse().Where(Function(f) f <> files(3)).Prepend(files(3)).Take(Settings.RecentFilesCount).ToList()
            Assert.Equal(expected, form.RecentFiles.Select(Function(item) item.ID).ToList())
            ' The list is also stored in the settings as XML of RecentItem entries, in the same
            ' order.
            Dim stored As List(Of Common.RecentItem) = Common.Serialization.Deserialize(Of List(Of Common.RecentItem))(Settings.RecentFiles)
            Assert.Equal(expected, stored.Select(Function(item) item.ID).ToList())

            ' Clicking a recent menu item opens that bundle as the base.
            CType(form.RecentFiles(5).MenuItem, ToolStripMenuItem).PerformClick()
            Assert.Equal(expected(5), form.Bundle.Base.FileFullName)
            ' The newest item's menu entry sits directly after the separator in the File menu.
            Assert.Same(form.RecentFiles(0).MenuItem, form.FileMenu.DropDownItems(form.FileMenu.DropDownItems.IndexOf(form.RecentSeparator) + 1))
        End Using
    End Sub
End Class
