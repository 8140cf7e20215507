' Builds the designer's status strip: a button that toggles a shared anchoring flag, four labels
' for the selected control's position and size, a label for the control's description, and two
' labels for the form size. Callers fill the control labels through updateInfo, while the hosting
' form writes the form width and height straight into the two public form-size labels. All layout
' is fixed in the constructor, and the strip holds no other state besides the shared flag.
Imports System.Windows.Forms
Imports System.Drawing
Imports eaFormslibrary
Imports System.Security
Namespace FBSupport
''' <summary>
''' FBPanel resizing will update this control as no event is thrown
''' </summary>
''' <remarks></remarks>
Friend Class FB_StatusStrip
    Inherits StatusStrip

    Public tsslbC As New ToolStripStatusLabel
    Public tsslbY As New ToolStripStatusLabel
    Public tsslbX As New ToolStripStatusLabel
    Public tsslbW As New ToolStripStatusLabel
    Public tsslbH As New ToolStripStatusLabel

    Public tsslbFW As New ToolStripStatusLabel
    Public tsslbFH As New ToolStripStatusLabel

    Public btnAnchorManage As New ToolStripButton
    ''' <summary>
    ''' Shared, so every strip reads and writes the same value; the constructor resets it to False,
    ''' so creating a new strip turns anchoring off again.
    ''' </summary>
    Friend Shared EnableAnchor As Boolean = False
    Friend Sub New()
        Try
            ' These assignments replace the instances made by the field initializers, so the
            ' labels added to Items below are the ones created here.
            btnAnchorManage = New ToolStripButton
            tsslbC = New ToolStripStatusLabel
            tsslbX = New ToolStripStatusLabel
            tsslbY = New ToolStripStatusLabel
            tsslbW = New ToolStripStatusLabel
            tsslbH = New ToolStripStatusLabel
            tsslbFW = New ToolStripStatusLabel
            tsslbFH = New ToolStripStatusLabel

            ' The order of these adds is the left-to-right order on the strip: button, X, Y, W, H,
            ' control description, form W, form H.
            Me.Items.Add(btnAnchorManage)
            Me.Items.Add(tsslbX)
            Me.Items.Add(tsslbY)
            Me.Items.Add(tsslbW)
            Me.Items.Add(tsslbH)
            Me.Items.Add(tsslbC)
            Me.Items.Add(tsslbFW)
            Me.Items.Add(tsslbFH)

            btnAnchorManage.ForeColor = Color.Blue
            EnableAnchor = False
            btnAnchorManage.Text = "Anchoring disabled"
            btnAnchorManage.BackColor = Color.SandyBrown
            AddHandler btnAnchorManage.Click, AddressOf AnchorButtonToggle
            tsslbC.Text = "No control selected"
            tsslbC.BorderSides = ToolStripStatusLabelBorderSides.All
            tsslbC.BorderStyle = Border3DStyle.Sunken
            tsslbC.AutoSize = True
            tsslbC.TextAlign = ContentAlignment.MiddleLeft

            tsslbX.Text = "X =   "
            tsslbY.Text = "Y =   "
            tsslbX.BorderSides = ToolStripStatusLabelBorderSides.All
            tsslbY.BorderSides = ToolStripStatusLabelBorderSides.All
            tsslbX.BorderStyle = Border3DStyle.Sunken
            tsslbY.BorderStyle = Border3DStyle.Sunken
            ' With AutoSize off the fixed 60-pixel width applies, so the labels do not shift as
            ' the numbers change length.
            tsslbX.AutoSize = False
            tsslbY.AutoSize = False
            tsslbX.Width = 60
            tsslbY.Width = 60
            tsslbX.TextAlign = ContentAlignment.MiddleLeft
            tsslbY.TextAlign = ContentAlignment.MiddleLeft

            tsslbW.Text = "W =   "
            tsslbH.Text = "H =   "
            tsslbW.BorderSides = ToolStripStatusLabelBorderSides.All
            tsslbH.BorderSides = ToolStripStatusLabelBorderSides.All
            tsslbW.BorderStyle = Border3DStyle.Sunken
            tsslbH.BorderStyle = Border3DStyle.Sunken
            tsslbW.AutoSize = False
            tsslbH.AutoSize = False
            tsslbW.Width = 60
            tsslbH.Width = 60
            tsslbW.TextAlign = ContentAlignment.MiddleLeft
            tsslbH.TextAlign = ContentAlignment.MiddleLeft


            'code added to control the form size that got lost
            tsslbFW.Text = "Form W = "

            tsslbFW.BorderSides = ToolStripStatusLabelBorderSides.All
            tsslbFW.BorderStyle = Border3DStyle.Sunken

            tsslbFW.AutoSize = False

            ' Wider than the X/Y/W/H labels because the text written later is "Form W = " followed
            ' by the width.
            tsslbFW.Width = 120

            tsslbFW.TextAlign = ContentAlignment.MiddleLeft


            tsslbFH.Text = "Form H = "

            tsslbFH.BorderSides = ToolStripStatusLabelBorderSides.All
            tsslbFH.BorderStyle = Border3DStyle.Sunken
            tsslbFH.AutoSize = False

            tsslbFH.Width = 120

            tsslbFH.TextAlign = ContentAlignment.MiddleLeft
            ' form size code

        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub


    ''' <summary>
    ''' The description always replaces the old text, but a negative coordinate leaves its label
    ''' untouched; for example, updateInfo("x", 10, -1, 50, -1) shows X = 10 and W = 50 and keeps
    ''' the old Y and H.
    ''' </summary>
    Sub updateInfo(ByVal pInfo As String, ByVal pX As Integer, ByVal pY As Integer, ByVal pW As Integer, ByVal pH As Integer)
        Try
            tsslbC.Text = pInfo

            If pX > -1 Then tsslbX.Text = "X = " + pX.ToString

            If pY > -1 Then tsslbY.Text = "Y = " + pY.ToString

            If pW > -1 Then tsslbW.Text = "W = " + pW.ToString

            If pH > -1 Then tsslbH.Text = "H = " + pH.ToString

        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    Public Sub AnchorButtonToggle(sender As Object, e As EventArgs)
        Try
            ' Red marks the enabled state and SandyBrown the disabled one, which matches what the
            ' constructor sets up.
            If Not EnableAnchor Then
                EnableAnchor = True
                btnAnchorManage.Text = "Anchoring enabled"
                btnAnchorManage.BackColor = Color.Red
            Else
                EnableAnchor = False
                btnAnchorManage.Text = "Anchoring disabled"
                btnAnchorManage.BackColor = Color.SandyBrown
            End If
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try

    End Sub

End Class
End Namespace
