' Hosts the form-definition library: a singleton user control that lists the definitions in the
' designer form store and drives creating, copying, deleting, activating, saving, loading,
' importing and exporting them. The constructor builds the designer store and loads the last
' designer file; Load restores the saved size and fills the list view. The shared EFCP.eaf_FD
' holds the current definition, set by row clicks, creation or copying, and read by the designer
' window, preview, toggle and delete. Editing opens one shared FB_Form designer whose close event
' saves the store, and export writes the store to the run-time file and then reloads EFCP.RTFS
' from it. Column widths persist in My.Settings and are adjusted so the visible columns fill the
' list width.
#Region "Imports"
Imports EA
Imports System.Windows.Forms
Imports eaFormslibrary.FormDefinitions
Imports eaFormslibrary
Imports eaFormslibrary.support
Imports System.Collections.Generic
Imports PririLia
Imports PririLia.xeaLogger
Imports eaFormsDesigner.FMSupport
Imports VelriNex
Imports VelriNex.util.CSVArrayListConversion
Imports eaFormsDesigner.FBForm
Imports VelriNex.MDG
Imports eaFormslibrary.support.FileFunctions

#End Region

Namespace FM
#Region "Form manager"
    ''' <summary>
    ''' View for creating and managing {eaForms} form definitions.
    ''' </summary>
    ''' <remarks>
    ''' The code has XML Documentation comments to support reports of the <c>class members</c>.
    ''' </remarks>
    Partial Friend Class FormManager
        Inherits UserControl

#Region "Fields"

        Public Const cManageFormsWindowTitle As String = "eaForms design library"
        ''' <summary>
        ''' Shared designer window, reused across edits and fetched again by ShowFormDesigner when
        ''' it is Nothing or disposed; the new element, new connector, load, import and delete paths
        ''' close it before they replace the current definition or the store contents.
        ''' </summary>
        Friend Shared _FMDesignerForm As FB_Form
        ''' <summary>
        ''' Singleton instance handed out by OpenFormManager; it is reset there once the control has
        ''' been disposed.
        ''' </summary>
        Private Shared theFormManager As FormManager = Nothing
        ''' <summary>
        ''' Lock object for the second, locked check in OpenFormManager.
        ''' </summary>
        Private Shared _classLocker As New Object
        ''' <summary>
        ''' Shared unsaved-changes flag: Refreshlist sets it True when a definition reports Saved =
        ''' False, and the save and export handlers clear it after a successful save. It drives the
        ''' red Save button and the save prompt in btClose_Click.
        ''' </summary>
        Friend Shared DataToSave As Boolean = False
        ''' <summary>
        ''' Set True by FormClosedEventhandler when the designer reports that it has closed.
        ''' </summary>
        Friend Shared FormClosed As Boolean = False
        Friend WithEvents FormClosedEvent As FB_Form
        ''' <summary>
        ''' Built anew on each right-click in addContextMenu, which disposes the menu it replaces.
        ''' </summary>
        Private mnuContextMenu As ContextMenu

        ''' <summary>
        ''' Width weights in units of one seventeenth of the list width; init_lv applies 2, 3, 4 and
        ''' 4 of those units to columns 0 to 3 on first use. FNWidth (4) is also used by RefreshItem
        ''' as the Form Name cell index.
        ''' </summary>
        Private Const FTWidth As Integer = 2 'forms type
        Private Const AFWidth As Integer = 3 'Active form
        Private Const ETWidth As Integer = 4 'element type
        Private Const SWidth As Integer = 4 'stereotype
        Private Const FNWidth As Integer = 4 'form name
        Private Const LMWidth As Integer = 0 'last modified
        Private Const IDwidth As Integer = 0 'ID
        ''' <summary>
        ''' Set at the end of init_lv; the resize handlers exit until then because the columns they
        ''' size do not exist yet.
        ''' </summary>
        Private lvInited As Boolean = False
        ''' <summary>
        ''' Raised while code changes row selection or handles a click.
        ''' </summary>
        Private selecting As Boolean = False
        ''' <summary>
        ''' Last clicked column, -1 before any click, so the first click on any column starts an
        ''' ascending sort.
        ''' </summary>
        Private sortColumn As Integer = -1
        ''' <summary>
        ''' 1 after an ascending sort, 2 after a descending one, 0 before any sort.
        ''' </summary>
        Private lastSortOrder As Integer = 0
        ''' <summary>
        ''' True for the length of a column sort; Refreshlist and RefreshActiveStatus leave the rows
        ''' alone while it is set.
        ''' </summary>
        Private sorting As Boolean = False
        ''' <summary>
        ''' Lets the first SizeChanged after init apply the stored widths to columns 0 to 3 before
        ''' later resizes reuse the live widths.
        ''' </summary>
        Private firstTime As Boolean = True
        ''' <summary>
        ''' Guards SizeListViewColumns against re-entry, because its own width change raises
        ''' ColumnWidthChanged again.
        ''' </summary>
        Private resizingColumns As Boolean = False
        ''' <summary>
        ''' Cell indices within each row; SIDIndex 6 is the hidden ID column holding the session ID
        ''' that every row lookup uses to fetch its definition from the store.
        ''' </summary>
        Private Const ACTIndex As Integer = 0
        Private Const FTIndex As Integer = 1
        Private Const ETIndex As Integer = 2
        Private Const STIndex As Integer = 3
        Private Const SIDIndex As Integer = 6
        ''' <summary>
        ''' Index of the remembered selected row, -1 for none; Panel1 hover reselects it, and delete
        ''' and load reset it.
        ''' </summary>
        Private mySelectedIndex As Integer = -1
        Private FMChanged As Boolean = False

