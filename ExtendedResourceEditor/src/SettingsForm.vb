''' <summary>
''' Shows the application settings in a property grid and either keeps or discards the edits when
''' the dialog closes. Each button sets DialogResult before closing, so the FormClosed handler can
''' tell which way to go.
''' </summary>
Public Class SettingsForm

    Private Sub SettingsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The grid writes edits directly into the live settings object, so they are already in
        ' effect before the dialog closes.
        SettingsGrid.SelectedObject = My.Settings
    End Sub

    ''' <summary>
    ''' Edits made in the grid are saved on OK and dropped otherwise.
    ''' </summary>
    Private Sub SettingsForm_FormClosed(ByVal sender As System.Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' A close by any other route, such as the title bar, reloads and discards the edits.
        If Me.DialogResult = DialogResult.OK Then My.Settings.Save() Else My.Settings.Reload()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
