Imports PririLia

Public Class eafMsgBox
    Dim style, severity As MsgBoxStyle
    Dim msg, msg2, title As String
    Dim helpIndexNumber As Integer

    Private Const buttonWidth As Integer = 67

    ''' <summary>
    ''' Shared by every instance: where the last dialog closed, reused for the next one. It stays
    ''' (0,0) until one has closed, and (0,0) tells placeForm to use the mouse position instead.
    ''' </summary>
    Private Shared myLocation As Point

    ''' <summary>
    ''' Shows a modal dialog and returns the button that closed it. ShowDialog's DialogResult is
    ''' returned as a MsgBoxResult. OK, Cancel, Yes and No have the same numeric values in both
    ''' enums, so each button maps straight across.
    ''' </summary>
    Public Shared Function say(ByVal prompt As String, _
                               ByVal Optional BoxButtons As MsgBoxStyle = MsgBoxStyle.OkOnly, _
                               ByVal Optional BoxStyle As MsgBoxStyle = MsgBoxStyle.Information, _
                               ByVal Optional title As String = "", _
                               ByVal Optional helpIndex As Integer = 0) As MsgBoxResult

        Try
            Using dialog As New eafMsgBox
                With dialog
                    .msg = prompt
                    .title = title
                    .style = BoxButtons
                    .severity = BoxStyle
                    .helpIndexNumber = helpIndex

                End With

                Return dialog.ShowDialog
            End Using

        Catch ex As Exception
            ' If building or showing the dialog throws, the error is logged and the caller gets
            ' Cancel. So Cancel can also mean the dialog never answered.
            xeaLogger.reportException(ex.ToString, "")
        End Try

        Return MsgBoxResult.Cancel


    End Function

    Public Sub DGMsgBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Placement runs before the resize below, so placeForm's screen-edge checks use the form's
        ' size before it grows for long text.
        FormPlacer.placeForm(Me, myLocation)


        ' put buttons on the msgbox
        Select Case style
            ' Each pos goes to buttonPanel column 2 - pos, so pos 0 is the rightmost column and
            ' pos 2 the leftmost. For YesNoCancel this gives Yes, No, Cancel from left to right.
            Case MsgBoxStyle.OkCancel
                addOKButton(0)
                addCancelButton(1)

            Case MsgBoxStyle.OkOnly
                addOKButton(0)

            Case MsgBoxStyle.YesNo
                addYesButton(1)
                addNoButton(0)

            Case MsgBoxStyle.YesNoCancel
                addCancelButton(0)
                addYesButton(2)
                addNoButton(1)

            Case Else
                addOKButton(0)  ' just so something is usefully in place !

        End Select

        ' set the picture to match the severity
        Select Case severity

            ' All four icons sit at the same spot, so exactly one is made visible. A severity
            ' other than these four, including one that combines flags, falls to Case Else.
            Case MsgBoxStyle.Critical
                ' criticalPictureBox
                pbCritical.Visible = True
                pbExclam.Visible = False
                pbInfo.Visible = False
                pbQuestion.Visible = False

            Case MsgBoxStyle.Exclamation
                ' exclamationPictureBox
                pbCritical.Visible = False
                pbExclam.Visible = True
                pbInfo.Visible = False
                pbQuestion.Visible = False

            Case MsgBoxStyle.Information
                'informationPictureBox
                pbCritical.Visible = False
                pbExclam.Visible = False
                pbInfo.Visible = True
                pbQuestion.Visible = False

            Case MsgBoxStyle.Question
                'questionPictureBox
                pbCritical.Visible = False
                pbExclam.Visible = False
                pbInfo.Visible = False
                pbQuestion.Visible = True
            ' With no recognised severity, the icon follows the buttons: Information for OK and
            ' OK/Cancel, Question for Yes/No choices. For any other style, the icons keep their
            ' designer visibility.
            Case Else
                ' if style is such, then infer severity
                If style = MsgBoxStyle.OkOnly Then
                    pbCritical.Visible = False
                    pbExclam.Visible = False
                    pbInfo.Visible = True
                    pbQuestion.Visible = False
                End If
                If style = MsgBoxStyle.OkCancel Then
                    pbCritical.Visible = False
                    pbExclam.Visible = False
                    pbInfo.Visible = True
                    pbQuestion.Visible = False
                End If
                If style = MsgBoxStyle.YesNo Then
                    pbCritical.Visible = False
                    pbExclam.Visible = False
                    pbInfo.Visible = False
                    pbQuestion.Visible = True
                End If
                If style = MsgBoxStyle.YesNoCancel Then
                    pbCritical.Visible = False
                    pbExclam.Visible = False
                    pbInfo.Visible = False
                    pbQuestion.Visible = True
                End If
        End Select

        ' figure out the length of the message, in pixels
        Dim stringLength() As String = Strings.Split(msg, vbNewLine)
        ' Starts at 300, the designer width of lblMessage, so only lines wider than the label
        ' count. Lines are split only on vbNewLine (CR LF).
        Dim SL As Integer = 300
        For Each str As String In stringLength
            If GetStringWidth(str) > SL Then
                SL = GetStringWidth(str)
            End If
        Next


        ' size the dialogr
        ' figure out the height of the message, in lines
        Dim x As Integer = Me.Size.Width
        Dim y As Integer = Me.Size.Height
        Dim modifyX As Integer
        Try

            ' adjust for the width of the text (up to a point)
            If SL > 300 Then
                If SL > 500 Then
                    modifyX = 500
                Else
                    modifyX = SL
                End If
                ' The width grows by the excess over 300, capped at 200. Example: a longest line
                ' of 420 px adds 120, and one of 650 px adds 200.
                x = Me.Size.Width + (modifyX - 300)
            End If

            ' if the height of the message is > 4 lines
            ' adjust the vertical size as well
            If stringLength.Count > 4 Then
                ' Four lines fit without growing. Each extra line adds one line height in
                ' lblMessage's font, so 7 lines add 3 line heights.
                y = Me.Size.Height + (stringLength.Count - 4) * GetStringHeight("anything")

            End If

        Catch ex As Exception

        End Try

        ' If measuring threw, the empty Catch lets whatever x and y were reached still be applied
        ' here.
        Me.Size = New Size(x, y)


        ' assign the message text to the label & put some padding in the buttons panel
        lblMessage.Text = msg
        ' assign the dialog Text property (so the window has the correct tile)
        Me.Text = title


    End Sub


    ''' <summary>
    ''' Each add*Button makes a button of the shared width, wires its click handler and places it in
    ''' row 0 at column 2 - pos.
    ''' </summary>
    Private Sub addOKButton(ByVal pos As Integer)
        Dim btn As New Button
        btn.Size = New Size(buttonWidth, 23)
        btn.Text = "OK"
        btn.Visible = True
        AddHandler btn.Click, AddressOf OK_Button_Click
        buttonPanel.Controls.Add(btn, 2 - pos, 0)

    End Sub
    Private Sub addCancelButton(ByVal pos As Integer)
        Dim btn As New Button
        btn.Size = New Size(buttonWidth, 23)
        btn.Text = "Cancel"
        btn.Visible = True
        AddHandler btn.Click, AddressOf Cancel_Button_Click
        buttonPanel.Controls.Add(btn, 2 - pos, 0)

    End Sub
    Private Sub addYesButton(ByVal pos As Integer)
        Dim btn As New Button
        btn.Size = New Size(buttonWidth, 23)
        btn.Text = "Yes"
        btn.Visible = True
        AddHandler btn.Click, AddressOf Yes_Button_Click
        buttonPanel.Controls.Add(btn, 2 - pos, 0)

    End Sub

    Private Sub addNoButton(ByVal pos As Integer)
        Dim btn As New Button
        btn.Size = New Size(buttonWidth, 23)
        btn.Text = "No"
        btn.Visible = True
        AddHandler btn.Click, AddressOf No_Button_Click
        buttonPanel.Controls.Add(btn, 2 - pos, 0)

    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' OK Button passes back "OK" result to prvious form
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Cancel Button passes back "Cancel" result to prvious form
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub Yes_Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Yes Button passes back "Yes" result to prvious form
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()

    End Sub
    Private Sub No_Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' No Button passes back "No" result to prvious form
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()

    End Sub

    Private Sub eafMsgBox_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Saved in the shared field so the next dialog opens where this one closed.
        myLocation = Me.Location
    End Sub

    Private Function GetStringWidth(ByVal sStr As String) As Single
        ' Create a text box
        Dim txtBox As New TextBox
        ' Get a graphics object based on the text box
        Dim g As Graphics = txtBox.CreateGraphics()
        ' Ask the graphics object to measure
        ' the pixel width of the string given the font
        GetStringWidth = g.MeasureString(sStr, lblMessage.Font).Width
        ' Clean up, free the graphics object
        g.Dispose()
        txtBox.Dispose()
        g = Nothing
    End Function

    Private Function GetStringHeight(ByVal sStr As String) As Single
        ' Create a text box
        Dim txtBox As New TextBox
        ' Get a graphics object based on the text box
        Dim g As Graphics = txtBox.CreateGraphics()
        ' Ask the graphics object to measure
        ' the pixel height of the string given the font
        GetStringHeight = g.MeasureString(sStr, lblMessage.Font).Height
        ' Clean up, free the graphics object
        g.Dispose()
        txtBox.Dispose()
        g = Nothing
    End Function


End Class