#End Region
#Region "Singleton instance"
        ''' <summary>
        ''' Required for the singleton pattern to return an instance of the Form Manager
        ''' </summary>
        Public Shared Function OpenFormManager() As FormManager
            ' A caller gets the same control on each call until it is disposed, after which a
            ' fresh one is built.
            Try
                If theFormManager IsNot Nothing Then
                    ' A disposed control cannot be shown again, so the reference is dropped and
                    ' the next check creates a replacement.
                    If theFormManager.IsDisposed Then
                        theFormManager = Nothing
                    End If
                End If
                If theFormManager Is Nothing Then
                    ' Second check inside the lock so two callers that both pass the first check
                    ' create one instance between them.
                    SyncLock _classLocker
                        If theFormManager Is Nothing Then
                            theFormManager = New FormManager
                        End If
                    End SyncLock
                End If
                Return theFormManager
            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString)
            End Try
            ' Reached only after an exception, so callers must expect Nothing.
            Return Nothing

        End Function
#End Region
#Region "Form management methods"
        Private Sub New()
            ' Private so that instances come only through OpenFormManager.
            Try

                InitializeComponent()
                ' Each new instance replaces EFCP.FBFS with a new designer-mode store, so a
                ' reopened manager shows what is loaded from the designer file rather than earlier
                ' in-memory edits.
                EFCP.FBFS = New eaFormslibrary.FormStore.FS_FormStore(eaFormsOperatingModes.Modes.Designer)
                If eaFormslibrary.support.FileFunctions.checkFileExist(EFCP.DesignerFSFilename) Then
                    ' LoadFDs returns the filename it used, written back so later saves go to that
                    ' file; success is judged by AccessDesignerFilename being non-empty
                    ' afterwards.
                    EFCP.DesignerFSFilename = EFCP.FBFS.LoadFDs(EFCP.DesignerFSFilename, False, "Specify Designer Form Definitions File", True)
                    If Not (EFCP.AccessDesignerFilename = "") Then
                        xeaLogger.write("loaded designer FD from " & EFCP.AccessDesignerFilename)
                    End If

                End If
            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString)
            End Try
        End Sub

        Private Sub disposing() Handles Me.HandleDestroyed
            ' Runs when the window handle is destroyed: the store is saved to its current file
            ' without asking for a new name, the designer is closed, and the size is kept for the
            ' next Load.
            Try
                saveDesignerFormStore(False)
                If _FMDesignerForm IsNot Nothing Then
                    _FMDesignerForm.Close()
                End If
                My.Settings.FM_w = Me.Width
                My.Settings.FM_h = Me.Height
                My.Settings.Save()
            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString)
            End Try
        End Sub
        Private Function saveDesignerFormStore(ByVal pSaveAs As Boolean) As Boolean
            ' pSaveAs is passed to SaveFormStore to ask for a new filename; the returned name
            ' replaces DesignerFSFilename for later saves and loads.
            Try
                EFCP.DesignerFSFilename = EFCP.FBFS.SaveFormStore(EFCP.DesignerFSFilename, "Save designer form definitions", True, pSaveAs)
                ' An empty AccessDesignerFilename after the call counts as failure; True is
                ' returned only on the non-empty path, and an exception logs and returns False.
                If EFCP.AccessDesignerFilename = "" Then
                    xeaLogger.write("Form manager - failed to save designer formstore")
                    Return False
                Else
                    Return True
                End If
            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString)
            End Try
            Return False
        End Function

        Private Sub Manage_eaForms_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            Try
                Me.Width = My.Settings.FM_w
                Me.Height = My.Settings.FM_h
                ' Only the X position is restored; the vertical position keeps its current value
                ' while width and height come from the values stored by disposing.
                Me.Location = New Point(My.Settings.FM_x, Me.Location.Y)
                ' Builds the columns and fills the list with no row preselected, since session ID
                ' 0 selects nothing.
                InitAndRefreshList()
                enableFormButtons()
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - load exception", ex.ToString)

            End Try
        End Sub

        ''' <summary>
        ''' Event handler for the form definition form closing
        ''' </summary>
        ''' <param name="pTrue">
        ''' Flags the form is closing
        ''' </param>
        Friend Sub FormClosedEventhandler(ByVal pTrue As Boolean)
            ' Reached through the designer's FormClosedEvent, attached in ShowFormDesigner; it
            ' turns the Edit text back from red, saves the store to its current file and hides the
            ' property grid.
            FormClosed = True
            btEdit.ForeColor = System.Drawing.Color.Black
            saveDesignerFormStore(False)
            frmPropertyGrid.ViewPropetiesVisible(False)
        End Sub

        Private Sub btNewForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNewElementForm.Click
            Try
                If _FMDesignerForm IsNot Nothing Then
                    ' An open designer is closed before EFCP.eaf_FD is replaced by the new
                    ' definition.
                    _FMDesignerForm.closeMe()
                End If
                btEdit.ForeColor = System.Drawing.Color.Black
                ' Nothing here means the information dialog was cancelled or creation raised an
                ' exception.
                EFCP.eaf_FD = CreateNewElementFormDefinition()
                If EFCP.eaf_FD IsNot Nothing Then
                    EFCP.eaf_FD.EAFormType = VelriNex.xeaObject.xeaObjectType.eaFormElement
                    ' The definition enters the store before any refresh, so the rebuilt list has
                    ' a row for it.
                    EFCP.FBFS.AddNewFD(EFCP.eaf_FD)
                    ShowFormDesigner()
                    btEdit.ForeColor = System.Drawing.Color.Red
                    ' Selects the last row and refreshes; the next call then selects and
                    ' highlights the row whose hidden ID matches the new definition's session ID,
                    ' wherever that row sits.
                    UpdateSelectedToNewItemInFormDefinitionList()
                    Refreshlist(EFCP.eaf_FD.sessionID)
                Else
                    xeaLogger.reportApplicationError("Failed to create a new element form ")
                End If
            Catch ex As Exception
                xeaLogger.reportException("Manage forms - new form exception", ex.ToString)
            End Try
        End Sub

        Private Sub btNewConnectorForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNewConnectorForm.Click
            ' Same sequence as the element path, with the connector information dialog and the
            ' connector form type.
            Try
                If _FMDesignerForm IsNot Nothing Then
                    _FMDesignerForm.closeMe()
                End If
                btEdit.ForeColor = System.Drawing.Color.Black
                EFCP.eaf_FD = CreateNewConnectorFormDefinition()
                If EFCP.eaf_FD IsNot Nothing Then
                    EFCP.eaf_FD.EAFormType = VelriNex.xeaObject.xeaObjectType.eaFormConnector
                    EFCP.FBFS.AddNewFD(EFCP.eaf_FD)
                    ShowFormDesigner()
                    btEdit.ForeColor = System.Drawing.Color.Red
                    UpdateSelectedToNewItemInFormDefinitionList()
                    Refreshlist(EFCP.eaf_FD.sessionID)
                Else
                    xeaLogger.reportApplicationError("Failed to create a new connector form ")
                End If
            Catch ex As Exception
                xeaLogger.reportException("Manage forms - new form exception", ex.ToString)
            End Try
        End Sub

        Private Sub btEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEdit.Click

            ' Opens the current EFCP.eaf_FD in the designer; the red Edit text marks an open
            ' designer until FormClosedEventhandler turns it black again.
            Try
                ShowFormDesigner()
                btEdit.ForeColor = System.Drawing.Color.Red
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - Edit Form exception", ex.ToString)

            End Try
        End Sub

        Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Try
                ' The save prompt appears only when DataToSave is set; answering No leaves the
                ' store unsaved and the flag unchanged.
                If DataToSave Then
                    If eafMsgBox.say("Do you want to save your Form Definitions before closing", MsgBoxStyle.YesNo, MsgBoxStyle.Question, "Save Form Defintions") = MsgBoxResult.Yes Then
                        saveDesignerFormStore(False)
                    End If

                End If
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - Close button exception", ex.ToString)
            End Try
        End Sub

        Private Sub btSaveForms_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSave.Click
            ' DataToSave is cleared before the refresh because Refreshlist only ever sets it True,
            ' so it ends True again just when a definition still reports unsaved.
            Try
                Cursor.Current = Cursors.WaitCursor
                If saveDesignerFormStore(False) Then
                    DataToSave = False
                    Refreshlist()
                Else
                    xeaLogger.write("Manage eaForms save forms - failed to save contexts")
                    eafMsgBox.say("Unable to save all Form Definitions", MsgBoxStyle.OkOnly, MsgBoxStyle.Exclamation, "Unable to save Form Definitions")
                End If
                Cursor.Current = Cursors.Default
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - Save Form Definitions button exception", ex.ToString)
            End Try
        End Sub

        Private Sub btSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSaveAs.Click
            ' Same as the Save button except that True asks SaveFormStore for a new designer
            ' filename, which then becomes the target of later saves.
            Try
                Cursor.Current = Cursors.WaitCursor
                If saveDesignerFormStore(True) Then
                    DataToSave = False
                    Refreshlist()
                Else
                    xeaLogger.write("Manage eaForms save forms - failed to save contexts")
                    eafMsgBox.say("Unable to save all Form Definitions", MsgBoxStyle.OkOnly, MsgBoxStyle.Exclamation, "Unable to save Form Definitions")
                End If
                Cursor.Current = Cursors.Default
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - Save as Form Definitions button exception", ex.ToString)
            End Try
        End Sub

        Private Sub btExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btExport.Click
            ' The default scripts from settings are copied into the store before the save; the
            ' designer file is saved first, and the export still runs when that save fails, after
            ' the failure message.
            Try
                EFCP.FBFS.DefaultVBScript = My.Settings.DefaultVBScript
                EFCP.FBFS.DefaultJScript = My.Settings.DefaultJScript
                If saveDesignerFormStore(False) Then
                    DataToSave = False
                Else
                    xeaLogger.write("Manage eaForms save forms - failed to save contexts")
                    eafMsgBox.say("Unable to save all Form Definitions", MsgBoxStyle.OkOnly, MsgBoxStyle.Exclamation, "Unable to save Form Definitions")
                End If
                ExportFDs2RTFS(False)
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - Export as Active Form Definitions button exception", ex.ToString)
            End Try
        End Sub

        Private Sub btExportAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btExportAs.Click
            ' Same sequence as Export, but the export call asks for the run-time filename before
            ' writing.
            Try
                EFCP.FBFS.DefaultVBScript = My.Settings.DefaultVBScript
                EFCP.FBFS.DefaultJScript = My.Settings.DefaultJScript
                If saveDesignerFormStore(False) Then
                    DataToSave = False
                Else
                    xeaLogger.write("Manage eaForms save forms - failed to save contexts")
                    eafMsgBox.say("Unable to save all Form Definitions", MsgBoxStyle.OkOnly, MsgBoxStyle.Exclamation, "Failed to save Designer Form Definitions")
                End If
                ExportFDs2RTFS(True)
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - Export Active Form Definitions button exception", ex.ToString)
            End Try
        End Sub
        ''' <summary>
        ''' Exports the designer form definitions to the run time form definition store
        ''' </summary>
        ''' <param name="pPrompt">
        ''' Used to force a file prompt
        ''' </param>
        ''' <remarks>
        ''' The user can modify the filename before it is written
        ''' </remarks>
        Private Sub ExportFDs2RTFS(ByVal pPrompt As Boolean)
            Try
                ' Set again here so the export carries the current defaults whichever caller
                ' reaches it.
                EFCP.FBFS.DefaultVBScript = My.Settings.DefaultVBScript
                EFCP.FBFS.DefaultJScript = My.Settings.DefaultJScript
                ' Writes the designer store to the run-time filename; the returned name replaces
                ' RTFSFilename, and pPrompt True forces the file prompt.
                EFCP.RTFSFilename = EFCP.FBFS.SaveFormStore(EFCP.RTFSFilename, "Export active form definitions to run time file", False, pPrompt)

                ' A non-empty AccessRTFilename after the write counts as success.
                If EFCP.AccessRTFilename <> "" Then
                    xeaLogger.write("Form definitions exported")
                    Refreshlist()
                    ' The run-time store EFCP.RTFS is reloaded from the file just written so its
                    ' in-memory definitions match the export.
                    reloadRTFS()
                Else
                    xeaLogger.write("Manage eaForms export active forms - failed to save contexts")
                    eafMsgBox.say("Failed to complete export of Form Definitions", MsgBoxStyle.OkOnly, MsgBoxStyle.Exclamation, "Failed to complete export of Form Definitions")
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub
        ''' <summary>
        ''' Reloads the run-time form definitions into runtime memory
        ''' </summary>
        Private Sub reloadRTFS()
            Try
                ' The filename LoadFDs returns replaces RTFSFilename for later exports and
                ' reloads.
                EFCP.RTFSFilename = EFCP.RTFS.LoadFDs(EFCP.RTFSFilename, False, "Load Run Time Form Definitions", True)
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub

        Private Sub btLoadDesignerFDs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLoadForms.Click
            Try
                If _FMDesignerForm IsNot Nothing Then
                    _FMDesignerForm.closeMe()
                End If
                ' The remembered index would point into a list that is about to be replaced.
                mySelectedIndex = -1

                Cursor.Current = Cursors.WaitCursor

                ' Loads into the existing EFCP.FBFS; the returned filename becomes the designer
                ' file that later saves write to.
                EFCP.DesignerFSFilename = EFCP.FBFS.LoadFDs(EFCP.DesignerFSFilename, True, "Load Designer Form Definitions", True)
                ' When no filename results, the list and buttons are left as they were.
                If EFCP.AccessDesignerFilename <> "" Then
                    xeaLogger.write("Loaded Designer Form Definitions from file " & EFCP.AccessDesignerFilename)
                    Refreshlist()
                    enableFormButtons()
                End If
                Cursor.Current = Cursors.Default
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - Load Form Definitions button exception", ex.ToString)

            End Try
        End Sub

        Private Sub btImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btImport.Click
            Try
                If _FMDesignerForm IsNot Nothing Then
                    _FMDesignerForm.closeMe()
                End If
                Cursor.Current = Cursors.WaitCursor
                ' The returned name is kept in a local, so unlike a load DesignerFSFilename is
                ' left unchanged and later saves still go to the current designer file.
                Dim lResult As String = EFCP.FBFS.LoadFDs(EFCP.DesignerFSFilename, True, "Import Form Definitions", False)
                If lResult <> "" Then
                    Refreshlist()
                End If
                Cursor.Current = Cursors.Default

            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - Import Form Definitions button exception", ex.ToString)
            End Try
        End Sub

        Private Sub btViewForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btViewForm.Click
            Try

                ' Three checks in order, each showing a message and leaving through Exit Try: an
                ' open repository (non-empty ProjectGUID), a current definition, and an element
                ' form type.
                If EFCP.eaf_Repository.ProjectGUID = "" Then
                    eafMsgBox.say("Unable to perform request as there is no EA Respository open", MsgBoxStyle.OkOnly, _
                                  MsgBoxStyle.Exclamation, "No repository open")
                    Exit Try
                End If
                If EFCP.eaf_FD Is Nothing Then
                    eafMsgBox.say("No Form Definition selected - please ensure you select the required Form Definition", MsgBoxStyle.OkOnly, _
                                  MsgBoxStyle.Exclamation, "No Form Definition")
                    Exit Try
                End If
                If EFCP.eaf_FD.EAFormType <> VelriNex.xeaObject.xeaObjectType.eaFormElement Then
                    eafMsgBox.say("Only able to preview element forms", MsgBoxStyle.OkOnly, MsgBoxStyle.Information, _
                                  "Preview only supported for elements")
                    Exit Try
                End If
                ' Previewing marks the definition active before the preview event is raised, and
                ' it stays active afterwards.
                EFCP.eaf_FD.isActive = True
                Cursor.Current = Cursors.WaitCursor
                FormDesigner.raiseViewExampleElementEvent(EFCP.eaf_FD)
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - View Form Definition in User mode Exception", ex.ToString)

            End Try
            ' Reset after the Try so the cursor returns to normal after a guard exit or an
            ' exception as well.
            Cursor.Current = Cursors.Default
        End Sub
        ''' <summary>
        ''' This code toggles the selected active status of a form definition.
        ''' </summary>
        ''' <remarks>
        ''' If the selected form definition is inactive it is set to active. The order is important so that the selected form definition
        ''' is the current definition when it is set as the last active form for its meta model and stereotype.
        ''' </remarks>
        Private Sub btToggleActiveStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btToggleActiveStatus.Click
            Try
                ' Works on the first selected row, not on EFCP.eaf_FD, and makes that row's
                ' definition current before toggling it.
                If lvFBLibrary.SelectedItems.Count > 0 Then
                    Dim myItem As ListViewItem
                    Dim mySessionID As Integer

                    myItem = (lvFBLibrary.Items(lvFBLibrary.SelectedIndices(0)))
                    Dim mySIs As ListViewItem.ListViewSubItemCollection = myItem.SubItems
                    ' The hidden ID cell holds the session ID used to fetch the definition from
                    ' the store.
                    mySessionID = Convert.ToInt32(mySIs(SIDIndex).Text)
                    EFCP.eaf_FD = EFCP.FBFS.getFDusingSessionID(mySessionID)
                    ' this selected form definition is the current definition
                    If EFCP.eaf_FD.isActive() Then
                        EFCP.eaf_FD.isActive = False
                    Else
                        ' Activation goes through the store's setFDActive, while deactivation
                        ' clears the flag directly on the definition.
                        EFCP.FBFS.setFDActive(EFCP.eaf_FD)
                        Dim newMDG As String = EFCP.eaf_FD.MDG
                        ' An empty MDG or the core-elements value needs no switch; any other MDG
                        ' is made current through MDGInformation, the same rule the row click
                        ' applies.
                        If newMDG <> "" And newMDG <> "EA Core Elements" Then
                            MDGInformation.setMDG(newMDG)
                        End If
                    End If
                    ' Now update the display
                    ' this could be just a bit slow if MDG loads etc...
                    RefreshActiveStatus()

                End If
            Catch ex As Exception
                xeaLogger.reportException("Manage forms - toggle active status button exception ", ex.ToString)
            End Try
        End Sub

        Private Sub btClearActiveStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClearActiveStatus.Click
            Dim FD As FormDefinition
            Try
                ' clear the is active status
                For Each FD In EFCP.FBFS.FDs
                    ' Every definition in the store is deactivated; the list is then recoloured
                    ' without rebuilding its rows.
                    FD.isActive = False
                Next
                RefreshActiveStatus()
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub

        Private Sub llManageForms_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llManageForms.LinkClicked
            Try
                ' Opens the eaFormsHelp.chm help file at the topic for this view.
                HelpHelper.helpFor(Me, "eaFormsHelp.chm", 1646)
            Catch ex As Exception
                xeaLogger.reportException("Manage forms - get help exception", ex.ToString)
            End Try
        End Sub

        Private Sub btCopyForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCopyForm.Click
            Try
                CopyForm()
            Catch ex As Exception
                xeaLogger.reportException("Copy form click exception", ex.ToString)
            End Try
        End Sub

        Private Function CopyForm() As Boolean
            Try
                ' Works on EFCP.eaf_FD, the definition last made current, not on the row under the
                ' mouse.
                If EFCP.eaf_FD IsNot Nothing Then
                    Dim aFD As FormDefinition
                    Dim idCount As Integer

                    ' The copy is built with the FormDefinition constructor that takes an existing
                    ' definition.
                    aFD = New FormDefinition(EFCP.eaf_FD)
                    ' renumber the IDs of all of the controls
                    idCount = 0
                    For Each myCE As I_ControlProperties In aFD.Controls
                        idCount = idCount + 1
                        myCE.ControlID = idCount
                    Next
                    EFCP.FBFS.AddNewFD(aFD)
                    ' The copy becomes the current definition, so later edit, toggle and delete
                    ' actions act on it.
                    EFCP.eaf_FD = aFD
                    Refreshlist()
                Else
                    eafMsgBox.say("Select a form definition and try again", MsgBoxStyle.OkOnly, MsgBoxStyle.Exclamation, "Select Form Definition to copy")
                End If
                ' True also when nothing was current and only the message was shown; False only
                ' after an exception.
                Return True
            Catch ex As Exception
                xeaLogger.reportException("Copy form definition exception", ex.ToString)
            End Try
            Return False
        End Function

        Private Sub UpdateSavedStatus(ByVal DataToSave)
            Try
                ' The parameter shadows the shared DataToSave field; red Save text means at least
                ' one definition is unsaved.
                btSave.ForeColor = If(DataToSave, Color.Red, Color.Black)
                btSave.Refresh()
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - update saved status exception", ex.ToString)
            End Try
        End Sub
