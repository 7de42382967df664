<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MenuBar = New System.Windows.Forms.MenuStrip()
        Me.FileMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RecentSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.CultureMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddCultureMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveCultureMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CultureComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.Split = New System.Windows.Forms.SplitContainer()
        Me.KeyTree = New System.Windows.Forms.TreeView()
        Me.Grid = New System.Windows.Forms.DataGridView()
        Me.IconColumn = New System.Windows.Forms.DataGridViewImageColumn()
        Me.KeyColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LocalValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LocalCommentColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BaseCommentColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BaseValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OpenDialog = New System.Windows.Forms.OpenFileDialog()
        Me.MenuBar.SuspendLayout()
        Me.Split.Panel1.SuspendLayout()
        Me.Split.Panel2.SuspendLayout()
        Me.Split.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuBar
        '
        Me.MenuBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenu, Me.CultureMenu, Me.ToolsMenu, Me.CultureComboBox})
        Me.MenuBar.Location = New System.Drawing.Point(0, 0)
        Me.MenuBar.Name = "MenuBar"
        Me.MenuBar.Size = New System.Drawing.Size(784, 27)
        Me.MenuBar.TabIndex = 0
        '
        'FileMenu
        '
        Me.FileMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenMenuItem, Me.SaveMenuItem, Me.ExitMenuItem, Me.RecentSeparator})
        Me.FileMenu.Name = "FileMenu"
        Me.FileMenu.Text = "&File"
        '
        'OpenMenuItem
        '
        Me.OpenMenuItem.Name = "OpenMenuItem"
        Me.OpenMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenMenuItem.Text = "&Open..."
        '
        'SaveMenuItem
        '
        Me.SaveMenuItem.Enabled = False
        Me.SaveMenuItem.Name = "SaveMenuItem"
        Me.SaveMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveMenuItem.Text = "&Save"
        '
        'ExitMenuItem
        '
        Me.ExitMenuItem.Name = "ExitMenuItem"
        Me.ExitMenuItem.Text = "E&xit"
        '
        'RecentSeparator
        '
        Me.RecentSeparator.Name = "RecentSeparator"
        Me.RecentSeparator.Visible = False
        '
        'CultureMenu
        '
        Me.CultureMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddCultureMenuItem, Me.RemoveCultureMenuItem})
        Me.CultureMenu.Enabled = False
        Me.CultureMenu.Name = "CultureMenu"
        Me.CultureMenu.Text = "&Culture"
        '
        'AddCultureMenuItem
        '
        Me.AddCultureMenuItem.Name = "AddCultureMenuItem"
        Me.AddCultureMenuItem.Text = "&Add..."
        '
        'RemoveCultureMenuItem
        '
        Me.RemoveCultureMenuItem.Name = "RemoveCultureMenuItem"
        Me.RemoveCultureMenuItem.Text = "&Remove"
        '
        'ToolsMenu
        '
        Me.ToolsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsMenuItem})
        Me.ToolsMenu.Name = "ToolsMenu"
        Me.ToolsMenu.Text = "&Tools"
        '
        'SettingsMenuItem
        '
        Me.SettingsMenuItem.Name = "SettingsMenuItem"
        Me.SettingsMenuItem.Text = "&Settings..."
        '
        'CultureComboBox
        '
        Me.CultureComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CultureComboBox.Name = "CultureComboBox"
        Me.CultureComboBox.Size = New System.Drawing.Size(200, 23)
        '
        'Split
        '
        Me.Split.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Split.Location = New System.Drawing.Point(0, 27)
        Me.Split.Name = "Split"
        '
        'Split.Panel1
        '
        Me.Split.Panel1.Controls.Add(Me.KeyTree)
        '
        'Split.Panel2
        '
        Me.Split.Panel2.Controls.Add(Me.Grid)
        Me.Split.Size = New System.Drawing.Size(784, 534)
        Me.Split.SplitterDistance = 200
        Me.Split.TabIndex = 1
        '
        'KeyTree
        '
        Me.KeyTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KeyTree.HideSelection = False
        Me.KeyTree.Name = "KeyTree"
        Me.KeyTree.TabIndex = 0
        '
        'Grid
        '
        Me.Grid.AllowUserToAddRows = False
        Me.Grid.AllowUserToDeleteRows = False
        Me.Grid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.IconColumn, Me.KeyColumn, Me.LocalValueColumn, Me.LocalCommentColumn, Me.BaseCommentColumn, Me.BaseValueColumn})
        Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid.Name = "Grid"
        Me.Grid.RowHeadersVisible = False
        Me.Grid.TabIndex = 0
        '
        'IconColumn
        '
        Me.IconColumn.HeaderText = ""
        Me.IconColumn.ImageLayout = System.Windows.Forms.DataGridViewImageCellLayout.Zoom
        Me.IconColumn.Name = ColumnNames.Icon
        Me.IconColumn.ReadOnly = True
        Me.IconColumn.Width = 24
        '
        'KeyColumn
        '
        Me.KeyColumn.HeaderText = "Key"
        Me.KeyColumn.Name = ColumnNames.Key
        Me.KeyColumn.ReadOnly = True
        Me.KeyColumn.Width = 180
        '
        'LocalValueColumn
        '
        Me.LocalValueColumn.HeaderText = "Value"
        Me.LocalValueColumn.Name = ColumnNames.LocalValue
        Me.LocalValueColumn.Width = 180
        '
        'LocalCommentColumn
        '
        Me.LocalCommentColumn.HeaderText = "Comment"
        Me.LocalCommentColumn.Name = ColumnNames.LocalComment
        '
        'BaseCommentColumn
        '
        Me.BaseCommentColumn.HeaderText = "Base comment"
        Me.BaseCommentColumn.Name = ColumnNames.BaseComment
        Me.BaseCommentColumn.ReadOnly = True
        '
        'BaseValueColumn
        '
        Me.BaseValueColumn.HeaderText = "Base value"
        Me.BaseValueColumn.Name = ColumnNames.BaseValue
        Me.BaseValueColumn.ReadOnly = True
        Me.BaseValueColumn.Width = 180
        '
        'OpenDialog
        '
        Me.OpenDialog.Filter = "Resource files (*.resx)|*.resx"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.Split)
        Me.Controls.Add(Me.MenuBar)
        Me.MainMenuStrip = Me.MenuBar
        Me.Name = "MainForm"
        Me.Text = "Resource Editor"
        Me.MenuBar.ResumeLayout(False)
        Me.MenuBar.PerformLayout()
        Me.Split.Panel1.ResumeLayout(False)
        Me.Split.Panel2.ResumeLayout(False)
        Me.Split.ResumeLayout(False)
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuBar As System.Windows.Forms.MenuStrip
    Friend WithEvents FileMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecentSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CultureMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddCultureMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveCultureMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SettingsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CultureComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents Split As System.Windows.Forms.SplitContainer
    Friend WithEvents KeyTree As System.Windows.Forms.TreeView
    Friend WithEvents Grid As System.Windows.Forms.DataGridView
    Friend WithEvents IconColumn As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents KeyColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LocalValueColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LocalCommentColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BaseCommentColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BaseValueColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OpenDialog As System.Windows.Forms.OpenFileDialog
End Class
