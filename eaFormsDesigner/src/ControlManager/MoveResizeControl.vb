' Lets the user move, resize, align, space and size designer controls on a panel with the mouse,
' the keyboard and a right-click menu, and keeps each control's Tag.cd property record in step
' with what is on screen. All state is shared. Init hooks a control's mouse and key events, and
' initPanel or Panel_SizeChanged records the panel bounds. The handlers then read
' selectedControls, lastSelectedControl and those bounds. The align, space and size handlers
' snapshot each selected control into LastControls before changing it, so undoLast_Click can put
' the bounds back, and then call save2CD to copy the new bounds into cd. drawcontrol works the
' other way, rebuilding a control's bounds and looks from a cd record.
Option Explicit On
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace ControlManager
Partial Class MoveResizeControl
#Region "Variables"

    ''' <summary>
    ''' Panel corners in the coordinates of the panel's parent, set by initPanel and
    ''' Panel_SizeChanged. LimitX, LimitY, ExceedsX and ExceedsY use only their differences
    ''' (PanelWinX2 - PanelWinX1 and PanelWinY2 - PanelWinY1), so these stay 0 until one of those
    ''' setters runs.
    ''' </summary>
    Private Shared PanelWinX1 As Integer = 0
    Private Shared PanelWinX2 As Integer = 0
    Private Shared PanelWinY1 As Integer = 0
    Private Shared PanelWinY2 As Integer = 0
    ''' <summary>
    ''' Panel size used by the align handlers, which treat 0 to panelWidth and 0 to panelHeight as
    ''' the allowed range of child coordinates. While both are 0, any control wider or taller than
    ''' zero fails checkpointX or checkpointY and stays where it is.
    ''' </summary>
    Private Shared panelWidth As Integer = 0
    Private Shared panelHeight As Integer = 0

    ''' <summary>
    ''' Undo snapshot. Each align, space and size handler clears it and then adds the position and
    ''' size each selected control had before the change, so it only holds the most recent
    ''' operation. Adding the same handle twice throws, and that ends the handler's loop through its
    ''' catch.
    ''' </summary>
    Friend Shared LastControls As New Dictionary(Of Integer, FBControls.ControlInfo) ' keyed by control handle
    ''' <summary>
    ''' Menu captions; in a WinForms menu the ampersand marks the following letter as the access
    ''' key.
    ''' </summary>
    Private Const smButton As String = "&Button"
    Private Const smCheckBox As String = "&CheckBox"
    Private Const smComboBox As String = "&ComboBox"
    Private Const smLabel As String = "&Label"
    Private Const smListView As String = "&List View"
    Private Const smRichTextBox As String = "&Rich Text Box"
    Private Const smTextBox As String = "&Text Box"
    Private Const smRelatedElement As String = "&Related Element"

    Private Const smSpaceEvenlyHorizontally As String = "&Space Horizontally"
    Private Const smSpaceEvenlyVertically As String = "&Space Vertically"
    Private Const smAlignLeft As String = "&Align Left"
    Private Const smAlignRight As String = "&Align Right"
    Private Const smAlignTop As String = "&Align Top"
    Private Const smAlignBottom As String = "&Align Bottom"
    Private Const smAlignCentresVertically As String = "&Align Centres Vertically"
    Private Const smAlignCentresHorizontally As String = "&Align Centres Horizontally"
    Private Const smSizeWidth As String = "&Same width"
    Private Const smSizeHeight As String = "&Same height"
    Private Const smSizeHeightWidth As String = "&Same width & height"
    Private Const smUndoLast As String = "&Undo last"

    ''' <summary>
    ''' The selection that the group operations act on. Only two or more entries bring up the align,
    ''' space and size submenus and the group drag in MouseMove_MoveControl.
    ''' </summary>
    Private Shared selectedControls As New List(Of Control)
    ''' <summary>
    ''' True while a handler here is applying a batch of bounds changes, and reset to False after
    ''' its Try block, so other code can test it to know a change came from these handlers.
    ''' </summary>
    Friend Shared Updating As Boolean = False
    ''' <summary>
    ''' _moving and _resizing pick which branch MouseMove_MoveControl runs;
    ''' MouseUp_StopDragOrResizing clears both.
    ''' </summary>
    Private Shared _moving As Boolean
    ''' <summary>
    ''' Mouse position, in control coordinates, where the current drag or resize started. The move
    ''' branch and the left and top resize branches measure e.X and e.Y against it.
    ''' </summary>
    Private Shared _cursorStartPoint As Point
    ''' <summary>
    ''' Flips on every MouseMove while moving, so only every second event applies a shift.
    ''' </summary>
    Private Shared _moveIsInterNal As Boolean
    Private Shared _resizing As Boolean
    ''' <summary>
    ''' Size when the resize started. Right and bottom edge resizes set the new size to this plus
    ''' the mouse offset.
    ''' </summary>
    Private Shared _currentControlStartSize As Size
    ''' <summary>
    ''' Edge flags are refreshed from the mouse position only while no drag is in progress. They
    ''' then stay fixed for the whole resize and decide which edges follow the mouse.
    ''' </summary>
    Private Shared m_MouseIsInLeftEdge As Boolean
    Private Shared m_MouseIsInRightEdge As Boolean
    Private Shared m_MouseIsInTopEdge As Boolean
    Private Shared m_MouseIsInBottomEdge As Boolean
    ''' <summary>
    ''' Move turns off edge detection and cursor changes; Init sets MoveAndResize.
    ''' </summary>
    Private Shared m_WorkType As MoveOrResize
    Friend Enum MoveOrResize
        Move
        Resize
        MoveAndResize
    End Enum
    ''' <summary>
    ''' Example: with limit 5, a 100-pixel-wide control counts the mouse as on its right edge for X
    ''' from 95 to 105.
    ''' </summary>
    Private Const limit = 5 'pixels from edge to activate edge drag
    ''' <summary>
    ''' Reference control for the align and size commands and for the Info, properties and redraw
    ''' items. It must have Tag.isSelected set, or the align and size commands stop without moving
    ''' anything.
    ''' </summary>
    Friend Shared lastSelectedControl As Control
    ''' <summary>
    ''' Point, in the clicked control's coordinates, at which ContextMenus shows the menu.
    ''' </summary>
    Private Shared mouseX As Integer
    Private Shared mouseY As Integer
    ''' <summary>
    ''' Fallback minimum size returned by getControlMinWidth and getControlMinHeight when the
    ''' control type has no larger minimum.
    ''' </summary>
    Private Const minWidth As Integer = 20
    Private Const minHeight As Integer = 20
    ''' <summary>
    ''' Gap in pixels that LimitX, LimitY, ExceedsX and ExceedsY keep between a control and each
    ''' panel edge.
    ''' </summary>
    Private Const minBoundary As Integer = 5
    Private newWidth As Integer = 20
    Private newHeight As Integer = 20

#End Region
#Region "Properties"
    Friend Shared Property MouseIsInLeftEdge As Boolean
        Get
            Return m_MouseIsInLeftEdge
        End Get
        Set(value As Boolean)
            m_MouseIsInLeftEdge = value
        End Set
    End Property
    Friend Shared Property MouseIsInRightEdge As Boolean
        Get
            Return m_MouseIsInRightEdge
        End Get
        Set(value As Boolean)
            m_MouseIsInRightEdge = value
        End Set
    End Property
    Friend Shared Property MouseIsInTopEdge As Boolean
        Get
            Return m_MouseIsInTopEdge
        End Get
        Set(value As Boolean)
            m_MouseIsInTopEdge = value
        End Set
    End Property
    Friend Shared Property MouseIsInBottomEdge As Boolean
        Get
            Return m_MouseIsInBottomEdge
        End Get
        Set(value As Boolean)
            m_MouseIsInBottomEdge = value
        End Set
    End Property
    Friend Shared Property WorkType As MoveOrResize
        Get
            Return m_WorkType
        End Get
        Set(value As MoveOrResize)
            m_WorkType = value
        End Set
    End Property
#End Region
#Region "Context Menu Setup"
    ''' <summary>
    ''' Builds a fresh context menu for myControl on each call, assigns it, disposes the menu it
    ''' replaces and shows it at mouseX, mouseY. The Info, View properties and Redraw Control items
    ''' are always present. The Align, Space and Size submenus and Undo last are added only when two
    ''' or more controls are selected. Tag is read late-bound, so a Tag without ControlID or
    ''' isSelected raises an exception, which the handlers below log instead of passing on.
    ''' </summary>
    Friend Shared Sub ContextMenus(myControl As Control)
        Try
            'this is the board to the right of palette
            Dim myContextMenu As New ContextMenu()
            ' The new menu is assigned before the old one is disposed, so the control never holds
            ' a disposed menu.
            Dim oldContextMenu As ContextMenu = myControl.ContextMenu
            myControl.ContextMenu = myContextMenu
            If oldContextMenu IsNot Nothing Then oldContextMenu.Dispose()
            Dim myMenuItemInfo As New MenuItem("&Info - controlID = " &
                                               myControl.Tag.ControlID & " is selected " & _
                                               myControl.Tag.isSelected.ToString)
            myContextMenu.MenuItems.Add(myMenuItemInfo)

            Dim myMenuItemEdit As New MenuItem("&View properties")
            myContextMenu.MenuItems.Add(myMenuItemEdit)

            Dim myMenuItemRedraw As New MenuItem("&Redraw Control")
            myContextMenu.MenuItems.Add(myMenuItemRedraw)

            Dim myMenuItemBtn As New MenuItem(smButton)
            Dim myMenuItemCb As New MenuItem(smCheckBox)
            Dim myMenuItemCbo As New MenuItem(smComboBox)
            Dim myMenuItemLbl As New MenuItem(smLabel)
            Dim myMenuItemLv As New MenuItem(smListView)
            Dim myMenuItemRe As New MenuItem(smRelatedElement)
            Dim myMenuItemRt As New MenuItem(smRichTextBox)
            Dim myMenuItemTb As New MenuItem(smTextBox)

            ' Both handlers act on lastSelectedControl, not on myControl, so they rely on it
            ' already pointing at the clicked control.
            AddHandler myMenuItemRedraw.Click, AddressOf menuItemRedraw_Click
            AddHandler myMenuItemEdit.Click, AddressOf menuItemProperties_Click

            'add Align, size and space controls
            If selectedControls.Count > 1 Then
                Dim Count = 0
                'add Align, size and space controls
                'With Align & Size
                Dim myMenuItemAlignControls As MenuItem = New MenuItem("&Align controls...")
                Dim myMenuItemSizeControls As MenuItem = New MenuItem("&Size controls...")
                Dim myMenuItemSpaceControls As New MenuItem("&Space controls...")
                ' The submenus are added to the main menu in the order Align, Space, Size,
                ' followed by Undo last.
                myContextMenu.MenuItems.Add(myMenuItemAlignControls)
                myContextMenu.MenuItems.Add(myMenuItemSpaceControls)
                myContextMenu.MenuItems.Add(myMenuItemSizeControls)
                Dim menuItemUndoLast As New MenuItem(smUndoLast)
                myContextMenu.MenuItems.Add(menuItemUndoLast)
                'align
                Dim menuItemAlignLeft As New MenuItem(smAlignLeft)
                Dim menuItemAlignRight As New MenuItem(smAlignRight)
                Dim menuItemAlignTop As New MenuItem(smAlignTop)
                Dim menuItemAlignBottom As New MenuItem(smAlignBottom)
                Dim menuItemAlignCentresVertically As New MenuItem(smAlignCentresVertically)
                Dim menuItemAlignCentresHorizontally As New MenuItem(smAlignCentresHorizontally)

                'space
                Dim menuItemSpaceHorizontally As New MenuItem(smSpaceEvenlyHorizontally)
                Dim menuItemSpaceVertically As New MenuItem(smSpaceEvenlyVertically)

                ' Attaching items to a parent item makes that parent open a cascade instead of
                ' firing its own click.
                myMenuItemAlignControls.MenuItems.Add(menuItemAlignLeft)
                myMenuItemAlignControls.MenuItems.Add(menuItemAlignRight)
                myMenuItemAlignControls.MenuItems.Add(menuItemAlignTop)
                myMenuItemAlignControls.MenuItems.Add(menuItemAlignBottom)
                myMenuItemAlignControls.MenuItems.Add(menuItemAlignCentresVertically)
                myMenuItemAlignControls.MenuItems.Add(menuItemAlignCentresHorizontally)

                myMenuItemSpaceControls.MenuItems.Add(menuItemSpaceHorizontally)
                myMenuItemSpaceControls.MenuItems.Add(menuItemSpaceVertically)
                'size
                Dim menuItemSameWidth As New MenuItem(smSizeWidth)
                Dim menuItemSameHeight As New MenuItem(smSizeHeight)
                Dim menuItemSameHeightWidth As New MenuItem(smSizeHeightWidth)
                myMenuItemSizeControls.MenuItems.Add(menuItemSameWidth)
                myMenuItemSizeControls.MenuItems.Add(menuItemSameHeight)
                myMenuItemSizeControls.MenuItems.Add(menuItemSameHeightWidth)

                'handlers align
                AddHandler menuItemUndoLast.Click, AddressOf undoLast_Click
                AddHandler menuItemAlignLeft.Click, AddressOf AlignLeft_Click
                AddHandler menuItemAlignRight.Click, AddressOf AlignRight_Click
                AddHandler menuItemAlignTop.Click, AddressOf AlignTop_Click
                AddHandler menuItemAlignBottom.Click, AddressOf AlignBottom_Click
                AddHandler menuItemAlignCentresVertically.Click, AddressOf AlignCentresVertically_Click
                AddHandler menuItemAlignCentresHorizontally.Click, AddressOf AlignCentresHorizontally_Click

                'handlers space
                AddHandler menuItemSpaceHorizontally.Click, AddressOf SpaceHorizontally_Click
                AddHandler menuItemSpaceVertically.Click, AddressOf SpaceVertically_Click

                'handlers size
                AddHandler menuItemSameWidth.Click, AddressOf SameWidth_Click
                AddHandler menuItemSameHeight.Click, AddressOf SameHeight_Click
                AddHandler menuItemSameHeightWidth.Click, AddressOf SameHeightWidth_Click

            End If

            ' Show takes a point relative to myControl, so the menu appears where mouseX and
            ' mouseY place it on that control.
            myContextMenu.Show(myControl, New Point(mouseX, mouseY))

        Catch ex1 As InvalidCastException

            ' A cast failure is logged with its full text as the message.
            pririLia.xeaLogger.reportException(ex1.ToString, "")
        Catch ex As Exception

            pririLia.xeaLogger.reportException("RMC ContextMenus- exception", ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Opens the property grid for lastSelectedControl only when it has a Tag with a non-null cd. A
    ''' null lastSelectedControl throws on the Tag access, and the handler logs it.
    ''' </summary>
    Private Shared Sub menuItemProperties_Click(sender As Object, e As EventArgs)
        'launch the property editor class
        Try
            Dim myControl As Control = lastSelectedControl
            If Not myControl.Tag Is Nothing Then
                If Not myControl.Tag.cd Is Nothing Then
                    frmPropertyGrid.ViewProperties(myControl, True) 'give it focus
                End If
            End If
        Catch ex As Exception
            pririLia.xeaLogger.reportException("RMC menuItemEdit_Click - exception", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Redraws lastSelectedControl from its Tag.cd through redrawcontrol, so any bounds not yet
    ''' saved to cd are replaced by the stored ones.
    ''' </summary>
    Private Shared Sub menuItemRedraw_Click(sender As Object, e As EventArgs)
        'redraw the control from the current information in tag.cd
        Try
            Dim myControl As Control = lastSelectedControl
            redrawcontrol(myControl)
        Catch ex As Exception
            pririLia.xeaLogger.reportException("", ex.ToString)
        End Try
    End Sub
#End Region
#Region "Form Edit Support Functions"


    ''' <summary>
    ''' Moves each selected control so its left edge matches the reference control's X, clamped to
    ''' 0. Each control is snapshotted into LastControls first, even if it then fails the range
    ''' check and stays put. A control moves only when both its new left and right edges lie in 0 to
    ''' panelWidth. Example: with panelWidth 400, leftAlign 350 and a control 80 wide, the right
    ''' edge would be 430, so that control is skipped.
    ''' </summary>
    Private Shared Sub AlignLeft_Click(sender As Object, e As EventArgs)
        'align selected controls vertically to LeftAlign with last selectedControl
        'ignore contextmenu control
        Try
            Dim leftAlign As Integer = 0
            LastControls.Clear()
            Dim lastControl As Control = lastSelectedControl
            ' LastControls has already been cleared here, so after this early exit undo has
            ' nothing to restore.
            If lastControl.Tag.isSelected Then
                leftAlign = lastControl.Location.X
                If leftAlign < 0 Then leftAlign = 0
            Else
                Exit Sub
            End If

            Dim myControl As Control
            For Each myControl In selectedControls
                ' The snapshot goes in before the range check, so undo restores every selected
                ' control, whether it moved or not.
                LastControls.Add(myControl.Handle, New FBControls.ControlInfo(myControl.Handle, myControl.Location.X, myControl.Location.Y, myControl.Height, myControl.Width)) 'save position and size for undo feature
                ' And evaluates both checks even when the first one fails, so an out-of-range
                ' control can log twice.
                If checkpointX(leftAlign, 0, panelWidth) And _
                    checkpointX(leftAlign + myControl.Width, 0, panelWidth) Then
                    myControl.Location = New Point(leftAlign, myControl.Location.Y)
                    ' Copies the new location into cd so redraws and the property grid keep it.
                    save2CD(myControl)
                End If
            Next
        Catch ex1 As InvalidCastException
            pririLia.xeaLogger.reportException(ex1.ToString, "")
        Catch ex As Exception
            pririLia.xeaLogger.reportException("RMC FormEditFunctions - Left Align exception ", ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Works like AlignLeft_Click on right edges. The target is the reference control's X plus its
    ''' width, capped at panelWidth, and each control's new X is that target minus its own width.
    ''' Example: a reference at X 100 with width 60 gives 160, so a control 40 wide moves to X 120.
    ''' </summary>
    Private Shared Sub AlignRight_Click(sender As Object, e As EventArgs)
        'align selected controls vertically to RightAlign with last selectedControl
        'ignore contextmenu control
        Try
            Dim rightAlign As Integer = 0
            LastControls.Clear()
            Dim lastControl As Control = lastSelectedControl
            If lastControl.Tag.isSelected Then
                rightAlign = lastControl.Location.X + lastControl.Width
                ' Capping the target at panelWidth keeps a reference control that overhangs the
                ' panel from carrying the others past the edge.
                If rightAlign > panelWidth Then rightAlign = panelWidth
            Else
                Exit Sub
            End If

            Dim myControl As Control
            For Each myControl In selectedControls
                LastControls.Add(myControl.Handle, New FBControls.ControlInfo(myControl.Handle, myControl.Location.X, myControl.Location.Y, myControl.Height, myControl.Width)) 'save position and size for undo feature
                If checkpointX(rightAlign - myControl.Width, 0, panelWidth) And _
                    checkpointX(rightAlign, 0, panelWidth) Then
                    myControl.Location = New Point(rightAlign - myControl.Width, myControl.Location.Y)
                    save2CD(myControl)
                End If
            Next

        Catch ex As Exception
            pririLia.xeaLogger.reportException("RMC FormEditFunctions - Right Align exception ", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Aligns top edges to the reference control's Y. Unlike the left and right handlers, the
    ''' target is not clamped, so a negative Y makes checkpointY reject every control.
    ''' </summary>
    Private Shared Sub AlignTop_Click(sender As Object, e As EventArgs)
        'align selected controls horizontally to Topalign with last selectedControl
        'ignore contextmenu control
        Try
            LastControls.Clear()
            Dim topAlign As Integer = 0
            Dim lastControl As Control = lastSelectedControl
            If lastControl.Tag.isSelected Then
                topAlign = lastControl.Location.Y
            Else
                Exit Sub
            End If

            ' Updating is set only after the early exit and is reset after the Try, so it is also
            ' cleared when an exception is caught.
            Updating = True
            Dim myControl As Control
            For Each myControl In selectedControls
                LastControls.Add(myControl.Handle, New FBControls.ControlInfo(myControl.Handle, myControl.Location.X, myControl.Location.Y, myControl.Height, myControl.Width)) 'save position and size for undo feature
                If checkpointY(topAlign, 0, panelHeight) And _
                    checkpointY(topAlign + myControl.Height, 0, panelHeight) Then
                    myControl.Location = New Point(myControl.Location.X, topAlign)
                    save2CD(myControl)

                End If
            Next
        Catch ex As Exception
            pririLia.xeaLogger.reportException("RMC FormEditFunctions - Align top exception ", ex.ToString)
        End Try
        Updating = False
    End Sub
    ''' <summary>
    ''' Aligns bottom edges to the reference control's bottom; each control's new Y is the target
    ''' minus its own height.
    ''' </summary>
    Private Shared Sub AlignBottom_Click(sender As Object, e As EventArgs)
        'align selected controls horizontally to BottomAlign with last selectedControl
        'ignore contextmenu control
        Try
            LastControls.Clear()
            Dim bottomAlign As Integer = 0
            Dim lastControl As Control = lastSelectedControl
            If lastControl.Tag.isSelected Then
                bottomAlign = lastControl.Location.Y + lastControl.Height
                ' The bottom reference is capped at panelHeight, and each control is checked
                ' against 0 to panelHeight.
                If bottomAlign > panelHeight Then bottomAlign = panelHeight
            Else
                Exit Sub
            End If

            Updating = True
            Dim myControl As Control
            For Each myControl In selectedControls
                LastControls.Add(myControl.Handle, New FBControls.ControlInfo(myControl.Handle, myControl.Location.X, myControl.Location.Y, myControl.Height, myControl.Width)) 'save position and size for undo feature
                If checkpointY(bottomAlign - myControl.Height, 0, panelHeight) And _
                    checkpointY(bottomAlign, 0, panelHeight) Then
                    myControl.Location = New Point(myControl.Location.X, bottomAlign - myControl.Height)
                    save2CD(myControl)

                End If
            Next
        Catch ex As Exception
            pririLia.xeaLogger.reportException("RMC FormEditFunctions - Align bottom exception ", ex.ToString)
        End Try
        Updating = False
    End Sub
    ''' <summary>
    ''' Lines up horizontal centres (a shared vertical axis) with the reference control. Width / 2
    ''' is floating-point division, and the sum is converted to Integer with round-half-to-even.
    ''' Example: X 100 and width 45 give 122.5, stored as 122, so a control 30 wide moves to 122 -
    ''' 15 = 107.
    ''' </summary>
    Private Shared Sub AlignCentresVertically_Click(sender As Object, e As EventArgs)
        'align selected controls vertically with centres with last selectedControl
        'ignore contextmenu control
        Try
            Dim centreAlign As Integer = 0
            LastControls.Clear()
            Dim lastControl As Control = lastSelectedControl
            If lastControl.Tag.isSelected Then
                centreAlign = lastControl.Location.X + lastControl.Width / 2
            Else
                Exit Sub
            End If

            Updating = True
            Dim myControl As Control
            For Each myControl In selectedControls
                LastControls.Add(myControl.Handle, New FBControls.ControlInfo(myControl.Handle, myControl.Location.X, myControl.Location.Y, myControl.Height, myControl.Width)) 'save position and size for undo feature
                ' Both checks receive Double expressions, which are rounded to Integer on the call
                ' the same way as the target.
                If checkpointX(centreAlign - myControl.Width / 2, 0, panelWidth) And _
                    checkpointX(centreAlign + myControl.Width / 2, 0, panelWidth) Then
                    myControl.Location = New Point(centreAlign - myControl.Width / 2, myControl.Location.Y)
                    save2CD(myControl)

                End If
            Next
        Catch ex As Exception
            pririLia.xeaLogger.reportException("RMC FormEditFunctions - Align centres vertically exception ", ex.ToString)
        End Try
        Updating = False
    End Sub
    ''' <summary>
    ''' Lines up vertical centres (a shared horizontal axis) using the reference control's Y plus
    ''' half its height, rounded as in AlignCentresVertically_Click. Example: Y 50 and height 25
    ''' give 62.5, stored as 62.
    ''' </summary>
    Private Shared Sub AlignCentresHorizontally_Click(sender As Object, e As EventArgs)
        'align selected controls horizontally with centres with last selectedControl
        'ignore contextmenu control
        Try
            Dim centreAlign As Integer = 0
            LastControls.Clear()
            Dim lastControl As Control = lastSelectedControl
            If lastControl.Tag.isSelected Then
                centreAlign = lastControl.Location.Y + lastControl.Height / 2
            Else
                Exit Sub
            End If

            Updating = True
            Dim myControl As Control
            For Each myControl In selectedControls
                LastControls.Add(myControl.Handle, New FBControls.ControlInfo(myControl.Handle, myControl.Location.X, myControl.Location.Y, myControl.Height, myControl.Width)) 'save position and size for undo feature
                If checkpointY(centreAlign - myControl.Height / 2, 0, panelHeight) And _
                    checkpointY(centreAlign + myControl.Height / 2, 0, panelHeight) Then
                    myControl.Location = New Point(myControl.Location.X, centreAlign - myControl.Height / 2)
                    save2CD(myControl)
                End If
            Next
        Catch ex As Exception
            pririLia.xeaLogger.reportException("RMC FormEditFunctions - Align centres horizontally exception ", ex.ToString)
        End Try
        Updating = False
    End Sub
    ''' <summary>
    ''' Spreads the selected controls so the gaps between them are equal, keeping the leftmost
    ''' control and the right edge of the rightmost one. Controls are first insertion-sorted by X
    ''' into selectList, and equal X values keep selection order. Example: X 10 w 50, X 100 w 30 and
    ''' X 200 w 40 span 240 - 10 = 230 with widths totalling 120, so the gap is (230 - 120) / 2 =
    ''' 55. The second control goes to 115 and the third to 115 + 30 + 55 = 200. No range check is
    ''' made here.
    ''' </summary>
    Private Shared Sub SpaceHorizontally_Click(sender As Object, e As EventArgs)
        'space selected controls horizontally 
        'ignore contextmenu control
        '1. sort the controls based on location.x parameter
        '2. find the total width of the controls
        'calculate totalspace(tL.w-bR.w-TotalWidth)
        'move the selected control
        Try
            Dim selectList As New ArrayList
            ' bR ends up as the leftmost X and tL as the rightmost right edge once the list is
            ' sorted.
            Dim bR As Integer = 9999

            Dim tL As Integer = 0 'bottom right location.x of selected controls
            Dim firstControl As Boolean = True ' we are moving the first control
            Dim inserted As Boolean = False ' we have inserted this control
            LastControls.Clear()
            For Each myControl In selectedControls
                If firstControl Then
                    selectList.Add(myControl) 'first time in we simply add the first control
                    firstControl = False
                    LastControls.Add(myControl.Handle, New FBControls.ControlInfo(myControl.Handle, myControl.Location.X, myControl.Location.Y, myControl.Height, myControl.Width)) 'save position and size for undo feature
                Else
                    inserted = False

                    '2nd time in for each control we insert anything to the left of the first or we add it to the list in second place
                    LastControls.Add(myControl.Handle, New FBControls.ControlInfo(myControl.Handle, myControl.Location.X, myControl.Location.Y, myControl.Height, myControl.Width)) 'save position and size for undo feature
                    ' Inserts before the first entry with a larger X; Exit For keeps the control
                    ' to a single insertion.
                    For inser = 0 To selectList.Count - 1
                        If myControl.location.X < selectList(inser).location.x Then
                            selectList.Insert(inser, myControl)
                            inserted = True
                            Exit For
                        End If
                    Next
                    If Not inserted Then
                        selectList.Add(myControl)
                    End If
                End If
            Next

            ' These bounds are read before any control moves, so the outer extent of the group
            ' stays fixed.
            bR = selectList(0).location.x
            tL = selectList(selectList.Count - 1).location.x + selectList(selectList.Count - 1).width
            Dim count As Integer = selectList.Count
            Dim totalWidth As Integer = 0
            Dim myInt
            For Each myInt In selectList
                totalWidth += myInt.width
            Next

            ' Double division rounded to Integer. When the widths add up to more than the span,
            ' the result is negative, the gap becomes 0, and each control is placed directly
            ' against the previous one.
            Dim increment As Integer = (tL - bR - totalWidth) / (count - 1)
            If increment < 0 Then increment = 0
            ' The first sorted control never moves; placement starts from its right edge.
            Dim newX As Integer = selectList(0).location.x + selectList(0).width + increment

            Updating = True
            For i = 1 To count - 1
                Dim myC As Control = selectList.Item(i)
                myC.Location = New Point(newX, myC.Location.Y)
                save2CD(myC)

                ' newX is taken from control i just after it moved, so each gap is measured from
                ' the placed position.
                newX = selectList(i).location.x + selectList(i).width + increment
            Next
        Catch ex As Exception
            pririLia.xeaLogger.reportException("", ex.ToString)
        End Try
        Updating = False
    End Sub
    ''' <summary>
    ''' Vertical counterpart of SpaceHorizontally_Click. It sorts by Y, keeps the top control and
    ''' the bottom edge of the lowest one, and makes the vertical gaps equal. Example: Y 0 h 20, Y
    ''' 50 h 20 and Y 200 h 40 give (240 - 0 - 80) / 2 = 80, so the middle control goes to 100 and
    ''' the last stays at 200.
    ''' </summary>
    Private Shared Sub SpaceVertically_Click(sender As Object, e As EventArgs)
        'space selected controls vertically 
        'ignore contextmenu control
        Try
            Dim selectList As New ArrayList
            Dim br As Integer = 9999 'location.y of selected controls
            Dim bl As Integer = 0 'location.y y  of selected controls
            Dim firstControl As Boolean = True ' we are moving the first control
            Dim inserted As Boolean = False ' we have inserted this control
            LastControls.Clear()
            For Each myControl In selectedControls
                If firstControl Then
                    selectList.Add(myControl) 'first time in we simply add the first control
                    firstControl = False
                    LastControls.Add(myControl.Handle, New FBControls.ControlInfo(myControl.Handle, myControl.Location.X, myControl.Location.Y, myControl.Height, myControl.Width)) 'save position and size for undo feature
                Else
                    inserted = False
                    '2nd time in for each control we insert anything to the left of the first or we add it to the list in second place
                    LastControls.Add(myControl.Handle, New FBControls.ControlInfo(myControl.Handle, myControl.Location.X, myControl.Location.Y, myControl.Height, myControl.Width)) 'save position and size for undo feature
                    For inser = 0 To selectList.Count - 1
                        If myControl.location.y < selectList(inser).location.y Then
                            selectList.Insert(inser, myControl)
                            inserted = True
                            Exit For
                        End If
                    Next
                    If Not inserted Then
                        selectList.Add(myControl)
                    End If
                End If
            Next

            br = selectList(0).location.y
            bl = selectList(selectList.Count - 1).location.y + selectList(selectList.Count - 1).height
            Dim count As Integer = selectList.Count
            Dim totalHeight As Integer = 0
            Dim myInt
            For Each myInt In selectList
                totalHeight += myInt.height
            Next

            Dim increment As Integer = (bl - br - totalHeight) / (count - 1)
            If increment < 0 Then increment = 0
            Dim newY As Integer = selectList(0).location.y + selectList(0).height + increment

            Updating = True
            For i = 1 To count - 1
                Dim myC As Control = selectList.Item(i)
                myC.Location = New Point(myC.Location.X, newY)
                save2CD(myC)

                newY = selectList(i).location.y + selectList(i).height + increment
            Next
        Catch ex As Exception
            pririLia.xeaLogger.reportException("", ex.ToString)
        End Try
        Updating = False
    End Sub
    ''' <summary>
    ''' Sets each selected control's width to the reference width, raising the result to that
    ''' control's own minimum. Example: with a reference 80 wide, a ListView is raised to its 150
    ''' minimum while a Button gets 80.
    ''' </summary>
    Private Shared Sub SameWidth_Click(sender As Object, e As EventArgs)
        'give selected controls the same width
        'ignore contextmenu control
        Try
            Dim iWidth As Integer = 0
            LastControls.Clear()
            Dim lastControl As Control = lastSelectedControl
            If lastControl.Tag.isSelected Then
                iWidth = getControlWidth(lastControl, lastControl.Width) 'if too small set to min
            Else
                Exit Sub
            End If

            Updating = True
            Dim myControl As Control
            For Each myControl In selectedControls
                LastControls.Add(myControl.Handle, New FBControls.ControlInfo(myControl.Handle, myControl.Location.X, myControl.Location.Y, myControl.Height, myControl.Width)) 'save position and size for undo feature
                myControl.Width = getControlWidth(myControl, iWidth)
                save2CD(myControl)
            Next
        Catch ex As Exception
            pririLia.xeaLogger.reportException("RMC FormEditFunctions - Set same width exception ", ex.ToString)
        End Try
        Updating = False
    End Sub
    ''' <summary>
    ''' Same pattern as SameWidth_Click on heights, so a RelatedElement stays at least 60 high and a
    ''' Grid or ListView at least 100.
    ''' </summary>
    Private Shared Sub SameHeight_Click(sender As Object, e As EventArgs)
        'give selected controls the same height
        'ignore contextmenu control
        Try
            Dim iHeight As Integer = 0
            LastControls.Clear()
            Dim lastControl As Control = lastSelectedControl
            If lastControl.Tag.isSelected Then
                iHeight = getControlHeight(lastControl, lastControl.Height) 'if too small set to min
            Else
                Exit Sub
            End If

            Updating = True
            Dim myControl As Control
            For Each myControl In selectedControls
                LastControls.Add(myControl.Handle, New FBControls.ControlInfo(myControl.Handle, myControl.Location.X, myControl.Location.Y, myControl.Height, myControl.Width)) 'save position and size for undo feature
                myControl.Height = getControlHeight(myControl, iHeight)
                save2CD(myControl)
            Next
        Catch ex As Exception
            pririLia.xeaLogger.reportException("RMC FormEditFunctions - Set same height exception ", ex.ToString)
        End Try
        Updating = False
    End Sub
    ''' <summary>
    ''' The reference size is first raised to the reference control's own minimums, then each
    ''' control gets that size raised to its own minimums. Height is set before width.
    ''' </summary>
    Private Shared Sub SameHeightWidth_Click(sender As Object, e As EventArgs)
        'give selected controls the same width and height
        'ignore contextmenu control
        Try
            Dim iHeight As Integer = 0
            Dim iWidth As Integer = 0
            LastControls.Clear()
            Dim lastControl As Control = lastSelectedControl
            If lastControl.Tag.isSelected Then
                iHeight = getControlHeight(lastControl, lastControl.Height) 'if too small set to min
                iWidth = getControlWidth(lastControl, lastControl.Width) 'if too small set to min
            Else
                Exit Sub
            End If

            Updating = True
            Dim myControl As Control
            For Each myControl In selectedControls
                LastControls.Add(myControl.Handle, New FBControls.ControlInfo(myControl.Handle, myControl.Location.X, myControl.Location.Y, myControl.Height, myControl.Width)) 'save position and size for undo feature
                myControl.Height = getControlHeight(myControl, iHeight)
                myControl.Width = getControlWidth(myControl, iWidth)
                save2CD(myControl)
            Next
        Catch ex As Exception
            pririLia.xeaLogger.reportException("RMC FormEditFunctions - Set same width and height exception ", ex.ToString)
        End Try
        Updating = False
    End Sub
#End Region

    ''' <summary>
    ''' Inclusive range test that logs and returns False when pX is below pX1 or above pX2. For
    ''' example, bounds 0 and 400 with pX 400 return True. If the test itself throws, the caller
    ''' still gets True.
    ''' </summary>
    Private Shared Function checkpointX(pX As Integer, pX1 As Integer, pX2 As Integer) As Boolean
        'pX1 is the left bound and pX2 the right bound

        Try
            If pX < pX1 Or pX > pX2 Then
                pririLia.xeaLogger.reportApplicationError("checkpoint X = " & pX, "")
                Return False
            End If
        Catch ex As Exception
            pririLia.xeaLogger.reportApplicationError("RMC checkpoint X - Align centres horizontally exception ", ex.ToString)
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Vertical twin of checkpointX, with the same inclusive bounds and logging.
    ''' </summary>
    Private Shared Function checkpointY(pY As Integer, pY1 As Integer, pY2 As Integer) As Boolean
        'pY1 is the top bound and pY2 the bottom bound

        Try
            If pY < pY1 Or pY > pY2 Then
                pririLia.xeaLogger.reportApplicationError("checkpoint Y = " & pY, "")
                Return False
            End If
        Catch ex As Exception
            pririLia.xeaLogger.reportApplicationError("RMC checkpoint Y - Align centres horizontally exception ", ex.ToString)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Raises width to the minimum for the control's type and otherwise returns it unchanged; the
    ''' local minWidth hides the class constant inside this function.
    ''' </summary>
    Private Shared Function getControlWidth(sender As Object, width As Integer) As Integer

        Try
            Dim minWidth As Integer = getControlMinWidth(sender)
            width = If(width < minWidth, minWidth, width)
        Catch ex As Exception
            pririLia.xeaLogger.reportException("getControlWidth- exception", ex.ToString)
        End Try
        Return width
    End Function
    ''' <summary>
    ''' Reads Tag.cd late-bound and picks a minimum width by control type: 100 for RelatedElement,
    ''' 150 for Grid or ListView. Any other type, a missing Tag or an exception falls through to the
    ''' 20-pixel class constant.
    ''' </summary>
    Private Shared Function getControlMinWidth(sender As Object) As Integer
        'use control properties to get default sizes Or use
        Try
            Dim myControl As Object = sender
            If Not myControl.tag Is Nothing Then
                Dim cd As eaFormslibrary.I_ControlProperties = myControl.tag.cd
                Select Case cd.controltype
                    Case eaFormslibrary.ControlProperties.ControlProperties.ControlTypes.RelatedElement
                        Return 100
                    Case eaFormslibrary.ControlProperties.ControlProperties.ControlTypes.Grid,
                        eaFormslibrary.ControlProperties.ControlProperties.ControlTypes.ListView
                        Return 150
                End Select

            End If
        Catch ex As Exception
            pririLia.xeaLogger.reportException("getControlMinWidth- exception - sender = " & sender.ToString, ex.ToString)
        End Try
        Return minWidth
    End Function
    ''' <summary>
    ''' Height counterpart of getControlWidth; an exception in the lookup leaves height unchanged.
    ''' </summary>
    Private Shared Function getControlHeight(sender As Object, height As Integer) As Integer
        Try
            Dim minHeight As Integer = getControlMinHeight(sender)
            height = If(height < minHeight, minHeight, height)
        Catch ex As Exception
            pririLia.xeaLogger.reportException("getControlHeight - exception", ex.ToString)
        End Try
        Return height
    End Function
    ''' <summary>
    ''' Minimum height by type is 60 for RelatedElement and 100 for Grid or ListView. Every other
    ''' case falls through to the final return, which gives 20.
    ''' </summary>
    Private Shared Function getControlMinHeight(sender As Object) As Integer
        'use control properties to get default sizes Or use 
        Try
            Dim myControl As Object = sender
            If Not myControl.tag Is Nothing Then
                Dim cd As eaFormslibrary.I_ControlProperties = myControl.tag.cd
                Select Case cd.controltype
                    Case eaFormslibrary.ControlProperties.ControlProperties.ControlTypes.RelatedElement
                        Return 60
                    Case eaFormslibrary.ControlProperties.ControlProperties.ControlTypes.Grid,
                        eaFormslibrary.ControlProperties.ControlProperties.ControlTypes.ListView
                        Return 100
                End Select

            End If
        Catch ex As Exception
            pririLia.xeaLogger.reportException("getControlMinHeight - exception", ex.ToString)
        End Try
        Return minWidth
    End Function

    ''' <summary>
    ''' Copies the control's current location and size into Tag.cd, the record that drawcontrol and
    ''' the property grid read. Does nothing when Tag or Tag.cd is null. Called after each bounds
    ''' change made by the menu handlers and on mouse up.
    ''' </summary>
    Public Shared Sub save2CD(pControl As Control)

        If pControl.Tag Is Nothing Then
        Else
            If Not pControl.Tag.cd Is Nothing Then
                Dim cd As eaFormslibrary.I_ControlProperties = pControl.Tag.cd
                Dim traceText As String = "save2CD " & cd.name & " x = " & cd.x & " y = " & cd.y & " h = " & cd.height & " w = " & cd.width
                ' X and Y are the control's Location, relative to its parent.
                pControl.Tag.cd.x = pControl.Location.X
                pControl.Tag.cd.y = pControl.Location.Y
                pControl.Tag.cd.height = pControl.Height
                pControl.Tag.cd.width = pControl.Width
            End If
        End If
    End Sub
#Region "Button Move"
    ''' <summary>
    ''' The keyboard nudges move or resize each selected control by one pixel, with no range check,
    ''' no LastControls snapshot and no save2CD, so cd keeps the old bounds until a later save.
    ''' </summary>
    Private Shared Sub MoveControlsUp(sender As Object, e As EventArgs)
        'move the selected controls up one pixel
        Try
            For Each myControl In selectedControls
                myControl.Location = New Point(myControl.Location.X, myControl.Location.Y - 1)
            Next
        Catch ex As Exception
            pririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
    Private Shared Sub MoveControlsDown(sender As Object, e As EventArgs)
        'move the selected controls down one pixel
        Try
            For Each myControl In selectedControls
                myControl.Location = New Point(myControl.Location.X, myControl.Location.Y + 1)
            Next
        Catch ex As Exception
            pririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
    Private Shared Sub MoveControlsRight(sender As Object, e As EventArgs)
        'move the selected controls right one pixel
        Try
            For Each myControl In selectedControls
                myControl.Location = New Point(myControl.Location.X + 1, myControl.Location.Y)
            Next
        Catch ex As Exception
            pririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
    Private Shared Sub MoveControlsLeft(sender As Object, e As EventArgs)
        'move the selected controls left one pixel
        Try
            For Each myControl In selectedControls
                myControl.Location = New Point(myControl.Location.X - 1, myControl.Location.Y)
            Next
        Catch ex As Exception
            pririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
    ''' <summary>
    ''' Height changes go through the Height setter, so WinForms can still apply the control's own
    ''' size limits.
    ''' </summary>
    Private Shared Sub IncreaseControlsHeight(sender As Object, e As EventArgs)
        'increase the height of the selected controls by one pixel
        Try
            For Each myControl In selectedControls
                myControl.Height = myControl.Height + 1
            Next
        Catch ex As Exception
            pririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
    ''' <summary>
    ''' getControlMinHeight is not applied here; only the control's own size limits stop the height
    ''' shrinking.
    ''' </summary>
    Private Shared Sub DecreaseControlsHeight(sender As Object, e As EventArgs)
        'decrease the height of the selected controls by one pixel
        Try
            For Each myControl In selectedControls
                myControl.Height = myControl.Height - 1
            Next
        Catch ex As Exception
            pririLia.xeaLogger.reportException(ex.ToString, "")
        End Try

    End Sub
    Private Shared Sub IncreaseControlsWidth(sender As Object, e As EventArgs)
        'increase the width of the selected controls by one pixel
        Try
            For Each myControl In selectedControls
                myControl.Width = myControl.Width + 1
            Next
        Catch ex As Exception
            pririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
    Private Shared Sub DecreaseControlsWidth(sender As Object, e As EventArgs)
        'decrease the width of the selected controls by one pixel
        Try
            For Each myControl In selectedControls
                myControl.Width = myControl.Width - 1
            Next
        Catch ex As Exception
            pririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
#End Region
#Region "Key Down Event"

    ''' <summary>
    ''' Restores the bounds saved in LastControls for each child of lastSelectedControl's parent
    ''' whose handle is a key, so controls in another container are not touched. It exits when there
    ''' is no snapshot or no reference control. Only the controls change; their Tag.cd values are
    ''' not updated here. LastControls is not cleared, so repeating undo restores the same snapshot
    ''' again.
    ''' </summary>
    Friend Shared Sub undoLast_Click(sender As Object, e As EventArgs)
        'undo the last move or align or size
        Try
            If LastControls.Count < 1 Or lastSelectedControl Is Nothing Then Exit Sub
            Dim myParent As Control = lastSelectedControl.Parent

            For Each myC As Control In myParent.Controls
                If LastControls.ContainsKey(myC.Handle) Then 'if the temporary last control storage has the control then restore it
                    Dim ci As FBControls.ControlInfo = LastControls.Item(myC.Handle)
                    myC.Location = New Point(ci.x, ci.y)
                    myC.Width = ci.w
                    myC.Height = ci.h
                End If
            Next
        Catch ex As Exception
            pririLia.xeaLogger.reportException("eaForm Menu Item Undo last  exception", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Shift+U undoes, Shift+arrow moves the selection one pixel, and Ctrl+arrow resizes it. The
    ''' Shift tests use KeyCode plus the Shift flag, so extra modifiers still match. The Ctrl tests
    ''' compare the whole KeyData, so Ctrl+Shift+Up matches only the Shift+Up move. Each If is
    ''' tested on its own.
    ''' </summary>
    Friend Shared Sub KeyDownEvent(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.U And e.Shift Then undoLast_Click(sender, e) ' untidy here not an up event as such
        If e.Shift And e.KeyCode = Keys.Up Then MoveControlsUp(sender, e)
        If e.Shift And e.KeyCode = Keys.Down Then MoveControlsDown(sender, e)
        If e.Shift And e.KeyCode = Keys.Right Then MoveControlsRight(sender, e)
        If e.Shift And e.KeyCode = Keys.Left Then MoveControlsLeft(sender, e)
        ' Keys.Control + Keys.Up adds the modifier bit to the key code, giving the same value as
        ' Keys.Control Or Keys.Up.
        If e.KeyData = (Keys.Control + Keys.Up) Then IncreaseControlsHeight(sender, e)
        If e.KeyData = (Keys.Control + Keys.Down) Then DecreaseControlsHeight(sender, e)
        If e.KeyData = (Keys.Control + Keys.Right) Then IncreaseControlsWidth(sender, e)
        If e.KeyData = (Keys.Control + Keys.Left) Then DecreaseControlsWidth(sender, e)
    End Sub
#End Region
#Region "redraw from CD"
    ''' <summary>
    ''' Does nothing when the control has no Tag; otherwise it passes Tag.cd to drawcontrol.
    ''' </summary>
    Friend Shared Sub redrawcontrol(pControl As Control)
        'resize/relocate from the CD info
        If pControl.Tag Is Nothing Then Exit Sub
        drawcontrol(pControl, pControl.Tag.cd)

    End Sub


    ''' <summary>
    ''' Applies a CD record to a control. Common properties come first: bounds, colour, name,
    ''' autosize, enabled, anchor, tab index, fore colour and font. Per-type properties chosen by
    ''' controltype follow, and several types set bounds and colours again from the typed record.
    ''' ComboBox, ListView, Grid, RelatedElement and RichText are drawn as Labels with placeholder
    ''' text, so the control must be a Label; otherwise the cast throws, the rest is skipped and the
    ''' error is logged.
    ''' </summary>
    Friend Shared Sub drawcontrol(ByRef pControl As Control, pCD As eaFormslibrary.ControlProperties.CD)

        Try
            'this routine is called when redrawing the screenform and when a property has been changed  within the property grid.
            pControl.Location() = New Point(pCD.x, pCD.y)
            pControl.Width = pCD.width
            pControl.Height = pCD.height
            'show the background in red if it is selected
            Dim workbackcolor As System.Drawing.Color = If(pControl.Tag.isSelected, System.Drawing.Color.Red, pCD.BackColor)
            pControl.BackColor = System.Drawing.Color.FromArgb(255, workbackcolor)
            pControl.Name = pCD.name
            pControl.AutoSize = pCD.autosize
            pControl.Enabled = pCD.enabled

            ' Anchor is applied only when the status strip's EnableAnchor switch is on.
            If FBsupport.FB_StatusStrip.EnableAnchor Then pControl.Anchor = eaFormslibrary.support.ControlSupport.setAnchorValue(pCD.anchor)


            pControl.TabIndex = pCD.taborder
            pControl.ForeColor = pCD.ForeColor
            pControl.Font = pCD.Font

            Select Case pCD.controltype
                Case eaFormslibrary.ControlProperties.ControlProperties.ControlTypes.Label
                    Dim myCD As eaFormslibrary.ControlProperties.LabelProperties = pCD
                    Dim myTarget As Label = CType(pControl, Label)
                    ' A bad TextAlign value is logged inside this inner Try, so the border, image
                    ' and text are still set.
                    Try
                        myTarget.TextAlign = eaFormslibrary.support.ControlSupport.getContentAlign(myCD.TextAlign)
                    Catch ex As Exception
                        pririLia.xeaLogger.reportException(ex.ToString, "")
                    End Try
                    myTarget.BorderStyle = eaFormslibrary.support.ControlSupport.getBorderStyleInControl(myCD.BorderStyle)
                    If myCD.BackImage IsNot Nothing Then
                        pControl.BackgroundImage = myCD.BackImage
                        pControl.BackgroundImageLayout = ImageLayout.Stretch
                    End If
                    pControl.Text = myCD.DisplayText
                Case eaFormslibrary.ControlProperties.ControlProperties.ControlTypes.Textbox
                    Dim myCD As eaFormslibrary.ControlProperties.TextBoxProperties = pCD
                    Dim myTarget As TextBox = CType(pControl, TextBox)

                    myTarget.Name = myCD.name
                    myTarget.Size = New Size(myCD.width, myCD.height)
                    myTarget.Location() = New Point(myCD.x, myCD.y)
                    myTarget.AutoSize = myCD.autosize
                    myTarget.Enabled = myCD.Enabled
                    myTarget.TabIndex = myCD.taborder

                    myTarget.BackColor = System.Drawing.Color.FromArgb(255, myCD.BackColor)
                    myTarget.ForeColor = System.Drawing.Color.FromArgb(255, myCD.ForeColor)
                    myTarget.Font = myCD.Font
                    ' Multiline is forced on, which lets a WinForms TextBox take any height
                    ' instead of one fixed by its font.
                    myTarget.Multiline = True
                    myTarget.BorderStyle = eaFormslibrary.support.ControlSupport.getBorderStyleInControl(0)
                    myTarget.TabIndex = myCD.taborder
                    myTarget.TextAlign = eaFormslibrary.support.ControlSupport.getTextAlign(myCD.TextAlign)
                    ' Name ends up as the Datasource value, overriding the cd name set earlier in
                    ' this case.
                    myTarget.Name = myCD.Datasource

                Case eaFormslibrary.ControlProperties.ControlProperties.ControlTypes.Button
                    Dim myCD As eaFormslibrary.ControlProperties.ButtonProperties = pCD
                    Dim myTarget As Button = CType(pControl, Button)


                    ' An empty DisplayText falls back to the cd name, so the button always shows a
                    ' caption.
                    myTarget.Text = If(myCD.DisplayText <> "", myCD.DisplayText, myCD.name)
                    myTarget.TextAlign = eaFormslibrary.support.ControlSupport.getContentAlign(myCD.TextAlign)
                    myTarget.BackColor = System.Drawing.Color.FromArgb(255, myCD.BackColor)
                    myTarget.ForeColor = System.Drawing.Color.FromArgb(255, myCD.ForeColor)
                    myTarget.Font = myCD.Font
                    myTarget.Size = New Size(myCD.width, myCD.height)
                    myTarget.Location() = New Point(myCD.x, myCD.y)
                    myTarget.AutoSize = myCD.autosize
                    myTarget.Enabled = myCD.Enabled
                    myTarget.TabIndex = myCD.taborder
                    If myCD.BackImage IsNot Nothing Then
                        myTarget.BackgroundImage = myCD.BackImage
                        myTarget.BackgroundImageLayout = ImageLayout.Stretch
                    End If

                Case eaFormslibrary.ControlProperties.ControlProperties.ControlTypes.CheckBox
                    Dim myCD As eaFormslibrary.ControlProperties.CheckBoxProperties = pCD
                    Dim myTarget As CheckBox

                    myTarget = CType(pControl, CheckBox)
                    myTarget.Name = myCD.name
                    myTarget.Size = New Size(myCD.width, myCD.height)

                    myTarget.Location() = New Point(myCD.x, myCD.y)
                    myTarget.AutoSize = myCD.autosize
                    myTarget.Enabled = myCD.Enabled
                    myTarget.TabIndex = myCD.taborder
                    myTarget.BackColor = System.Drawing.Color.FromArgb(255, myCD.BackColor)
                    myTarget.ForeColor = System.Drawing.Color.FromArgb(255, myCD.ForeColor)
                    myTarget.Font = myCD.Font

                    'sort out the text DIsplaytext is a hard text value
                    myTarget.text = If(myCD.DisplayText <> "", myCD.DisplayText, VelriNex.xeaObject.xeaTaggedValues.formatTaggedValueToDisplay(myCD.Datasource))
                    myTarget.TextAlign = eaFormslibrary.support.ControlSupport.getContentAlign(myCD.TextAlign)
                Case eaFormslibrary.ControlProperties.ControlProperties.ControlTypes.ComboBox
                    ' The ComboBox placeholder is a Label, and its bounds and colours are set
                    ' again from the untyped pCD.
                    Dim myTarget As Label = CType(pControl, Label)
                    myTarget.Text = "PH:ComboBox"
                    myTarget.Name = pCD.name
                    myTarget.Size = New Size(pCD.width, pCD.height)

                    myTarget.Location() = New Point(pCD.x, pCD.y)
                    myTarget.AutoSize = pCD.autosize
                    myTarget.Enabled = pCD.enabled
                    myTarget.TabIndex = pCD.taborder
                    myTarget.BackColor = System.Drawing.Color.FromArgb(255, pCD.BackColor)
                    myTarget.ForeColor = System.Drawing.Color.FromArgb(255, pCD.ForeColor)
                    myTarget.Font = pCD.Font

                Case eaFormslibrary.ControlProperties.ControlProperties.ControlTypes.LinkLabel
                    Dim myCD As eaFormslibrary.ControlProperties.LinkLabelProperties = pCD
                    Dim myTarget As LinkLabel = CType(pControl, LinkLabel)
                    myTarget.Name = myCD.name
                    myTarget.Size = New Size(myCD.width, myCD.height)
                    myTarget.Location() = New Point(myCD.x, myCD.y)
                    myTarget.AutoSize = myCD.autosize
                    myTarget.Enabled = myCD.Enabled
                    myTarget.TabIndex = myCD.taborder

                    myTarget.BackColor = System.Drawing.Color.FromArgb(255, myCD.BackColor)
                    myTarget.ForeColor = System.Drawing.Color.FromArgb(255, myCD.ForeColor)
                    myTarget.Font = myCD.Font
                    myTarget.TextAlign = eaFormslibrary.support.ControlSupport.getContentAlign(myCD.TextAlign)
                    myTarget.BorderStyle = eaFormslibrary.support.ControlSupport.getBorderStyleInControl(myCD.BorderStyle)
                    ' Removing all link ranges leaves no part of the text active as a link.
                    myTarget.Links.Clear()

                    myTarget.Text = myCD.DisplayText

                ' ListView and Grid leave the Sub right after setting the text. The CType still
                ' runs first and throws if the control is not a Label.
                Case eaFormslibrary.ControlProperties.ControlProperties.ControlTypes.ListView
                    Dim myTarget As Label = CType(pControl, Label)
                    pControl.Text = "PH:ListView " & pCD.name
                    Exit Sub

                Case eaFormslibrary.ControlProperties.ControlProperties.ControlTypes.Grid

                    Dim myTarget As Label = CType(pControl, Label)
                    pControl.Text = "PH:DatagridView "
                    Exit Sub

                Case eaFormslibrary.ControlProperties.ControlProperties.ControlTypes.RelatedElement

                    Dim myTarget As Label = CType(pControl, Label)
                    pControl.Text = "PH:RelatedElement " & pCD.name

                Case eaFormslibrary.ControlProperties.ControlProperties.ControlTypes.RichText
                    Dim myTarget As Label = CType(pControl, Label)
                    pControl.Text = "PH:RichTextBox " & pCD.name

                Case Else
                    ' Unknown types keep the common properties set above and only log a debug
                    ' line.
                    pririLia.xeaLogger.DebugWrite("MRC Redraw unknown control " & pCD.controltype.ToString)
            End Select

        Catch ex As Exception
            pririLia.xeaLogger.reportException("Redraw " & ex.ToString, "")
        End Try

    End Sub
#End Region
    ''' <summary>
    ''' Resets the shared drag state and hooks the control's mouse and key events to the handlers in
    ''' this class. The flags are shared, so calling it for a new control also cancels any drag in
    ''' progress. Calling it twice for one control adds each handler twice.
    ''' </summary>
    Friend Shared Sub Init(control As Control)
        ' called externally from form builder

        _moving = False
        _resizing = False
        _moveIsInterNal = False
        _cursorStartPoint = Point.Empty
        MouseIsInLeftEdge = False
        MouseIsInRightEdge = False
        MouseIsInTopEdge = False
        MouseIsInBottomEdge = False
        ' MoveAndResize enables edge detection in UpdateMouseEdgeProperties and the resize cursors
        ' in UpdateMouseCursor.
        WorkType = MoveOrResize.MoveAndResize

        AddHandler control.MouseDown, AddressOf MouseDown_StartMovingOrResizing
        AddHandler control.MouseUp, AddressOf MouseUp_StopDragOrResizing
        AddHandler control.MouseMove, AddressOf MouseMove_MoveControl
        AddHandler control.KeyDown, AddressOf KeyDownEvent
    End Sub
    ''' <summary>
    ''' Records the panel bounds and derives the size; for example px1 10 and px2 410 give
    ''' panelWidth 400.
    ''' </summary>
    Friend Shared Sub initPanel(px1 As Integer, px2 As Integer, py1 As Integer, py2 As Integer)
        PanelWinX1 = px1
        PanelWinX2 = px2
        PanelWinY1 = py1
        PanelWinY2 = py2
        panelWidth = px2 - px1
        panelHeight = py2 - py1
    End Sub
    ''' <summary>
    ''' Reads the panel's Location and size late-bound from sender, so sender must expose Location,
    ''' width and height. It then recomputes the same fields through initPanel.
    ''' </summary>
    Friend Shared Sub Panel_SizeChanged(sender As Object, e As EventArgs)
        PanelWinX1 = sender.Location.X
        PanelWinY1 = sender.Location.Y
        panelWidth = sender.width
        panelHeight = sender.height
        PanelWinX2 = sender.Location.X + sender.width
        PanelWinY2 = sender.Location.Y + sender.height
        initPanel(PanelWinX1, PanelWinX1 + panelWidth, PanelWinY1, PanelWinY1 + panelHeight)
    End Sub
    ''' <summary>
    ''' Sets each edge flag when the mouse is within limit pixels of that edge, measured in control
    ''' coordinates. Near a corner two flags are set. On a control 10 pixels wide or less, left and
    ''' right can both be set, and UpdateMouseCursor and the resize code then favour the left.
    ''' </summary>
    Private Shared Sub UpdateMouseEdgeProperties(control As Control, mouseLocationInControl As Point)
        If WorkType = MoveOrResize.Move Then Exit Sub

        ' Math.Abs makes each band run limit pixels to either side of the edge line.
        MouseIsInLeftEdge = Math.Abs(mouseLocationInControl.X) <= limit
        MouseIsInRightEdge = Math.Abs(mouseLocationInControl.X - control.Width) <= limit
        MouseIsInTopEdge = Math.Abs(mouseLocationInControl.Y) <= limit
        MouseIsInBottomEdge = Math.Abs(mouseLocationInControl.Y - control.Height) <= limit
    End Sub
    ''' <summary>
    ''' Chooses a cursor from the edge flags, checking left before right and top before bottom.
    ''' Top-left and bottom-right give the diagonal SizeNWSE, the other two corners give SizeNESW,
    ''' and no flag restores the default cursor.
    ''' </summary>
    Private Shared Sub UpdateMouseCursor(control As Control)
        If WorkType = MoveOrResize.Move Then Exit Sub

        If MouseIsInLeftEdge Then
            If MouseIsInTopEdge Then
                control.Cursor = Cursors.SizeNWSE
            ElseIf MouseIsInBottomEdge Then
                control.Cursor = Cursors.SizeNESW
            Else
                control.Cursor = Cursors.SizeWE
            End If
        ElseIf MouseIsInRightEdge Then
            If MouseIsInTopEdge Then
                control.Cursor = Cursors.SizeNESW
            ElseIf MouseIsInBottomEdge Then
                control.Cursor = Cursors.SizeNWSE
            Else
                control.Cursor = Cursors.SizeWE
            End If
        ElseIf MouseIsInTopEdge OrElse MouseIsInBottomEdge Then
            control.Cursor = Cursors.SizeNS
        Else
            control.Cursor = Cursors.Default
        End If
    End Sub


    ''' <summary>
    ''' Runs on each mouse move. When idle, it only refreshes the edge flags and cursor. While
    ''' resizing, left and top edges move the origin and shrink the control by the mouse offset from
    ''' _cursorStartPoint, while right and bottom edges set the size to the start size plus that
    ''' offset. Example: start width 80, with the cursor started at X 78 and now at 98, gives width
    ''' 100. While moving, every second event shifts the control, or all selected controls by the
    ''' same offset.
    ''' </summary>
    Private Shared Sub MouseMove_MoveControl(control As Control, e As MouseEventArgs)
        If Not _resizing AndAlso Not _moving Then
            UpdateMouseEdgeProperties(control, New Point(e.X, e.Y))
            UpdateMouseCursor(control)
        End If

        If _resizing Then
            If MouseIsInLeftEdge Then
                If MouseIsInTopEdge Then
                    ' Subtracting the offset from the size and adding it to the position in the
                    ' same step keeps the opposite edge where it was.
                    control.Width -= e.X - _cursorStartPoint.X
                    control.Left += e.X - _cursorStartPoint.X
                    control.Height -= e.Y - _cursorStartPoint.Y
                    control.Top += e.Y - _cursorStartPoint.Y
                ElseIf MouseIsInBottomEdge Then
                    control.Width -= e.X - _cursorStartPoint.X
                    control.Left += e.X - _cursorStartPoint.X
                    control.Height = e.Y - _cursorStartPoint.Y + _currentControlStartSize.Height
                Else
                    control.Width -= e.X - _cursorStartPoint.X
                    control.Left += e.X - _cursorStartPoint.X
                End If
            ElseIf MouseIsInRightEdge Then
                If MouseIsInTopEdge Then
                    ' The right edge's size comes from the start size plus the full offset, since
                    ' the origin does not move on this side.
                    control.Width = e.X - _cursorStartPoint.X + _currentControlStartSize.Width
                    control.Height -= e.Y - _cursorStartPoint.Y
                    control.Top += e.Y - _cursorStartPoint.Y
                ElseIf MouseIsInBottomEdge Then
                    control.Width = e.X - _cursorStartPoint.X + _currentControlStartSize.Width
                    control.Height = e.Y - _cursorStartPoint.Y + _currentControlStartSize.Height
                Else
                    control.Width = e.X - _cursorStartPoint.X + _currentControlStartSize.Width
                End If
            Else
                If MouseIsInTopEdge Then
                    control.Height -= e.Y - _cursorStartPoint.Y
                    control.Top += e.Y - _cursorStartPoint.Y
                ElseIf MouseIsInBottomEdge Then
                    control.Height = e.Y - _cursorStartPoint.Y + _currentControlStartSize.Height
                Else
                    ' With resizing on but no edge flag set there is nothing to resize, so the
                    ' drag is ended through the mouse-up handler, which also saves the bounds to
                    ' cd.
                    MouseUp_StopDragOrResizing(control, e)
                End If
            End If
        ElseIf _moving Then
            _moveIsInterNal = Not _moveIsInterNal
            If Not _moveIsInterNal Then

                Dim wX As Integer = e.X - _cursorStartPoint.X
                Dim wY As Integer = e.Y - _cursorStartPoint.Y
                ' A single-control move applies the offset directly, with no LimitX or LimitY
                ' clamp.
                If selectedControls.Count <= 1 Then
                    Dim newX As Integer = e.X - _cursorStartPoint.X + control.Left
                    Dim newY As Integer = e.Y - _cursorStartPoint.Y + control.Top
                    control.Location = New Point(newX, newY)
                Else
                    'multiple controls selected use selectedControls
                    '1st- is the moved control contained in the selected controls list?
                    Dim cFound As Boolean = False
                    For Each selected As Control In selectedControls
                        ' Membership is tested by Tag.ControlID, not by reference; dragging an
                        ' unselected control while others are selected does nothing.
                        If control.Tag.ControlID = selected.Tag.ControlID Then
                            cFound = True
                            Exit For
                        End If
                    Next
                    If Not cFound Then Exit Sub ' selected control not contained?

                    For Each selected As Control In selectedControls
                        'all positions need to be checked for compliance
                        Dim X1 As Integer = LimitX(selected.Left + wX, PanelWinX1, PanelWinX2, selected.Width)
                        Dim y1 As Integer = LimitY(selected.Top + wY, PanelWinY1, PanelWinY2, selected.Height)
                        selected.Location = New Point(X1, y1)
                    Next
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Ends any drag or resize, releases mouse capture and resets the cursor. For a control with a
    ''' Tag, it then copies the bounds into cd, refreshes the property grid and writes the type,
    ''' name and bounds to the status strip, with Updating True during that update. A control
    ''' without a Tag gets only the first part.
    ''' </summary>
    Private Shared Sub MouseUp_StopDragOrResizing(control As Control, e As MouseEventArgs)
        _resizing = False
        _moving = False
        control.Capture = False
        UpdateMouseCursor(control)
        If Not control.Tag Is Nothing Then
            ' cd is filled before the property grid is refreshed, so the grid shows the new
            ' bounds.
            Updating = True
            'update the control position location and size in cd 
            control.Tag.cD.x = control.Location.X
            control.Tag.cD.y = control.Location.Y
            control.Tag.cd.height = control.Height
            control.Tag.cd.width = control.Width

            'update the properties grid display
            frmPropertyGrid.ViewProperties(control)
            save2CD(control)
            'display details on statusstrip
            Dim s As String = "Type: eaFormBuilder." & control.Tag.cD.controltype.ToString & ", Name: " & control.Tag.cD.name & "   "
            ' The status strip labels read back from cd, which by now matches the control.
            FBForm.FB_Form.FB_StatusStrip.tsslbC.Text = s
            FBForm.FB_Form.FB_StatusStrip.tsslbX.Text = "X = " & control.Tag.cd.x.ToString
            FBForm.FB_Form.FB_StatusStrip.tsslbY.Text = "Y = " & control.Tag.cd.y.ToString
            FBForm.FB_Form.FB_StatusStrip.tsslbW.Text = "W = " & control.Tag.cd.width.ToString
            FBForm.FB_Form.FB_StatusStrip.tsslbH.Text = "H = " & control.Tag.cd.height.ToString
            Updating = False
        End If

    End Sub

    ''' <summary>
    ''' Clamps a left coordinate so a control of width pW stays minBoundary pixels inside a panel
    ''' whose width is PanelWinX2 - PanelWinX1; pFX1 and pFX2 are not read. Positions are relative
    ''' to the panel, with 0 at its left edge. Example: panel 400, pW 100 and pX 350 give maxX 395,
    ''' and 350 + 100 &gt; 395, so pX becomes 295. On an exception, the value as adjusted so far is
    ''' returned.
    ''' </summary>
    Private Shared Function LimitX(pX As Integer, pFX1 As Integer, pFX2 As Integer, ByRef pW As Integer) As Integer
        'ensures that pX is not too close to the panel
        Try

            Dim w As Integer = PanelWinX2 - PanelWinX1

            If pX < minBoundary Then
                pX = minBoundary
            End If
            ' Width is capped at the panel width less both margins (390 for a 400 panel) so the
            ' later step can fit the control between the margins.
            If pW > w - 2 * minBoundary Then
                pW = w - 2 * minBoundary
            End If

            ' maxX is the rightmost allowed right edge, minBoundary short of the panel width.
            Dim maxX As Integer = w - minBoundary

            If pX + pW > maxX Then
                pX = maxX - pW
                If pX < minBoundary Then
                    pW = maxX - pX - minBoundary
                End If
            End If

        Catch ex As Exception
            pririLia.xeaLogger.reportException("MRC LimitX - exception", ex.ToString)
        End Try
        Return pX

    End Function
    ''' <summary>
    ''' Vertical twin of LimitX, using PanelWinY2 - PanelWinY1 as the height; the Return inside the
    ''' Try and the one after it give the same value.
    ''' </summary>
    Private Shared Function LimitY(pY As Integer, pFY1 As Integer, pFY2 As Integer, ByRef pH As Integer) As Integer
        'ensures that pY is not too close to the panel
        Try
            Dim h As Integer = PanelWinY2 - PanelWinY1

            If pY < minBoundary Then
                pY = minBoundary
            End If

            If pH > h - 2 * minBoundary Then
                pH = h - 2 * minBoundary
            End If

            Dim maxY As Integer = h - minBoundary

            If pY + pH > maxY Then
                pY = maxY - pH
                If pY < minBoundary Then
                    pH = maxY - pY - minBoundary
                End If
            End If
            Return pY
        Catch ex As Exception
            pririLia.xeaLogger.reportException("MRC LimitY - exception", ex.ToString)
        End Try
        Return pY
    End Function

    ''' <summary>
    ''' Reports whether a control at pX with width pW already sits at the panel margin in the
    ''' direction of pDeltaX. Zero or negative deltas test the left margin and positive ones test
    ''' the right. Example: panel 400, pX 300, pW 95 and delta 3 give 395 &gt;= 395, so True. An
    ''' exception also returns True. pFX1 and pFX2 are not read, and pW is not changed.
    ''' </summary>
    Private Shared Function ExceedsX(pX As Integer, pFX1 As Integer, pFX2 As Integer, ByRef pW As Integer, pDeltaX As Integer) As Boolean

        Try
            Dim w As Integer = PanelWinX2 - PanelWinX1

            If pDeltaX <= 0 Then
                'moving left 
                If pX <= minBoundary Then Return True
            Else
                'moving right
                If pX + pW >= w - minBoundary Then Return True
            End If
            Return False

        Catch ex As Exception
            pririLia.xeaLogger.reportException("MRC ExceedsX - exception", ex.ToString)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Vertical twin of ExceedsX; a zero delta is treated as moving up, and an exception returns
    ''' True.
    ''' </summary>
    Private Shared Function ExceedsY(pY As Integer, pFY1 As Integer, pFY2 As Integer, ByRef pH As Integer, pDeltaY As Integer) As Boolean

        Try
            Dim h As Integer = PanelWinY2 - PanelWinY1

            If pDeltaY <= 0 Then
                'moving up
                If pY <= minBoundary Then Return True
            Else
                'moving down
                If pY + pH >= h - minBoundary Then Return True
            End If
            Return False
        Catch ex As Exception
            pririLia.xeaLogger.reportException("MRC ExceedsY - exception", ex.ToString)
        End Try

        Return True
    End Function

End Class
End Namespace
