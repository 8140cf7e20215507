Namespace ControlManager
Partial Class MoveResizeControl
    ''' <summary>
    ''' Selects the control and starts a drag: a plain click on an unselected control selects it
    ''' alone, a click on a selected one keeps the selection (so the group can be dragged or
    ''' arranged), and Ctrl+click adds or removes it. Selected controls are drawn red. A right click
    ''' opens the control menu at the click point; a left click within limit pixels of an edge
    ''' starts a resize, elsewhere a move.
    ''' </summary>
    Private Shared Sub MouseDown_StartMovingOrResizing(control As Control, e As MouseEventArgs)
        Try
            mouseX = e.X
            mouseY = e.Y
            ' Controls of an earlier drawing of the panel are no longer on it.
            selectedControls.RemoveAll(Function(c) c.Parent IsNot control.Parent)
            If Windows.Forms.Control.ModifierKeys = Keys.Control AndAlso selectedControls.Contains(control) Then
                selectedControls.Remove(control)
                markSelected(control, False)
                Exit Sub
            End If
            If Windows.Forms.Control.ModifierKeys <> Keys.Control AndAlso Not selectedControls.Contains(control) Then
                For Each c As Control In selectedControls
                    markSelected(c, False)
                Next
                selectedControls.Clear()
            End If
            If Not selectedControls.Contains(control) Then selectedControls.Add(control)
            markSelected(control, True)
            lastSelectedControl = control

            If e.Button = MouseButtons.Right Then
                ContextMenus(control)
            ElseIf e.Button = MouseButtons.Left Then
                UpdateMouseEdgeProperties(control, e.Location)
                _resizing = WorkType <> MoveOrResize.Move AndAlso (MouseIsInLeftEdge OrElse MouseIsInRightEdge OrElse MouseIsInTopEdge OrElse MouseIsInBottomEdge)
                _moving = Not _resizing AndAlso WorkType <> MoveOrResize.Resize
                _cursorStartPoint = e.Location
                _currentControlStartSize = control.Size
                control.Capture = True
            End If
        Catch ex As Exception
            PririLia.xeaLogger.reportException("MRC MouseDown - exception", ex.ToString)
        End Try
    End Sub

    ''' <summary>Same colours as drawcontrol, without moving the control back to its definition.</summary>
    Private Shared Sub markSelected(pControl As Control, pSelected As Boolean)
        pControl.Tag.isSelected = pSelected
        pControl.BackColor = If(pSelected, Color.Red, Color.FromArgb(255, pControl.Tag.cd.BackColor))
    End Sub
End Class
End Namespace
