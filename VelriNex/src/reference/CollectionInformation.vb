Namespace reference
''' <summary>
''' A named collection of an element, as returned by xeaElement.getCollection.
''' </summary>
Public Class CollectionInformation

    ''' <summary>
    ''' The collection name, e.g. "element.Attributes".
    ''' </summary>
    Public Property CollectionType As String
    ''' <summary>
    ''' The EA collection itself.
    ''' </summary>
    Public Property Collection As Object
    ''' <summary>
    ''' True when the collection's items carry their own ID.
    ''' </summary>
    Public Property IDAvailable As Boolean

End Class
End Namespace
