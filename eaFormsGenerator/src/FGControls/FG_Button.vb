' Implements a Windows Forms button that sits on a generated form panel and acts according to an
' action name taken from its ButtonProperties. The constructor copies layout and appearance, keeps
' the data that action needs (script, next form, next package, stereotypes), disables change
' actions on locked items, and then setButtonHandler wires at most one Click handler for that
' action. The handlers work through the owning FG_Panel kept in myPanel. They save with
' SavePanelContents or SavePanelAndClose, close with closePanelAndContainer, set the panel's exit
' action, or open the next form. Other handlers open gadget dialogs and raise RefreshForm with the
' name of the area to redraw. Script actions go through runScript, which runs VBScript or JScript
' in the script control, calls main and maps its return to "OK", "RefreshPanel" or an error text
' that the callers test.
Option Explicit On

Imports PririLia
Imports XEAAppliance
Imports VelriNex
Imports EA
Imports System.Windows.Forms
Imports eaFormslibrary
Imports eaFormslibrary.EFCP
Imports eaFormslibrary.ControlProperties
Imports eaFormslibrary.support
Imports eaFormsGenerator.FGGadgets
Imports VelriNex.eafMsgBox
Imports eaFormsGenerator.FGPanel

Namespace FGControls
    ''' <summary>
    ''' The button holds no form data of its own, so its I_FG_Control members either do nothing or
    ''' return fixed values. The owning panel can still call them alongside its data controls.
    ''' </summary>
    Friend Class FG_Button
        Inherits Button
        Implements I_FG_Control

#Region "Declarations and variables"

        'My script
        Public Property myDefaultValue() As String = ""
        ''' <summary>
        ''' The next form name is filled only for "Next Form" and "Conditional next form", and those
        ''' two handlers read it. myDefaultValue, just above, is read by SaveAndNextPackageEvent as
        ''' the GUID of the package to open next.
        ''' </summary>
        Public Property myNextFormName As String = ""
        ''' <summary>
        ''' Holds the script source for the script actions, optionally prefixed by "VBScript" or
        ''' "JScript". runScript strips that prefix and uses it to pick the language.
        ''' </summary>
        Public Property myScript As String = ""

        ''' <summary>
        ''' getTargetPackage uses these two names. It matches the parent name upward from the
        ''' current package, then searches downward from that ancestor for the child name. Each name
        ''' is compared with both Stereotype and MetaType.
        ''' </summary>
        Public Property myTargetParentStereotype As String = ""
        Public Property myTargetChildStereotype As String = ""

        ''' <summary>
        ''' Filled only for the two non-relative Next Package actions. NextPackageEvent validates
        ''' this GUID before opening the package's element.
        ''' </summary>
        Public Property myNextPackageGUID As String = ""
        Public Property myNextPackageName As String = ""

        Private myFormToolTip As ToolTip
        ''' <summary>
        ''' Every handler reads and drives this panel, so it must be set before setButtonHandler
        ''' wires any event.
        ''' </summary>
        Private myPanel As FG_Panel
        ''' <summary>
        ''' Action names that change the item. When the panel's LockedItem is set, a button with one
        ''' of these exact, case-sensitive names starts disabled.
        ''' </summary>
        Private DisabledIfLocked As String() = {"Add Attribute", "Add connector tag", "Save", "Add Tagged Value", "Update"}

        ' Constants for lengths etc
        Protected Const cFrmWidth As Integer = 200
        ''' <summary>
        ''' Width and height of the add-note dialog opened by AddNote_Click.
        ''' </summary>
        Protected Const cFrmHeight As Integer = 100

        ''' <summary>
        ''' Screen offset for the next note dialog. Each note added through this button raises both
        ''' values by 10, so the first dialog opens at 10,10 and the second at 20,20.
        ''' </summary>
        Friend xinc As Integer = 10
        Friend yinc As Integer = 10

        ''' <summary>
        ''' Sentinel results of runScript. Callers treat any other string as an error or as a
        ''' refusal to save.
        ''' </summary>
        Private Const cOK As String = "OK"
        Private Const cRefresh = "RefreshPanel"
        ' Event naming
        Private _eGUID As String = ""

        ''' <summary>
        ''' These strings are both the script-control language names and the prefixes stripped from
        ''' the script text. "JScript" is 7 characters and "VBScript" is 8, which match the lengths
        ''' used in runScript.
        ''' </summary>
        Private Const VBScript As String = "VBScript"
        Private Const JScript As String = "JScript"

        ''' <summary>
        ''' Constraint type strings passed to frmConstraint by the Add PreCondition and Add
        ''' PostCondition handlers.
        ''' </summary>
        Protected Const cConstraint_PreCondition As String = "Pre-condition"
        Protected Const cConstraint_PostCondition As String = "Post-condition"
        Friend Const cConstraint_DefaultStatus As String = "Proposed"

#End Region ' "Declarations and variables"

