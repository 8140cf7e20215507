' Keeps two case-sensitive, string-keyed tables of stereotyped MDG information, one for elements
' and one for connectors.
Namespace MDG


    Friend Class MDGDictionaries
        Public MDGElements As New Dictionary(Of String, StereotypedMDGInformation)
        Public MDGConnectors As New Dictionary(Of String, StereotypedMDGInformation)

    End Class

End Namespace
