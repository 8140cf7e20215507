' Small holder classes that each pair a name or display text with an ID or tag.
Namespace FGControls
Friend Class eNameID
    Property eName As String
    Property eID As Integer
    Sub New(pName As String, pID As Integer)
        eName = pName
        eID = pID

    End Sub
End Class
Friend Class NewCheckboxListItem
    Public text As Object
    Public tag As Object
    ''' <summary>
    ''' Converts text implicitly to String, so the item displays its text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return text
    End Function
End Class

Friend Class ActorItems
    Friend name As String
    Friend ID As Integer

    ''' <summary>
    ''' Arguments convert implicitly, so a non-numeric pID fails here.
    ''' </summary>
    Public Sub New(pName As Object, pID As Object)
        name = pName
        ID = pID
    End Sub
End Class

End Namespace
