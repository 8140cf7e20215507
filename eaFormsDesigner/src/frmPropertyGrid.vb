''' <summary>
''' Reuses one shared property-grid window to show the properties of a control's Tag.cd object. A
''' shared _Display flag gates showing: ViewProperties returns early while it is False, and closing
''' or disposing the window clears it. Callers switch it back on through ViewPropetiesVisible or the
''' two-argument ViewProperties. The window is created on demand when missing or disposed, and
''' RefreshProperties acts only on a live instance.
''' </summary>
Friend Class frmPropertyGrid
    Private Shared theForm As frmPropertyGrid = Nothing
    Private Shared _classLocker As Object = New Object()
    ''' <summary>
    ''' Stores the flag even when no window exists, so the next ViewProperties call decides whether
    ''' one is created; an existing window is shown or hidden at once.
    ''' </summary>
    Friend Shared Sub ViewPropetiesVisible(pVisible As Boolean)
        _Display = pVisible
        If theForm Is Nothing OrElse theForm.IsDisposed Then
        Else
            theForm.Visible = pVisible
        End If
    End Sub
    Private Shared _Display As Boolean = False
    Friend Shared Sub ViewProperties(ByRef pControl As Windows.Forms.Control, pDisplay As Boolean)
        _Display = pDisplay
        ViewProperties(pControl)
    End Sub
    Friend Shared Sub ViewProperties(ByRef pControl As Windows.Forms.Control)
        Try

            If Not _Display Then Return

            currentcontrol = pControl

            ' A disposed instance is dropped here so that the creation step below builds a fresh
            ' window.
            If theForm Is Nothing Then
            Else
                If theForm.IsDisposed Then
                    theForm = Nothing
                End If
            End If
            If theForm Is Nothing Then
                ' The check is repeated inside the class lock so that two callers cannot each
                ' create a window; the outer test avoids locking when a window already exists.
                SyncLock _classLocker
                    If theForm Is Nothing Then
                        theForm = New frmPropertyGrid()
                    End If
                End SyncLock
            End If


            ' Tag and its cd member are late-bound; if either is missing nothing is shown,
            ' although the window may already have been created.
            If pControl.Tag Is Nothing Then
            Else
                If pControl.Tag.cd Is Nothing Then
                Else
                    RefreshProperties(CType(pControl.Tag.cd, eaFormslibrary.I_ControlProperties))
                End If
            End If

        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString)

        End Try
    End Sub
    Friend Shared Sub RefreshProperties(pCD As eaFormslibrary.I_ControlProperties)
        If theForm Is Nothing Then
        Else
            If theForm.IsDisposed Then
            Else
                theForm.PropertyGrid1.SelectedObject = pCD
                theForm.PropertyGrid1.Refresh()
                theForm.Text = "Control properties for  - " & pCD.name
                theForm.TopMost = True
                ' Show is modeless, so the designer stays usable while the grid is open.
                theForm.Show()
                theForm.BringToFront()
            End If
        End If
    End Sub
    Private Shared currentcontrol As Windows.Forms.Control
    Private Sub frmControlPropertyGrid_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Each teardown stage clears the flag, so later selections do not reopen the window until
        ' display is requested again.
        _Display = False
    End Sub

    Private Sub frmControlPropertyGrid_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        _Display = False
    End Sub
    Private Sub frmControlPropertyGrid_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        _Display = False
    End Sub

    Private Sub PropertyGrid1_PropertyValueChanged(s As Object, e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropertyGrid1.PropertyValueChanged
        PropertyGrid1.Refresh()
    End Sub
End Class
