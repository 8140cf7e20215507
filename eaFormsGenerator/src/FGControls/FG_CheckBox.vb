' A WinForms check box that shows and edits one boolean value of the panel's EA element or
' connector, named by its Datasource string. The constructor copies layout and colours from the
' CheckBoxProperties and calls refreshControl to load the stored state. Checking or unchecking
' either writes the value through UpdateElement when SaveOnChange is set, or, for the
' "element.Locked" data source on an element, locks or unlocks the whole panel and regenerates it.
' The panel's RefreshingPanelFlag, LockedItem and LockOnSavePanel flags are shared state that
' decide whether a change is written at all.
Imports EA
Imports System.Windows.Forms
Imports System.Drawing
Imports VelriNex
Imports VelriNex.xeaObject
Imports PririLia
Imports eaFormslibrary
Imports eaFormsGenerator.FGPanel

Namespace FGControls
    Friend Class FG_CheckBox
        Inherits CheckBox
        Implements I_FG_Control

        Public Property myToolTip As String = ""
        Public Property Selected As Boolean = False
        Public Property myCD As ControlProperties.CheckBoxProperties
        Public Property Name As String = "CheckBox" Implements I_FG_Control.Name

        Friend Sub dispose() Implements I_FG_Control.dispose
            MyBase.Dispose()
        End Sub
        Public Sub New(ByRef pPanel As FG_Panel, _
                       ByVal pCD As ControlProperties.CheckBoxProperties, _
                       ByRef pToolTip As ToolTip)

            Try
                ' Sets both the I_FG_Control Name property declared here and the inherited
                ' Control.Name to the configured name.
                Me.Name = pCD.name
                MyBase.Name = pCD.name
                myPanel = pPanel
                myCD = pCD
                MyBase.Anchor = support.ControlSupport.setAnchorValue(pCD.anchor)
                MyBase.AutoSize = pCD.autosize
                BackColor = System.Drawing.Color.FromArgb(255, pCD.BackColor)
                ' The box is disabled only when the panel's item is locked and it is not bound to
                ' "element.Locked", so the lock box itself stays usable on a locked item and can
                ' unlock it.
                Enabled = Not (myPanel.LockedItem And (Not (myCD.Datasource = "element.Locked")))
                Font = pCD.Font
                ForeColor = System.Drawing.Color.FromArgb(255, pCD.ForeColor)
                Location = New Point(pCD.x, pCD.y)
                Size = ControlSupportFunctions.CheckMinSize(New Size(pCD.width, pCD.height))
                TabIndex = pCD.taborder
                TextAlign = support.ControlSupport.getContentAlign(pCD.TextAlign)
                ' With no DisplayText, the label is the data source string formatted for display.
                Text = If(myCD.DisplayText = "", _
                          xeaTaggedValues.formatTaggedValueToDisplay(myCD.Datasource), myCD.DisplayText)
                pToolTip?.SetToolTip(Me, pCD.tooltip)
                ' Loads the initial Checked state from the stored value; an exception anywhere
                ' above is logged and leaves the control partly configured.
                refreshControl()

            Catch ex As Exception
                xeaLogger.reportException("New Check box exception", ex.ToString)
            End Try

        End Sub
        Private Sub New()
        End Sub


        Private Sub CheckBox_CheckStateChanged(sender As Object, e As EventArgs) Handles Me.CheckStateChanged
            ' Returns at once while the panel is refreshing, so state loaded by refreshControl is
            ' not written back to the item.
            Try
                'read check state
                If myPanel.RefreshingPanelFlag Then Exit Sub
                ' The lock box on an element is handled apart from ordinary values because it
                ' changes whether the whole panel can be edited, not just one field.
                If (myPanel.EAItem.xeaType = xeaObjectType.etElement) And (myCD.Datasource = "element.Locked") Then
                    If Checked Then
                        ' Pending edits are saved before LockedItem and LockOnSavePanel are set,
                        ' because UpdateElement in these controls returns without writing once
                        ' either flag is true.
                        If myCD.SaveOnChange Then myPanel.SavePanelContents()
                        myPanel.Element.Locked = True
                        myPanel.Element.Refresh()
                        eaFormslibrary.EFCP.eaf_Repository.AdviseElementChange(myPanel.Element.ElementID)
                        myPanel.LockOnSavePanel = True
                        myPanel.LockedItem = True
                        ' The flags are set before RegeneratePanelContent so that controls built
                        ' afterwards see the locked state, as the constructors here read
                        ' LockedItem.
                        myPanel.RegeneratePanelContent()
                    Else
                        ' The flags are cleared first so that regenerated controls are editable
                        ' again and UpdateElement is no longer short-circuited.
                        myPanel.LockOnSavePanel = False
                        myPanel.LockedItem = False
                        myPanel.Element.Locked = False
                        myPanel.Element.Update()
                        myPanel.UnlockElementAndSave()   'sets the element in the panel
                        myPanel.RegeneratePanelContent()      'refresh the same content this time it will be possible to edit the controls   
                    End If
                Else
                    ' Other data sources are written only when SaveOnChange is set; otherwise the
                    ' change stays only in the control.
                    If Not myCD.SaveOnChange Then Exit Sub   'do not update the element
                    UpdateElement()   'update the element
                End If

            Catch ex As Exception
                xeaLogger.reportException("FG CheckBox_CheckStateChanged exception", ex.ToString)
            End Try


        End Sub
        Private myPanel As FG_Panel = Nothing

        Public Function UpdateElement() As Boolean Implements I_FG_Control.UpdateElement
            Try
                ' The lock state is written by the CheckStateChanged handler and never through
                ' setValue here, and a locked panel reports success without writing.
                If (myCD.Datasource = "element.Locked") Then Return True
                If myPanel.LockedItem Or myPanel.LockOnSavePanel Then Return True
                ' Passes the boolean Checked to setValue; only on success is the element or
                ' connector fetched again by ID and put back into both the panel and EAItem, so
                ' later getValue calls read the updated copy.
                If myPanel.EAItem.setValue(EFCP.eaf_Repository, myCD.Datasource, Checked, False) Then
                    Select Case myPanel.EAItem.xeaType
                        Case xeaObjectType.etElement
                            myPanel.Element = EFCP.eaf_Repository.GetElementByID(myPanel.Element.ElementID)
                            myPanel.EAItem.EAItemObject = myPanel.Element
                            myPanel.Element.Refresh()
                        Case xeaObjectType.etConnector
                            myPanel.Connector = EFCP.eaf_Repository.GetConnectorByID(myPanel.Connector.ConnectorID)
                            myPanel.EAItem.EAItemObject = myPanel.Connector
                    End Select
                    Return True
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
            ' False means setValue refused the value or an exception was logged.
            Return False
        End Function


        ''' <summary>
        ''' A check box always holds a value, so it never reports a missing mandatory entry and
        ''' ignores assignments.
        ''' </summary>
        Public Property MandatoryNotEntered As Boolean Implements I_FG_Control.MandatoryNotEntered
            Get
                Return False
            End Get
            Set(value As Boolean)
            End Set
        End Property


        Friend Sub refreshControl() Implements I_FG_Control.RefreshControl
            Try
                ' An empty stored value means DefaultState applies; otherwise only the text "true"
                ' in any letter case checks the box, so "True" checks it while "1" or "yes" leave
                ' it unchecked.
                Dim tstring As String = myPanel.EAItem.getValue(eaFormslibrary.EFCP.eaf_Repository, myCD.Datasource)
                If tstring = "" Then
                    Checked = myCD.DefaultState
                Else
                    Dim ttstring As String = myPanel.EAItem.getValue(eaFormslibrary.EFCP.eaf_Repository, myCD.Datasource)
                    Checked = (ttstring.ToLower = "true")
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub
    End Class
End Namespace