#Region "Constructor"
        ''' <summary>
        ''' This auto-property hides the inherited Control.Name. Me.Name in the constructor
        ''' therefore sets this property.
        ''' </summary>
        Public Property Name As String Implements I_FG_Control.Name ' Need to implement Name because of type confusion between FG_Panel and Control

        ''' <summary>
        ''' Forwards to the inherited Component.Dispose, which releases the button's window
        ''' resources.
        ''' </summary>
        Friend Sub dispose() Implements I_FG_Control.dispose
            MyBase.Dispose()
        End Sub

        ''' <summary>
        ''' pPanel is declared as Panel but is stored in an FG_Panel field, so it must be an
        ''' FG_Panel at run time. Any failure inside the inner block is logged as "New button
        ''' exception". The remaining steps are then skipped, which can leave the button without its
        ''' Click handler.
        ''' </summary>
        Public Sub New(ByRef pPanel As Panel, pcp As eaFormslibrary.ControlProperties.ButtonProperties, pFormToolTip As ToolTip)
            Try
                Try
                    myPanel = pPanel
                    myFormToolTip = pFormToolTip

                    Me.Size = New System.Drawing.Size(pcp.width, pcp.height)
                    Me.Location = New System.Drawing.Point(pcp.x, pcp.y)
                    Me.AutoSize = pcp.autosize
                    Me.Enabled = pcp.enabled
                    Me.TabIndex = pcp.taborder
                    Me.Font = pcp.Font
                    ' The stored alignment value is translated by getContentAlign and then cast to
                    ' a ContentAlignment.
                    Me.TextAlign = CType(ControlSupport.getContentAlign(pcp.TextAlign), System.Drawing.ContentAlignment)

                    Me.Anchor = ControlSupport.setAnchorValue(pcp.anchor)
                    Me.FlatStyle = FlatStyle.Standard
                    ' Colours

                    Me.BackColor = System.Drawing.Color.FromArgb(255, pcp.BackColor)
                    ' FromArgb(255, colour) keeps the stored red, green and blue but forces full
                    ' opacity. A stored colour with any alpha value therefore still paints solid.
                    Me.ForeColor = System.Drawing.Color.FromArgb(255, pcp.ForeColor)

                    Dim lAction As String = pcp.Action
                    ' The next line falls back to the action name when DisplayText is blank. For
                    ' example, DisplayText "" with action "Save" gives the caption "Save".
                    Me.Name = pcp.name

                    ' Text is display text if non blank, or copy of action
                    Me.Text = If(pcp.DisplayText = "", lAction, pcp.DisplayText)
                    Me.myDefaultValue = pcp.DefaultValue

                    ' pick up the "targeting" parameters
                    Select Case lAction ' - combine notes and datafields
                        ' This Select only copies the extra data each action needs. Wiring the
                        ' handler happens separately in setButtonHandler.
                        Case "Save and run script", "Run script and conditionally Save", "Run script"
                            Me.myScript = pcp.Script

                        Case "Next Package (relative)", "Save and Next Package (relative)"
                            ' For relative navigation, Enabled is replaced by the result of the
                            ' form-availability check, overriding pcp.enabled. The check returns
                            ' False if it throws.
                            Me.Enabled = checkValidRelativeNextPackage(myPanel._FD.MDG, pcp.TargetParentStereotype, pcp.TargetChildStereotype)
                            Me.myTargetParentStereotype = pcp.TargetParentStereotype
                            Me.myTargetChildStereotype = pcp.TargetChildStereotype

                        Case "Next Package", "Save and Next Package"
                            ' Set the next package as it is needed later by "check" routines
                            Me.myNextPackageGUID = pcp.NextPackageGUID
                            Me.myNextPackageName = pcp.NextPackageName

                        Case "Next Form"
                            Me.myNextFormName = pcp.NextFormName

                        ' A conditional next form needs both a script to decide and a form name to
                        ' open, so both are kept.
                        Case "Conditional next form"
                            ' Set the next package as it is needed later by "check" routines
                            Me.myScript = pcp.Script
                            Me.myNextFormName = pcp.NextFormName

                        ' These actions need no per-button data; the empty cases stop them
                        ' reaching the debug log in Case Else.
                        Case "Up to parent"
                        Case "Save", "Cancel"
                        Case "Detail"
                        Case "Add Actors"
                        Case "Add Attribute"
                        Case "Add linked element"
                        Case "Add note to element"
                        Case "Add Operation"
                        Case "Add owned element"
                        Case "Add owned linked element"
                        Case "Add PostCondition"
                        Case "Add PreCondition"
                        Case "Refresh"
                        Case Else
                            ' Names not listed above, such as "Update", "Add Tagged Value" and
                            ' "Add connector tag", land here and only write a debug line.
                            ' setButtonHandler still gives those three a handler.
                            xeaLogger.DebugWrite("FG Button = unknown button " & lAction)
                    End Select

                    ' Make the button disabled if locked, based on the list above
                    If Me.myPanel.LockedItem And DisabledIfLocked.Contains(lAction) Then
                        ' This check runs after the Select, so a lock disables the button even
                        ' when the relative-package check enabled it.
                        Me.Enabled = False
                    End If

                    ' set the button event handler
                    setButtonHandler(Me, lAction)

                    ' Set the tooltip if any
                    If Not pFormToolTip Is Nothing Then
                        ' The tooltip goes on the form's shared ToolTip. Without one, no tooltip
                        ' is set.
                        pFormToolTip.SetToolTip(Me, pcp.tooltip)
                    End If

                    If pcp.BackImage IsNot Nothing Then
                        ' A background image is stretched to the button's size.
                        Me.BackgroundImage = pcp.BackImage
                        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
                    End If
                Catch ex As Exception
                    xeaLogger.reportException("New button exception", ex.ToString())
                End Try
            Catch ex As Exception
                ' The outer handler only catches what escapes the inner handler.
                xeaLogger.reportException(ex.ToString)
            End Try

        End Sub

        ''' <summary>
        ''' Asks RTFS.formAvailable whether the MDG offers a form for an Element item of type
        ''' "Package" with the given child stereotype; only the child stereotype is passed. Any
        ''' exception is logged and yields False, which disables the button in the constructor.
        ''' </summary>
        Private Function checkValidRelativeNextPackage(pMDG As String, pTargetParentStereotype As String, pTargetChildStereotype As String) As Boolean
            Try
                Return EFCP.RTFS.formAvailable(VelriNex.xeaObject.xeaObjectType.Element, pMDG, "Package", pTargetChildStereotype)

            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Attaches one Click handler per known action name; an unknown name gets none, so clicking
        ''' it does nothing. Visual Basic's relaxed delegate conversion allows the Boolean-returning
        ''' handlers and the parameterless btAddActors_Click to be used as Click handlers.
        ''' </summary>
        Private Sub setButtonHandler(pButton As FG_Button, pValue As String)
            Try

                Select Case pValue
                    Case "Cancel"
                        AddHandler pButton.Click, AddressOf CancelButtonEvent
                    Case "Save"
                        AddHandler pButton.Click, AddressOf SaveButton
                    Case "Update"
                        AddHandler pButton.Click, AddressOf UpdateOnly
                    Case "Refresh"
                        AddHandler pButton.Click, AddressOf RefreshEvent
                    Case "Detail"
                        AddHandler pButton.Click, AddressOf DetailEvent
                    Case "Add note to element"
                        AddHandler pButton.Click, AddressOf btAddNoteEvent
                    Case "Add Tagged Value"
                        AddHandler pButton.Click, AddressOf btAddTaggedValueEvent
                    Case "Add connector tag"
                        AddHandler pButton.Click, AddressOf btAddConnectorTagEvent
                    Case "Add linked element"
                        AddHandler pButton.Click, AddressOf btAddLinkedElementEvent
                    Case "Add owned element"
                        AddHandler pButton.Click, AddressOf btAddOwnedElementEvent
                    Case "Add owned linked element"
                        AddHandler pButton.Click, AddressOf btAddOwnedLinkedElementEvent
                    Case "Add Actors"
                        AddHandler pButton.Click, AddressOf btAddActors_Click
                    Case "Add PreCondition"
                        AddHandler pButton.Click, AddressOf btAddPreConditionEvent
                    Case "Add PostCondition"
                        AddHandler pButton.Click, AddressOf btPostConditionEvent
                    Case "Add Attribute"
                        AddHandler pButton.Click, AddressOf btAddAttributeEvent
                    Case "Add Operation"
                        AddHandler pButton.Click, AddressOf btAddOperationEvent
                    Case "Run script"
                        AddHandler pButton.Click, AddressOf RunScriptButton
                    Case "Save and run script"
                        AddHandler pButton.Click, AddressOf SaveAndRunScriptButtonHandler
                    Case "Run script and conditionally Save"
                        AddHandler pButton.Click, AddressOf RunScriptAndConditionallySaveButtonEvents
                    Case "Up to parent"
                        AddHandler pButton.Click, AddressOf UpToParentEvent
                    Case "Next Package"
                        AddHandler pButton.Click, AddressOf NextPackageEvent
                    Case "Save and Next Package"
                        AddHandler pButton.Click, AddressOf SaveAndNextPackageEvent
                    Case "Next Form"
                        AddHandler pButton.Click, AddressOf NextFormEvent
                    Case "Conditional next form"
                        AddHandler pButton.Click, AddressOf ConditionalNextFormEvent
                    Case "Next Package (relative)"
                        AddHandler pButton.Click, AddressOf NextRelativePackageEvent
                    Case "Save and Next Package (relative)"
                        AddHandler pButton.Click, AddressOf SaveAndNextRelativePackageEvent
                    Case Else
                End Select
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub

