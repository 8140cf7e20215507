Namespace MDG
''' <summary>
''' A tagged value definition of a stereotype in an MDG technology file.
''' </summary>
Public Class TagItem

    Public Property tTagname As String
    Public Property tType As String
    Public Property tDescription As String
    Public Property tUnit As String
    Public Property tValues As String
    Public Property tDefault As String

End Class
End Namespace
