''' <summary>
''' Places a form at a given point or, when given (0,0), at the mouse on its screen, pulled back
''' inside the right and bottom edges.
''' </summary>
Module FormPlacer

    Friend Sub placeForm(ByVal f As Form, ByVal proposedLocation As Point)
        ' (0,0) means no location; eafMsgBox passes its saved location, which stays (0,0) until
        ' its first close.
        If proposedLocation = New Point(0, 0) Then
            Dim curScrn As Screen = Screen.FromPoint(Control.MousePosition)
            Dim mouseX As Integer = Control.MousePosition.X
            Dim mouseY As Integer = Control.MousePosition.Y
            Dim SDx As Integer = curScrn.Bounds.X
            Dim SDy As Integer = curScrn.Bounds.Y
            Const stupidMsMinimumScreenSize As Integer = 100
            Dim TotalScreenWidth As Integer = curScrn.Bounds.X + curScrn.Bounds.Width
            Dim TotalScreenHeight As Integer = curScrn.Bounds.Y + curScrn.Bounds.Height

            ' Example: screen at X 0, 1920 wide, form 400 wide, mouse at 1700 overflows (2100 >
            ' 1920), so X becomes 1920 - 400 - 100 = 1420.
            If mouseX + f.Width > TotalScreenWidth Then
                mouseX = TotalScreenWidth - f.Width - stupidMsMinimumScreenSize
            End If

            If mouseY + f.Height > TotalScreenHeight Then
                mouseY = TotalScreenHeight - f.Height - stupidMsMinimumScreenSize
            End If
            f.Location = New Point(mouseX, mouseY)
        Else
            f.Location = proposedLocation
        End If


    End Sub

End Module
