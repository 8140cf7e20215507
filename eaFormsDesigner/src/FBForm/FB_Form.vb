Imports eaFormslibrary
Imports eaFormslibrary.EFCP
Imports System.Windows.Forms
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace FBForm
Partial Class FB_Form

    Const SplitterThickness As Integer = 1
    Const initialWidth As Integer = 500
    Const initialHeight As Integer = 500

    Private Shared _classLocker As New Object()
    Private Shared theForm As FB_Form = Nothing
    Private loadingflag As Boolean = False

    ''' <summary>
    ''' Forwards to the base Size, so reading or writing it behaves like Form.Size and raises
    ''' SizeChanged.
    ''' </summary>
    Public Shadows Property size As Drawing.Size
        Get
            size = MyBase.Size
        End Get
        Set(value As Drawing.Size)
            MyBase.Size = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the one shared window, building a new one when none exists or the last was disposed.
    ''' The lock stops two callers from building two windows. Returns Nothing if construction
    ''' throws, after logging the exception.
    ''' </summary>
    Friend Shared Function getFBForm()
        Try
            If Not theForm Is Nothing Then
                If theForm.IsDisposed Then theForm = Nothing
            End If
            If theForm Is Nothing Then
                SyncLock _classLocker
                    If theForm Is Nothing Then
                        theForm = New FB_Form
                    End If
                End SyncLock
            End If
            Return theForm
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Private so that getFBForm is the only way to create the window.
    ''' </summary>
    Private Sub New()

        ' this NEW code supports window size and arranges the controls better

        Try
            ' to avoid statusbarmanagement
            loadingflag = True
            Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(FB_Form))

            ' Set up the splitter container
            ' the first panel will contain a top bar for horinzontal and vertical scroll bar handles
            ' the second panel contains the status bar.
            ' we need to separate them because the only way a VBFB panel can work is if it is started
            ' with a height of 0.
            Me.SC = New SplitContainer
            FB_Panel = New FBPanel.FB_Panel(FBPanel.FB_Panel.PanelType.Form, True)
            FB_StatusStrip = New FBSupport.FB_StatusStrip()

            ' added code to make the on line FB_Panel work
            ' the splitter code from the original throws an exception (width = 0) because it fixes the panel
            ' width to 0. this has been the outstanding piece.

            Me.SC.Margin = New System.Windows.Forms.Padding(0)
            SC.Panel1.SuspendLayout()
            SC.Panel2.SuspendLayout()
            SC.SuspendLayout()

            FB_StatusStrip.SuspendLayout()


            '
            'SC
            '
            Me.SC.Dock = System.Windows.Forms.DockStyle.Fill
            Me.SC.Location = New System.Drawing.Point(0, 0)
            Me.SC.Name = "SC"
            Me.SC.Orientation = System.Windows.Forms.Orientation.Horizontal

            '
            ' FB_Panel
            '
            SC.Panel1.Controls.Add(FB_Panel)
            SC.Panel2.Controls.Add(FB_StatusStrip)
            SC.Panel2MinSize = 22
            Me.SC.TabIndex = 0

            FB_Panel.Dock = System.Windows.Forms.DockStyle.Fill ' fixes screen distortion
            FB_Panel.Location = New System.Drawing.Point(0, 0)
            FB_Panel.Name = "FB_Panel"
            FB_Panel.TabIndex = 0
            FB_Panel.Margin = New System.Windows.Forms.Padding(0)
            FB_Panel.Size = New System.Drawing.Size(EFCP.eaf_FD.width, EFCP.eaf_FD.Height)

            ' adding code to make on-line mode work with FB_Panel
            SC.Panel1.Controls.Add(FB_Panel)

            '
            ' FB_StatusStrip
            '
            FB_StatusStrip.Location = New System.Drawing.Point(0, 1)
            FB_StatusStrip.Name = "FB_StatusStrip"
            FB_StatusStrip.Size = New System.Drawing.Size(1098, 22)
            FB_StatusStrip.TabIndex = 0
            FB_StatusStrip.Text = ""
            FB_StatusStrip.Margin = New System.Windows.Forms.Padding(0)

            ' adding code to make on-line mode work with FBStatus_Strip
            SC.Panel2.Controls.Add(FB_StatusStrip)
            SC.Panel2MinSize = 22
            SC.TabIndex = 0
            SC.SplitterWidth = SplitterThickness

            ' Calculate borders from left and right and the space the statusbar needs
            Dim lborder As Integer = CInt((Me.Width - Me.ClientSize.Width) / 2)

            ' This is the non-client height minus both side borders. Example: Height 539, client
            ' 500, border 8 gives 539 - 500 - 16 = 23.
            Dim lstatusbarheight As Integer = Me.Height - Me.ClientSize.Height - (2 * lborder)


            '
            ' FormMain
            '
            Me.Name = "FBForm"
            Me.AutoSizeMode = AutoSizeMode.GrowAndShrink
            Me.MaximizeBox = False
            Me.Icon = My.Resources.EX
            Me.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowOnly
            Me.AutoScroll = True
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font

            ' version to introduce the splitter between designer and status bar.
            Me.FormBorderStyle = FormBorderStyle.Sizable ' fixes screen distortion

            Me.Controls.Add(Me.SC)

            SC.Panel1.ResumeLayout(False)
            SC.Panel2.ResumeLayout(False)
            SC.Panel2.PerformLayout()
            SC.ResumeLayout(False)

            FB_StatusStrip.ResumeLayout(False)
            FB_StatusStrip.PerformLayout()
            Me.ResumeLayout(False)
            ' at this point, we need to do aditional work to solve the size problem. 

            ' find the size of the form including the status bar.
            Dim lHeight As Integer = EFCP.eaf_FD.Height + lstatusbarheight + Me.FB_StatusStrip.Height + 1 ' added plus 1 to remove the annoying status bar
            Dim lWidth As Integer = EFCP.eaf_FD.width


            ' Window height is the design height plus chrome, strip height and 1. Example: 400 +
            ' 23 + 22 + 1 = 446.
            Me.SC.Size = New System.Drawing.Size(lWidth, lHeight)

            Me.size = New System.Drawing.Size(lWidth, lHeight)

            ' this is done to sort out the height problem.
            Me.SC.SplitterDistance = Me.Height - Me.FB_StatusStrip.Height

            ' The labels show the definition size, not the window size.
            setTT(EFCP.eaf_FD.width, EFCP.eaf_FD.Height)

            ' The handler is attached only when the check reports none, so one panel size change
            ' calls resizeForm once.
            If Not FB_Panel.CheckAdviseSizeChangeToFBFormEvent() Then
                AddHandler FB_Panel.AdviseSizeChangeToFBForm, AddressOf resizeForm
            End If
            ' The definition editor tells the new size the same way, however it was opened.
            AddHandler EditFD.AdviseSizeChangeToFBForm, AddressOf resizeForm


            ' this is because the panel width fields get set without an update being done.
            FB_Panel.RefreshPanel(Nothing, False)

            Me.StartPosition = FormStartPosition.CenterScreen

        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
        ' Cleared outside the Try, so a failed construction still lets later resizes through.
        loadingflag = False

    End Sub ' New

    Private Sub setTT(pW As Integer, pH As Integer)
        FB_StatusStrip.tsslbFW.Text = "Form W = " & pW
        FB_StatusStrip.tsslbFH.Text = "Form H = " & pH
    End Sub

    ''' <summary>
    ''' The title carries the definition name, and tracing is switched on for the session.
    ''' </summary>
    Private Sub eaForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Text = "eaFormsBuilder - Formname: " & EFCP.eaf_FD.Name
        Refresh()
        PririLia.xeaLogger.TracingOn = True
        Me.Show()
    End Sub

    ''' <summary>
    ''' Returns False if Close or Dispose throws. After a True result, getFBForm builds a new
    ''' window.
    ''' </summary>
    Friend Function closeMe() As Boolean
        Try
            Me.Close()
            Me.Dispose()
            Return True
        Catch ex As Exception
            PririLia.xeaLogger.reportException("eaForm Close me exception", ex.ToString)
        End Try
        Return False
    End Function

    Friend Event FormClosedEvent(ByVal newData As Boolean)

    ''' <summary>
    ''' The definition takes the final window size before FormClosedEvent is raised, so handlers
    ''' read the stored size.
    ''' </summary>
    Private Sub eaForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' update the FormWidth/ Height variable with values from the form. what about FB_Form.Width/height?
        Try
            Dim lborder As Integer = CInt((Me.Width - Me.ClientSize.Width) / 2)

            ' A minimized window's size is not the design size, so the definition keeps its own.
            If Me.WindowState <> FormWindowState.Minimized Then
                EFCP.eaf_FD.Height = getFDHeightFromFormHeight(sender.Height)
                EFCP.eaf_FD.width = sender.width
            End If

            RemoveHandler EditFD.AdviseSizeChangeToFBForm, AddressOf resizeForm
            ' starting the do it yourself event. 
            RaiseEvent FormClosedEvent(True)


        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try

    End Sub

    ''' <summary>
    ''' Called by the panel with its new size. ResizingFromFD makes the size handlers ignore the
    ''' SizeChanged that Me.size raises, so the panel size is not overwritten by a value converted
    ''' back from the window.
    ''' </summary>
    Friend Sub resizeForm(ByVal w As Integer, ByVal h As Integer)
        Dim lh As Integer
        If loadingflag Then Exit Sub ' to avoid statusbarmanagement
        ResizingFromFD = True
        FB_Panel.Width = w
        FB_Panel.Height = h
        SC.SplitterWidth = SplitterThickness
        ' Example: panel height 400 with chrome 23 and strip 22 gives a window height of 446.
        lh = SetFBFormHeightFromPanel(h)
        Me.size = New Drawing.Size(w, lh)
        Me.Refresh()
        ResizingFromFD = False
        ' Shows the panel size as passed, not one derived from the window.
        setTT(w, h)
    End Sub

    ''' <summary>
    ''' Inverse of getFDHeightFromFormHeight. Both must add and subtract the same parts, or each
    ''' save or resize drifts the stored height.
    ''' </summary>
    Private Function SetFBFormHeightFromPanel(ByVal pPanelHeight As Integer) As Integer
        ' returns the form height given the panel height
        ' the statusbar could also be implemented by the splitter.
        Dim lborder As Integer = CInt((Me.Width - Me.ClientSize.Width) / 2)
        Dim lstatusbarheight As Integer = Me.Height - Me.ClientSize.Height - (2 * lborder)
        SetFBFormHeightFromPanel = pPanelHeight + Me.FB_StatusStrip.Height + 1 + lstatusbarheight
    End Function

    ''' <summary>
    ''' Example: window height 446 with strip 22 and chrome 23 gives 446 - 22 - 1 - 23 = 400.
    ''' </summary>
    Private Function getFDHeightFromFormHeight(ByVal pFormHeight As Integer) As Integer
        ' fix form height by calculating height - client size
        Dim lborder As Integer = CInt((Me.Width - Me.ClientSize.Width) / 2)
        Dim lstatusbarheight As Integer = Me.Height - Me.ClientSize.Height - (2 * lborder)
        getFDHeightFromFormHeight = pFormHeight - FB_StatusStrip.Height - 1 - lstatusbarheight
    End Function

    Private ResizingFromFD As Boolean = False

    ''' <summary>
    ''' The strip's panel keeps its minimum height. Nothing changes when the window is too low for
    ''' both panels' minimum sizes, where no distance is valid.
    ''' </summary>
    Private Sub placeStatusSplitter()
        Dim lDistance As Integer = Me.SC.Height - Me.SC.Panel2MinSize - Me.SC.SplitterWidth
        If lDistance >= Me.SC.Panel1MinSize Then Me.SC.SplitterDistance = lDistance
    End Sub


    Private Sub FB_Form_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        If loadingflag Then Exit Sub ' to avoid statusbarmanagement
        If ResizingFromFD Then Exit Sub
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub

        EFCP.eaf_FD.Height = getFDHeightFromFormHeight(sender.Height)
        EFCP.eaf_FD.width = sender.width
        placeStatusSplitter()
        Me.Refresh()
        setTT(EFCP.eaf_FD.width, EFCP.eaf_FD.Height)

    End Sub

    ''' <summary>
    ''' Fires once when a user drag ends, so the form store is written here and not on every
    ''' SizeChanged. The store is saved only when a filename is set, and the name SaveFormStore
    ''' returns replaces it.
    ''' </summary>
    Private Sub FB_Form_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        If loadingflag Then Exit Sub ' to avoid statusbarmanagement
        If ResizingFromFD Then Exit Sub

        EFCP.eaf_FD.Height = getFDHeightFromFormHeight(sender.Height)
        EFCP.eaf_FD.width = sender.Width

        placeStatusSplitter()
        Me.Refresh()
        setTT(EFCP.eaf_FD.width, EFCP.eaf_FD.Height)

        'update file store
        If Not EFCP.DesignerFSFilename = "" Then EFCP.DesignerFSFilename = EFCP.FBFS.SaveFormStore(EFCP.DesignerFSFilename, "Save designer form definitions", True, False)

    End Sub

End Class
End Namespace