#End Region ' Constructor region
#Region "Control essentials"

        ''' <summary>
        ''' A button shows no item data, so there is nothing to refresh.
        ''' </summary>
        Friend Sub refreshControl() Implements I_FG_Control.RefreshControl

        End Sub

        ''' <summary>
        ''' Always succeeds, so a button never blocks the panel's update.
        ''' </summary>
        Public Function UpdateElement() As Boolean Implements I_FG_Control.UpdateElement
            Return True
        End Function

        ''' <summary>
        ''' A button never counts as an unfilled mandatory field, and the setter discards any value
        ''' it is given.
        ''' </summary>
        Public Property MandatoryNotEntered() As Boolean Implements I_FG_Control.MandatoryNotEntered
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property
#End Region '  Control essentials

#Region "Panel control events and methods"
        ' Now the events pass the source e and receiving object 
        ' Refresh event for FG (sub-) Panel
        Friend Event RefreshForm(ByVal ItemName As String)

        ' Handles add Note
#Region "Add Note Button handler"
        ''' <summary>
        ''' AddNote_Click catches its own errors. RefreshForm("Note") is therefore raised after it
        ''' returns, whether or not a note was added.
        ''' </summary>
        Protected Sub btAddNoteEvent(sender As Object, e As EventArgs)
            ' This is the object identity part of the routine
            Dim lName As String = sender.name
            Dim lButton As FG_Button = DirectCast(sender, FG_Button)

            ' Now executing an action
            Try
                AddNote_Click()
                RaiseEvent RefreshForm("Note")
            Catch ex As Exception
                xeaLogger.reportException("Button handler exception", ex.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' A note can only be placed beside an element on the current diagram. The diagram is saved
        ''' first, then a modal, topmost frmAddNote opens at the running xinc/yinc offset.
        ''' </summary>
        Private Sub AddNote_Click()
            Try
                Dim lDiagram As EA.Diagram = EFCP.eaf_Repository.GetCurrentDiagram()
                If VelriNex.xeaObject.xeaElement.isElementInDiagram(lDiagram, DirectCast(myPanel.EAItem.EAItemObject, EA.Element)) Then
                    ' Saves the diagram before the note form edits it.
                    EFCP.eaf_Repository.SaveDiagram(lDiagram.DiagramID)

                    Dim lNoteForm As New eaFormsGenerator.FGGadgets.frmAddNote(eaFormslibrary.EFCP.eaf_Repository, DirectCast(myPanel.EAItem.EAItemObject, EA.Element), xinc, yinc, cFrmWidth, cFrmHeight)
                    lNoteForm.BringToFront()
                    lNoteForm.TopMost = True
                    lNoteForm.ShowDialog()

                    ' Moves the next note dialog 10 pixels right and down.
                    xinc += 10
                    yinc += 10
                Else
                    ' The user is told why nothing happened; no refresh depends on this branch.
                    Call say("You cannot add a note to an element unless it is present on the current, opened diagram", , MsgBoxStyle.Exclamation, "eaForms information - Cannot add note without diagram")
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub

#End Region ' Add Note Button handler

#Region "Add Tagged Value Button handler"
        ''' <summary>
        ''' The panel item is cast to an element, so this handler works only on element forms. The
        ''' tagged value list is refreshed only when the dialog returns OK.
        ''' </summary>
        Private Sub btAddTaggedValueEvent(sender As Object, e As EventArgs)
            ' This is the object identity part of the routine
            Try
                Dim lTaggedValueForm As New eaFormsGenerator.FGGadgets.frmAddTaggedValue(eaFormslibrary.EFCP.eaf_Repository, DirectCast(myPanel.EAItem.EAItemObject, EA.Element))
                lTaggedValueForm.BringToFront()
                lTaggedValueForm.TopMost = True
                If lTaggedValueForm.ShowDialog() = DialogResult.OK Then
                    RaiseEvent RefreshForm("lvTaggedValues")
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub

        Private Sub btAddConnectorTagEvent(sender As Object, e As EventArgs)
            ' This is the object identity part of the routine
            Try
                ' Casts the panel item to a connector, so this works only on connector forms; on
                ' other forms the cast throws and the error is logged.
                Dim lTaggedValueForm As New eaFormsGenerator.FGGadgets.frmAddConnTaggedValue(eaFormslibrary.EFCP.eaf_Repository, DirectCast(myPanel.EAItem.EAItemObject, EA.Connector))
                lTaggedValueForm.BringToFront()
                lTaggedValueForm.TopMost = True
                If lTaggedValueForm.ShowDialog() = DialogResult.OK Then
                    RaiseEvent RefreshForm("lvTaggedValues")
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub
#End Region ' Add Tagged Value Button handler

#Region "Add linked element Button handler"
        ''' <summary>
        ''' Only element items get a package. When the item is itself a package element, its package
        ''' is found through the shared GUID; otherwise its containing package is found by
        ''' PackageID. For other item types pPackage stays Nothing and no dialog opens.
        ''' </summary>
        Private Sub btAddLinkedElementEvent(sender As Object, e As EventArgs)
            ' This is the object identity part of the routine

            Try
                If myPanel.EAItem IsNot Nothing Then
                    Dim pPackage As EA.Package = Nothing
                    If myPanel.EAItem.xeaType = VelriNex.xeaObject.xeaObjectType.Element Then
                        Dim lElement As EA.Element = myPanel.Element

                        If lElement.Type = "Package" Then
                            pPackage = eaFormslibrary.EFCP.eaf_Repository.GetPackageByGuid(myPanel.Element.ElementGUID)
                        Else
                            pPackage = eaFormslibrary.EFCP.eaf_Repository.GetPackageByID(myPanel.Element.PackageID)
                        End If
                    End If

                    If Not pPackage Is Nothing Then
                        ' The two Boolean arguments differ across the three add-element handlers
                        ' in step with their titles: True, False here, False, True for owned, and
                        ' True, True for owned and linked.
                        Dim lAddElementForm As New eaFormsGenerator.FGGadgets.frmAddElement(eaFormslibrary.EFCP.eaf_Repository, pPackage, myPanel.EAItem.EAItemObject, True, False, "Add linked element")

                        lAddElementForm.BringToFront()
                        lAddElementForm.TopMost = True
                        If lAddElementForm.ShowDialog() = DialogResult.OK Then
                            RaiseEvent RefreshForm("Add linked element")
                        End If
                    End If
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub
#End Region

#Region "Add owned element Button handler"
        ''' <summary>
        ''' Same package lookup as the linked variant. The element handed to the dialog is the
        ''' package's own element when the item is a package, and the item itself otherwise.
        ''' </summary>
        Private Sub btAddOwnedElementEvent(sender As Object, e As EventArgs)
            ' This is the object identity part of the routine

            Try
                If myPanel.EAItem IsNot Nothing Then
                    Dim pPackage As EA.Package = Nothing
                    Dim pElement As EA.Element = Nothing
                    If myPanel.EAItem.xeaType = VelriNex.xeaObject.xeaObjectType.Element Then
                        Dim lElement As EA.Element = myPanel.Element

                        If lElement.Type = "Package" Then
                            pPackage = eaFormslibrary.EFCP.eaf_Repository.GetPackageByGuid(myPanel.Element.ElementGUID)
                            pElement = pPackage.Element
                        Else
                            pPackage = eaFormslibrary.EFCP.eaf_Repository.GetPackageByID(myPanel.Element.PackageID)
                            pElement = DirectCast(myPanel.EAItem.EAItemObject, EA.Element)
                        End If
                    End If

                    If Not pPackage Is Nothing Then
                        Dim lAddElementForm As New eaFormsGenerator.FGGadgets.frmAddElement(eaFormslibrary.EFCP.eaf_Repository, pPackage, pElement, False, True, "Add owned element")

                        lAddElementForm.BringToFront()
                        lAddElementForm.TopMost = True
                        ' The dialog result is not checked. RefreshForm is raised after the dialog
                        ' closes in every case.
                        lAddElementForm.ShowDialog()

                        ' Add any new element to the to correlation in case butotn is pressed
                        RaiseEvent RefreshForm("Add owned element")
                    End If
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub
#End Region ' Add owned element Button handler

        ''' <summary>
        ''' Combines both add-element modes by passing True for both flags, with the panel item as
        ''' the element.
        ''' </summary>
        Private Sub btAddOwnedLinkedElementEvent(sender As Object, e As EventArgs)
            ' This is the object identity part of the routine

            Try
                If myPanel.EAItem IsNot Nothing Then
                    Dim pPackage As EA.Package = Nothing
                    If myPanel.EAItem.xeaType = VelriNex.xeaObject.xeaObjectType.Element Then
                        Dim lElement As EA.Element = myPanel.Element

                        If lElement.Type = "Package" Then
                            pPackage = eaFormslibrary.EFCP.eaf_Repository.GetPackageByGuid(myPanel.Element.ElementGUID)
                        Else
                            pPackage = eaFormslibrary.EFCP.eaf_Repository.GetPackageByID(myPanel.Element.PackageID)
                        End If
                    End If

                    If Not pPackage Is Nothing Then
                        Dim lAddElementForm As New eaFormsGenerator.FGGadgets.frmAddElement(eaFormslibrary.EFCP.eaf_Repository, pPackage, myPanel.EAItem.EAItemObject, True, True, "Add Owned and linked element")

                        lAddElementForm.BringToFront()
                        lAddElementForm.TopMost = True
                        lAddElementForm.ShowDialog()
                        RaiseEvent RefreshForm("Add Owned and linked element")
                    End If
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Shows "My alert received" followed by the given text through say.
        ''' </summary>
        Private Sub TestButtonEvents(msg As String)
            Call say("My alert received " & msg)
        End Sub

#Region "Add operation Button handler"
        ''' <summary>
        ''' Opens frmMethod with Nothing as its first argument and the panel item object. The
        ''' operations list is refreshed only when the dialog returns OK.
        ''' </summary>
        Private Sub btAddOperationEvent(sender As Object, e As EventArgs)
            ' This is the object identity part of the routine
            Try
                Dim lOperationEditForm As New eaFormsGenerator.FGGadgets.frmMethod(Nothing, eaFormslibrary.EFCP.eaf_Repository, myPanel.EAItem.EAItemObject, "eaForms edit operation")
                lOperationEditForm.Text = "eaForms - Add operation"
                lOperationEditForm.TopMost = True

                If lOperationEditForm.ShowDialog() = DialogResult.OK Then
                    RaiseEvent RefreshForm("lvOperations")
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub
#End Region ' Add operation Button handler

#Region "Add Attribute Button handler"
        ''' <summary>
        ''' Mirrors the operation handler using frmAttribute, and refreshes the attributes list only
        ''' on OK.
        ''' </summary>
        Private Sub btAddAttributeEvent(sender As Object, e As EventArgs)
            ' This is the object identity part of the routine
            Try
                Dim lAttributeEditForm As New eaFormsGenerator.FGGadgets.frmAttribute(Nothing, eaFormslibrary.EFCP.eaf_Repository, myPanel.EAItem.EAItemObject, "eaForms Edit Attribute")
                lAttributeEditForm.Text = "eaForms - Add attribute"

                lAttributeEditForm.TopMost = True

                If lAttributeEditForm.ShowDialog() = DialogResult.OK Then
                    RaiseEvent RefreshForm("lvAttributes")
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub

#End Region ' Add Attribute Button handler

#Region "Script Button handlers"

        ''' <summary>
        ''' True for exactly the four action names whose constructor case stores a script; any other
        ''' name gives False.
        ''' </summary>
        Private Function ScriptButton(pName As String) As Boolean
            Try
                If pName = "Save and run script" Or pName = "Run script and conditionally Save" Or pName = "Run script" Or pName = "Conditional next form" Then
                    Return True
                End If

            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Runs the script without re-reading the item or saving the panel. Any result other than
        ''' "OK" or "RefreshPanel" is shown to the user, including runScript's error text.
        ''' </summary>
        Protected Sub RunScriptButton(ByVal sender As Object, ByVal e As EventArgs)
            ' This is the object identity part of the routine
            Dim lName As String = sender.name
            Dim lButton As FG_Button = DirectCast(sender, FG_Button)

            Try
                ' Now executing an action
                Try
                    ' runScript returns Object. Its -1 for unsupported form types converts here to
                    ' the string "-1", which is then reported as a not-OK result.
                    Dim lResult As String = CType(runScript(lButton.myScript, False), String)
                    If lResult <> cRefresh And lResult <> cOK Then
                        say("Script result not OK or refresh " & vbNewLine & lResult, , MsgBoxStyle.Exclamation, "Script button - script returning error condition")
                    End If

                Catch ex As Exception
                    xeaLogger.reportException("Exception running my script " & ex.ToString)
                End Try

            Catch ex1 As System.InvalidCastException
                xeaLogger.reportException(ex1.ToString)
            Catch ex As Exception
                xeaLogger.reportException("Button handler exception", ex.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' Save comes first: if SavePanelContents fails, the Return leaves the handler before the
        ''' panel is closed. After a successful save, the panel is closed at the end whatever the
        ''' script returned.
        ''' </summary>
        Protected Sub SaveAndRunScriptButtonHandler(ByVal sender As Object, ByVal e As EventArgs)
            ' This is the object identity part of the routine

            Try
                Dim lButton As FG_Button = DirectCast(sender, FG_Button)
                ' The panel is taken from the button's parent here, so a parent that is not an
                ' FG_Panel raises InvalidCastException, which the outer Catch logs.
                Dim lPanel As FG_Panel = DirectCast(lButton.Parent, FG_Panel)
                If Not lPanel.SavePanelContents() Then
                    Return
                End If
                lPanel.SavedContentsOnButtonScript = True
                Try
                    ' pUpdateElement is True, so runScript re-reads the just-saved element or
                    ' connector from the repository before handing it to the script.
                    Dim lResult As String = CType(runScript(lButton.myScript, True), String)
                    If lResult <> cRefresh And lResult <> cOK Then
                        say("Script result not OK or refresh " & vbNewLine & lResult, , MsgBoxStyle.Exclamation, "Save and run script button - script returning error condition")
                    End If
                Catch ex As Exception
                    xeaLogger.reportException("Exception running my script " & ex.ToString)
                End Try

            Catch ex1 As System.InvalidCastException
                xeaLogger.reportException(ex1.ToString)
            Catch ex As Exception
                xeaLogger.reportException("Button handler exception", ex.ToString())
            End Try
            ' Reached after success, after a script error and after a logged exception alike.
            myPanel.closePanelAndContainer()
        End Sub

        ''' <summary>
        ''' Runs the script on the unsaved state first. Only a result of exactly "OK" leads to
        ''' saving, setting CloseAndUpdate and closing. "RefreshPanel", "0" or error text leave the
        ''' form open with a log line.
        ''' </summary>
        Protected Sub RunScriptAndConditionallySaveButtonEvents(ByVal sender As Object, ByVal e As EventArgs)
            ' This is the object identity part of the routine

            Try
                Dim lButton As FG_Button = DirectCast(sender, FG_Button)
                Try
                    Dim lResult As String = CType(runScript(lButton.myScript, False), String)
                    If lResult = cOK Then
                        If Not myPanel.SavePanelContents() Then
                            Return
                        End If
                        myPanel.SavedContentsOnButtonScript = True
                        myPanel.MyDialogExitAction = FG_Panel.PanelExitAction.CloseAndUpdate
                        myPanel.closePanelAndContainer()
                    Else
                        xeaLogger.write("Script results false - form data not saved")
                    End If

                Catch ex As Exception
                    xeaLogger.reportException("Exception running my script " & ex.ToString)
                End Try
            Catch ex1 As System.InvalidCastException
                xeaLogger.reportException(ex1.ToString)
            Catch ex As Exception
                xeaLogger.reportException("Button handler exception", ex.ToString())
            End Try
        End Sub


        ''' <summary>
        ''' Builds a fresh script control for each call. It picks the language from an optional
        ''' prefix, exposes Repository, FormDepth and the form's item, and calls main with no
        ''' arguments. Results map as follows: Nothing gives "OK", 2 regenerates the panel and gives
        ''' "RefreshPanel", "0" stays "0", and any other number becomes "OK". A script shorter than
        ''' 11 characters is not run and yields "OK".
        ''' </summary>
        Private Function runScript(ByVal pScript As String, ByVal pUpdateElement As Boolean)
            Dim scriptEngine As New MSScriptControl.ScriptControl 'ScriptEngine
            Dim lResult As String = cOK ' Default to ok
            Dim emptyArray() As Object
            Dim EAPackage As EA.Package

            Try
                ' VBScript is the default when the text has no prefix.
                scriptEngine.Language = VBScript
                ' For example, "JScriptfunction main(){return 1;}" switches to JScript and runs
                ' only the text after the first 7 characters.
                If Microsoft.VisualBasic.Left(pScript, 7) = JScript Then
                    scriptEngine.Language = JScript
                    pScript = Microsoft.VisualBasic.Right(pScript, Len(pScript) - 7)
                    pScript.Trim()
                ElseIf Microsoft.VisualBasic.Left(pScript, 8) = VBScript Then
                    scriptEngine.Language = VBScript
                    pScript = Microsoft.VisualBasic.Right(pScript, Len(pScript) - 8)
                    pScript.Trim()
                End If

                ' Reset clears code and objects left in this control before new ones are added.
                scriptEngine.Reset()

                ' Text of 10 characters or fewer after the prefix is treated as no script, so the
                ' default "OK" is returned.
                If pScript.Length > 10 Then
                    scriptEngine.AllowUI = True
                    ' AddObject with True also adds each object's members globally, so scripts can
                    ' call them without the object name.
                    scriptEngine.AddObject("Repository", EFCP.eaf_Repository, True)
                    scriptEngine.AddObject("FormDepth", EFCP.FG_FormDepth, True)
                    Select Case myPanel._FD.EAFormType

                        Case VelriNex.xeaObject.xeaObjectType.Connector ' Will need to handle connector
                            ' With pUpdateElement set, the panel's connector is replaced by a
                            ' fresh copy from the repository, so the script sees saved data.
                            ' _eGUID records the item's GUID.
                            If pUpdateElement Then myPanel.Connector = EFCP.eaf_Repository.GetConnectorByID(myPanel.Connector.ConnectorID)
                            _eGUID = myPanel.Connector.ConnectorGUID
                            scriptEngine.AddObject("Connector", myPanel.Connector, True)

                        Case VelriNex.xeaObject.xeaObjectType.Element
                            If pUpdateElement Then myPanel.Element = EFCP.eaf_Repository.GetElementByID(myPanel.Element.ElementID)
                            _eGUID = myPanel.Element.ElementGUID
                            scriptEngine.AddObject("Element", myPanel.Element, True)
                            ' A package element also gets its Package object, found through the
                            ' GUID shared by a package and its element.
                            If myPanel.Element.Type = "Package" Then
                                EAPackage = EFCP.eaf_Repository.GetPackageByGuid(myPanel.Element.ElementGUID)
                                scriptEngine.AddObject("Package", EAPackage, True)
                            End If
                        Case Else
                            ' Only connector and element forms can run scripts; other form types
                            ' return the number -1 straight away.
                            Return -1
                    End Select

                    scriptEngine.AddCode(pScript)
                    emptyArray = {}
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    ' Now run the script and get the result
                    lResult = CType(scriptEngine.Run("main", emptyArray), String)
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    If lResult Is Nothing Then Return cOK
                    ' A numeric result of 2, such as "2" or "2.0", regenerates the panel and
                    ' returns "RefreshPanel". A non-numeric string makes CDbl throw, which sends
                    ' control to the Catch below.
                    If CDbl(lResult) = 2 Then
                        myPanel.RegeneratePanelContent()
                        Return cRefresh
                    Else
                        ' Only "0" survives unchanged, so a script returning 0 blocks the
                        ' conditional save, while 1 or 5 both become "OK".
                        If lResult <> "0" Then lResult = cOK
                    End If

                    xeaLogger.write("my script control result = " & lResult)
                End If
            Catch ex As Exception
                ' Convert error into a more useful format
                ' We dont have to test the existince of the script error since this is a loosely bound exception
                With scriptEngine.Error
                    ' The script control's error details are formatted into a multi-line text and
                    ' returned. Because it is neither "OK" nor "RefreshPanel", callers treat it as
                    ' a failure and the script-button handlers show it.
                    lResult = vbNewLine
                    lResult += "Description: " & .Description & vbNewLine & vbNewLine
                    lResult += "Source: " & .Source & vbNewLine
                    lResult += "Line: " & .Line & ", Column: " & .Column & vbNewLine
                    lResult += "Text: " & .Text & vbNewLine
                    lResult += "Help File: " & .HelpFile & vbNewLine
                    lResult += "Help Context: " & .HelpContext & vbNewLine
                End With
                xeaLogger.reportException("Exception running my script " & ex.ToString & " Script error message " & lResult)
            End Try
            Return lResult
        End Function

#End Region ' Script Button handlers

#Region "Cancel Button handler"
        ''' <summary>
        ''' Closes without saving. It sets the same SavedContentsOnButtonScript flag as the
        ''' script-save paths before closing.
        ''' </summary>
        Private Sub CancelButtonEvent(ByVal sender As Object, ByVal e As EventArgs)
            Try
                ' handle the FG cancel button
                ' close without any changes made
                myPanel.SavedContentsOnButtonScript = True
                myPanel.closePanelAndContainer()
            Catch ex As InvalidCastException
                xeaLogger.reportException(ex.ToString)
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub
#End Region ' Cancel Button handler

#Region "Save Button handler"
        ''' <summary>
        ''' Closes only after a successful save; a failed save leaves the form open for correction.
        ''' </summary>
        Private Sub SaveButton(ByVal sender As Object, ByVal e As EventArgs)
            Try
                If Not myPanel.SavePanelContents() Then
                    Return
                End If
                myPanel.closePanelAndContainer()
            Catch ex As InvalidCastException
                xeaLogger.reportException(ex.ToString)
            Catch ex As Exception
                xeaLogger.reportException("Update exception = " & ex.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' Saves in place without closing. The panel is taken from the sender's parent, and the
        ''' save result is not used.
        ''' </summary>
        Private Sub UpdateOnly(ByVal sender As Object, ByVal e As EventArgs)
            Try
                If TypeOf (sender.parent) Is FG_Panel Then
                    Dim lPanel As FG_Panel = DirectCast(sender.Parent, FG_Panel)
                    lPanel.SavePanelContents()
                End If
            Catch ex As InvalidCastException
                xeaLogger.reportException(ex.ToString)
            Catch ex As Exception
                xeaLogger.reportException("Update exception = " & ex.ToString())
            End Try
        End Sub
#End Region ' Save Button handler

#Region "Refresh Button on Panel handler"
        ' Here so that this can be passed up the stack to forms using the panel - ie the structure browser
        Private Sub RefreshEvent(ByVal sender As Object, ByVal e As EventArgs)
            ' For element items, the element is first re-read from the repository, so the
            ' regenerated content shows stored values.
            Try
                ' handle the FG refresh button
                If myPanel.EAItem.xeaType = VelriNex.xeaObject.xeaObjectType.Element Then myPanel.Element.Refresh()
                ' Change the screen display
                myPanel.RegeneratePanelContent()

            Catch ex As InvalidCastException
                xeaLogger.reportException(ex.ToString)
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub

#End Region ' Refresh button on FG Panel

#Region "Detail Button on Panel handler"
        ' Sub should save the data and change to a normal EA horizontal panel
        Private Sub DetailEvent(ByVal sender As Object, ByVal e As EventArgs)
            ' Closes only if the save succeeds, then marks the panel's exit action as
            ' CloseUpdateAndLaunchEA.
            Try
                If Not myPanel.SavePanelContents() Then
                    Return
                End If

                myPanel.closePanelAndContainer()
                myPanel.MyDialogExitAction = FG_Panel.PanelExitAction.CloseUpdateAndLaunchEA
            Catch ex As InvalidCastException
                xeaLogger.reportException(ex.ToString)
            Catch ex As Exception
                xeaLogger.reportException("Update exception = " & ex.ToString())
            End Try
        End Sub
#End Region ' Detail Button on Panel handler

#Region "Add Constraint Button handler (refactor to Constraint)"
        ''' <summary>
        ''' The constraint type string selects a pre-condition on the panel's element; the list is
        ''' refreshed only on OK.
        ''' </summary>
        Private Sub btAddPreConditionEvent(sender As Object, e As EventArgs)
            ' This is the object identity part of the routine
            Try
                Dim lConstraintForm As New eaFormsGenerator.FGGadgets.frmConstraint(cConstraint_PreCondition, myPanel.Element, Nothing)
                lConstraintForm.Text = " Add Pre-condition"
                If lConstraintForm.ShowDialog() = DialogResult.OK Then
                    RaiseEvent RefreshForm("lvPreConditions")
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Same as the pre-condition handler, with the post-condition type and list.
        ''' </summary>
        Private Sub btPostConditionEvent(sender As Object, e As EventArgs)
            ' This is the object identity part of the routine
            Try
                Dim lConstraintForm As New eaFormsGenerator.FGGadgets.frmConstraint(cConstraint_PostCondition, myPanel.Element, Nothing)
                lConstraintForm.Text = " Add Post-condition"
                If lConstraintForm.ShowDialog() = DialogResult.OK Then
                    RaiseEvent RefreshForm("lvPostConditions")
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub

#End Region ' Add Constraint Button handler

#Region "Next Relative Package Button handlers"
        ' Shortcircuiting of the savepanelandcontentsroutine
        ' The method checks to see whether there is an element of the specified type above the form item.
        ' If there is such a parent, and there is already an existing child of the right type, the method ciecks to see whether a non-package type form is available based on the respective MDG metamodel
        ' if all conditions are met, then the method opens the next Metatype of form after saving the existing form contents.
        ' If the next level down is a package, then a package form would be opened. But the save and close would not be available
        ' If a non-package form were available, then this would be offered as a"child" from the package.
        Private Function NextRelativePackageEvent(ByVal sender As Object, ByVal e As EventArgs) As Boolean
            ' This is the object identity part of the routine
            Try
                ' When no target package is found, the button turns red and is disabled so it
                ' cannot be pressed again.
                Dim tNextElement As EA.Element = getNextPackageElement()
                If tNextElement Is Nothing Then
                    Me.BackColor = Drawing.Color.Red
                    Me.Enabled = False
                    Return False
                End If

                myPanel.closePanelAndContainer()
                ' The panel is closed with CloseAndIgnore, without a save, before the target
                ' element's form opens under the same parent type.
                myPanel.MyDialogExitAction = FG_Panel.PanelExitAction.CloseAndIgnore
                myPanel.openNextElementFormByEAItem(New xeaObject.xeaElement(tNextElement), myPanel.FG_Panel_ParentType, False)

            Catch ex As InvalidCastException
                xeaLogger.reportException(ex.ToString)
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Looks up the target before saving, so a missing target leaves the form unsaved and open,
        ''' and only marks the button red and disabled.
        ''' </summary>
        Private Sub SaveAndNextRelativePackageEvent(ByVal sender As Object, ByVal e As EventArgs)
            Try
                ' This is the object identity part of the routine
                Dim tNextElement As EA.Element = getNextPackageElement()

                If tNextElement Is Nothing Then
                    Me.BackColor = Drawing.Color.Red
                    Me.Enabled = False
                    Return
                End If
                ' SavePanelAndClose(True, True) returning False stops the navigation with the
                ' panel still open.
                If myPanel.SavePanelAndClose(True, True) = False Then Return

                myPanel.openNextElementFormByEAItem(New xeaObject.xeaElement(tNextElement), myPanel.FG_Panel_ParentType, False)
            Catch ex As InvalidCastException
                xeaLogger.reportException(ex.ToString)
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub
        ''' <summary>
        ''' Converts the package found by getTargetPackage back into its element through the GUID
        ''' shared by a package and its element.
        ''' </summary>
        Private Function getNextPackageElement() As EA.Element
            Try
                Dim tTargetPackage As EA.Package = getTargetPackage(myTargetParentStereotype, myTargetChildStereotype)
                If tTargetPackage Is Nothing Then Return Nothing
                Dim tElement As EA.Element = eaFormslibrary.EFCP.eaf_Repository.GetElementByGuid(tTargetPackage.PackageGUID)
                Return tElement
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Works only when the panel item is an element whose GUID is also a package GUID, that is,
        ''' a package element. It climbs to the nearest ancestor matching the parent name, then
        ''' searches below that ancestor for the child name.
        ''' </summary>
        Private Function getTargetPackage(myTargetParentStereotype As String, myTargetChildStereotype As String) As EA.Package
            Try
                ' This is presently configured for only for Element forms not package forms or connector forms
                Dim tElement As EA.Element = Nothing
                Dim tEAItem As VelriNex.xeaObject.I_xeaObject = myPanel.EAItem
                If tEAItem.xeaType <> xeaObject.xeaObjectType.Element Then Return Nothing
                tElement = DirectCast(tEAItem.EAItemObject, EA.Element)
                Dim tPackage As EA.Package = eaFormslibrary.EFCP.eaf_Repository.GetPackageByGuid(tElement.ElementGUID)
                If tPackage Is Nothing Then Return Nothing
                tPackage = getAncestorWithStereotype(tPackage, myTargetParentStereotype)
                If tPackage Is Nothing Then Return Nothing
                Dim tRackage As EA.Package = getChildWithStereotypeBreadthFirst(tPackage, myTargetChildStereotype)
                Return tRackage

            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
            Return Nothing
        End Function
        ' Now seek to find the package relating to the stereotype
        Private Function getAncestorWithStereotype(pPackage As EA.Package, pStereo As String) As EA.Package
            ' Tests the given package first, then each parent in turn by ParentID. A package with
            ' ParentID 0 ends the search with Nothing before it is compared, so a top-level
            ' package never matches.
            Try
                Dim tinfo = " Stereotype = " & pPackage.Element.Stereotype & ", MetaType = " & pPackage.Element.MetaType
                ' search for a package which has a the stereotype
                If pPackage.ParentID = 0 Then Return Nothing

                ' A package matches when either its element's Stereotype or its MetaType equals
                ' the name.
                If pPackage.Element.Stereotype = pStereo Or
                    pPackage.Element.MetaType = pStereo Then
                    Return pPackage
                End If
                Return getAncestorWithStereotype(eaFormslibrary.EFCP.eaf_Repository.GetPackageByID(pPackage.ParentID), pStereo)
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Checks the package itself, then all of its direct children, then recurses into each
        ''' child in order. A match one level down wins over deeper ones, but deeper levels are
        ''' searched one subtree at a time. For example, with children A and B, a match in A's
        ''' subtree is returned before anything in B's subtree is looked at.
        ''' </summary>
        Private Function getChildWithStereotypeBreadthFirst(pPackage As EA.Package, pStereo As String) As EA.Package
            Try
                If pPackage Is Nothing Then Return Nothing
                Dim tinfo As String = " Stereotype = " & pPackage.Element.Stereotype & ", MetaType = " & pPackage.Element.MetaType
                If pPackage.Element.Stereotype = pStereo Or
                    pPackage.Element.MetaType = pStereo Then
                    Return pPackage
                End If
                ' Now try breadth first search
                For Each Pack In pPackage.Packages
                    ' First pass: direct children only, so the nearest level is tried before any
                    ' recursion.
                    If Pack.Element.Stereotype = pStereo Or
                        Pack.Element.MetaType = pStereo Then
                        Return Pack
                    End If
                Next
                ' Second pass: each child's whole subtree. The recursive call re-checks the child
                ' itself, which the first pass already rejected.
                For Each Pack In pPackage.Packages
                    Dim ePackage As EA.Package = getChildWithStereotypeBreadthFirst(Pack, pStereo)
                    If ePackage IsNot Nothing Then Return ePackage
                Next
                Return Nothing
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Combines the upward and downward searches. A Nothing ancestor gives Nothing from the
        ''' child search.
        ''' </summary>
        Private Function getChildOfAncestor(pPackage As EA.Package, pSTAncestor As String, pSTChild As String) As EA.Package
            Try
                Dim tAncestor As EA.Package = getAncestorWithStereotype(pPackage, pSTAncestor)
                Return getChildWithStereotypeBreadthFirst(tAncestor, pSTChild)
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
            Return Nothing
        End Function

        ' A failsafe in order that the code does not cause a crash
        ' Note this is the highest possible level on the tree
        Private Function UpToParentEvent(ByVal sender As Object, ByVal e As EventArgs) As Boolean
            ' This is the object identity part of the routine
            Try
                ' The parent is resolved in one of three ways. A package element goes to its
                ' owning package's element, unless PackageID is 0. An element with ParentID 0 goes
                ' to its containing package's element. A nested element goes to its parent
                ' element.
                Dim tTargetParent As EA.Element = Nothing

                If myPanel.EAItem.xeaType <> xeaObject.xeaObjectType.Element Then Return False
                Dim lParent As EA.Element = DirectCast(myPanel.EAItem.EAItemObject, EA.Element)
                If lParent Is Nothing Then Return False
                ' Need to check for ownership of a package of a package
                ' That is there is no access to the top level
                If lParent.Type = "Package" Then
                    ' A package whose PackageID is 0 has no owning package, so the handler stops
                    ' without saving.
                    If lParent.PackageID = 0 Then Return False
                    Dim tPackage As EA.Package = EFCP.eaf_Repository.GetPackageByID(lParent.PackageID)
                    tTargetParent = EFCP.eaf_Repository.GetElementByGuid(tPackage.PackageGUID)
                Else
                    If lParent.ParentID = 0 Then
                        Dim tPackage As EA.Package = EFCP.eaf_Repository.GetPackageByID(lParent.PackageID)
                        tTargetParent = EFCP.eaf_Repository.GetElementByGuid(tPackage.PackageGUID)
                    Else
                        ' A nested element's parent is fetched directly by ID.
                        tTargetParent = EFCP.eaf_Repository.GetElementByID(lParent.ParentID)
                    End If

                End If
                ' An unresolved parent is reported before anything is saved, so the form stays
                ' open.
                If tTargetParent Is Nothing Then
                    Call say("The parent is not a valid target", , MsgBoxStyle.Exclamation, "Not a valid target")
                    Return False
                End If
                ' Saving and closing must succeed before the parent's form is opened under the
                ' same parent type.
                If myPanel.SavePanelAndClose(True, True) = False Then Return False
                myPanel.openNextElementFormByEAItem(New VelriNex.xeaObject.xeaElement(tTargetParent), myPanel.FG_Panel_ParentType, False)
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
            Return False
        End Function
#End Region ' Next Relative Package Button handlers

#Region "Next Package Button handler"

        ' Shortcircuiting of the savepanelandcontentsroutine

        Private Function NextPackageEvent(ByVal sender As Object, ByVal e As EventArgs) As Boolean
            ' This is the object identity part of the routine
            Try
                Dim tDialogExit As FG_Panel.PanelType = myPanel.FG_Panel_ParentType
                ' This passes False as the first argument and continues to the GUID check whatever
                ' the call returns. The panel's parent type is read before this call.
                myPanel.SavePanelAndClose(False, True)
                ' An invalid or empty GUID shows a message instead of opening a form.
                If VelriNex.EAUtil.EAObjectChecks.ValidObjectGUID(EFCP.eaf_Repository, myNextPackageGUID) Then
                    Dim tElement As EA.Element = eaFormslibrary.EFCP.eaf_Repository.GetElementByGuid(myNextPackageGUID)
                    myPanel.openNextElementFormByEAItem(New VelriNex.xeaObject.xeaElement(tElement), myPanel.FG_Panel_ParentType, False)
                Else
                    say("The target package specified in the form is not valid", , MsgBoxStyle.Exclamation, "Target not valid")
                End If

            Catch ex As InvalidCastException
                xeaLogger.reportException(ex.ToString)
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Saves and closes first, then opens the package whose GUID is held in myDefaultValue. An
        ''' invalid GUID opens nothing, with the panel already closed.
        ''' </summary>
        Private Sub SaveAndNextPackageEvent(ByVal sender As Object, ByVal e As EventArgs)
            Try

                If myPanel.SavePanelAndClose(True, True) = False Then Return

                If VelriNex.EAUtil.EAObjectChecks.ValidObjectGUID(EFCP.eaf_Repository, myDefaultValue) Then
                    Dim tElement As EA.Element = eaFormslibrary.EFCP.eaf_Repository.GetElementByGuid(myDefaultValue)
                    myPanel.openNextElementFormByEAItem(New VelriNex.xeaObject.xeaElement(tElement), myPanel.FG_Panel_ParentType, False)
                End If

            Catch ex As InvalidCastException
                xeaLogger.reportException(ex.ToString)
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub
#End Region ' Next Package Button handler

#Region "Next Form Button Handler"

        ''' <summary>
        ''' Reopens the same item in the form named by myNextFormName, after a successful save and
        ''' close.
        ''' </summary>
        Private Sub NextFormEvent(ByVal sender As Object, ByVal e As EventArgs)
            ' This is the object identity part of the routine

            Try
                If myPanel.SavePanelAndClose(True, True) = False Then Return
                myPanel.openNextFormByName(myPanel.EAItem, myNextFormName, myPanel.FG_Panel_ParentType)

            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' The script runs first, without re-reading the item. Only an "OK" result saves, closes
        ''' with CloseAndUpdate, notifies the repository and opens the named form. Any other result
        ''' just logs and leaves the form open.
        ''' </summary>
        Protected Sub ConditionalNextFormEvent(ByVal sender As Object, ByVal e As EventArgs)
            ' This is the object identity part of the routine

            Try
                Dim lResult As String = CType(runScript(myScript, False), String)
                If lResult = cOK Then
                    If Not myPanel.SavePanelContents() Then
                        Return
                    End If
                    myPanel.MyDialogExitAction = FG_Panel.PanelExitAction.CloseAndUpdate
                    myPanel.closePanelAndContainer()
                    ' Tells the repository the panel's element changed; this assumes an element
                    ' form.
                    EFCP.eaf_Repository.AdviseElementChange(myPanel.Element.ElementID)
                    myPanel.openNextFormByName(myPanel.EAItem, myNextFormName, myPanel.FG_Panel_ParentType)
                Else
                    xeaLogger.write("Script results false - form data not saved")
                End If
            Catch ex1 As System.InvalidCastException
                xeaLogger.reportException(ex1.ToString)
            Catch ex As Exception
                xeaLogger.reportException("Button handler exception", ex.ToString())
            End Try
        End Sub


#End Region ' Next Form Button Handler
#Region "Add Actor Button handler"

        ''' <summary>
        ''' Carries an actor ID, its name and an element, matching AddActorHandler's parameters.
        ''' </summary>
        Friend Event AddActorEvent(ByVal pTag As Integer, pName As String, pElement As EA.Element)
        ''' <summary>
        ''' The repository construct picker is limited to Actor elements. A positive return is the
        ''' picked element's ID, and zero or less means nothing was picked.
        ''' </summary>
        Private Sub btAddActors_Click()
            Try
                ' Use the repository construct picker
                Dim lQueryString As String = "IncludedTypes=Actor"
                Dim lResult As Integer = eaFormslibrary.EFCP.eaf_Repository.InvokeConstructPicker(lQueryString)
                If lResult > 0 Then
                    ' check to see that the item picked us, infact, an actor
                    Dim lElement As EA.Element
                    lElement = eaFormslibrary.EFCP.eaf_Repository.GetElementByID(lResult)
                    ' The picked item is confirmed as an Actor in the model before it is recorded
                    ' and linked.
                    If xeaObject.xeaElement.isValidElementAndTypeinModel(eaFormslibrary.EFCP.eaf_Repository, lResult, "Actor") Then
                        AddActorHandler(lResult, lElement.Name, DirectCast(myPanel.EAItem.EAItemObject, EA.Element))
                    End If
                    ' Save and reload the current diagram
                    Dim lDiagram As EA.Diagram = eaFormslibrary.EFCP.eaf_Repository.GetCurrentDiagram()
                    ' Whenever something is picked, the current diagram is saved and reloaded, if
                    ' there is one.
                    If Not lDiagram Is Nothing Then
                        eaFormslibrary.EFCP.eaf_Repository.SaveDiagram(lDiagram.DiagramID)
                        eaFormslibrary.EFCP.eaf_Repository.ReloadDiagram(lDiagram.DiagramID)
                    End If
                Else
                    xeaLogger.write("No actor added")
                End If
            Catch ex As Exception
                xeaLogger.reportException("Add Actor Button ", ex.ToString)
            End Try
        End Sub


        ''' <summary>
        ''' Records a picked actor in the parent panel's myListOfActors, keyed by actor ID, and
        ''' makes sure it is linked to the element. The parent must be an FG_Panel.
        ''' </summary>
        Private Sub AddActorHandler(pTag As Integer, pName As String, pElement As EA.Element)
            Try
                Dim lPanel As FG_Panel = DirectCast(Me.Parent, FG_Panel)
                ' An actor already in the list is skipped, with no link check and no refresh.
                If Not lPanel.myListOfActors.ContainsKey(pTag) Then
                    lPanel.myListOfActors.Add(pTag, New ActorItems(pName, CObj(pTag)))
                    If checkLinkfromUseCaseToActor(pElement, pTag) Then
                        RaiseEvent RefreshForm("lvActors")
                    End If
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString)
            End Try
        End Sub


        ''' <summary>
        ''' Looks for an existing connection and creates an Association from the element to the
        ''' actor when there is none. It returns True when a link exists or was made, and False when
        ''' either element is missing or an error occurs.
        ''' </summary>
        Private Function checkLinkfromUseCaseToActor(pElement As EA.Element, pActorID As Integer, Optional pAddFlag As Boolean = True) As Boolean
            Try
                If pElement Is Nothing Then
                    xeaLogger.reportApplicationError("Element null")
                    Return False
                End If
                Dim lElement As EA.Element = EFCP.eaf_Repository.GetElementByID(pActorID)
                If lElement Is Nothing Then
                    xeaLogger.reportApplicationError("Actor Element null")
                    Return False
                End If
                Dim lElementID As Integer = pElement.ElementID
                Dim lConnector As EA.Connector
                ' Any connector type between the two counts. For example, a dependency with
                ' ClientID 42 on actor 7 satisfies element 42 without a new link.
                For Each tConnector As EA.Connector In lElement.Connectors
                    If tConnector.ClientID = lElementID Or tConnector.SupplierID = lElementID Then
                        Return True
                    End If
                Next
                ' The new Association has the element as client and the actor as supplier. Both
                ' are saved with Update, and the element change is then advised to the repository.
                lConnector = pElement.Connectors.AddNew("", "Association")
                lConnector.ClientID = lElementID
                lConnector.SupplierID = pActorID
                lConnector.Update()
                pElement.Update()
                eaFormslibrary.EFCP.eaf_Repository.AdviseElementChange(pElement.ElementID)
                Return True
            Catch ex As Exception
                xeaLogger.reportException("Check link from Use Case to Actor error ", ex.ToString)
                Return False
            End Try
        End Function


#End Region ' Add Actor Button handler

#End Region '  paanel control events and methods

    End Class

End Namespace
