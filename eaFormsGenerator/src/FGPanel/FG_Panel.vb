' Builds a WinForms panel that shows one repository element or connector through controls
' generated from a FormDefinition, and writes the control values back. The constructor sizes and
' styles the panel, then GenerateAllControlsInPanel reloads the item by GUID into Element or
' Connector and creates one FG_ control per definition entry, passing itself so each control can
' reach EAItem. SavePanelContents asks each control to update the item, gathers missing mandatory
' fields and advises the repository of the change. It also runs when the window handle is
' destroyed, unless the panel is read-only or already saved. Navigation and closing are not done
' here; they are raised as events tagged with PID for the owning container to handle.
Imports VelriNex
Imports VelriNex.xeaObject
Imports PririLia
Imports eaFormslibrary
Imports eaFormslibrary.FormDefinitions
Imports eaFormslibrary.ControlProperties
Imports eaFormslibrary.ControlProperties.ControlProperties
Imports eaFormsGenerator.FGControls
Imports eaFormslibrary.EFCP

Namespace FGPanel


''' <summary>
''' This FG_Panel is the generic container for the controls
''' NB the main container form is RibbonForm
''' so really this is not really a panel but the first sub panel and all following subpanels are based on the FG_Panel
'''           + For a simple dialog 1 FG_Panel will be embedded into the RibbonForm
'''           + For a tabbed dialog FG_XEATabs is the panel in the RibbonFom and then n FG_Panels embedded as TabPages
'''           + for the top level a FG_Panel will contain the actual tabs and then each tab will contain the TabPages
''' </summary>
Public Class FG_Panel 'was FG_Dialog
    Inherits Panel

    ''' <summary>
    ''' Stores the item, definition and options, then builds every control at once, so the panel is
    ''' complete when the constructor returns. FG_Panel_ReadOnly must be set before generation
    ''' starts, because generation reads it when it decides which buttons to create.
    ''' </summary>
    Public Sub New(ByRef pEAItem As I_xeaObject,
                   pFormDefinition As FormDefinition,
                   pToolTipsRequired As Boolean,
                   ByRef pConfigured As Dictionary(Of String, String),
                   Optional pReadOnly As Boolean = False)

        MyBase.New()
        ' Layout stays suspended while all child controls are added, so the panel avoids a layout
        ' pass per control. ResumeLayout sits outside the Try, so it still runs if construction
        ' throws.
        Me.SuspendLayout()
        Try
            Cursor.Current = Cursors.WaitCursor
            _Configured = pConfigured 'we access these when processing @addComboItems
            EAItem = pEAItem
            Me.Name = pEAItem.EAName
            _FD = pFormDefinition
            _TipsRequired = pToolTipsRequired
            DoubleBuffered = True
            Me.Margin = New Padding(0)
            ' The panel is 6 pixels smaller than the definition in each direction; a 600 by 400
            ' definition gives a 594 by 394 panel.
            Me.Width = pFormDefinition.width - 6
            Me.Height = pFormDefinition.Height - 6
            ' lowx and lowy are still their initial 0 here, so highx and highy equal the width and
            ' height. With the 594 by 394 panel they become 594 and 394.
            highx = lowx + Me.Width
            highy = lowy + Me.Height
            Me.Size = New Drawing.Size(Me.Width, Me.Height)
            ' FromArgb(255, colour) keeps the definition's RGB but forces the alpha to fully
            ' opaque.
            BackColor = Color.FromArgb(255, pFormDefinition.BackColor)
            ForeColor = Color.FromArgb(255, pFormDefinition.ForeColor)
            Me.Font = pFormDefinition.Font
            TabIndex = 9999
            If pToolTipsRequired Then
                _Tooltip = New ToolTip
                Dim pTooltipText As String = My.Application.Info.Description
                ' Only the form definition's tooltip is used. Len of Nothing is 0, so a missing
                ' tooltip sets none on the panel.
                pTooltipText = pFormDefinition.Tooltip

                If Len(pTooltipText) > 0 Then
                    _Tooltip.SetToolTip(Me, pTooltipText)
                    _Tooltip.ShowAlways = True
                End If
            End If

            FG_Panel_ReadOnly = pReadOnly

            GenerateAllControlsInPanel()
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so a caller can receive a partly built
            ' panel.
            xeaLogger.reportException(ex.ToString)
        End Try
        Me.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Copies the outer size of FG_Panel_ParentForm onto the panel, so FG_Panel_ParentForm must be
    ''' assigned before this runs.
    ''' </summary>
    Private Sub MyResizeForm(sender As Object, e As EventArgs)
        Size = New System.Drawing.Size(FG_Panel_ParentForm.Size.Width, FG_Panel_ParentForm.Size.Height)
    End Sub


#Region "General Properties"
    ''' <summary>
    ''' The wrapped repository item that every generated control reads and writes; generation
    ''' replaces its EAItemObject with a fresh repository copy.
    ''' </summary>
    Friend EAItem As I_xeaObject = Nothing
    ''' <summary>
    ''' When True, saving is skipped everywhere, and tab panels omit the buttons that write to the
    ''' repository.
    ''' </summary>
    Public FG_Panel_ReadOnly As Boolean = False
    ''' <summary>
    ''' Identifier passed with DisposePanelID and the next-form request events, so the listener
    ''' knows which panel raised them.
    ''' </summary>
    Public PID As UInt32 = 0 'just a panelID
    ''' <summary>
    ''' This is added in so we can write event handlers on button press to get a parent dialog/form to respond to a control event
    ''' </summary>
    ''' <remarks></remarks>
    Friend FG_Panel_ParentForm As Form = Nothing

    Public FG_Panel_ParentType As PanelType
    Protected lowx As Integer = 0 'FG_Form has internal derivedcontrols to know what smallest x values is
    Protected highx As Integer = 0 'FG_Form has internal derivedcontrols  to know what the highest value used is for width
    Protected lowy As Integer = 0 'FG_Form has internal derivedcontrols  to know what smallest Y values is
    Protected highy As Integer = 0 'FG_Form has internal derivedcontrols  to know what the highest Y value is for height
    ''' <summary>
    ''' Set True once the contents were saved or deliberately not saved, so that handle destruction
    ''' does not save them a second time.
    ''' </summary>
    Friend SavedContentsOnButtonScript As Boolean = False
    Friend myListOfActors As New Dictionary(Of Integer, ActorItems)
    ''' <summary>
    ''' The definition whose Controls list drives generation and whose BackImage becomes the panel
    ''' background.
    ''' </summary>
    Friend _FD As eaFormslibrary.FormDefinitions.FormDefinition
    Private _TipsRequired As Boolean = True
    ''' <summary>
    ''' One ToolTip shared by the generated controls. SavePanelContents also reads each control's
    ''' tip text from it to name missing mandatory fields.
    ''' </summary>
    Private _Tooltip As New ToolTip
    Friend _Configured As Dictionary(Of String, String)
    Public Property MyDialogExitAction As PanelExitAction = PanelExitAction.NotSet
    Event DisposePanelID(pPID As UInt32) 'use the dictionary item as the PID get removed from available dialogs (so can't open twice)
    ''' <summary>
    ''' Runs when the window handle goes, which is the last chance to write the controls back to the
    ''' item. A read-only panel, or one already saved through SavedContentsOnButtonScript, is not
    ''' saved again. The flag is then cleared so the next close saves normally.
    ''' </summary>
    Private Sub ControlHandleDestroyed(sender As Object, e As EventArgs) Handles Me.HandleDestroyed
        'when form closes the form panels will have the last contents save for control scripting these get saved before close but we still need to close 
        If FG_Panel_ReadOnly = False Then
            If SavedContentsOnButtonScript = False Then
                SavePanelContents()
            End If
        End If
        SavedContentsOnButtonScript = False
        RaiseEvent DisposePanelID(PID)
        ' When LockOnSavePanel is set, an element is locked again in the repository as the panel
        ' goes away.
        If EAItem.xeaType = VelriNex.xeaObject.xeaObjectType.xeaElement And LockOnSavePanel Then
            EAItem.setValue(EFCP.eaf_Repository, "element.Locked", True, False)
        End If
    End Sub

    ''' <summary>
    ''' Repository copies fetched by GUID during generation. Their IDs are later used by
    ''' RefreshPanelButton and RegeneratePanelContent to reload and advise changes.
    ''' </summary>
    Friend Element As EA.Element = Nothing
    Friend Connector As EA.Connector = Nothing
    ''' <summary>
    ''' Holds the most recently created list view; it is set to Nothing when a list view type is
    ''' unsupported.
    ''' </summary>
    Private _ListView As FG_ListView = Nothing
    ''' <summary>
    ''' Set True during generation when the element is locked, and cleared only by
    ''' UnlockElementAndSave.
    ''' </summary>
    Friend LockedItem As Boolean = False
    Friend LockOnSavePanel As Boolean = False
    ''' <summary>
    ''' True while the controls are being rebuilt, and reset to False afterwards even when
    ''' generation fails.
    ''' </summary>
    Friend RefreshingPanelFlag As Boolean = False

    Event CloseContainer(pPanel As FG_Panel)
