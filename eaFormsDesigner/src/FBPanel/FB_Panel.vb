' A WinForms panel that shows a form definition at design time and lets the user add controls to
' it. RefreshPanel disposes every child and then rebuilds one control for each entry in the
' definition's Controls. It tags each control with a controlTagProperties so it can be matched
' back to its definition, and hands it to MoveResizeControl for drawing and move/resize handling.
' A right click stores the pointer position and builds a fresh context menu. Its Add handlers pass
' a new properties object and a control to addnewControl, which places the control at that
' position, appends its definition to the shared EFCP.eaf_FD and redraws the panel. The shared
' CD.RefreshControlFromCD event redraws one control by ID.
Imports System.Windows.Forms
Imports eaFormslibrary
Imports eaFormslibrary.ControlProperties.CD
Imports eaFormslibrary.I_ControlProperties
Imports eaFormslibrary.ControlProperties.ControlProperties
Imports eaFormslibrary.FormDefinitions
Imports System.Drawing
Imports PririLia
Imports PririLia.xeaLogger
Imports VelriNex.xeaObject
Imports VelriNex.xeaConstants
Imports EA

Namespace FBPanel
Friend Class FB_Panel
    Inherits System.Windows.Forms.Panel



    Enum PanelType
        Form = 1
        Tab = 2
    End Enum

    ''' <summary>
    ''' Last right-click position in panel client coordinates, set in eaForm_MouseDown; the context
    ''' menu opens here and new controls are placed here.
    ''' </summary>
    Private _CurrentX As Integer
    Private _CurrentY As Integer
    ''' <summary>
    ''' Shared by every FB_Panel instance, so the flag set by the most recently constructed panel
    ''' decides whether any panel applies form tooltips.
    ''' </summary>
    Private Shared _tooltip As New ToolTip
    Private Shared _tooltipsRequired As Boolean = False

    ''' <summary>
    ''' Raised by RefreshPanel with the definition's width and height, only when its pUpdateForm
    ''' argument is True.
    ''' </summary>
    Friend Event AdviseSizeChangeToFBForm(ByVal width As Integer, ByVal height As Integer)
    ''' <summary>
    ''' True while RefreshPanel runs; it is reset after the Try block, so it returns to False even
    ''' when the rebuild throws.
    ''' </summary>
    Friend refreshingPanel As Boolean = False


    ''' <summary>
    ''' Context menu captions; the ampersand marks the following letter as the menu access key.
    ''' </summary>
    Private Const smButton As String = "&Button"
    Private Const smCheckBox As String = "&CheckBox"
    Private Const smComboBox As String = "&ComboBox"
    Private Const smLabel As String = "&Label"
    Private Const smLinkLabel As String = "&LinkLabel"
    Private Const smListView As String = "&List View"
    Private Const smRichTextBox As String = "&Rich Text Box"
    Private Const smTextBox As String = "&Text Box"
    Private Const smRelatedElement As String = "&Related Element"
    Private Const smDataGrid As String = "&Data grid (Beta)"
    Private Const smUndoLast As String = "&Undo last"

    ''' <summary>
    ''' Parameterless constructor kept private, so outside code must use the constructor that takes
    ''' the panel type and tooltip flag.
    ''' </summary>
    Private Sub New()
        'dont delete, need for inheritance
    End Sub
    Friend Sub New(ByVal pPanelType As panelType, ByVal pToolTipsRequired As Boolean)

        Try
            Me.DoubleBuffered = True  'stop screen flicker!

            Me.SuspendLayout()
            _tooltipsRequired = pToolTipsRequired
            ' FromArgb(255, colour) forces a fully opaque alpha onto the stored colour;
            ' RefreshPanel and addnewControl use the same conversion.
            Me.BackColor = Color.FromArgb(255, EFCP.eaf_FD.BackColor)
            Me.ForeColor = Color.FromArgb(255, EFCP.eaf_FD.ForeColor)
            Me.Size = New Size(EFCP.eaf_FD.width, EFCP.eaf_FD.Height)
            Me.Font = EFCP.eaf_FD.Font
            Me.Dock = DockStyle.Fill
            ' Resizing the panel is passed to MoveResizeControl.Panel_SizeChanged, which handles
            ' it outside this class.
            AddHandler SizeChanged, AddressOf ControlManager.MoveResizeControl.Panel_SizeChanged

            ' RefreshControlFromCD is a shared event, so it keeps a reference to this panel until
            ' the handler is removed in Dispose.
            AddHandler eaFormslibrary.ControlProperties.CD.RefreshControlFromCD, AddressOf DoRefreshOfControlFromCD

            Me.ResumeLayout(True)

        Catch ex As Exception

            PririLia.xeaLogger.reportException(ex.ToString, "")

        End Try

    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' Unhooks the shared event so that a disposed panel no longer receives refresh
            ' requests or stays referenced by the event.
            RemoveHandler eaFormslibrary.ControlProperties.CD.RefreshControlFromCD, AddressOf DoRefreshOfControlFromCD
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' needed coz CD is shared...
    Sub DoRefreshOfControlFromCD(ByVal pControlID As Integer)

        Try
            ' While MoveResizeControl reports Updating, refresh requests are dropped and no
            ' control is redrawn.
            If ControlManager.MoveResizeControl.Updating Then Exit Sub
            For Each c As Control In Me.Controls
                ' Tag is read late-bound, so each child is expected to carry a
                ' controlTagProperties; RefreshPanel and addnewControl set one on every control
                ' they add. Every child whose ID matches is redrawn, not only the first.
                If c.Tag.controlID = pControlID Then
                    ControlManager.MoveResizeControl.redrawcontrol(c)
                End If
            Next
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try

    End Sub

    ''' <summary>
    ''' Reads the hidden delegate field that Visual Basic generates for the event; the result is
    ''' True only when at least one handler is attached.
    ''' </summary>
    Friend Function CheckAdviseSizeChangeToFBFormEvent() As Boolean
        If AdviseSizeChangeToFBFormEvent Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the whole panel from a form definition. It copies the size, colours, font, tooltip
    ''' and background image, then recreates every control from scratch; pUpdateForm decides whether
    ''' the owner is told about the new size.
    ''' </summary>
    Friend Sub RefreshPanel(ByVal pFD As FormDefinition, ByVal pUpdateForm As Boolean)

        Dim FD As FormDefinition
        Try
            refreshingPanel = True
            Me.SuspendLayout()

            ' A Nothing argument falls back to the shared definition in EFCP.eaf_FD.
            FD = If(pFD Is Nothing, EFCP.eaf_FD, pFD)

            Me.Width = FD.width
            Me.Height = FD.Height
            Me.BackColor = Color.FromArgb(255, FD.BackColor)
            Me.ForeColor = Color.FromArgb(255, FD.ForeColor)
            Me.Font = FD.Font

            If _tooltipsRequired Then

                Dim s As String = FD.Tooltip

                ' An empty tooltip string leaves whatever tooltip text was set on an earlier
                ' refresh in place.
                If Len(s) > 0 Then
                    _tooltip.SetToolTip(Me, s)
                    _tooltip.ShowAlways = True
                End If


            End If


            ' Disposing a child also removes it from Controls, so the loop walks from the last
            ' index down; counting upward would skip every second control.
            For i As Integer = Me.Controls.Count - 1 To 0 Step -1
                Me.Controls(i).Dispose()
            Next
            Me.Controls.Clear() 'clear the screen , remove all controls


            'draw everything again
            For Each CD As I_ControlProperties In FD.Controls

                ' This tag links the on-screen control to its definition; DoRefreshOfControlFromCD
                ' later finds the control through CTP.ControlID.
                Dim CTP As New controlTagProperties
                CTP.isSelected = False
                CTP.ControlID = CD.controlID
                CTP.CD = CD

                Dim c As Control = Nothing

                ' Button, Label, LinkLabel, CheckBox and TextBox get their real WinForms types.
                ' RelatedElement, ListView, ComboBox, RichTextBox and DataGrid are drawn as
                ' Labels. Any other type is only logged, and c stays Nothing, so it is skipped.
                Select Case CD.controltype

                    Case ControlTypes.Button
                        c = New System.Windows.Forms.Button
                        c.SuspendLayout()

                    Case ControlTypes.Label
                        c = New System.Windows.Forms.Label
                        c.SuspendLayout()


                    Case ControlTypes.LinkLabel
                        c = New System.Windows.Forms.LinkLabel
                        c.SuspendLayout()


                    Case ControlTypes.CheckBox
                        c = New System.Windows.Forms.CheckBox
                        c.SuspendLayout()


                    Case ControlTypes.TextBox
                        c = New System.Windows.Forms.TextBox
                        c.SuspendLayout()


                    Case ControlTypes.RelatedElement
                        c = New System.Windows.Forms.Label
                        c.SuspendLayout()


                    Case ControlTypes.ListView
                        c = New System.Windows.Forms.Label
                        c.SuspendLayout()


                    Case ControlTypes.ComboBox
                        c = New System.Windows.Forms.Label
                        c.SuspendLayout()


                    Case ControlTypes.RichTextBox
                        c = New System.Windows.Forms.Label
                        c.SuspendLayout()


                    Case ControlTypes.DataGrid
                        c = New System.Windows.Forms.Label
                        c.SuspendLayout()


                    Case Else

                        xeaLogger.write("unsupported control type " & CD.controltype.ToString, XEALogLevel.MostDetail, "")


                End Select

                If Not c Is Nothing Then

                    c.Tag = CTP
                    ' Order used here and in addnewControl: tag first, then drawcontrol applies
                    ' the definition, then the control is added to the panel, then Init is called
                    ' once the control has a parent.
                    ControlManager.MoveResizeControl.drawcontrol(c, CD)
                    Me.Controls.Add(c)
                    ControlManager.MoveResizeControl.Init(c)
                    Me.ResumeLayout(False)

                End If

            Next

            ' A background image is stretched to the panel's size; without one, any earlier image
            ' is cleared.
            If Not FD.BackImage Is Nothing Then
                Me.BackgroundImage = FD.BackImage
                Me.BackgroundImageLayout = ImageLayout.Stretch

            Else
                Me.BackgroundImage = Nothing
            End If
            ' addnewControl passes False, so adding a control does not resize the owning form; the
            ' Edit and Redraw menu items pass True.
            If pUpdateForm Then ' just coz a new control has been added does not mean you want to update form dimensions
                RaiseEvent AdviseSizeChangeToFBForm(FD.width, FD.Height)
            End If
            ' Keeps the panel behind the other controls of the owning form.
            Me.SendToBack() 'can easily disappear behind fb_form

        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")

        End Try


        refreshingPanel = False
        ' Matches the SuspendLayout at the start of the method and runs even after an exception,
        ' so layout is not left suspended.
        Me.ResumeLayout(False)

    End Sub


    ' prepare the new control for putting onto the form - sub called be eaform submenu sub
    Private Function addnewControl(ByVal pControlProperties As eaFormslibrary.I_ControlProperties, ByVal pControl As Control, ByVal px As Integer, ByVal py As Integer) As eaFormslibrary.I_ControlProperties
        ' used by context menu for right mouse clicks

        Try

            pControlProperties.x = px
            pControlProperties.y = py
            ' The new control is tied to the current form by its sessionID.
            pControlProperties.FormID = eaFormslibrary.EFCP.eaf_FD.sessionID
            ' The ID is one more than the current control count; for example, with three controls
            ' already defined the new control gets ControlID 4.
            pControlProperties.ControlID = eaFormslibrary.EFCP.eaf_FD.Controls.Count + 1

            If pControlProperties Is Nothing Or pControl Is Nothing Then
                Return Nothing
            End If



            ' New controls start with the designer-wide default colours and font from EFCP, not
            ' the form's own colours.
            pControlProperties.BackColor = Color.FromArgb(255, EFCP.ControlBackColor)
            pControlProperties.ForeColor = Color.FromArgb(255, EFCP.ControlForeColor)
            pControlProperties.Font = EFCP.Font


            Dim CTP As New controlTagProperties
            CTP.isSelected = False
            CTP.ControlID = pControlProperties.ControlID
            CTP.CD = pControlProperties


            pControl.Tag = CTP
            ControlManager.MoveResizeControl.drawcontrol(pControl, pControlProperties)
            Me.Controls.Add(pControl)
            ControlManager.MoveResizeControl.Init(pControl)

            If Not pControlProperties Is Nothing Then
                ' The definition is added to the shared form definition, and the RefreshPanel call
                ' below redraws from that list.
                eaFormslibrary.EFCP.eaf_FD.AddControlToFD(pControlProperties)
            End If

            ' False keeps the owning form's size unchanged while the panel is rebuilt with the new
            ' control.
            Me.RefreshPanel(EFCP.eaf_FD, False)

            ' Opens the property grid for the new control so its properties can be edited straight
            ' away.
            frmPropertyGrid.ViewProperties(pControl, True)


            Return pControlProperties

        Catch ex As Exception
            PririLia.xeaLogger.reportException("", ex.ToString)

        End Try

        ' Reached only when the Try block threw; the exception was logged and Nothing is returned.
        Return Nothing

    End Function


    ''' <summary>
    ''' Builds a new context menu on every right click, attaches it to the panel and shows it at the
    ''' stored click position.
    ''' </summary>
    Friend Sub ContextMenus(ByVal sender As Object)

        Try


            ' The context menu for the form and panel
            Dim cmsPanel As New System.Windows.Forms.ContextMenu

            ' Set the context menu of the panel

            If Me.ContextMenu IsNot Nothing Then
                ' The previous right click's menu is disposed before it is replaced, so the menus
                ' do not pile up.
                Me.ContextMenu.Dispose()
            End If
            Me.ContextMenu = cmsPanel


            ' Main menu items on the form
            Dim mnuAdd As New MenuItem("&Add Control...")
            ' Top-level order is Edit Form, Add Control, Redraw Form, with Undo last appended
            ' after them.
            Dim mnuEdit As New MenuItem("&Edit Form")
            cmsPanel.MenuItems.Add(mnuEdit)
            cmsPanel.MenuItems.Add(mnuAdd)
            Dim mnuRedraw As New MenuItem("&Redraw Form")
            cmsPanel.MenuItems.Add(mnuRedraw)

            ' Sub - Add menu subitems for the form and panel
            Dim mnuSubButton As New MenuItem(smButton)
            Dim mnuSubCheckBox As New MenuItem(smCheckBox)
            Dim mnuSubComboBox As New MenuItem(smComboBox)
            Dim mnuSubLabel As New MenuItem(smLabel)
            Dim mnuSubLinkLabel As New MenuItem(smLinkLabel)
            Dim mnuSubListView As New MenuItem(smListView)
            Dim mnuSubRelatedElement As New MenuItem(smRelatedElement)
            Dim mnuSubRichTextBox As New MenuItem(smRichTextBox)
            Dim mnuSubTextBox As New MenuItem(smTextBox)
            Dim mnuSubDataGrid As New MenuItem(smDataGrid)


            ' Add existing menu items to the sub menu
            mnuAdd.MenuItems.Add(mnuSubButton)
            AddHandler mnuSubButton.Click, AddressOf SubMenuAddButton_Click
            mnuAdd.MenuItems.Add(mnuSubCheckBox)
            AddHandler mnuSubCheckBox.Click, AddressOf SubMenuAddCheckBox_Click
            mnuAdd.MenuItems.Add(mnuSubComboBox)
            AddHandler mnuSubComboBox.Click, AddressOf SubMenuAddComboBox_Click
            mnuAdd.MenuItems.Add(mnuSubLabel)
            AddHandler mnuSubLabel.Click, AddressOf SubMenuAddLabel_Click
            mnuAdd.MenuItems.Add(mnuSubLinkLabel)
            AddHandler mnuSubLinkLabel.Click, AddressOf SubMenuAddLinkLabel_Click
            mnuAdd.MenuItems.Add(mnuSubListView)
            AddHandler mnuSubListView.Click, AddressOf SubMenuAddListView_Click
            mnuAdd.MenuItems.Add(mnuSubTextBox)
            AddHandler mnuSubTextBox.Click, AddressOf SubMenuAddTextBox_Click
            mnuAdd.MenuItems.Add(mnuSubRichTextBox)
            AddHandler mnuSubRichTextBox.Click, AddressOf SubMenuAddRichTextBox_Click


            ' Related Element and Data grid are offered only when the form's EA type is
            ' XObjectTypeElement.
            If eaFormslibrary.EFCP.eaf_FD.EAFormType = xeaObjectType.XObjectTypeElement Then

                mnuAdd.MenuItems.Add(mnuSubRelatedElement)
                AddHandler mnuSubRelatedElement.Click, AddressOf SubMenuAddRelatedElement_Click

                mnuAdd.MenuItems.Add(mnuSubDataGrid)
                AddHandler mnuSubDataGrid.Click, AddressOf SubMenuAddDataGrid_Click

            End If


            AddHandler mnuEdit.Click, AddressOf menuItemEdit_Click
            AddHandler mnuRedraw.Click, AddressOf menuRedrawForm_Click

            Dim mnuUndoLast As New MenuItem(smUndoLast)
            cmsPanel.MenuItems.Add(mnuUndoLast)
            ' The Undo item calls MoveResizeControl.undoLast_Click directly, not this class's
            ' undoLast_Click wrapper.
            AddHandler mnuUndoLast.Click, AddressOf eaFormsDesigner.ControlManager.MoveResizeControl.undoLast_Click


            ' The menu opens at the position stored by eaForm_MouseDown, in panel coordinates.
            cmsPanel.Show(Me, New Point(_CurrentX, _CurrentY))

        Catch ex As Exception
            PririLia.xeaLogger.reportException("eaForm ContextMenus- exception", ex.ToString)
        End Try

    End Sub


    Private Sub SubMenuAddDataGrid_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' A data grid is shown as a Label, matching the placeholder RefreshPanel uses for
            ' ControlTypes.DataGrid. The returned properties are not used.
            Dim iControlProperties As eaFormslibrary.I_ControlProperties = addnewControl(New eaFormslibrary.ControlProperties.DataGridViewProperties, New Label, _CurrentX, _CurrentY)
        Catch ex As Exception
            PririLia.xeaLogger.reportException("eaForm submenu Data grid exception", ex.ToString)
        End Try

    End Sub



    'context menu for fb form
    Private Sub SubMenuAddButton_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try
            ' Each Add handler pairs a properties class with the control type RefreshPanel uses
            ' for it and places the control at the last right-click point.
            Dim iControlProperties As eaFormslibrary.I_ControlProperties = addnewControl(New eaFormslibrary.ControlProperties.ButtonProperties, New Button, _CurrentX, _CurrentY)

        Catch ex As Exception

            PririLia.xeaLogger.reportException("eaForm submenu addButton exception", ex.ToString)

        End Try

    End Sub


    Private Sub SubMenuAddCheckBox_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim iControlProperties As eaFormslibrary.I_ControlProperties = addnewControl(New eaFormslibrary.ControlProperties.CheckBoxProperties, New CheckBox, _CurrentX, _CurrentY)

        Catch ex As Exception

            PririLia.xeaLogger.reportException("eaForm submenu add Check Box exception", ex.ToString)

        End Try

    End Sub

    Private Sub SubMenuAddComboBox_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try
            ' A combo box is shown as a Label, as it is when RefreshPanel rebuilds the panel.
            Dim iControlProperties As eaFormslibrary.I_ControlProperties = addnewControl(New eaFormslibrary.ControlProperties.ComboBoxProperties, New Label, _CurrentX, _CurrentY)

        Catch ex As Exception

            PririLia.xeaLogger.reportException("eaForm submenu add Combo Box exception", ex.ToString)

        End Try

    End Sub


    Private Sub SubMenuAddLabel_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim iControlProperties As eaFormslibrary.I_ControlProperties = addnewControl(New eaFormslibrary.ControlProperties.LabelProperties, New Label, _CurrentX, _CurrentY)

        Catch ex As Exception

            PririLia.xeaLogger.reportException("eaForm submenu addLabel exception", ex.ToString)

        End Try

    End Sub


    Private Sub SubMenuAddLinkLabel_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim iControlProperties As eaFormslibrary.I_ControlProperties = addnewControl(New eaFormslibrary.ControlProperties.LinkLabelProperties, New LinkLabel, _CurrentX, _CurrentY)

        Catch ex As Exception

            PririLia.xeaLogger.reportException("eaForm submenu addLabel exception", ex.ToString)

        End Try

    End Sub


    Private Sub SubMenuAddListView_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim menuSender As Object = sender
        Try
            ' A list view is also shown as a Label placeholder.
            Dim iControlProperties As eaFormslibrary.I_ControlProperties = addnewControl(New eaFormslibrary.ControlProperties.ListViewProperties, New Label, _CurrentX, _CurrentY)


        Catch ex As Exception

            PririLia.xeaLogger.reportException("eaForm submenu addListview exception", ex.ToString)

        End Try

    End Sub


    Private Sub SubMenuAddRelatedElement_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try

            ' Related elements are shown as Labels; this item appears only on element forms.
            Dim iControlProperties As eaFormslibrary.I_ControlProperties = addnewControl(New eaFormslibrary.ControlProperties.RelatedElementProperties, New Label, _CurrentX, _CurrentY)

        Catch ex As Exception

            PririLia.xeaLogger.reportException("eaForm submenu add related exception", ex.ToString)

        End Try

    End Sub

    Private Sub SubMenuAddRichTextBox_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try

            ' A rich text box is shown as a Label placeholder, matching RefreshPanel.
            Dim iControlProperties As eaFormslibrary.I_ControlProperties = addnewControl(New eaFormslibrary.ControlProperties.RichTextBoxProperties, New Label, _CurrentX, _CurrentY)

        Catch ex As Exception

            PririLia.xeaLogger.reportException("eaForm submenu add rich text box exception", ex.ToString)

        End Try

    End Sub


    Private Sub SubMenuAddTextBox_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim iControlProperties As eaFormslibrary.I_ControlProperties = addnewControl(New eaFormslibrary.ControlProperties.TextBoxProperties, New TextBox, _CurrentX, _CurrentY)

        Catch ex As Exception

            PririLia.xeaLogger.reportException("eaForm submenu add text box exception", ex.ToString)

        End Try

    End Sub


    Private Sub menuItemEdit_Click(ByVal sender As Object, ByVal e As EventArgs)


        Try

            ' The panel is rebuilt, and the form told its size, only when editFD returns True;
            ' otherwise the failure is only logged.
            If EditFD.editFD() Then
                RefreshPanel(EFCP.eaf_FD, True)
            Else
                PririLia.xeaLogger.write("Edit form definition failed", XEALogLevel.MostDetail, "")
            End If

        Catch ex As Exception

            PririLia.xeaLogger.reportException("eaForm Menu Item Edit from Context Menu- exception", ex.ToString)

        End Try

    End Sub


    Private Sub menuRedrawForm_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try

            ' Redraws from the shared definition and also raises the size event to the owning
            ' form.
            RefreshPanel(EFCP.eaf_FD, True)

        Catch ex As Exception

            PririLia.xeaLogger.reportException("", ex.ToString)

        End Try

    End Sub


    Private Sub undoLast_Click(ByVal sender As Object, ByVal e As EventArgs)


        Try

            ' Passes the click to MoveResizeControl and logs any exception it throws.
            ControlManager.MoveResizeControl.undoLast_Click(sender, e)

        Catch ex As Exception

            PririLia.xeaLogger.reportException("eaForm Menu Item Undo last  exception", ex.ToString)

        End Try


    End Sub


    Private Sub eaForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

        Try
            ' Left clicks do nothing here; only a right click records the position and opens the
            ' menu.
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then

                _CurrentX = e.Location.X
                _CurrentY = e.Location.Y

                If TypeOf (sender) Is FB_Panel Then
                    ContextMenus(sender)
                End If
                ' Brings the panel in front after a right click, since RefreshPanel sends it to
                ' the back.
                Me.BringToFront()

            End If

        Catch ex As Exception
            PririLia.xeaLogger.reportException("eaForm Mouse Down - exception", ex.ToString)
        End Try


    End Sub

End Class


End Namespace
