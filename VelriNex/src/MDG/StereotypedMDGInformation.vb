Namespace MDG
''' <summary>
''' One stereotype read from an MDG technology file: its name, metatype, the core type it applies to
''' and the tagged values it defines.
''' </summary>
Public Class StereotypedMDGInformation

    Public Property StereotypedItem As String
    ''' <summary>
    ''' The metatype attribute, or the name of the generalized stereotype when there is none.
    ''' </summary>
    Public Property Metatype As String
    Public Property Notes As String
    ''' <summary>
    ''' The core type from the Apply entries of AppliesTo.
    ''' </summary>
    Public Property MDGType As String
    Public Property TagGroupings As String
    Public Property TagItems As New List(Of TagItem)

    Public Sub New(ByVal pStereotypedItem As String, ByVal pMetatype As String, ByVal pNotes As String)
        StereotypedItem = pStereotypedItem
        Metatype = pMetatype
        Notes = pNotes
    End Sub

End Class
End Namespace
