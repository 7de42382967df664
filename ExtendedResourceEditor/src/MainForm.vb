Imports System.ComponentModel.Design
Imports System.Globalization
Imports System.IO
Imports System.Resources

Public Class MainForm

    ''' <summary>
    ''' The Type of the editor's recent items; they are all bundles.
    ''' </summary>
    Private Const RecentBundleType As String = "ResourceBundle"

    Friend Shared ReadOnly LockedImage As Image = SystemIcons.Information.ToBitmap()
    Friend Shared ReadOnly UntranslatedImage As Image = SystemIcons.Warning.ToBitmap()
    ' An empty cell would show the grid's missing-image mark.
    Private Shared ReadOnly NoImage As Image = New Bitmap(1, 1)

    Friend Bundle As ResourceBundle
    Friend CurrentSet As ResourceSet
    Friend RecentFiles As List(Of Common.RecentItem)

    ' Set while the form fills its controls, so their change events aren't taken for edits.
    Private Filling As Boolean

    ''' <summary>
    ''' True for Nothing and for an empty string.
    ''' </summary>
    Public Shared Function ValueNullOrEmpty(ByVal value As Object) As Boolean
        Return value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value).Length = 0)
    End Function

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        RecentFiles = Common.Serialization.Deserialize(Of List(Of Common.RecentItem))(My.Settings.RecentFiles)
        If RecentFiles Is Nothing Then RecentFiles = New List(Of Common.RecentItem)
        ShowRecentFiles()
        ApplySettings()
    End Sub

#Region "Bundle"

    ''' <summary>
    ''' Opens Name.resx as the base and each Name.culture.resx beside it as that culture's set.
    ''' </summary>
    Friend Sub OpenBundle(ByVal fileName As String)
        fileName = Path.GetFullPath(fileName)
        Dim baseName As String = Path.GetFileNameWithoutExtension(fileName)
        Dim opened As New ResourceBundle
        opened.Base = ReadSet(fileName, String.Empty)
        Dim cultureFiles() As String = Directory.GetFiles(Path.GetDirectoryName(fileName), baseName & ".*.resx")
        Array.Sort(cultureFiles)
        For Each cultureFile As String In cultureFiles
            Dim culture As String = Path.GetFileNameWithoutExtension(cultureFile).Substring(baseName.Length + 1)
            If IsCultureName(culture) Then opened.Add(culture, ReadSet(cultureFile, culture))
        Next

        Bundle = opened
        SaveMenuItem.Enabled = True
        CultureMenu.Enabled = True
        FillKeyTree()
        FillCultures(Nothing)
        AddRecentFile(fileName)
    End Sub

    ''' <summary>
    ''' Reads a .resx file's entries in file order, comments included. Entries that aren't strings,
    ''' and Windows Forms designer entries, are locked.
    ''' </summary>
    Private Shared Function ReadSet(ByVal fileName As String, ByVal culture As String) As ResourceSet
        Dim result As New ResourceSet
        result.FileFullName = fileName
        result.Culture = culture
        Using reader As New ResXResourceReader(fileName)
            reader.UseResXDataNodes = True
            reader.BasePath = Path.GetDirectoryName(fileName)
            For Each entry As DictionaryEntry In reader
                Dim node As ResXDataNode = CType(entry.Value, ResXDataNode)
                Dim item As New ResourceItem
                item.Name = node.Name
                item.Comment = node.Comment
                item.Value = node.GetValue(CType(Nothing, ITypeResolutionService))
                If item.Name.StartsWith(">>") Then
                    item.Locked = True
                    item.LockedReason = LockedReason.FormsDesigner
                ElseIf Not TypeOf item.Value Is String Then
                    item.Locked = True
                    item.LockedReason = LockedReason.NotString
                End If
                result.Items.Add(item.Name, item)
            Next
        End Using
        Return result
    End Function

    Private Shared Function IsCultureName(ByVal name As String) As Boolean
        Try
            Dim culture As New CultureInfo(name)
            Return True
        Catch ex As ArgumentException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes new and changed sets to their files, deletes the files of removed sets and drops them.
    ''' The base file is not rewritten.
    ''' </summary>
    Friend Sub SaveBundle()
        For i As Integer = Bundle.Count - 1 To 0 Step -1
            Dim cultureSet As ResourceSet = Bundle.Item(i)
            Select Case cultureSet.Status
                Case ResourceSetStatus.New, ResourceSetStatus.Changed
                    WriteSet(cultureSet)
                Case ResourceSetStatus.Deleted
                    File.Delete(cultureSet.FileFullName)
                    Bundle.Remove(i)
            End Select
            cultureSet.Status = ResourceSetStatus.Unchanged
        Next
    End Sub

    ''' <summary>
    ''' Entries without a value are left out; the others keep their comments and values as read.
    ''' </summary>
    Private Sub WriteSet(ByVal cultureSet As ResourceSet)
        Dim nodes As New List(Of ResXDataNode)
        For i As Integer = 0 To cultureSet.Items.Count - 1
            Dim item As ResourceItem = cultureSet.Items.Item(i)
            If Not item.ValueEmpty Then
                Dim node As New ResXDataNode(item.Name, item.Value)
                node.Comment = item.Comment
                nodes.Add(node)
            End If
        Next
        If nodes.Count = 0 Then
            ' Mono's ResXResourceWriter fails on a file without entries, so an empty set is written as
            ' the base file's headers alone.
            Dim headers As XDocument = XDocument.Load(Bundle.Base.FileFullName)
            headers.Root.Elements("data").Remove()
            headers.Root.Elements("metadata").Remove()
            headers.Save(cultureSet.FileFullName)
            Return
        End If
        Using writer As New ResXResourceWriter(cultureSet.FileFullName)
            For Each node As ResXDataNode In nodes
                writer.AddResource(node)
            Next
        End Using
    End Sub

