''' <summary>
''' Fills the dialog from Loader.Creator and the config showFPS and DebugEnable flags when it opens;
''' OK copies the edited values back, writes the config file under TVcore.AppPath, tells the user to
''' restart and closes with an OK result, while Cancel closes with a Cancel result and saves
''' nothing.
''' </summary>
Public Class ConfigurationWindow

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        MyBase.DialogResult = Windows.Forms.DialogResult.OK
        Loader.Creator = TextBoxAuthor.Text

        config.showFPS = CheckBoxFPS.Checked
        config.DebugEnable = CheckDebugMode.Checked

        ' Both flags are copied into config before this call, so the file stores the values just
        ' chosen.
        config.WriteConfigFile(TVcore.AppPath & config.configFile)

        MsgBox("Maker must be restarted for changes to be active", , "Hey! Listen!")
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        MyBase.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ConfigurationWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        TextBoxAuthor.Text = Loader.Creator
        CheckBoxFPS.Checked = config.showFPS
        CheckDebugMode.Checked = config.DebugEnable
    End Sub
End Class
