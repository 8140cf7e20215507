' Dialog for adding or editing one mapping from a file extension to a program, kept both in
' configuredProgramsDictionary.extensions and as a row in a ListView the caller owns. The caller
' passes that ListView and the action to the constructor. For Modify, it must set extension and
' application before the form loads, because Load copies them into the text boxes. Save then
' rewrites the dictionary entry and the matching row, and the dialog closes.
Imports eaFormslibrary
Imports PririLia

Namespace eaFormsDialogs
Friend Class frmModifyProgramEntry

    Public Enum ProgramEntryAction
        None
        Add
        Modify
    End Enum

    ''' <summary>
    ''' Holds the original key when modifying; Save uses it to find the old dictionary entry and the
    ''' old list row.
    ''' </summary>
    Public Property extension As String = ""
    Public Property application As String = ""

    ''' <summary>
    ''' With None the title stays unchanged and Save takes the add path.
    ''' </summary>
    Dim action As ProgramEntryAction = ProgramEntryAction.None

    Dim myListView As ListView

    Friend Sub New(ByVal pListview As ListView, ByVal pAction As ProgramEntryAction)

        ' Dieser Aufruf ist für den Designer erforderlich.
        Try

            Call InitializeComponent()

            myListView = pListview
            action = pAction

            ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    Private Sub frmModifyProgramEntry_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            If action = ProgramEntryAction.Modify Then
                Me.Text = "Edit entry"

                Me.tbExtension.Text = extension
                Me.tbProgramName.Text = application
            ElseIf action = ProgramEntryAction.Add Then
                Me.Text = "Add entry"
            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    Private Sub btCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btCancel.Click
        Me.Close()
    End Sub

    Private Sub btSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btSave.Click
        Try
            Dim tempkey As String = tbExtension.Text
            Dim tempValue As String = tbProgramName.Text

            ' Editing ".txt" to ".log" removes ".txt", then any existing ".log", so the Add below
            ' never meets a duplicate key.
            If action = ProgramEntryAction.Modify AndAlso configuredProgramsDictionary.extensions.ContainsKey(extension) Then
                configuredProgramsDictionary.extensions.Remove(extension)
            End If
            If configuredProgramsDictionary.extensions.ContainsKey(tempkey) Then
                configuredProgramsDictionary.extensions.Remove(tempkey)
            End If
            configuredProgramsDictionary.extensions.Add(tempkey, tempValue)

            If action = ProgramEntryAction.Modify Then
                ' Matches the old extension exactly, in the first column only, starting from the
                ' first row.
                Dim foundListViewItem As ListViewItem = myListView.FindItemWithText(extension, False, 0, False)
                foundListViewItem.Text = tempkey
                foundListViewItem.SubItems(1).Text = tempValue
            Else
                Dim li As ListViewItem = Nothing
                ' FindItemWithText with start index 0 throws on an empty list, hence the count
                ' check.
                If myListView.Items.Count > 0 Then li = myListView.FindItemWithText(tempkey, False, 0, False)
                If li Is Nothing Then
                    li = myListView.Items.Add(tempkey)
                    li.SubItems.Add(tempValue)
                Else
                    li.SubItems(1).Text = tempValue
                End If

            End If
            myListView.Refresh()


        Catch ex As Exception
            xeaLogger.reportException("Settings save configure modify program entry exception", ex.ToString)
        End Try
        ' Sits outside the Try, so the dialog closes even after a failed save.
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            eaFormslibrary.support.HelpHelper.helpFor(Me, "eaFormsHelp.chm", 1750)

        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
End Class
End Namespace
