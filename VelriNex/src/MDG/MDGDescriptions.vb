Namespace MDG
''' <summary>
''' Representation of the version information for an MDG Technology
''' </summary>
Public Class MDGDescriptions

    Public Property MDGid As String
    Public Property MDGname As String
    Public Property MDGalias As String
    Public Property FullFilename As String

    ''' <summary>
    ''' This Friend constructor means only this assembly can create instances.
    ''' </summary>
    Friend Sub New()

    End Sub

End Class
End Namespace