#End Region
#Region "Default scripts"
        Private Sub btDefaultVBScript_Click(sender As Object, e As EventArgs) Handles btDefaultVBScript.Click
            Try
                ' Only OK stores the edited text in settings and saves them; the export paths copy
                ' this default into the store before writing.
                Dim myScriptForm As New frmScript
                myScriptForm.Text = "Default VBScript"
                myScriptForm.tbScript.Text = My.Settings.DefaultVBScript
                If myScriptForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    My.Settings.DefaultVBScript = myScriptForm.tbScript.Text
                    My.Settings.Save()
                End If
            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString)
            End Try
        End Sub

        Private Sub btDefaultJScript_Click(sender As Object, e As EventArgs) Handles btDefaultJScript.Click
            Try
                ' Same as the VBScript default, for the JScript default script.
                Dim myScriptForm As New frmScript
                myScriptForm.Text = "Default JScript"
                myScriptForm.tbScript.Text = My.Settings.DefaultJScript
                If myScriptForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    My.Settings.DefaultJScript = myScriptForm.tbScript.Text
                    My.Settings.Save()
                End If
            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString)
            End Try
        End Sub
#End Region
#Region "Button methods"
        ''' <summary>
        ''' This code disables all of the form definition buttons on the form. 
        ''' </summary>
        Friend Sub disableALLFormButtons()
            ' Turns off each button listed here, load and import included.
            btToggleActiveStatus.Enabled = False
            btViewForm.Enabled = False
            btSave.Enabled = False
            btSaveAs.Enabled = False
            btExport.Enabled = False
            btExportAs.Enabled = False
            btImport.Enabled = False
            btLoadForms.Enabled = False

            btEdit.Enabled = False
            btNewElementForm.Enabled = False
            btCopyForm.Enabled = False
        End Sub

        Friend Sub enableBasicButtons()
            ' Leaves import, load, new element form and copy enabled and turns the other listed
            ' buttons off.
            btToggleActiveStatus.Enabled = False
            btViewForm.Enabled = False
            btSave.Enabled = False
            btSaveAs.Enabled = False
            btExport.Enabled = False
            btExportAs.Enabled = False
            btImport.Enabled = True
            btLoadForms.Enabled = True

            btEdit.Enabled = False
            btNewElementForm.Enabled = True
            btCopyForm.Enabled = True
        End Sub

        Friend Sub disableFormButtons()
            Try
                ' Turns off the definition-specific actions but leaves save, save as, load,
                ' import, edit and new element form as they were.
                btToggleActiveStatus.Enabled = False
                btViewForm.Enabled = False
                btExport.Enabled = False
                btExportAs.Enabled = False
                btCopyForm.Enabled = False
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - disableFormButtons exception", ex.ToString)
            End Try
        End Sub
        Friend Sub enableFormButtons()
            Try
                ' Net effect: each listed button ends enabled, export and export-as included,
                ' since their later assignments win.
                btToggleActiveStatus.Enabled = True
                btViewForm.Enabled = True
                btLoadForms.Enabled = True
                btEdit.Enabled = True
                btSave.Enabled = True
                btSaveAs.Enabled = True
                btImport.Enabled = True
                btNewElementForm.Enabled = True
                btExport.Enabled = False
                btExportAs.Enabled = False
                btCopyForm.Enabled = True
                btExport.Enabled = True
                btExportAs.Enabled = True

            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - enableFormButtons exception", ex.ToString)
            End Try
        End Sub

#End Region
#Region "Context menu"
        Private Sub addContextMenu()
            Try
                ' The old menu is kept until the new one is attached, then disposed; because the
                ' menu is rebuilt on each right-click, each set of handlers belongs to fresh
                ' items.
                Dim oldContextMenu As ContextMenu = Me.ContextMenu
                mnuContextMenu = New ContextMenu()
                Me.ContextMenu = mnuContextMenu
                If oldContextMenu IsNot Nothing Then oldContextMenu.Dispose()
                Dim mnuEditFormDefinition As MenuItem = New MenuItem("&Edit Form Definition")
                Dim mnuCopyFormDefinition As MenuItem = New MenuItem("&Copy Form Definition")
                Dim mnuDeleteForm As MenuItem = New MenuItem("&Delete Form Definition")
                mnuDeleteForm.Enabled = True
                Dim mnuToggleActive As MenuItem = New MenuItem("&Toggle Active State")
                mnuToggleActive.Enabled = True
                Dim mnuEditFormDesigner As MenuItem = New MenuItem("&Show Form Designer")
                mnuContextMenu.MenuItems.Clear()
                mnuContextMenu.MenuItems.Add(mnuEditFormDefinition)
                mnuContextMenu.MenuItems.Add(mnuCopyFormDefinition)
                mnuContextMenu.MenuItems.Add(mnuDeleteForm)
                mnuContextMenu.MenuItems.Add(mnuToggleActive)
                mnuContextMenu.MenuItems.Add(mnuEditFormDesigner)

                AddHandler mnuEditFormDefinition.Click, AddressOf EditFormClick
                ' CopyForm and ShowFormDesigner are functions without event parameters; VB relaxed
                ' delegate conversion lets them serve as Click handlers, with their return values
                ' discarded.
                AddHandler mnuCopyFormDefinition.Click, AddressOf CopyForm
                AddHandler mnuDeleteForm.Click, AddressOf DeleteForm
                AddHandler mnuToggleActive.Click, AddressOf ToggleActive
                AddHandler mnuEditFormDesigner.Click, AddressOf ShowFormDesigner
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - addContextMenu", ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Edit form definition
        ''' </summary>
        Private Sub EditFormClick(ByVal sender As Object, ByVal e As EventArgs)
            Try
                ' EditFD.editFD opens the definition editor; a False result is only logged, and
                ' the Edit button turns red either way.
                If EditFD.editFD() = False Then
                    xeaLogger.write("Edit form definition failed")
                End If
                btEdit.ForeColor = System.Drawing.Color.Red
            Catch ex As Exception
                xeaLogger.reportException("Mange forms - context menu edit form exception ", ex.ToString)
            End Try
        End Sub
        ''' <summary>
        ''' Toggle active
        ''' </summary>
        Private Sub ToggleActive(ByVal sender As Object, ByVal e As EventArgs)
            Try
                ' Context-menu form of the toggle: it works on EFCP.eaf_FD rather than the
                ' selected row, does not switch MDG, and rebuilds the whole list with that
                ' definition reselected.
                If EFCP.eaf_FD Is Nothing Then
                    eafMsgBox.say("No Form Definition available - please ensure you select the required item", MsgBoxStyle.OkOnly, _
                                  MsgBoxStyle.Exclamation, "No Form Definition")
                    Exit Try
                End If
                If EFCP.eaf_FD.isActive Then
                    EFCP.eaf_FD.isActive = False
                Else
                    EFCP.FBFS.setFDActive(EFCP.eaf_FD)
                End If
                Refreshlist(EFCP.eaf_FD.sessionID)
            Catch ex As Exception
                xeaLogger.reportException("Mange forms - context menu toggle form active status exception ", ex.ToString)
            End Try
        End Sub

        Private Sub DeleteForm(ByVal sender As Object, ByVal e As EventArgs)
            Try
                ' Nothing happens when no definition is current.
                If EFCP.eaf_FD IsNot Nothing Then
                    ' Confirmation is asked only when FormDesigner.WarnBeforeDelete is set; No
                    ' leaves the store unchanged.
                    If FormDesigner.WarnBeforeDelete Then
                        If eafMsgBox.say("Please confirm you wish to delete the selected Form Definition - permanently", _
                                         MsgBoxStyle.YesNo, MsgBoxStyle.Question, "Confirm delete") = MsgBoxResult.No Then
                            Exit Try
                        End If
                    End If
                    ' An open designer is closed first, as it works on the current definition.
                    If _FMDesignerForm IsNot Nothing Then _FMDesignerForm.closeMe()
                    EFCP.FBFS.DeleteFD(EFCP.eaf_FD)
                    ' The current definition and remembered index are cleared so nothing still
                    ' refers to the removed definition.
                    EFCP.eaf_FD = Nothing
                    mySelectedIndex = -1
                    Refreshlist()
                End If

            Catch ex As Exception
                xeaLogger.reportException("Mange forms - context menu delete form exception ", ex.ToString)
            End Try
        End Sub
#End Region
#Region "Create FDs"
        ''' <summary>
        ''' Create a new form definition with specified basic meta information
        ''' </summary>
        ''' <remarks>
        ''' The form definition is 'empty' in that it does not have any fields defined
        ''' </remarks>
        Public Shared Function CreateNewElementFormDefinition()
            ' The information dialog is modal and topmost; only OK leads to createBasicElementForm
            ' on EFCP.eaf_FD, and a cancel or an exception returns Nothing, which the caller
            ' reports.
            Try
                Dim myNewElementForm As New frmNewElementInformation
                myNewElementForm.TopMost = True
                If myNewElementForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Return EFCP.eaf_FD.createBasicElementForm
                End If
            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString)
            End Try
            Return Nothing
        End Function

        Public Shared Function CreateNewConnectorFormDefinition()
            ' Same as the element path, with the connector information dialog and
            ' createBasicConnectorForm.
            Try
                Dim myNewConnectorForm As New frmNewConnectorInformation
                myNewConnectorForm.TopMost = True
                If myNewConnectorForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Return EFCP.eaf_FD.createBasicConnectorForm
                End If
            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString)
            End Try
            Return Nothing
        End Function
#End Region
#Region "Call form designer"
        ''' <summary>
        ''' This code shows the selected form definition in the form designer
        ''' </summary>
        ''' <returns>
        ''' The form designer if successful (the form can be nothing)
        ''' </returns>
        Friend Function ShowFormDesigner() As FB_Form
            Dim lFDCopy As FormDefinition
            Try
                ' Holds EFCP.eaf_FD as it was on entry; the panel, title and designer all use this
                ' reference.
                lFDCopy = EFCP.eaf_FD
                ' The designer is fetched through FB_Form.getFBForm when there is none or the
                ' previous one was disposed; otherwise the open one is reused.
                If _FMDesignerForm Is Nothing Then
                    _FMDesignerForm = FB_Form.getFBForm
                Else
                    If _FMDesignerForm.IsDisposed Then
                        _FMDesignerForm = FB_Form.getFBForm
                    End If
                End If
                If _FMDesignerForm IsNot Nothing Then
                    ' The shared panel is loaded with the current definition before the window is
                    ' shown, and the title shows its name.
                    FB_Form.FB_Panel.RefreshPanel(lFDCopy, True)
                    _FMDesignerForm.Text = lFDCopy.Name
                    _FMDesignerForm.Show()
                    btEdit.ForeColor = System.Drawing.Color.Red
                    ' Removing before adding keeps one subscription however often the designer is
                    ' shown; without it each call would add another handler and a single close
                    ' would save the store repeatedly.
                    RemoveHandler _FMDesignerForm.FormClosedEvent, AddressOf FormClosedEventhandler
                    AddHandler _FMDesignerForm.FormClosedEvent, AddressOf FormClosedEventhandler
                End If
                _FMDesignerForm.BringToFront()
                ' TopMost keeps the designer above this view while both are open.
                _FMDesignerForm.TopMost = True
                Return _FMDesignerForm
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
            Return Nothing

        End Function
#End Region
#Region "ListView methods"

        ''' <summary>
        ''' Initialise and refreshes the current profile list
        ''' </summary>
        ''' <param name="pFD_SessionID">
        ''' If 0 (default) then reset the list to the top of the
        ''' list; else select the item with the given ElementID
        ''' </param>
        ''' <remarks>
        ''' The structure needs to be decided. Include everything and sort it out. Initial list view is (form
        ''' name, element name count, collaboration count, last modified date
        ''' </remarks>
        Friend Sub InitAndRefreshList(Optional ByVal pFD_SessionID As Integer = 0)
            Try
                ' Columns are rebuilt and rows cleared before filling, so this is the full reset
                ' used at Load.
                init_lv(lvFBLibrary)
                Refreshlist(pFD_SessionID)
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - InitAndRefreshList exception ", ex.ToString)

            End Try
        End Sub

        ''' <summary>
        ''' init_lv
        ''' </summary>
        Friend Sub init_lv(ByVal pLv As ListView)
            Try
                Dim myNewColumn As ColumnHeader
                Dim WidthRatio As Double
                Dim elementWidth As Integer
                Dim buffer As Integer
                pLv.Columns.Clear()
                pLv.Items.Clear()
                pLv.Visible = True
                pLv.View = View.Details
                pLv.GridLines = True
                ' The list's current width is the base for the default column widths computed
                ' below.
                buffer = pLv.Width
                WidthRatio = 17
                ' The Integer-by-Double division is rounded back to Integer: a 1097-pixel list
                ' gives 1097 / 17 ≈ 64.53, stored as 65.
                elementWidth = buffer / WidthRatio


                ' Seven columns whose order matches the cell indices: 0 Active, 1 Form Type, 2
                ' Type, 3 Stereotypes, 4 Form Name, 5 Last Modified, 6 ID.
                myNewColumn = pLv.Columns.Add("Active")
                myNewColumn = pLv.Columns.Add("Form Type")
                myNewColumn = pLv.Columns.Add("Type")
                myNewColumn = pLv.Columns.Add("Stereotypes")
                myNewColumn = pLv.Columns.Add("Form Name")
                myNewColumn = pLv.Columns.Add("Last Modified")
                myNewColumn = pLv.Columns.Add("ID")
                '        Active|Type|Stereotype(s)|Form name|Last modified()|ID
                If My.Settings.FM_Col = 0 Then
                    My.Settings.FM_Col = 2 * elementWidth
                    My.Settings.FM_Col0 = 3 * elementWidth
                    My.Settings.FM_Col1 = 4 * elementWidth
                    My.Settings.FM_Col2 = 4 * elementWidth
                    My.Settings.Save()
                End If
                ' Form Name gets the width left after columns 0 to 3. For example,
                ' 1097 - (130 + 195 + 260 + 260) gives 252.
                Dim lOtherColumns As Integer = My.Settings.FM_Col + My.Settings.FM_Col0 + My.Settings.FM_Col1 + My.Settings.FM_Col2

                ' Only columns 0 to 4 are sized here; SizeChanged sets Last Modified and ID to
                ' width 0.
                pLv.Columns(0).Width = My.Settings.FM_Col
                pLv.Columns(1).Width = My.Settings.FM_Col0
                pLv.Columns(2).Width = My.Settings.FM_Col1
                pLv.Columns(3).Width = My.Settings.FM_Col2
                pLv.Columns(4).Width = pLv.Width - lOtherColumns
                ' From here on the resize handlers may touch the columns.
                lvInited = True
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - List profiles exception ", ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Refreshes the list view for the set of form definitions.
        ''' </summary>
        ''' <param name="pSessionID">
        ''' Uses the form definition's session ID to locate it within the list
        ''' </param>
        ''' <remarks>
        ''' The list refresh is only carried out if the form definition store - FBFS is loaded
        ''' Has grown to become a mix bag of methods (list view initialise, update, etc).
        ''' </remarks>
        Friend Sub Refreshlist(Optional ByVal pSessionID As Long = 0)
            Try

                Dim idx As Integer
                Dim myNewItem As ListViewItem
                Dim FD As FormDefinition
                Dim myStr As String
                ' Without a designer store there is nothing to list.
                If EFCP.FBFS Is Nothing Then
                    Exit Try
                End If
                ' Empty store and empty list: one blank placeholder row with five cells is added,
                ' and the method leaves before RefreshActiveStatus, which reads the ID cell at
                ' index 6 that this row lacks.
                If lvFBLibrary.Items.Count < 1 And EFCP.FBFS.FDs.Count < 1 Then
                    myNewItem = lvFBLibrary.Items.Add("")
                    myNewItem.SubItems.Add("")
                    myNewItem.SubItems.Add("")
                    myNewItem.SubItems.Add("")
                    myNewItem.SubItems.Add("")
                    Exit Try
                End If

                ' While a column sort runs, the rows are not rebuilt and the count and Save colour
                ' are left unchanged.
                If Not sorting Then
                    lvFBLibrary.Items.Clear()
                    idx = 0
                    For Each FD In EFCP.FBFS.FDs
                        ' Each row gets seven cells in column order: Active text, form type, type,
                        ' stereotypes, name, last modified and session ID.
                        myNewItem = lvFBLibrary.Items.Add(FD.isActive.ToString)
                        myNewItem.BackColor = Color.White
                        idx = idx + 1
                        myStr = "Element"
                        If FD.EAFormType = VelriNex.xeaObject.xeaObjectType.eaFormConnector Then myStr = "Connector"
                        myNewItem.SubItems.Add(myStr)
                        ' For an empty or core-elements MDG the Type cell shows the EA item type
                        ' and Stereotypes the CSV list, or <All> when that list is empty; for any
                        ' other MDG, Type shows MDG::stereotype (MDG "M" with stereotype "S" gives
                        ' "M::S") and Stereotypes is left blank.
                        If FD.MDG = "" Or FD.MDG = "EA Core Elements" Then
                            myNewItem.SubItems.Add(FD.FormEAItemType)
                            If convertArrayListIntoCSV(FD.Stereotypes) = "" Then
                                myNewItem.SubItems.Add("<All>")
                            Else
                                myNewItem.SubItems.Add(convertArrayListIntoCSV(FD.Stereotypes))
                            End If
                        Else
                            myNewItem.SubItems.Add(FD.MDG & "::" & FD.MDGStereotype)
                            myNewItem.SubItems.Add("")
                        End If
                        myNewItem.SubItems.Add(FD.Name)
                        If FD.Modified Is Nothing Then
                            myNewItem.SubItems.Add("")
                        Else
                            myNewItem.SubItems.Add(FD.Modified.ToString)
                        End If
                        myNewItem.SubItems.Add(FD.sessionID.ToString)
                        ' With a session ID given, the matching row is selected and remembered and
                        ' the other rows are deselected; with 0, selection is not touched.
                        If pSessionID > 0 Then
                            If pSessionID = FD.sessionID Then
                                myNewItem.BackColor = Color.LightBlue
                                selecting = True
                                lvFBLibrary.Items(myNewItem.Index).Selected = True
                                mySelectedIndex = myNewItem.Index
                                selecting = False

                            Else
                                selecting = True
                                lvFBLibrary.Items(myNewItem.Index).Selected = False
                                selecting = False
                                myNewItem.BackColor = Color.White
                            End If
                        End If
                        ' A definition reporting unsaved sets DataToSave, which turns the Save
                        ' text red below.
                        If Not FD.Saved Then
                            myNewItem.BackColor = Color.LightSalmon
                            DataToSave = True 'one other unsaved FD
                        End If
                        ' Any active definition enables both export buttons; an inactive one
                        ' leaves them as they were.
                        If FD.isActive Then
                            btExport.Enabled = True
                            btExportAs.Enabled = True
                        End If
                    Next
                    ' idx counts the rows added in this pass.
                    tsslNumFDs.Text = "Number of Form Definitions = " & idx.ToString
                    UpdateSavedStatus(DataToSave)
                End If

                tsslCurrentForm.Text = "Current form = "
                ' RefreshActiveStatus runs last and sets each row's background from its active and
                ' selected state, replacing the colours set in the loop.
                RefreshActiveStatus()
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - refresh definition list exception", ex.ToString)

            End Try
        End Sub
        ''' <summary>
        ''' Refreshes the list view item for the given form definition. The current value in the
        ''' form definition store is used. If there is a problem there is currently no means of letting the user know.
        ''' </summary>
        ''' <param name="pFD">
        ''' The form definition maintained on the list 
        ''' </param>
        Private Sub RefreshItem(ByRef pFD As FormDefinition)
            Try
                Dim idx As Integer
                ' Rows are matched on the hidden session ID; the loop checks each row rather than
                ' stopping at the first match.
                For idx = 0 To lvFBLibrary.Items.Count - 1
                    Dim myLVI As ListViewItem
                    Dim id As Integer
                    myLVI = lvFBLibrary.Items(idx)
                    id = CInt(myLVI.SubItems(SIDIndex).Text)
                    If id.ToString = pFD.sessionID Then
                        With myLVI
                            ' Rewrites the row's cells from the definition's current values in
                            ' place, without rebuilding the list or changing its colours.
                            myLVI.SubItems(ACTIndex).Text = If(pFD.isActive, "True", "False")
                            myLVI.SubItems(FTIndex).Text = If(pFD.EAFormType = VelriNex.xeaObject.xeaObjectType.eaFormElement, "Element", "Connector")
                            myLVI.SubItems(ETIndex).Text = pFD.FormEAItemType
                            Dim myStr As String = ""
                            ' Same Type and Stereotypes rules as Refreshlist: the item type and
                            ' stereotype CSV (or <All>) for an empty or core MDG, otherwise
                            ' MDG::stereotype and a blank Stereotypes cell.
                            If pFD.MDG = "" Or pFD.MDG = "EA Core Elements" Then
                                myLVI.SubItems(ETIndex).Text = pFD.FormEAItemType
                                If convertArrayListIntoCSV(pFD.Stereotypes) = "" Then
                                    myStr = "<All>"
                                Else
                                    myStr = convertArrayListIntoCSV(pFD.Stereotypes)
                                End If
                                myLVI.SubItems(STIndex).Text = myStr
                            Else
                                myLVI.SubItems(ETIndex).Text = pFD.MDG & "::" & pFD.MDGStereotype
                                myLVI.SubItems(STIndex).Text = ""
                            End If
                            ' FNWidth is 4, the Form Name cell; cell 5 is Last Modified.
                            myLVI.SubItems(FNWidth).Text = pFD.Name
                            myLVI.SubItems(5).Text = If(pFD.Modified Is Nothing, "", pFD.Modified.ToString)
                        End With
                    End If
                Next
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub
        ''' <summary>
        ''' Updates the list view active status for all of the form definitions
        ''' </summary>
        Friend Sub RefreshActiveStatus()
            Try
                ' Without a store there is nothing to look up.
                If EFCP.FBFS Is Nothing Then
                    Exit Try
                End If
                If Not sorting Then

                    For Each myItem As ListViewItem In lvFBLibrary.Items
                        Dim mySIs As ListViewItem.ListViewSubItemCollection = myItem.SubItems
                        ' Each row needs a numeric ID cell and a matching definition in the store;
                        ' otherwise the exception ends the pass and later rows keep their old
                        ' state.
                        Dim mySessionID As Integer = Convert.ToInt32(mySIs(SIDIndex).Text)
                        Dim myFD As FormDefinition = EFCP.FBFS.getFDusingSessionID(mySessionID)
                        mySIs(ACTIndex).Text = If(myFD.isActive, "True", "False") 'active
                        ' Active rows are pink and others white; the selected row is light blue
                        ' whatever its active state.
                        myItem.BackColor = If(myFD.isActive, Color.LightPink, Color.White)
                        If myItem.Selected Then
                            myItem.BackColor = Color.LightBlue
                        End If
                    Next
                End If
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - refresh definition list exception", ex.ToString)
            End Try
        End Sub

        Private Sub UpdateSelectedToNewItemInFormDefinitionList()
            Try
                ' The last row is taken as the new item; on an empty list the index stays -1 and
                ' nothing is selected.
                mySelectedIndex = lvFBLibrary.Items.Count - 1
                If mySelectedIndex > -1 Then
                    selecting = True
                    lvFBLibrary.Items(mySelectedIndex).Selected = True
                    selecting = False

                End If
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - UpdateSelectedToNewItem exception", ex.ToString)
            End Try
            ' Reset outside the Try so an exception cannot leave the flag raised.
            selecting = False
            ' Refreshlist rebuilds the rows from the store; callers then pass the session ID to
            ' Refreshlist to select the matching row.
            Refreshlist()

        End Sub

        Private Sub Panel1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.MouseHover
            Try
                ' Hovering over Panel1 reselects the remembered row and re-enables the definition
                ' buttons; with -1 nothing happens.
                If mySelectedIndex > -1 Then
                    selecting = True
                    lvFBLibrary.Items(mySelectedIndex).Selected = True
                    enableFormButtons()
                    selecting = False
                End If
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - Panel1_MouseHover exception", ex.ToString)
            End Try

        End Sub

#Region "List view events"

        Private Sub lvFBLibrary_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles lvFBLibrary.ItemSelectionChanged
            Try
                ' Any selection change, deselection included, enables the definition buttons while
                ' the list has rows.
                If lvFBLibrary.Items.Count > 0 Then
                    enableFormButtons()
                End If
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - lvFBLibrary_ItemChecked exception", ex.ToString)
            End Try
        End Sub
        ''' <summary>
        ''' Sort the displayed items before dispalying them. 
        ''' </summary>
        Private Sub lvFBLibrary_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvFBLibrary.ColumnClick
            Try
                ' Raised for the whole sort so Refreshlist and RefreshActiveStatus leave the rows
                ' alone.
                sorting = True
                ' A new column sorts ascending; clicking the same column again flips the order, so
                ' repeated clicks run ascending, descending, ascending.
                If e.Column <> sortColumn Then
                    sortColumn = e.Column
                    lvFBLibrary.Sorting = System.Windows.Forms.SortOrder.Ascending
                    lastSortOrder = 1
                Else
                    If lvFBLibrary.Sorting = System.Windows.Forms.SortOrder.Ascending Then
                        lvFBLibrary.Sorting = System.Windows.Forms.SortOrder.Descending
                        lastSortOrder = 2
                    Else
                        lvFBLibrary.Sorting = System.Windows.Forms.SortOrder.Ascending
                        lastSortOrder = 1
                    End If
                End If
                ' A new comparer is built for the clicked column and order before the sort.
                lvFBLibrary.ListViewItemSorter = New ListViewItemComparer(e.Column, _
                                                                          lvFBLibrary.Sorting)
                lvFBLibrary.Sort()
                lvFBLibrary.Refresh()

            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions  - Listview sort exception", ex.ToString)
            End Try
            ' Cleared outside the Try so a failed sort does not leave refreshes disabled.
            sorting = False
        End Sub

        ''' <summary>
        ''' Add a context menu on right click - does nothing on left click (that has to be controlled in click and selected index changed)
        ''' </summary>
        Private Sub lvFBLibrary_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lvFBLibrary.MouseDown
            Try
                ' A right-click rebuilds the control's context menu, whose actions work on
                ' EFCP.eaf_FD, the definition a left click made current.
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    addContextMenu()
                ElseIf e.Button = Windows.Forms.MouseButtons.Left Then

                End If
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - lvFBLibrary_MouseDown", ex.ToString)
            End Try
        End Sub
        ''' <summary>
        ''' Ensures the last column still occupies all of the space on the resize
        ''' </summary>
        ''' <remarks>
        ''' Does not work if all columns contain all of the available space.
        ''' </remarks>
        Private Sub lvFBLibrary_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvFBLibrary.SizeChanged
            Try
                ' Before init_lv the columns being sized do not exist.
                If Not lvInited Then
                    Exit Try
                End If
                ' Each of the first four stored widths is compared with the list width. When any
                ' is wider, the first four columns each fall back to a fifth of the width. For
                ' example, 1097 / 5 = 219.4 is stored as 219.
                If My.Settings.FM_Col > lvFBLibrary.Width Or _
                    My.Settings.FM_Col0 > lvFBLibrary.Width Or _
                    My.Settings.FM_Col1 > lvFBLibrary.Width Or _
                    My.Settings.FM_Col2 > lvFBLibrary.Width Then
                    Dim newCW As Integer = lvFBLibrary.Width / 5
                    My.Settings.FM_Col = newCW
                    My.Settings.FM_Col0 = newCW
                    My.Settings.FM_Col1 = newCW
                    My.Settings.FM_Col2 = newCW
                End If
                ' The first resize applies the stored widths and gives column 4 the remainder;
                ' later resizes keep columns 0 to 3 and pass the change to column 4, so widening
                ' from 1097 to 1197 takes column 4 from 252 to 352.
                If firstTime Then
                    lvFBLibrary.Columns(0).Width = My.Settings.FM_Col
                    lvFBLibrary.Columns(1).Width = My.Settings.FM_Col0
                    lvFBLibrary.Columns(2).Width = My.Settings.FM_Col1
                    lvFBLibrary.Columns(3).Width = My.Settings.FM_Col2
                    lvFBLibrary.Columns(4).Width = lvFBLibrary.Width - (My.Settings.FM_Col + My.Settings.FM_Col0 + My.Settings.FM_Col1 + My.Settings.FM_Col2)
                    firstTime = False
                Else
                    lvFBLibrary.Columns(4).Width = lvFBLibrary.Width - lvFBLibrary.Columns(0).Width - lvFBLibrary.Columns(1).Width - lvFBLibrary.Columns(2).Width - lvFBLibrary.Columns(3).Width
                End If
                ' The live widths of columns 0 to 3 are saved on each resize so the next session
                ' starts from them.
                My.Settings.FM_Col = lvFBLibrary.Columns(0).Width
                My.Settings.FM_Col0 = lvFBLibrary.Columns(1).Width
                My.Settings.FM_Col1 = lvFBLibrary.Columns(2).Width
                My.Settings.FM_Col2 = lvFBLibrary.Columns(3).Width
                My.Settings.Save()
                ' Last Modified and ID are hidden on each resize; the ID cells still hold each
                ' row's session ID.
                lvFBLibrary.Columns(5).Width = 0
                lvFBLibrary.Columns(6).Width = 0
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - lvFBLibrary_SizeChanged", ex.ToString)
            End Try
        End Sub
        ''' <summary>
        ''' Event arised to handle column width changing
        ''' </summary>
        Private Sub lvFBLibrary_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lvFBLibrary.ColumnWidthChanged
            Try
                ' Fires for user drags and for width changes made by code; the flag stops
                ' SizeListViewColumns from re-entering through its own change.
                If Not resizingColumns Then
                    SizeListViewColumns()
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub
        Private Sub SizeListViewColumns()
            Try
                If Not lvInited Then
                    Exit Try
                End If
                ' Set before any width change so the ColumnWidthChanged it raises is ignored.
                resizingColumns = True
                Dim ColSwaptoLast As Integer = 4
                Dim TotalWidth As Integer = lvFBLibrary.Width
                Dim CW As Integer = 0
                Dim ColCount As Integer = lvFBLibrary.Columns.Count
                ' Sums columns 0 to 4 inclusive; the hidden columns 5 and 6 are left out.
                For Counter As Integer = 0 To ColSwaptoLast
                    CW += lvFBLibrary.Columns(Counter).Width
                Next
                'can we just exit now?
                If CW = TotalWidth Then
                    ' An exact fit needs no change and no save.
                    Exit Try
                End If
                If CW <= TotalWidth Then
                    Dim DiffCW As Integer = Math.Abs(CW - TotalWidth)
                    ' Column 4 is set to its own width plus the gap. For example,
                    ' with a width of 1097 and columns of 130, 195, 260, 260 and 200 (sum 1045),
                    ' column 4 becomes 252. When the sum is larger than the width, nothing is
                    ' resized, but the widths are still saved.
                    lvFBLibrary.Columns(ColSwaptoLast).Width = lvFBLibrary.Columns(ColSwaptoLast).Width + DiffCW
                End If
                My.Settings.FM_Col = lvFBLibrary.Columns(0).Width
                My.Settings.FM_Col0 = lvFBLibrary.Columns(1).Width
                My.Settings.FM_Col1 = lvFBLibrary.Columns(2).Width
                My.Settings.FM_Col2 = lvFBLibrary.Columns(3).Width
                My.Settings.Save()
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
            ' Cleared outside the Try so later width changes are handled again after an exception.
            resizingColumns = False
        End Sub

        Private Sub lvFBLibrary_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvFBLibrary.Click
            Try
                Dim MyItem As ListViewItem
                selecting = True
                Dim myMDG As String

                ' Clicking a row turns off the list's sort order.
                lvFBLibrary.Sorting = System.Windows.Forms.SortOrder.None
                Cursor.Current = Cursors.WaitCursor
                ' Only the first selected row is used; a click that leaves nothing selected
                ' changes nothing.
                If lvFBLibrary.SelectedItems.Count > 0 Then
                    MyItem = (lvFBLibrary.Items(lvFBLibrary.SelectedIndices(0)))
                    enableFormButtons()

                    If MyItem Is Nothing Then
                        selecting = False
                        Exit Sub
                    End If
                    'Handle deselection
                    Dim mySIsc As ListViewItem.ListViewSubItemCollection = Nothing
                    If MyItem.Selected Then
                        mySIsc = MyItem.SubItems
                        If mySIsc Is Nothing Then
                            Exit Sub
                        End If
                        Dim mySessionID As Integer
                        mySessionID = Convert.ToInt32(mySIsc(SIDIndex).Text)
                        ' The row's session ID is looked up in the store; Nothing shows a message,
                        ' disables View and leaves.
                        EFCP.eaf_FD = EFCP.FBFS.getFDusingSessionID(mySessionID)
                        If EFCP.eaf_FD Is Nothing Then
                            btViewForm.Enabled = False
                            eafMsgBox.say("No Form Definition available", MsgBoxStyle.OkOnly, _
                                          MsgBoxStyle.Exclamation, "No Form Definition")
                            xeaLogger.reportApplicationError("lvFBLibrary_SelectedIndexChanged - No Form Definition available")
                            selecting = False
                            Exit Sub
                        End If
                        If EFCP.eaf_FD IsNot Nothing Then
                            tsslCurrentForm.Text = "Current form = " & EFCP.eaf_FD.Name
                            myMDG = EFCP.eaf_FD.MDG
                            ' Selecting a definition with a non-core, non-empty MDG makes that MDG
                            ' current, as activating it does.
                            If Not myMDG = "" And Not myMDG = "EA Core Elements" Then
                                MDGInformation.setMDG(myMDG)
                            End If
                            selecting = False
                            btViewForm.Enabled = True
                        End If

                        ' work out what item we have 
                        ' this means get the definition
                        If lvFBLibrary.SelectedItems.Count > 0 Then
                            Dim myLI As ListViewItem
                            myLI = (lvFBLibrary.Items(lvFBLibrary.SelectedIndices(0)))
                            ' Each row is reset to white and the selected one set to light blue;
                            ' RefreshActiveStatus then colours active rows pink and keeps the
                            ' selected row blue.
                            For Each myI As ListViewItem In lvFBLibrary.Items
                                myI.BackColor = Color.White
                            Next
                            myLI.BackColor = Color.LightBlue
                        End If
                        RefreshActiveStatus()
                    End If

                End If
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - selected index changed exception", ex.ToString)
            End Try
            ' Reset after the Try for normal completion and exceptions; the Exit Sub paths inside
            ' skip these lines.
            Cursor.Current = Cursors.Default
            selecting = False
        End Sub
        ''' <summary>
        ''' Shows the double-clicked form definition in the form designer
        ''' </summary>
        Private Sub lvFBLibrary_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvFBLibrary.DoubleClick
            ' Same lookup as a single click, then the designer opens for the selected definition
            ' whatever its active state.
            Try
                Dim MyItem As ListViewItem
                selecting = True
                Dim myMDG As String

                lvFBLibrary.Sorting = System.Windows.Forms.SortOrder.None
                Cursor.Current = Cursors.WaitCursor
                If lvFBLibrary.SelectedItems.Count > 0 Then
                    MyItem = (lvFBLibrary.Items(lvFBLibrary.SelectedIndices(0)))
                    enableFormButtons()

                    If MyItem Is Nothing Then
                        selecting = False
                        Exit Sub
                    End If
                    'Handle deselection
                    Dim mySIsc As ListViewItem.ListViewSubItemCollection = Nothing
                    If MyItem.Selected Then
                        mySIsc = MyItem.SubItems
                        Dim mySessionID As Integer
                        mySessionID = Convert.ToInt32(mySIsc(SIDIndex).Text)
                        EFCP.eaf_FD = EFCP.FBFS.getFDusingSessionID(mySessionID)
                        If EFCP.eaf_FD Is Nothing Then
                            btViewForm.Enabled = False
                            eafMsgBox.say("No Form Definition available", MsgBoxStyle.OkOnly, _
                                          MsgBoxStyle.Exclamation, "No Form Definition")
                            xeaLogger.reportApplicationError("lvFBLibrary_SelectedIndexChanged - No Form Definition available")
                            selecting = False
                            Exit Sub
                        End If
                        If EFCP.eaf_FD IsNot Nothing Then
                            tsslCurrentForm.Text = "Current form = " & EFCP.eaf_FD.Name
                            ' Only an inactive definition gets the MDG switch, the row rewrite and
                            ' the View button re-enable here.
                            If Not EFCP.eaf_FD.isActive Then
                                myMDG = EFCP.eaf_FD.MDG
                                If Not myMDG = "" And Not myMDG = "EA Core Elements" Then
                                    MDGInformation.setMDG(myMDG)
                                End If
                                ' RefreshItem rewrites this row's cells from the definition
                                ' without rebuilding the list.
                                RefreshItem(EFCP.eaf_FD)
                                selecting = False
                                btViewForm.Enabled = True
                            End If

                            ' Shows the designer for EFCP.eaf_FD, just made current by this
                            ' double-click.
                            Me.ShowFormDesigner()
                        End If
                    End If
                End If
            Catch ex As Exception
                xeaLogger.reportException("Manage form definitions - selected index changed exception", ex.ToString)
            End Try
            Cursor.Current = Cursors.Default
            selecting = False
        End Sub
#End Region

#End Region

    End Class
#End Region

End Namespace