#End Region

    ''' <summary>
    ''' Applies to elements only. It re-enables any button named Save or Update, clears LockedItem
    ''' and writes element.Locked as False through setValue; connectors are left unchanged.
    ''' </summary>
    Friend Sub UnlockElementAndSave()
        Try
            If EAItem.xeaType = xeaObjectType.xeaElement Then
                For Each acontrol As Control In Me.Controls
                    If TypeOf acontrol Is FG_Button AndAlso (acontrol.Name = "Save" Or acontrol.Name = "Update") Then acontrol.Enabled = True
                Next
                LockedItem = False
                EAItem.setValue(EFCP.eaf_Repository, "element.Locked", False, False)
            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Generates all the controls in a panel from the FormDefinitions.FormDefinition
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GenerateAllControlsInPanel()
        Try
            RefreshingPanelFlag = True
            ' The controls are copied into an array before disposal because Clear removes them
            ' without disposing them. With no controls, Count - 1 is -1 and the array is empty.
            Dim oldControls(Me.Controls.Count - 1) As Control
            Me.Controls.CopyTo(oldControls, 0)
            Me.Controls.Clear()
            For Each oldControl As Control In oldControls
                oldControl.Dispose()
            Next
            ' With no underlying object, the panel is left empty, because the old controls are
            ' already gone, and generation stops.
            If Me.EAItem.EAItemObject Is Nothing Then
                xeaLogger.reportApplicationError("No EAFObject configured for Generate All controls" & vbCrLf &
                                                "Unable to present contents")
                RefreshingPanelFlag = False
                Exit Sub
            End If

            Select Case EAItem.xeaType
                Case xeaObjectType.xeaConnector
                    ' The cast throws when EAItemObject is not a connector, which abandons all
                    ' generation through the outer catch. The repository copy found by GUID then
                    ' replaces the cast object, also in EAItem, which the controls read.
                    Connector = CType(EAItem.EAItemObject, EA.Connector)
                    Connector = EFCP.eaf_Repository.GetConnectorByGuid(EAItem.EAItemObject.ConnectorGUID)
                    EAItem.EAItemObject = Connector
                ' As with connectors, the element is refetched by GUID and put back into EAItem. A
                ' locked element marks the panel as LockedItem.
                Case xeaObjectType.xeaElement
                    Element = CType(EAItem.EAItemObject, EA.Element)
                    Element = EFCP.eaf_Repository.GetElementByGuid(EAItem.EAItemObject.ElementGUID)
                    EAItem.EAItemObject = Element
                    If Element.Locked Then LockedItem = True
                ' Other item types still get their controls, but Element and Connector keep
                ' whatever values they had before.
                Case Else
                    xeaLogger.DebugWrite("FG Panel Content - unsupported xeaType " & EAItem.xeaType.ToString)
            End Select

            ' Each definition entry becomes one control chosen by controltype. Text, combo, rich
            ' text, check box, related element and list view creation catch their own exceptions,
            ' so one bad entry does not stop the rest. An exception while creating a label, link
            ' label, button or grid abandons the remaining entries through the outer catch.
            For Each pControl As I_ControlProperties In _FD.Controls
                Select Case pControl.controltype
                    Case ControlTypes.cLabel
                        Dim lLabel As New FG_Label(pControl, _Tooltip) 'this is Me panel
                        lLabel.SuspendLayout()
                        If Not lLabel Is Nothing Then
                            Me.Controls.Add(lLabel)
                            lLabel.ResumeLayout(False)
                        End If

                    Case ControlTypes.cLinkLabel
                        Dim L_LinkLabel As New FG_LinkLabel(Me, pControl, _Tooltip) 'this is Me panel
                        L_LinkLabel.SuspendLayout()
                        If Not L_LinkLabel Is Nothing Then
                            Me.Controls.Add(L_LinkLabel)
                            L_LinkLabel.ResumeLayout(False)
                        End If

                    Case ControlTypes.cButton
                        Dim _button As eaFormslibrary.ControlProperties.ButtonProperties = pControl
                        ' Read-only tab panels drop the four save actions. FG_Panel_ParentType
                        ' still holds its default Undefined while the constructor runs, so this
                        ' filter applies only when the panel is regenerated after the type has
                        ' been set to Tab.
                        If FG_Panel_ParentType = PanelType.Tab Then
                            If FG_Panel_ReadOnly Then 'skip the save button
                                If _button.Action = "Save" Then Continue For
                                If _button.Action = "Update" Then Continue For
                                If _button.Action = "Save and Next Package" Then Continue For
                                If _button.Action = "Save and run script" Then Continue For
                            End If
                        End If

                        Dim Lbutton As New FG_Button(Me, pControl, _Tooltip) 'this is Me panel
                        Lbutton.SuspendLayout()
                        If Not Lbutton Is Nothing Then
                            Me.Controls.Add(Lbutton)
                            ' Lets a button ask the panel to reload the item and refresh every
                            ' control through RefreshPanelButton.
                            AddHandler Lbutton.RefreshForm, AddressOf RefreshPanelButton
                            Lbutton.ResumeLayout(False)
                        End If

                    Case ControlTypes.cTextBox
                        Try
                            Dim LTextBox As New FG_TextBox(Me, pControl, _Tooltip, _Configured) 'this is Me panel
                            LTextBox.SuspendLayout()
                            If Not LTextBox Is Nothing Then
                                Me.Controls.Add(LTextBox)
                                LTextBox.ResumeLayout(False)
                            End If
                        Catch ex As Exception
                            xeaLogger.reportException("Creating Text Box control exception", ex.ToString)
                        End Try

                    Case ControlTypes.cComboBox
                        Try
                            Dim LComboBox As New FG_ComboBox(Me, pControl, _Tooltip) 'this is Me panel
                            LComboBox.SuspendLayout()
                            If Not LComboBox Is Nothing Then
                                Me.Controls.Add(LComboBox)
                                LComboBox.ResumeLayout(False)
                            End If
                        Catch ex As Exception
                            xeaLogger.reportException("Creating ComboBox control exception", ex.ToString)
                        End Try


                    Case ControlTypes.cTextBoxRTF
                        Try
                            ' The rich text box receives the tooltip flag rather than the shared
                            ' ToolTip, along with the TaggedValueAsRTF application setting.
                            Dim LTextBoxRTF As New FG_RichTextBox(Me, pControl, _TipsRequired, My.Settings.TaggedValueAsRTF) 'this is Me panel
                            LTextBoxRTF.SuspendLayout()
                            If Not LTextBoxRTF Is Nothing Then
                                Me.Controls.Add(LTextBoxRTF)
                                LTextBoxRTF.ResumeLayout(False)
                            End If
                        Catch ex As Exception
                            xeaLogger.reportException("Creating Rich Text Box control exception", ex.ToString)
                        End Try

                    Case ControlTypes.cCheckBox
                        Try
                            Dim LCheckBox As New FG_CheckBox(Me, pControl, _Tooltip) 'this is Me panel
                            LCheckBox.SuspendLayout()
                            If Not LCheckBox Is Nothing Then
                                Me.Controls.Add(LCheckBox)
                                LCheckBox.ResumeLayout(False)
                            End If
                        Catch ex As Exception
                            xeaLogger.reportException("Creating Check Box control exception", ex.ToString)
                        End Try

                    Case ControlTypes.cDataGridView
                        ' Grids are created only for elements; on a connector panel the entry is
                        ' skipped.
                        If EAItem.xeaType <> xeaObjectType.xeaElement Then Continue For
                        Dim _LDataGridView As New FG_DataGridView(Me, pControl, _Tooltip) 'this is Me panel
                        _LDataGridView.SuspendLayout()
                        If Not _LDataGridView Is Nothing Then
                            Me.Controls.Add(_LDataGridView)
                            _LDataGridView.ResumeLayout(False)
                        End If

                    Case ControlTypes.crelatedEFControl
                        Try
                            Dim _Control As New FG_RelatedElementControl(Me, pControl, _Tooltip) 'this is Me panel
                            _Control.SuspendLayout()
                            If Not _Control Is Nothing Then
                                Me.Controls.Add(_Control)
                                _Control.ResumeLayout(False)
                            End If
                        Catch ex As Exception
                            xeaLogger.reportException("Creating a related element control exception", ex.ToString)
                        End Try

                    Case ControlTypes.cListView
                        Try
                            Dim _listViewProps As ListViewProperties = pControl
                            Dim _lvType As String = _listViewProps.ListViewType
                            'connector type listviews will be specific to their relation to connector as underlying TagValues might be different
                            If xeaElement.isCollection(_lvType) Then
                                _ListView = New FG_lvCollections(Me, pControl, _Tooltip)
                            Else
                                Select Case _lvType
                                    Case "lvActors"
                                        _ListView = New FG_lvActors(Me, pControl, _Tooltip)
                                    Case "lvAttributes"
                                        _ListView = New FG_lvAttributes(Me, pControl, _Tooltip)
                                    Case "lvElements"
                                        _ListView = New FG_lvElements(Me, pControl, _Tooltip)
                                    Case "lvLinks"
                                        _ListView = New FG_lvLinks(Me, pControl, _Tooltip)
                                    ' Both names produce the same operations list view.
                                    Case "lvOperations", "element.Methods"
                                        _ListView = New FG_lvOperations(Me, pControl, _Tooltip)
                                    Case "lvPackages"
                                        _ListView = New FG_lvPackage(Me, pControl, _Tooltip)
                                    Case "lvPostConditions"
                                        _ListView = New FG_lvPostConditions(Me, pControl, _Tooltip)
                                    Case "lvPreConditions"
                                        _ListView = New FG_lvPreConditions(Me, pControl, _Tooltip)
                                    Case "lvTaggedValues"
                                        _ListView = New FG_lvTaggedValues(Me, pControl, _Tooltip)
                                    Case "lvConnTags"
                                        _ListView = New FG_lvConnTags(Me, pControl, _Tooltip)
                                    Case "lvSQL"
                                        _ListView = New FG_lvSQL(Me, pControl, _Tooltip)
                                    Case Else
                                        _ListView = Nothing
                                        xeaLogger.DebugWrite("FG Panel content - unsupported listview " & _lvType.ToString)
                                End Select
                            End If
                            If _ListView IsNot Nothing Then
                                Me.Controls.Add(_ListView)
                            End If
                        Catch ex As Exception
                            xeaLogger.reportException("Creating Listview control exception", ex.ToString)
                        End Try

                    Case Else
                        xeaLogger.DebugWrite("Form generator - unknown control = " & pControl.controltype)
                End Select
            Next
            ' The background image, when present, is stretched to the full panel size.
            If Not _FD.BackImage Is Nothing Then
                Me.BackgroundImage = _FD.BackImage
                Me.BackgroundImageLayout = ImageLayout.Stretch
            End If
            ' Moves the panel to the back of its parent's z-order, so sibling controls in the
            ' parent draw above it.
            SendToBack()
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString)
        End Try
        ' This runs after the Try, so the flag is reset even when generation threw.
        RefreshingPanelFlag = False
    End Sub

    ''' <summary>
    ''' The panel does not close itself; the CloseContainer listener receives the panel and closes
    ''' the container.
    ''' </summary>
    Public Sub closePanelAndContainer()
        RaiseEvent CloseContainer(Me)
    End Sub

    Event RequestNexteaFormByName(PD As UInt32, ByRef pEAItem As xeaObject.I_xeaObject, pFormname As String)

    ''' <summary>
    ''' pPanelParentType is not forwarded. The event carries only PID, the item and the form name,
    ''' and the listener opens the form.
    ''' </summary>
    Public Sub openNextFormByName(ByVal pEAFItem As xeaObject.I_xeaObject, pFormname As String, pPanelParentType As PanelType) 'this should be a request that is passed to a base object to request a new form
        RaiseEvent RequestNexteaFormByName(PID, pEAFItem, pFormname)
    End Sub

    Event RequestNextElementeaFormByEAItem(PD As UInt32, ByRef pEAItem As xeaObject.I_xeaObject, pGeneric As Boolean)
    ''' <summary>
    ''' As with openNextFormByName, pPanelParentType is dropped, and the listener receives PID, the
    ''' item and pGeneric.
    ''' </summary>
    Sub openNextElementFormByEAItem(ByVal pEAFItem As xeaObject.I_xeaObject, pPanelParentType As PanelType, Optional pGeneric As Boolean = False)
        RaiseEvent RequestNextElementeaFormByEAItem(PID, pEAFItem, pGeneric)
    End Sub


    ''' <summary>
    ''' Returns False if a requested save fails, and then does not close. For example, pSave True on
    ''' an editable panel with a missing mandatory field returns False and the panel stays open.
    ''' pSave False with pClose True skips saving, marks the contents as handled and raises
    ''' CloseContainer.
    ''' </summary>
    Friend Function SavePanelAndClose(pSave As Boolean, pClose As Boolean) As Boolean
        Try
            If (pSave And Not FG_Panel_ReadOnly) AndAlso Not SavePanelContents() Then
                Return False
            End If

            If pClose Then
                MyDialogExitAction = PanelExitAction.CloseAndUpdate
                ' Closing without a save must not write the controls back when the handle goes.
                If Not pSave Then SavedContentsOnButtonScript = True
                closePanelAndContainer()
            End If
            SavePanelAndClose = True
        Catch ex As Exception
            xeaLogger.reportException("Exception running my script " & ex.ToString)
            GoTo ErrorExit
        End Try
        Exit Function
