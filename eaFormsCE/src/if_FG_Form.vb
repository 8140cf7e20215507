' Shows a generated panel for a repository item in a modal dialog. createEAForm picks a form
' definition: the one given, else the user's, else a separate generic element dialog when generic
' forms are enabled. It then runs any preload script, builds an FG_Form, records it in the shared
' ActiveForms list and shows it. The constructor sizes the form from the definition and gives its
' panel the next form depth as its ID. It also registers that ID with FG_Controller and wires the
' panel's events. Requests from the panel for a next form must carry this form's ID and call back
' into createEAForm, so dialogs nest. FG_FormInfo finds open forms by item and removes them by
' window handle when they close.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Imports PririLia
Imports PririLia.xeaLogger
Imports VelriNex
imports VelriNex.xeaObject
Imports eaFormslibrary
Imports eaFormslibrary.EFCP
imports eaFormsDesigner

Partial Public Class FG_Form

    ''' <summary>
    ''' Copy of this form's panel ID; next-form requests whose ID differs are refused.
    ''' </summary>
    Private myID As UInt32 = Nothing
    Private panelwidth As Integer
    Private panelheight As Integer

    ''' <summary>
    ''' Shared by every FG_Form instance, so it lists all open generated forms, nested dialogs
    ''' included.
    ''' </summary>
    Friend Shared ActiveForms As New List(Of FG_FormInfo)

    ''' <summary>
    ''' Returns False when there is no item, no usable definition, an outer exception, or the panel
    ''' exits with Delete; otherwise True once the dialog has closed.
    ''' </summary>
    Friend Shared Function createEAForm(ByRef pEAItem As xeaObject.I_xeaObject,
                                            Optional ByVal FD As FormDefinitions.FormDefinition = Nothing) As Boolean

        Try

            If pEAItem Is Nothing Then Return False

            If FD Is Nothing Then
                FD = eaFormslibrary.EFCP.RTFS.getUserFormDefinition(pEAItem)
            End If


            ' With no definition found and generic forms enabled, the generic element dialog is
            ' shown modally instead of an FG_Form, and True is returned after it closes.
            If FD Is Nothing And My.Settings.EnableGeneric Then
                FD = eaFormslibrary.EFCP.RTFS.getGenericFormDefinition(pEAItem.xeaType)
                Dim ea_elem As EA.Element = pEAItem.EAItemObject
                Dim ggf As New eaFormsGenerator.frmGenericElement(EFCP.eaf_Repository, ea_elem)
                ggf.ShowDialog()
                ggf.Dispose()
                Return True
            End If

            If FD Is Nothing Then
                Return False
            End If

            ' The preload script runs against the item's object before the form is built, and only
            ' when the definition has one.
            If FD.PreLoadScript <> "" Then Call eaFormslibrary.support.FormScriptFunctions.RunPreloadScript(pEAItem.EAItemObject, FD.PreLoadScript)

            Cursor.Current = Cursors.WaitCursor
            Dim newform As New FG_Form(pEAItem, FD)
            If Not newform Is Nothing Then
                Try
                    newform.BringToFront()
                    newform.TopMost = True
                    newform.StartPosition = FormStartPosition.CenterParent

                    ' Reading Handle forces the window handle to be created before ShowDialog. The
                    ' entry is stored first so getForm can find the form while it is open, and
                    ' FormClosingHandler removes it by this same handle.
                    ActiveForms.Add(New FG_FormInfo(pEAItem, newform.Handle, newform))
                    Dim drslt As DialogResult = newform.ShowDialog()
                    Cursor.Current = Cursors.Default
                    ' Only Delete changes the result. Back, Cancel, Save and any other action fall
                    ' through to Return True after the form is disposed, as does an exception
                    ' caught here.
                    Select Case newform.FG_FormPanel.MyDialogExitAction
                        Case eaFormsGenerator.FGPanel.FG_Panel.PanelExitAction.Delete
                            Return False
                        Case eaFormsGenerator.FGPanel.FG_Panel.PanelExitAction.Back
                        Case eaFormsGenerator.FGPanel.FG_Panel.PanelExitAction.Cancel
                        Case eaFormsGenerator.FGPanel.FG_Panel.PanelExitAction.Save
                        Case Else
                    End Select
                Catch ex As Exception
                    xeaLogger.reportException("Exception with generated form dialog", ex.ToString)
                Finally
                    newform.Dispose()
                End Try
                Return True
            End If

        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
        Cursor.Current = Cursors.Default
        Return False
    End Function

    Private Sub New(ByRef pEAItem As xeaObject.I_xeaObject,
                    ByVal pFormDefinition As FormDefinitions.FormDefinition)

        Cursor.Current = Cursors.WaitCursor

        Dim formName As String = pFormDefinition.Name
        Dim captionHeight As Integer
        Dim f_width As Int32
        Dim f_height As Int32

        Dim extaInfo As String = ""


        Try
            SuspendLayout()

            '----------------------------------------------------------------------------
            'Form related code
            '----------------------------------------------------------------------------

            If Not pEAItem Is Nothing Then
                ' For items of xeaType 1 the item object is read as an EA.Element, and a locked
                ' element gets "- LOCKED" appended to the title.
                If pEAItem.xeaType = 1 Then
                    Dim machineElement As EA.Element = pEAItem.EAItemObject
                    If machineElement.Locked Then extaInfo = "- LOCKED"
                End If
            End If

            Icon = My.Resources.EX

            Dim rawTitle As String = pEAItem.xeaType.ToString & ":" & pEAItem.EAItemObject.Name
            ' An empty definition name gives the title xeaType, a colon, then the item name;
            ' otherwise the definition name is the title.
            Text = If(pFormDefinition.Name = "", rawTitle, pFormDefinition.Name)
            Text = Text & extaInfo
            MaximizeBox = False
            MinimizeBox = False
            FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
            AutoSize = True
            AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink
            AutoScroll = False

            ' Any area painted Aqua is drawn transparent.
            TransparencyKey = Color.Aqua
            BackColor = pFormDefinition.BackColor
            KeyPreview = False
            Opacity = 1

            Margin = New System.Windows.Forms.Padding(0)
            AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            ' The definition's sizes are pixels, as in the designer and in tabs, so no font scaling.
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.None


' ------------------------------------------------------------------------------------------
            'Create a new form  dialog box
            '----------------------------------------------------------------------------


            FG_FormPanel = New eaFormsGenerator.FGPanel.FG_Panel(pEAItem, pFormDefinition, My.Settings.EnableToolTips, eaFormsDialogs.configuredProgramsDictionary.g, False)
            FG_FormPanel.Margin = New System.Windows.Forms.Padding(0)
            FG_FormPanel.Dock = DockStyle.Fill
            FG_FormPanel.Location = New System.Drawing.Point(0, 0)
            FG_FormPanel.TabIndex = 0
            FG_FormPanel.Margin = New System.Windows.Forms.Padding(0)
            ' Although docked to fill, the panel is first given the definition's pixel size.
            FG_FormPanel.Size = New System.Drawing.Size(pFormDefinition.width, pFormDefinition.Height)
            FG_FormPanel.FG_Panel_ParentType = eaFormsGenerator.FGPanel.FG_Panel.PanelType.Form
            Me.Controls.Add(FG_FormPanel)



            ' Each new form raises the shared depth counter by one and uses the new value as its
            ' panel ID. For example, depth 2 becomes 3, and 3 is also stored in myID.
            EFCP.FG_FormDepth = EFCP.FG_FormDepth + 1
            FG_FormPanel.PID = EFCP.FG_FormDepth
            myID = FG_FormPanel.PID
            ' Registers the panel as form-hosted. The DisposePanelID handler wired below routes
            ' the panel's disposal to FG_Controller.RemovePanelID.
            FGController.FG_Controller.AddPanel(FG_FormPanel.PID, pEAItem.EAID, FGController.FG_PanelInfo.PanelContainer.Form)


            StartPosition = FormStartPosition.CenterParent

            ' Integer results from the outer-minus-client differences. For example, outer 316×339
            ' and client 300×300 give border 8 and caption 39 − 16 = 23.
            Dim borderHeight As Integer = (Me.Width - ClientSize.Width) / 2
            captionHeight = (Me.Height - ClientSize.Height) - (2 * borderHeight)


            panelwidth = pFormDefinition.width
            panelheight = pFormDefinition.Height

            f_height = pFormDefinition.Height
            f_width = pFormDefinition.width

            ' The client height is the definition height plus the caption, so the panel's full
            ' height fits below the title bar.
            Me.Size = New System.Drawing.Size(pFormDefinition.width, pFormDefinition.Height + captionHeight)
            ' Turning AutoSize off after the explicit size keeps the form at the computed size.
            AutoSize = False

            AddHandler FormClosing, New FormClosingEventHandler(AddressOf Me.FormClosingHandler)
            AddHandler FG_FormPanel.DisposePanelID, New eaFormsGenerator.FGPanel.FG_Panel.DisposePanelIDEventHandler(AddressOf FGController.FG_Controller.RemovePanelID)
            AddHandler FG_FormPanel.CloseContainer, New eaFormsGenerator.FGPanel.FG_Panel.CloseContainerEventHandler(AddressOf closeForm)
            AddHandler FG_FormPanel.RequestNexteaFormByName, New eaFormsGenerator.FGPanel.FG_Panel.RequestNexteaFormByNameEventHandler(AddressOf NextFormByNameRequest)
            AddHandler FG_FormPanel.RequestNextElementeaFormByEAItem, New eaFormsGenerator.FGPanel.FG_Panel.RequestNextElementeaFormByEAItemEventHandler(AddressOf NextElementFormByEAItemRequest)

        Catch ex As Exception
        xeaLogger.reportException("Form Generator outer exception ", ex.ToString)
            GoTo endings
        End Try

    ' Reached both normally and from the Catch, so the wait cursor is reset and layout resumed
    ' even when construction fails part way.
    endings:
        Cursor.Current = Cursors.Default
        ResumeLayout()

    End Sub

    ''' <summary>
    ''' Called when the panel raises CloseContainer. Close then runs FormClosingHandler and ends the
    ''' ShowDialog call in createEAForm.
    ''' </summary>
    Private Sub closeForm(ByVal pPanel As eaFormsGenerator.FGPanel.FG_Panel)
        Try
            Me.Visible = False
            Me.Close()
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub


    Private Sub FormClosingHandler(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        Try
            ' A close the panel did not request, such as from the title bar, is recorded as
            ' Cancel, which createEAForm treats as a True result.
            If Me.FG_FormPanel.MyDialogExitAction = eaFormsGenerator.FGPanel.FG_Panel.PanelExitAction.NotSet Then
                Me.FG_FormPanel.MyDialogExitAction = eaFormsGenerator.FGPanel.FG_Panel.PanelExitAction.Cancel
            End If
            ' The sender is this form, so its ActiveForms entry is dropped by handle.
            FG_FormInfo.removeForm(sender)
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub


    ''' <summary>
    ''' Handles request from a child panel to continue processing with a named element
    ''' </summary>
    ''' <param name="pID">ID of requesting panel - used for confirmation</param>
    ''' <param name="pEAItem">The EA element to process</param>
    ''' <param name="pFormName">The name of the form to be processed</param>
    ''' <returns>A boolean result that the form has loaded, or has failed for some reason</returns>
    Private Function NextFormByNameRequest(ByVal pID As UInt32,
                                           ByRef pEAItem As xeaObject.I_xeaObject,
                                           ByVal pFormName As String) As Boolean
        Try
            ' Only requests from this form's own panel are served.
            If Not pID = myID Then
                PririLia.xeaLogger.DebugWrite("NextFormByNameRequest - ID mismatch")
                Return False
            End If
            If Not pEAItem Is Nothing Then
                If pFormName <> "" Then
                    Dim FD As FormDefinitions.FormDefinition = Nothing
                    ' The definition is found by name, element type and stereotype. If none is
                    ' found, createEAForm receives Nothing and falls back to the user definition
                    ' and then the generic path.
                    FD = RTFS.getFDUsingName(pFormName, pEAItem.EAItemObject.Type, pEAItem.EAStereotype)
                    ' The new dialog opens modally over this one. When the item is missing or the
                    ' name is empty, the function returns False by default.
                    Return createEAForm(pEAItem, FD)
                End If
            End If
        Catch ex As Exception
            xeaLogger.reportException("ProcessFormRequest - No form for this element - exception ", ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Handles request from a child panel to continue processing with an EA element
    ''' </summary>
    ''' <param name="pID">ID of requesting panel - used for confirmation</param>
    ''' <param name="pEAItem">The EA element to process</param>
    ''' <returns>A boolean result that the form has loaded, or has failed for some reason</returns>
    Private Function NextElementFormByEAItemRequest(ByVal pID As UInt32,
                                                    ByRef pEAItem As xeaObject.I_xeaObject,
                                                    ByVal pGeneric As Boolean) As Boolean
        Try
            If Not pID = myID Then
                PririLia.xeaLogger.DebugWrite("NextElementFormByEAItemRequest - ID mismatch pid = " & pID & " myID = " & myID)
                Return False
            End If
            ' Handle both generated and generic forms
            If Not pEAItem Is Nothing Then
                ' No definition is passed, so the choice is the same as for a first open: the user
                ' definition, else the generic dialog if enabled.
                Return createEAForm(pEAItem)
            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
        Return False
    End Function


End Class


''' <summary>
''' Links an open form to its item and window handle; entries live in FG_Form.ActiveForms.
''' </summary>
Friend Class FG_FormInfo

    Property _Item As VelriNex.xeaObject.I_xeaObject
    Property _Form As FG_Form
    Property _Handle() As IntPtr


    ''' <summary>
    ''' Win32 call that raises the given window to the top of the Z order.
    ''' </summary>
    Private Declare Function BringWindowToTop Lib "user32" (ByVal hwnd As IntPtr) As Boolean

    Public Sub New(ByRef pItem As VelriNex.xeaObject.I_xeaObject, pHandle As System.IntPtr, pForm As FG_Form)

        Me._Item = pItem
        Me._Handle = pHandle
        Me._Form = pForm
    End Sub


    ''' <summary>
    ''' Matches on both xeaType and EAID and acts on the first match only: it refreshes that panel's
    ''' content, raises its window and returns True. No match, or an exception such as a Nothing
    ''' item, returns False.
    ''' </summary>
    Public Shared Function getForm(ByRef pItem As VelriNex.xeaObject.I_xeaObject) As Boolean
        Try
            For Each info As FG_FormInfo In FG_Form.ActiveForms
                If pItem.xeaType = info._Item.xeaType And pItem.EAID = info._Item.EAID Then
                    Dim fh As IntPtr = info._Handle
                    info._Form.FG_FormPanel.RegeneratePanelContent()
                    BringWindowToTop(fh)
                    Return True
                End If
            Next
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
        Return False
    End Function

    Public Shared Sub removeForm(ByVal pForm As Object)
        Try
            ' A sender that is not an FG_Form fails this conversion and is logged through the
            ' InvalidCastException branch.
            Dim someForm As FG_Form = pForm

            'careful removed altered from object copy to object reference (the ByVal is important)
            For ndx As Int32 = FG_Form.ActiveForms.Count - 1 To 0 Step -1
                Dim afi As FG_FormInfo = FG_Form.ActiveForms(ndx)
                If afi._Handle = someForm.Handle Then
                    FG_Form.ActiveForms.RemoveAt(ndx)
                End If
            Next
        Catch ex As InvalidCastException
            xeaLogger.reportException("Form cast issue when removing form " & ex.ToString, "")
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

End Class
