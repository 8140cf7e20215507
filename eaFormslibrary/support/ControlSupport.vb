Namespace support

    ''' <summary>
    ''' Turns the texts a control definition stores into the values of the WinForms controls.
    ''' </summary>
    Public Class ControlSupport

        ''' <summary>"Top, Left, Right" and the like; an empty or unknown value gives Top, Left.</summary>
        Public Shared Function setAnchorValue(ByVal pAnchor As String) As AnchorStyles
            Dim myAnchor As AnchorStyles
            If [Enum].TryParse(If(pAnchor, ""), True, myAnchor) Then Return myAnchor
            Return AnchorStyles.Top Or AnchorStyles.Left
        End Function

        ''' <summary>"TopLeft", "MiddleCenter" and the like; an empty or unknown value gives MiddleLeft.</summary>
        Public Shared Function getContentAlign(ByVal pAlign As String) As ContentAlignment
            Dim myAlign As ContentAlignment
            If [Enum].TryParse(If(pAlign, ""), True, myAlign) AndAlso [Enum].IsDefined(GetType(ContentAlignment), myAlign) Then Return myAlign
            Return ContentAlignment.MiddleLeft
        End Function

        ''' <summary>Left, Center or Right, also as part of a ContentAlignment name such as "MiddleRight".</summary>
        Public Shared Function getTextAlign(ByVal pAlign As String) As HorizontalAlignment
            Dim myAlign As String = If(pAlign, "").ToLower
            If myAlign.EndsWith("right") Then Return HorizontalAlignment.Right
            If myAlign.EndsWith("center") Then Return HorizontalAlignment.Center
            Return HorizontalAlignment.Left
        End Function

        ''' <summary>
        ''' Maps a stored style name to a BorderStyle. Names must match exactly, so an empty or
        ''' unknown value gives None.
        ''' </summary>
        Public Shared Function getBorderStyleInControl(ByVal pStyle As String) As BorderStyle
            Select Case pStyle
                Case "FixedSingle"
                    Return BorderStyle.FixedSingle
                Case "Fixed3D"
                    Return BorderStyle.Fixed3D
                Case Else
                    Return BorderStyle.None
            End Select
        End Function

    End Class

End Namespace