#End Region

#Region "Cultures"

    ''' <summary>
    ''' Adds a culture's set beside the base file and chooses it. Returns why nothing was added, or
    ''' Nothing.
    ''' </summary>
    Friend Function AddCulture(ByVal name As String) As String
        If Bundle.CultureExists(name) Then Return "The bundle already has the culture '" & name & "'."
        If Not IsCultureName(name) Then Return "'" & name & "' is not a known culture."
        Dim newSet As ResourceSet = Bundle.CultureAdd(name)
        Dim baseFile As String = Bundle.Base.FileFullName
        newSet.FileFullName = Path.Combine(Path.GetDirectoryName(baseFile), Path.GetFileNameWithoutExtension(baseFile) & "." & name & ".resx")
        FillCultures(newSet)
        Return Nothing
    End Function

    Friend Sub RemoveCulture()
        Bundle.CultureRemove(CurrentSet.Culture)
        FillCultures(Nothing)
    End Sub

    ''' <summary>
    ''' Lists the bundle's cultures and chooses the given set, else the first.
    ''' </summary>
    Private Sub FillCultures(ByVal chosen As ResourceSet)
        Filling = True
        CultureComboBox.Items.Clear()
        For i As Integer = 0 To Bundle.Count - 1
            If Bundle.CultureExists(Bundle.Item(i).Culture) Then CultureComboBox.Items.Add(Bundle.Item(i))
        Next
        If chosen Is Nothing AndAlso CultureComboBox.Items.Count > 0 Then chosen = CType(CultureComboBox.Items(0), ResourceSet)
        CultureComboBox.SelectedItem = chosen
        Filling = False
        CurrentSet = chosen
        FillGrid()
    End Sub

    Private Sub CultureComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CultureComboBox.SelectedIndexChanged
        If Filling Then Return
        CurrentSet = TryCast(CultureComboBox.SelectedItem, ResourceSet)
        FillGrid()
    End Sub

#End Region

#Region "Grid and key tree"

    ''' <summary>
    ''' One row per base entry, in file order, with the chosen culture's value and comment.
    ''' </summary>
    Private Sub FillGrid()
        Filling = True
        Grid.Rows.Clear()
        For i As Integer = 0 To Bundle.Base.Items.Count - 1
            Dim baseItem As ResourceItem = Bundle.Base.Items.Item(i)
            Dim localItem As ResourceItem = Nothing
            If CurrentSet IsNot Nothing Then CurrentSet.Items.TryGetValue(baseItem.Name, localItem)
            Dim row As DataGridViewRow = Grid.Rows(Grid.Rows.Add())
            row.Tag = baseItem
            row.Cells(ColumnNames.Key).Value = baseItem.Name
            row.Cells(ColumnNames.BaseValue).Value = baseItem.Value
            row.Cells(ColumnNames.BaseComment).Value = baseItem.Comment
            If localItem IsNot Nothing Then
                row.Cells(ColumnNames.LocalValue).Value = localItem.Value
                row.Cells(ColumnNames.LocalComment).Value = localItem.Comment
            End If
            row.ReadOnly = baseItem.Locked OrElse CurrentSet Is Nothing
            ShowRowIcon(row, localItem)
        Next
        Filling = False
        ApplyFilter()
    End Sub

    Private Sub ShowRowIcon(ByVal row As DataGridViewRow, ByVal localItem As ResourceItem)
        Dim image As Image = NoImage
        If CType(row.Tag, ResourceItem).Locked Then
            image = LockedImage
        ElseIf CurrentSet IsNot Nothing AndAlso (localItem Is Nothing OrElse localItem.ValueEmpty) Then
            image = UntranslatedImage
        End If
        row.Cells(ColumnNames.Icon).Value = image
    End Sub

    ''' <summary>
    ''' An edited local value or comment goes into the chosen culture's entry, which is made if needed.
    ''' </summary>
    Private Sub Grid_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles Grid.CellValueChanged
        If Filling OrElse e.RowIndex < 0 Then Return
        Dim column As String = Grid.Columns(e.ColumnIndex).Name
        If column <> ColumnNames.LocalValue AndAlso column <> ColumnNames.LocalComment Then Return

        Dim row As DataGridViewRow = Grid.Rows(e.RowIndex)
        Dim name As String = CType(row.Tag, ResourceItem).Name
        Dim localItem As ResourceItem = Nothing
        If Not CurrentSet.Items.TryGetValue(name, localItem) Then
            localItem = New ResourceItem
            localItem.Name = name
            CurrentSet.Items.Add(name, localItem)
        End If
        ' A cleared cell holds DBNull, which TryCast turns into Nothing.
        Dim text As String = TryCast(row.Cells(e.ColumnIndex).Value, String)
        If column = ColumnNames.LocalValue Then localItem.Value = text Else localItem.Comment = text
        If CurrentSet.Status = ResourceSetStatus.Unchanged Then CurrentSet.Status = ResourceSetStatus.Changed
        ShowRowIcon(row, localItem)
    End Sub

    ''' <summary>
    ''' Splits each base key on the PathSeparator setting into a path of nodes under one node for
    ''' the whole bundle. Each node's Name is its path.
    ''' </summary>
    Private Sub FillKeyTree()
        Dim separator As String = My.Settings.PathSeparator
        KeyTree.Nodes.Clear()
        Dim root As TreeNode = KeyTree.Nodes.Add(String.Empty, Path.GetFileName(Bundle.Base.FileFullName))
        For i As Integer = 0 To Bundle.Base.Items.Count - 1
            Dim nodes As TreeNodeCollection = root.Nodes
            Dim keyPath As String = Nothing
            For Each part As String In Bundle.Base.Items.Item(i).Name.Split(New String() {separator}, StringSplitOptions.None)
                keyPath = If(keyPath Is Nothing, part, keyPath & separator & part)
                If Not nodes.ContainsKey(keyPath) Then nodes.Add(keyPath, part)
                nodes = nodes(keyPath).Nodes
            Next
        Next
        root.Expand()
    End Sub

    Private Sub KeyTree_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles KeyTree.AfterSelect
        ApplyFilter()
    End Sub

    ''' <summary>
    ''' Shows the rows at or under the chosen key node, less those the settings hide.
    ''' </summary>
    Private Sub ApplyFilter()
        Dim keyPath As String = String.Empty
        If KeyTree.SelectedNode IsNot Nothing Then keyPath = KeyTree.SelectedNode.Name
        Grid.CurrentCell = Nothing
        For Each row As DataGridViewRow In Grid.Rows
            Dim item As ResourceItem = CType(row.Tag, ResourceItem)
            row.Visible = (keyPath.Length = 0 OrElse item.Name = keyPath OrElse item.Name.StartsWith(keyPath & My.Settings.PathSeparator)) _
                AndAlso Not (My.Settings.HideLocked AndAlso item.Locked) _
                AndAlso Not (My.Settings.HideVSFormItems AndAlso item.LockedReason = LockedReason.FormsDesigner)
        Next
    End Sub

