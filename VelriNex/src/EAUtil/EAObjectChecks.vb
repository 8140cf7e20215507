Option Strict Off
Option Explicit On
Imports PririLia

Namespace EAUtil

Public Class EAObjectChecks
    ''' <summary>
    ''' Determine if the given EA ObjectGUID is a valid object currently defined in the current EA Model.
    ''' </summary>
    ''' <param name="pRepository">EA Repository</param>
    ''' <param name="pGUID">EA Guid to check</param>
    ''' <returns>True if pGUID is a valid objectID in the current EArepository '</returns>
    Public Shared Function ValidObjectGUID(ByVal pRepository As EA.Repository, ByVal pGUID As String) As Boolean
        ' Empty and malformed strings are rejected before any query is sent.
        If pGUID = "" Then Return False
        If ValidGUID(pGUID) = False Then Return False
        Dim wkgiud As New System.Guid
        Try
            wkgiud = New System.Guid(pGUID)
            ' pGUID goes to the query as supplied, not in the parsed Guid's normalized form.
            Return ObjectExistsGUID(pRepository, pGUID)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Test to see if the given string object represents a valid GUID in a standard form
    ''' </summary>
    ''' <param name="s">Possible GUID value as a string</param>
    ''' <returns>False if the string is not a valid GUID</returns>
    Public Shared Function ValidGUID(ByVal s As String) As Boolean
        Try
            ' System.Guid accepts several layouts, such as with or without braces or hyphens, so
            ' True does not imply one particular format.
            Dim g As New System.Guid(s)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' check the t_object table for a given pGUID
    ''' </summary>
    ''' <param name="pRepository">EA Repository</param>
    ''' <param name="pGUID">object GUID to check for</param>
    ''' <returns>True if the object GUID is in the t_object table</returns>
    Private Shared Function ObjectExistsGUID(ByVal pRepository As EA.Repository, ByVal pGUID As String) As Boolean
        Dim strSQL As String
        Dim xmlReturn As String
        Dim ndct As Integer
        Dim rtnRow As String
        Dim readGUID As String
        Try
            ' Single quotes are doubled so that a quote inside pGUID stays inside the SQL string
            ' literal.
            strSQL = "select ea_guid FROM t_object where (ea_guid = '" & Replace(pGUID, "'", "''") & "' )  "
            ndct = 0
            xmlReturn = pRepository.SQLQuery(strSQL)
            ' Only the number of <Row> elements decides the result. The GUID read from each row is
            ' never compared.
            For Each rtnRow In VelriNex.EAUtil.EADatabaseResults.findTextBetween(xmlReturn, "<Row>", "</Row>")
                readGUID = VelriNex.EAUtil.EADatabaseResults.findFirstTextBetween(rtnRow, "<ea_guid>", "</ea_guid>")
                ndct = ndct + 1
            Next
            If ndct > 0 Then Return True
        Catch ex As Exception
            ' A failed query is logged and reported as not found.
            xeaLogger.reportException("XEA Item Checks -checkObjectExistsForGUIDInModel exception", ex.ToString)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' check the t_object table for a given ObjectID
    ''' </summary>
    ''' <param name="pRepository">EA::Repository Instance</param>
    ''' <param name="pID">Object ID to check</param>
    ''' <returns>True if the objectID is in the t_object table</returns>
    Friend Shared Function ObjectExistsID(ByVal pRepository As EA.Repository, ByVal pID As Integer) As Boolean
        Dim strSQL As String
        Dim xmlReturn As String
        Dim ndct As Integer
        Dim rtnRow As String
        Dim readID As String
        Try
            ' pID is an Integer, so it is inserted unquoted.
            strSQL = "select Object_ID FROM t_object where (Object_ID = " & pID.ToString & " )  "
            ndct = 0
            xmlReturn = pRepository.SQLQuery(strSQL)
            ' Existence depends on the row count alone.
            For Each rtnRow In VelriNex.EAUtil.EADatabaseResults.findTextBetween(xmlReturn, "<Row>", "</Row>")
                readID = VelriNex.EAUtil.EADatabaseResults.findFirstTextBetween(rtnRow, "<Object_ID >", "</Object_ID >")
                ndct = ndct + 1
            Next
            If ndct > 0 Then Return True
        Catch ex As Exception
            xeaLogger.reportException("XEA Item Checks -checkObjectExistsForIDInModel exception", ex.ToString)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Check if the given GUID is a valid GUID in the current Model - determine the type of EA object if it exists
    ''' </summary>
    ''' <param name="pRepository">EA Repository</param>
    ''' <param name="pGUID">GUID of EA Object to get type of</param>
    ''' <returns>EA type 'Diagram' - 'Element' - 'Package'</returns>
    Friend Function ObjectTypeGUID(ByVal pRepository As EA.Repository, ByVal pGUID As String) As String
        ' Diagram is checked first, then element, then package. Only an exception moves on to the
        ' next check. The first lookup that returns without raising decides the type.
        Try
            Dim wkdiag As EA.Diagram = pRepository.GetDiagramByGuid(pGUID)
            Return "Diagram"
        Catch
        End Try
        Try
            Dim wkelem As EA.Element = pRepository.GetElementByGuid(pGUID)
            Return "Element"
        Catch
        End Try
        Try
            Dim wkpkg As EA.Package = pRepository.GetPackageByGuid(pGUID)
            Return "Package"
        Catch
        End Try
        ' Reached only when all three lookups raise.
        Return "Not found"
    End Function


    ''' <summary>
    ''' Determine if the given EA diagramID is a valid diagram currently defined in the current EA Model.
    ''' </summary>
    ''' <param name="pRepository">EA Repository</param>
    ''' <param name="pID">Enterprise Architect ID - pID</param>
    ''' <returns>Return true if IS valid EA ID is in the Repository'</returns>
    Public Shared Function DiagramExistsID(ByVal pRepository As EA.Repository, ByVal pID As Integer) As Boolean
        Try
            ' Absence is detected only through an exception from GetDiagramByID, and that
            ' exception is also logged.
            Dim D As EA.Diagram = CType(pRepository.GetDiagramByID(pID), EA.Diagram)
            Return True
        Catch ex As Exception
            xeaLogger.reportException("CommonFunctions - Valid Diagram in Model exception - diagram not in model", ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Changes the edit focus to the given diagramID
    ''' </summary>
    ''' <param name="pRepository">EA Repository</param>
    ''' <param name="pDID">diagramID to activate</param>
    ''' <returns>True if successfull</returns>
    Friend Shared Function ActivateDiagram(ByVal pRepository As EA.Repository, ByVal pDID As Integer) As Boolean
        Try
            ' If OpenDiagram succeeds and ActivateDiagram fails, the diagram stays open and False
            ' is returned.
            pRepository.OpenDiagram(pDID)
            pRepository.ActivateDiagram(pDID)
            Return True
        Catch ex As Exception
            xeaLogger.reportException("XEA Item Checks - ifDiagramInModelActivate exception", ex.ToString)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' check the t_diagram table for a given GUID
    ''' </summary>
    ''' <param name="pRepository">EA Repository</param>
    ''' <param name="pGUID">Diagram GUID to check for</param>
    ''' <returns>True if the diagram GUID is in the t_diagram table</returns>
    Friend Shared Function DiagramExistsGUID(ByVal pRepository As EA.Repository, ByVal pGUID As String) As Boolean
        Dim strSQL As String
        Dim xmlReturn As String
        Dim ndct As Integer
        Dim rtnRow As String
        Dim readGUID As String
        Try
            ' Quotes are doubled as in ObjectExistsGUID. Unlike ValidObjectGUID, this method does
            ' not check pGUID's format first.
            strSQL = "select ea_guid FROM t_diagram where (ea_guid = '" & Replace(pGUID, "'", "''") & "' )  "
            ndct = 0
            xmlReturn = pRepository.SQLQuery(strSQL)
            For Each rtnRow In VelriNex.EAUtil.EADatabaseResults.findTextBetween(xmlReturn, "<Row>", "</Row>")
                readGUID = VelriNex.EAUtil.EADatabaseResults.findFirstTextBetween(rtnRow, "<ea_guid>", "</ea_guid>")
                ndct = ndct + 1
            Next
            ' Any returned row counts as a match.
            If ndct > 0 Then Return True
        Catch ex As Exception
            xeaLogger.reportException("XEA Item Checks - checkObjectExistsForGUIDInModel exception", ex.ToString)
        End Try
        Return False
    End Function


    Private Sub New()

    End Sub

End Class
End Namespace
