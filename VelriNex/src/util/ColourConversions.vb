Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace util
''' <summary>
''' Conversions between colours and their hex text: RRGGBB or AARRGGBB, with or without a leading #,
''' as Color.Name gives for an unnamed colour.
''' </summary>
Public Class ColourConversions

    ''' <summary>
    ''' True when the colour is not fully opaque.
    ''' </summary>
    Public Shared Function isColourTransparent(ByVal pColour As Color) As Boolean
        Return pColour.A < 255
    End Function

    Public Shared Function doesStringLookLikeColor(ByVal pText As String) As Boolean
        If pText Is Nothing Then Return False
        Return Regex.IsMatch(pText.Trim, "^#?([0-9A-Fa-f]{6}|[0-9A-Fa-f]{8})$")
    End Function

    ''' <summary>
    ''' Six digits give an opaque colour; eight carry the alpha first.
    ''' </summary>
    Public Shared Function convertHexRGBtoSDColor(ByVal pText As String) As Color
        Dim lHex As String = pText.Trim.TrimStart("#"c)
        Dim lValue As Integer = Integer.Parse(lHex, NumberStyles.HexNumber)
        If lHex.Length = 6 Then Return Color.FromArgb(255, Color.FromArgb(lValue))
        Return Color.FromArgb(lValue)
    End Function

    Private Sub New()
    End Sub

End Class
End Namespace