#End Region

#Region "Settings and recent files"

    Friend Sub ApplySettings()
        Grid.Columns(ColumnNames.BaseComment).Visible = My.Settings.BaseCommentColumnVisible
        Grid.Columns(ColumnNames.LocalComment).Visible = My.Settings.LocalCommentColumnVisible
        Split.Panel1Collapsed = Not My.Settings.TreeViewVisible
        ' A size of -1 keeps the form's own font.
        Dim listFont As Font = Me.Font
        If My.Settings.FontSize > 0 Then listFont = New Font(Me.Font.FontFamily, My.Settings.FontSize)
        Grid.Font = listFont
        KeyTree.Font = listFont
        ApplyFilter()
    End Sub

    ''' <summary>
    ''' Puts the bundle first in the recent list, which keeps at most RecentFilesCount items, and
    ''' saves the settings so that a later Reload keeps it.
    ''' </summary>
    Private Sub AddRecentFile(ByVal fileName As String)
        Dim item As New Common.RecentItem(Path.GetFileName(fileName), RecentBundleType, fileName)
        RecentFiles.Remove(item)
        RecentFiles.Insert(0, item)
        If RecentFiles.Count > My.Settings.RecentFilesCount Then
            RecentFiles.RemoveRange(My.Settings.RecentFilesCount, RecentFiles.Count - My.Settings.RecentFilesCount)
        End If
        My.Settings.RecentFiles = Common.Serialization.Serialize(RecentFiles)
        My.Settings.Save()
        ShowRecentFiles()
    End Sub

    ''' <summary>
    ''' Lists the recent items below the File menu's own items.
    ''' </summary>
    Private Sub ShowRecentFiles()
        Dim firstRecent As Integer = FileMenu.DropDownItems.IndexOf(RecentSeparator) + 1
        While FileMenu.DropDownItems.Count > firstRecent
            FileMenu.DropDownItems.RemoveAt(firstRecent)
        End While
        For Each item As Common.RecentItem In RecentFiles
            Dim fileName As String = item.ID
            Dim menuItem As New ToolStripMenuItem(item.Caption)
            AddHandler menuItem.Click, Sub() OpenBundle(fileName)
            item.MenuItem = menuItem
            FileMenu.DropDownItems.Add(menuItem)
        Next
        RecentSeparator.Visible = RecentFiles.Count > 0
    End Sub

#End Region

#Region "Menus"

    Private Sub OpenMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OpenMenuItem.Click
        If OpenDialog.ShowDialog(Me) = DialogResult.OK Then OpenBundle(OpenDialog.FileName)
    End Sub

    Private Sub SaveMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveMenuItem.Click
        SaveBundle()
    End Sub

    Private Sub ExitMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExitMenuItem.Click
        Close()
    End Sub

    Private Sub AddCultureMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddCultureMenuItem.Click
        ' InputBox gives an empty string on Cancel.
        Dim name As String = InputBox("Culture name, e.g. de or fr-FR:", "Add culture")
        If name.Length = 0 Then Return
        Dim problem As String = AddCulture(name)
        If problem IsNot Nothing Then MessageBox.Show(problem, Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub RemoveCultureMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveCultureMenuItem.Click
        If CurrentSet IsNot Nothing Then RemoveCulture()
    End Sub

    Private Sub SettingsMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SettingsMenuItem.Click
        Using settings As New SettingsForm
            If settings.ShowDialog(Me) = DialogResult.OK Then ApplySettings()
        End Using
    End Sub

#End Region

End Class
