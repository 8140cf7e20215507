Imports PririLia

Namespace EAUtil

''' <summary>
''' Only shared helpers are defined here. The private constructor prevents instances.
''' </summary>
Public Class EAFQN
    ''' <summary>
    ''' Generate a full qualified name (FQN) for a given package (i.e. 'pPackage/parentPackage/grandparentpackageParent') 
    ''' </summary>
    ''' <param name="pRepository">Enterprise Architect Repository</param>
    ''' <param name="pPackage">EA.Package that can be used to get the parent pachage structure</param>
    ''' <returns>Fully qualified path name</returns>
    Public Shared Function getFQN(ByVal pRepository As EA.Repository, ByVal pPackage As EA.Package) As String
        Dim fqn As String = ""                       'set return value
        Try
            ' Recursing to the parent first puts names in root-first order. For example, root
            ' "Model", child "Sales" and package "Orders" give "Model/Sales/Orders".
            If pPackage.ParentID > 0 Then     ' Package has a parent
                Dim nextPackage As EA.Package = pRepository.GetPackageByID(pPackage.ParentID)
                fqn = getFQN(pRepository, nextPackage)
            End If
            ' A package with an empty name adds neither text nor a separator, so the path never
            ' starts with "/" and never has "//" at that point.
            If pPackage.Name.Length > 0 Then        ' empty package name -> probably model
                If fqn.Length > 0 Then                'already found a parent
                    fqn = fqn & "/"
                End If
                fqn = fqn & pPackage.Name
            End If
        Catch ex As Exception
            ' Errors are logged, not thrown, and the path built so far at this level is returned,
            ' which may be empty.
            xeaLogger.reportException("VelriNex Repository  - getFQN exception", ex.ToString)
        End Try
        Return fqn
    End Function
    ''' <summary>
    ''' Generate and return the fully qualified pathName for a given element based on the element's
    ''' parent package for the given Repository ... does not work for elements at the Model root level - no Package
    ''' </summary>
    ''' <param name="pElement">Element to determine fully qualified pathname for</param>
    ''' <returns>Fully qualified pathname of the Element</returns>
    Public Shared Function getFQNFromPackageRelatedElement(ByVal pRepository As EA.Repository, ByVal pElement As EA.Element) As String
        Dim pkgFQN As String = ""
        Try
            'get parent
            Dim parentPackage As EA.Package = pRepository.GetPackageByID(pElement.PackageID)
            pkgFQN = EAFQN.getFQN(pRepository, parentPackage)
            ' The name is appended even when the package path is empty, which gives "/Name". Any
            ' failure, including a bad PackageID, returns "".
            pkgFQN = pkgFQN & "/" & pElement.Name
        Catch ex As Exception
            xeaLogger.reportException("VelriNex Repository -getFQNFromPackageRelatedElement exception", ex.ToString)
        End Try
        Return pkgFQN
    End Function


    Private Sub New()

    End Sub

End Class
End Namespace
