Imports PririLia
Imports VelriNex.MDG
Imports VelriNex.xeaObject

Namespace reference

    ''' <summary>The EA types a form definition can be made for.</summary>
    Public Class ReferenceTypeLists

        ''' <summary>
        ''' The element types forms can be made for; for an MDG technology its element types
        ''' (stereotypes) instead.
        ''' </summary>
        Public Shared Function CreateElementTypesList(ByVal pRepository As EA.Repository, ByVal pMDG As String) As ArrayList
            If isCoreMDG(pMDG) Then Return New ArrayList(xeaElementDefinitions.SupportedElementFormTypes.Distinct.ToArray)
            Return MDGTypes(pMDG, True)
        End Function

        ''' <summary>The connector types; for an MDG technology its connector types (stereotypes) instead.</summary>
        Public Shared Function CreateConnectorTypesList(ByVal pRepository As EA.Repository, ByVal pMDG As String) As ArrayList
            If isCoreMDG(pMDG) Then Return New ArrayList(xeaConnectorDefinitions.validConnectorTypes)
            Return MDGTypes(pMDG, False)
        End Function

        Friend Shared Function isCoreMDG(ByVal pMDG As String) As Boolean
            Return pMDG = "" OrElse pMDG = "EA Core Elements"
        End Function

        Private Shared Function MDGTypes(ByVal pMDG As String, ByVal pElements As Boolean) As ArrayList
            Try
                If MDGInformation.setMDG(pMDG) Then
                    If pElements Then Return New ArrayList(MDGInformation.currentMDGStereoTypedElementInformation.Keys.ToArray)
                    Return New ArrayList(MDGInformation.currentMDGStereoTypedConnectorInformation.Keys.ToArray)
                End If
            Catch ex As Exception
                xeaLogger.reportException("MDG type list exception", ex.ToString)
            End Try
            Return New ArrayList
        End Function

    End Class

    ''' <summary>The types and stereotypes offered for the elements and links of a related element control.</summary>
    Public Class ReferenceRelatedElement

        Public Const cSelectPrompt As String = "Select from list of type stereotype"

        ''' <summary>The connector types a related element can be linked with.</summary>
        Public Shared Function getREConnectorTypes(ByVal pRepository As EA.Repository, ByVal pMDG As String) As ArrayList
            Return New ArrayList(xeaConnectorDefinitions.validConnectorTypes)
        End Function

        ''' <summary>The stereotypes of a connector type, after the prompt entry; "" for the stereotypes of every connector type.</summary>
        Public Shared Function getREConnectorStereotypes(ByVal pRepository As EA.Repository, ByVal pConnectorType As String) As ArrayList
            Dim myList As New ArrayList From {cSelectPrompt}
            Dim myTypes As IEnumerable(Of String) = If(pConnectorType = "", xeaConnectorDefinitions.validConnectorTypes, {pConnectorType})
            For Each myType As String In myTypes
                addNew(myList, xeaConnector.getListOfConnectorStereotypes(pRepository, myType))
            Next
            Return myList
        End Function

        ''' <summary>The stereotypes of an element type, after the prompt entry.</summary>
        Public Shared Function getREElementStereotypes(ByVal pRepository As EA.Repository, ByVal pElementType As String) As ArrayList
            Dim myList As New ArrayList From {cSelectPrompt}
            addNew(myList, xeaElement.getListOfElementStereotypes(pRepository, pElementType))
            Return myList
        End Function

        Private Shared Sub addNew(ByVal pList As ArrayList, ByVal pItems As ArrayList)
            For Each myItem As Object In pItems
                If Not pList.Contains(myItem) Then pList.Add(myItem)
            Next
        End Sub

    End Class

End Namespace
