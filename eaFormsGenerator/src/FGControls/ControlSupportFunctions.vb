Namespace FGControls
Class ControlSupportFunctions

    ''' <summary>
    '''  localised this function to check min size of control 
    ''' works around problem of different screen resolutions 
    ''' between target environment and generator environment
    ''' </summary>
    ''' <param name="pSize"></param>
    ''' <returns>resized control</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckMinSize(pSize As System.Drawing.Size) As System.Drawing.Size
        Try
            Dim w As Integer = pSize.Width
            Dim h As Integer = pSize.Height
            ' A side below 10 is raised to 20, not 10. For example, 8x40 becomes 20x40, while
            ' 10x10 stays unchanged.
            If (w < 10) Then
                w = 20
            End If
            If (h < 10) Then
                h = 20
            End If
            Return (New System.Drawing.Size(w, h))
        Catch ex As Exception
            PririLia.xeaLogger.reportException("Check min size", ex.ToString())
        End Try
        Return (New System.Drawing.Size(20, 20))
    End Function

    ''' <summary>
    ''' Maps a stored style name to a BorderStyle. Names must match exactly, so an empty or unknown
    ''' value gives None.
    ''' </summary>
    Public Shared Function getBorderStyleInControl(ByVal pStyle As String) As BorderStyle
        Select Case pStyle
            Case "None"
                getBorderStyleInControl = BorderStyle.None
            Case "FixedSingle"
                getBorderStyleInControl = BorderStyle.FixedSingle
            Case "Fixed3D"
                getBorderStyleInControl = BorderStyle.Fixed3D
            Case Else
                getBorderStyleInControl = BorderStyle.None
        End Select
    End Function


End Class
End Namespace