ErrorExit:
        SavePanelAndClose = False
    End Function

    ''' <summary>
    ''' Rebuilds every control from _FD and then advises the repository of the change, so other
    ''' views of the item refresh. Errors are logged, and the refresh flag is cleared afterwards
    ''' regardless.
    ''' </summary>
    Sub RegeneratePanelContent()
        Try
            RefreshingPanelFlag = True
            GenerateAllControlsInPanel()
            Select Case EAItem.xeaType
                Case xeaObjectType.xeaElement
                    EFCP.eaf_Repository.AdviseElementChange(Element.ElementID)
                Case xeaObjectType.xeaConnector
                    EFCP.eaf_Repository.AdviseConnectorChange(Connector.ConnectorID)
            End Select
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString)
        End Try
        RefreshingPanelFlag = False
    End Sub

    ''' <summary>
    ''' Reloads the item by the ID already held in Element or Connector, so generation must have run
    ''' first. It then calls RefreshControl on each child and advises the repository. A child that
    ''' does not implement I_FG_Control raises a cast exception, which is caught and yields False.
    ''' </summary>
    Friend Function RefreshPanelButton() As Boolean
        Try
            Select Case EAItem.xeaType
                Case VelriNex.xeaObject.xeaObjectType.xeaElement
                    Element = EFCP.eaf_Repository.GetElementByID(Element.ElementID)
                    EAItem.EAItemObject = Element
                    Element.Refresh()
                Case VelriNex.xeaObject.xeaObjectType.xeaConnector
                    Connector = EFCP.eaf_Repository.GetConnectorByID(Connector.ConnectorID)
                    EAItem.EAItemObject = Connector
            End Select

            For Each acontrol As I_FG_Control In Controls
                acontrol.RefreshControl()
            Next

            Select Case EAItem.xeaType
                Case xeaObjectType.xeaElement
                    EFCP.eaf_Repository.AdviseElementChange(Element.ElementID)
                Case xeaObjectType.xeaConnector
                    EFCP.eaf_Repository.AdviseConnectorChange(Connector.ConnectorID)
            End Select
            RefreshPanelButton = True 'that the update and view buttons should work
            Exit Function            'so they will be enabled
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString)
        End Try
        RefreshPanelButton = False
    End Function

    ''' <summary>
    ''' Only NotSet, CloseAndUpdate and CloseAndIgnore are assigned here; MyDialogExitAction stays
    ''' NotSet until a save or close sets it.
    ''' </summary>
    Enum PanelExitAction
        NotSet
        CloseAndUpdate
        CloseAndIgnore
        CloseUpdateAndLaunchEA
        RequiresMandatoryInputs
        Cancel
        Save
        Delete
        Back
    End Enum

    ''' <summary>
    ''' Each control writes its own value through UpdateElement. When that returns False because a
    ''' mandatory value is missing, the control's tooltip text, or its Name if it has none, is
    ''' collected. For example, a tip "Owner" and an untipped control named txtStatus produce the
    ''' lines "-Owner" and "-txtStatus". The save then returns False without advising any change.
    ''' </summary>
    Friend Function SavePanelContents() As Boolean
        Try
            If FG_Panel_ReadOnly Then 'this means don't try saving contents
                Return True
            End If

            Dim Errors As New ArrayList
            For Each pcontrol As Control In Me.Controls
                Try
                    ' The conversion is checked for each control, so a child that is not an
                    ' I_FG_Control is logged and skipped while the loop continues.
                    Dim _mycontrol As I_FG_Control = pcontrol
                    If Not _mycontrol.UpdateElement Then
                        If _mycontrol.MandatoryNotEntered Then
                            Dim _errMsg As String = _Tooltip.GetToolTip(pcontrol)
                            If _errMsg = "" Then _errMsg = _mycontrol.Name
                            Errors.Add(_errMsg)
                        End If
                    End If
                Catch ex As InvalidCastException
                    xeaLogger.reportException("Save panel contents Invalid cast exception: " & pcontrol.GetType.ToString)
                Catch ex As Exception
                    xeaLogger.reportException(ex.ToString)
                End Try
            Next
            If Errors.Count > 0 Then
                Dim errText As String = "The following fields need completing before the form can be saved " & vbCrLf
                For Each sError As String In Errors
                    errText = errText & "-" & sError & vbCrLf
                Next
                ' Both outcomes return False; an Ignore result also records CloseAndIgnore for the
                ' caller.
                If eafMsgBox.say(errText,
                           vbOKOnly,
                           vbExclamation,
                           "eaForms - Mandatory fields require inputs") = MsgBoxResult.Ignore Then
                    MyDialogExitAction = PanelExitAction.CloseAndIgnore
                    Return False
                Else
                    Return False
                End If
            End If
            'send message that element is changed
            MyDialogExitAction = PanelExitAction.CloseAndUpdate

            Select Case EAItem.xeaType
                Case VelriNex.xeaObject.xeaObjectType.xeaElement
                    ' The item is refetched by GUID before the change is advised, so the notice
                    ' carries the current ID.
                    Element = EFCP.eaf_Repository.GetElementByGuid(Element.ElementGUID)
                    EFCP.eaf_Repository.AdviseElementChange(Element.ElementID)
                Case VelriNex.xeaObject.xeaObjectType.xeaConnector
                    Connector = EFCP.eaf_Repository.GetConnectorByGuid(Connector.ConnectorGUID)
                    EFCP.eaf_Repository.AdviseConnectorChange(Connector.ConnectorID)
            End Select

            Return True

        Catch ex As InvalidCastException
            xeaLogger.reportException(ex.ToString)
            GoTo errexit

        Catch ex As Exception
            xeaLogger.reportException("Update save exception = " & ex.ToString)
            GoTo errexit
        End Try
        Exit Function
errexit:
        Return False
    End Function

    ''' <summary>
    ''' Undefined, NotDefined and notrequired all share the value 0, so they compare equal, and any
    ''' of them is the field's default.
    ''' </summary>
    Public Enum PanelType
        Undefined = 0
        NotDefined = 0
        notrequired = 0
        Form = 1
        Tab = 2
    End Enum
End Class
End Namespace
