Imports PririLia
Imports eaFormslibrary

Namespace eaFormsDialogs
''' <summary>
''' The settings dialog: a check box for each switch of the user settings the add-in reads, the
''' configuration file, and a button that opens frmConfigurePrograms. OK saves the settings;
''' Cancel leaves them as they were.
''' </summary>
Friend Class frmSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>The Boolean user settings edited here, by their names in My.Settings.</summary>
    Friend Shared ReadOnly SwitchNames As String() = {"RunTimeMode", "Autoload", "OnlyUseEnabledMDGs",
        "InterceptElements", "InterceptConnectors", "InterceptAttributes", "InterceptMethods", "InterceptComposites",
        "TabAsDefaultPresentation", "EnableGeneric", "EnableToolTips", "WarnBeforeFormDelete", "DebugWrite"}

    Friend Switches As New Dictionary(Of String, CheckBox)
    Friend tbConfigurationFile As New TextBox With {.Name = "tbConfigurationFile", .Width = 360}
    Friend WithEvents btConfigurePrograms As New Button With {.Name = "btConfigurePrograms", .Text = "Configure programs...", .AutoSize = True}
    Friend WithEvents btOK As New Button With {.Name = "btOK", .Text = "OK", .DialogResult = DialogResult.OK}
    Friend WithEvents btCancel As New Button With {.Name = "btCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}

    ''' <param name="pMode">The mode the add-in runs in; the run time switch starts from it.</param>
    Public Sub New(ByVal pMode As eaFormsOperatingModes.Modes)
        Text = "eaForms Settings"
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        AutoSize = True
        AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink
        Dim layout As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True, .Padding = New Padding(8)}
        For Each name As String In SwitchNames
            Dim cb As New CheckBox With {.Name = "cb" & name, .Text = name, .AutoSize = True, .Checked = CBool(My.Settings(name))}
            Switches(name) = cb
            layout.Controls.Add(cb)
        Next
        Switches("RunTimeMode").Checked = (pMode = eaFormsOperatingModes.Modes.RunTime)
        layout.Controls.Add(New Label With {.Text = "Configuration file (path or http:// URL)", .AutoSize = True})
        tbConfigurationFile.Text = My.Settings.ConfigurationFile
        layout.Controls.AddRange(New Control() {tbConfigurationFile, btConfigurePrograms, btOK, btCancel})
        Controls.Add(layout)
        AcceptButton = btOK
        CancelButton = btCancel
    End Sub

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        Try
            For Each kv As KeyValuePair(Of String, CheckBox) In Switches
                My.Settings(kv.Key) = kv.Value.Checked
            Next
            My.Settings.ConfigurationFile = tbConfigurationFile.Text
            My.Settings.Save()
            eaForms.DebugWrite = My.Settings.DebugWrite
            eaFormsDesigner.FormDesigner.WarnBeforeDelete = My.Settings.WarnBeforeFormDelete
        Catch ex As Exception
            xeaLogger.reportException("Settings save exception", ex.ToString)
        End Try
    End Sub

    Private Sub btConfigurePrograms_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btConfigurePrograms.Click
        Dim configurePrograms As New frmConfigurePrograms()
        configurePrograms.ShowDialog()
        configurePrograms.Dispose()
    End Sub

    ''' <summary>
    ''' The first-run defaults: the default form and control colours, and run time definitions
    ''' loaded when a model opens. The caller clears FirstRun afterwards.
    ''' </summary>
    Friend Shared Sub setDefaultsFirstTime()
        EFCP.FormBackColor = Color.White
        EFCP.FormForeColor = Color.Black
        EFCP.ControlForeColor = Color.Black
        EFCP.ControlBackColor = Color.Wheat
        My.Settings.Autoload = True
        My.Settings.Save()
    End Sub
End Class
End Namespace
