' Lets the user view, edit, add and delete the extension-to-program pairs held in
' configuredProgramsDictionary.dictionaryConfiguredPrograms. Load copies every pair into a
' two-column list view. A right-click on a selected row builds a context menu whose items open
' frmModifyProgramEntry or delete the row. Deletions take effect on the shared dictionary at once
' and are recorded in deletedPrograms, so Cancel can put them back. Save calls init() and then
' re-adds each list row through configuredProgramsDictionary.Add.
Imports System.Windows.Forms
Imports System.Collections.Generic
Namespace eaFormsDialogs
Friend Class frmConfigurePrograms

    Private mnuContextMenu As ContextMenu
    ''' <summary>
    ''' Holds each extension removed from the shared dictionary since the last Load, with its value
    ''' at first removal; Load clears it and Cancel replays it.
    ''' </summary>
    Private deletedPrograms As New Dictionary(Of String, String)

    ''' <summary>
    ''' Reacts to the right button only, and rebuilds the menu only when a row is selected, so the
    ''' edit and delete items are offered when SelectedItems(0) exists at that moment.
    ''' </summary>
    Private Sub lvConfiguredPrograms_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lvConfiguredPrograms.MouseDown
        Try
            If e.Button = MouseButtons.Right Then
                Dim selectedPrograms As ListView = CType(sender, ListView)
                If selectedPrograms.SelectedItems.Count > 0 Then
                    Dim lviSelected As ListViewItem = selectedPrograms.Items(selectedPrograms.SelectedIndices(0))

                    addContextMenu()

                    ' Only the field is cleared; the menu stays attached to lvConfiguredPrograms
                    ' until the next addContextMenu call disposes it.
                    mnuContextMenu = Nothing
                End If
            End If
        Catch oEx As InvalidCastException
            PririLia.xeaLogger.reportException(oEx.ToString, "")
        Catch ex As Exception
            PririLia.xeaLogger.reportException("Configure programs - Mouse down", ex.ToString)
        End Try
    End Sub
    Private Sub addContextMenu()
        Try

            ' The new menu is attached before the old one is disposed, so the list view never
            ' holds a disposed menu; items and handlers are created fresh on each call.
            Dim oldMenu As ContextMenu = Me.lvConfiguredPrograms.ContextMenu
            mnuContextMenu = New ContextMenu
            Me.lvConfiguredPrograms.ContextMenu = mnuContextMenu
            If oldMenu IsNot Nothing Then oldMenu.Dispose()

            Dim contextEdit As MenuItem = New MenuItem("&Edit selected item")
            Dim contextDelete As MenuItem = New MenuItem("&Delete selected item")
            Dim contextAdd As MenuItem = New MenuItem("&Add new item")

            contextEdit.Enabled = True
            contextDelete.Enabled = True
            contextAdd.Enabled = True

            mnuContextMenu.MenuItems.Clear()
            mnuContextMenu.MenuItems.Add(contextEdit)
            mnuContextMenu.MenuItems.Add(contextDelete)
            mnuContextMenu.MenuItems.Add(contextAdd)

            AddHandler contextEdit.Click, AddressOf EditSelectedItem
            AddHandler contextDelete.Click, AddressOf DeleteSelectedItem
            AddHandler contextAdd.Click, AddressOf AddnewItem
        Catch ex As Exception
            PririLia.xeaLogger.reportException("Configure programs - addContextMenu", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the entry dialog in Modify mode, pre-filled with the selected row's extension and
    ''' program, and passes it the list view itself.
    ''' </summary>
    Private Sub EditSelectedItem()
        Try
            Dim mipe As eaFormsCE.eaFormsDialogs.frmModifyProgramEntry
            Dim lvi As ListViewItem
            ' If nothing is selected this throws, the catch logs it and no dialog opens.
            lvi = lvConfiguredPrograms.SelectedItems(0)
            mipe = New eaFormsCE.eaFormsDialogs.frmModifyProgramEntry(lvConfiguredPrograms, eaFormsCE.eaFormsDialogs.frmModifyProgramEntry.ProgramEntryAction.Modify)

            If lvi IsNot Nothing Then
                mipe.extension() = lvi.SubItems(0).Text
                mipe.application() = lvi.SubItems(1).Text
            End If
            ' Modal, so Dispose runs only after the dialog has closed.
            mipe.ShowDialog()
            mipe.Dispose()
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
    ''' <summary>
    ''' The entry leaves the shared dictionary at once. Cancel puts the entry back before closing
    ''' the form.
    ''' </summary>
    Private Sub DeleteSelectedItem()
        Try
            Dim lvi As ListViewItem
            lvi = lvConfiguredPrograms.SelectedItems(0)
            ' A row whose key is not in the dictionary is still removed from the list, but nothing
            ' is recorded for it.
            If configuredProgramsDictionary.dictionaryConfiguredPrograms.ContainsKey(lvi.SubItems(0).Text) Then
                ' If a key is deleted, re-added and deleted again, deletedPrograms keeps the value
                ' from the first deletion, which is what Cancel restores.
                If Not deletedPrograms.ContainsKey(lvi.SubItems(0).Text) Then
                    deletedPrograms.Add(lvi.SubItems(0).Text, configuredProgramsDictionary.dictionaryConfiguredPrograms(lvi.SubItems(0).Text))
                End If
                configuredProgramsDictionary.dictionaryConfiguredPrograms.Remove(lvi.SubItems(0).Text)
            End If
            lvConfiguredPrograms.SelectedItems(0).Remove()
            lvConfiguredPrograms.Refresh()

        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
    ''' <summary>
    ''' Opens the entry dialog in Add mode with the list view and nothing pre-filled.
    ''' </summary>
    Private Sub AddnewItem()
        Try
            Dim mipe As eaFormsCE.eaFormsDialogs.frmModifyProgramEntry
            mipe = New eaFormsCE.eaFormsDialogs.frmModifyProgramEntry(lvConfiguredPrograms, eaFormsCE.eaFormsDialogs.frmModifyProgramEntry.ProgramEntryAction.Add)
            mipe.ShowDialog()
            mipe.Dispose()
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
    Private Sub llConfigurePrograms_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llConfigurePrograms.LinkClicked
        Try
            eaFormslibrary.support.HelpHelper.helpFor(Me, "eaFormsHelp.chm", 1750)
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    Private Sub btCancelConfigurePrograms_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelConfigurePrograms.Click
        ' Restores every recorded deletion, skipping keys already back in the dictionary so
        ' Dictionary.Add cannot throw on a duplicate; such keys keep their current value.
        For Each deletedKVP As KeyValuePair(Of String, String) In deletedPrograms
            If Not configuredProgramsDictionary.dictionaryConfiguredPrograms.ContainsKey(deletedKVP.Key) Then
                configuredProgramsDictionary.dictionaryConfiguredPrograms.Add(deletedKVP.Key, deletedKVP.Value)
            End If
        Next
        ' Cleared so the same entries are not replayed by a later Cancel.
        deletedPrograms.Clear()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Rows are added in list order after init(); each Add updates or adds the entry and saves the
    ''' map.
    ''' </summary>
    Private Sub btSaveConfigurePrograms_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSaveConfigurePrograms.Click
        Dim lvi As ListViewItem
        Dim extension As String
        Dim configuredProgram As String

        Try
            ' An exception from init() or from any Add stops the loop and is logged, leaving later
            ' rows un-added, and the form closes anyway.
            configuredProgramsDictionary.init()
            For Each lvi In Me.lvConfiguredPrograms.Items
                extension = lvi.SubItems(0).Text
                configuredProgram = lvi.SubItems(1).Text
                configuredProgramsDictionary.Add(extension, configuredProgram)
            Next
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
        Me.Close()
    End Sub
    Private Sub frmConfigurePrograms_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim extension As String
        Dim configuredProgram As String
        Try

            ' Columns and items are reset first, so reloading never doubles rows; clearing
            ' deletedPrograms means Cancel restores only deletions made since this load.
            init_lv(Me.lvConfiguredPrograms)
            deletedPrograms.Clear()

            ' Rows follow the dictionary's enumeration order, with the extension as the item text
            ' and the program as its sub-item.
            For Each configuredProgramsKVP As KeyValuePair(Of String, String) In configuredProgramsDictionary.dictionaryConfiguredPrograms

                extension = configuredProgramsKVP.Key
                configuredProgram = configuredProgramsKVP.Value
                Dim lvi As ListViewItem = Me.lvConfiguredPrograms.Items.Add(extension)
                lvi.SubItems.Add(configuredProgram)
            Next

        Catch ex As Exception
            PririLia.xeaLogger.reportException("Settings load configure programs exception", ex.ToString)
        End Try
    End Sub
    Private Sub init_lv(ByVal plv As ListView)
        Try
            plv.Columns.Clear()
            plv.Items.Clear()
            plv.Visible = True
            plv.View = View.Details
            plv.GridLines = True
            ' Decimal keeps the tenth exact before rounding: a 240-pixel list gives 24, so columns
            ' of 72 and 168, a 30/70 split.
            Dim wWidth As Decimal = plv.Width
            wWidth = wWidth / 10
            Dim colmn As ColumnHeader
            colmn = plv.Columns.Add("Extension")
            colmn.Width = CInt(wWidth * 3)
            colmn = plv.Columns.Add("Program")
            colmn.Width = CInt(wWidth * 7)
        Catch ex As Exception
            PririLia.xeaLogger.reportException("Settings list configured programs exception ", ex.ToString)
        End Try
    End Sub
End Class
End Namespace
