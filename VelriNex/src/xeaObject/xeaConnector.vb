' Wraps an EA automation Connector behind the I_xeaObject interface, so callers can read and write
' its fields through string keys. It also adds shared helpers that find, add and delete connectors
' between two elements. The constructor caches the name, ID, type and stereotype. setValue and
' getValue instead work on the live Connector held in EAItemObject. Keys starting with "TV." go to
' xeaConnectorTaggedValues; the other keys must match the connector.* names listed in
' xeaConnectorDefinitions. Both addConnectionBetweenElements and deleteConnectionBetweenElements
' rely on doesConnectorExistBetweenElements, which accepts a connector in either direction when
' its type and stereotype are equal.
Imports EA

Imports System.Windows.Forms

Imports VelriNex.util.TextConversion

Imports VelriNex.EAUtil
Imports VelriNex.EAUtil.EAObjectChecks

Imports PririLia




Namespace xeaObject

Public Class xeaConnector
    Implements I_xeaObject

    Private _Name As String
    Public Property EAName() As String Implements I_xeaObject.EAName
        Set(name As String)
            _Name = name
        End Set
        Get
            Return _Name
        End Get
    End Property

    Private _ID As Integer
    Public Property EAID() As Integer Implements I_xeaObject.EAID
        Set(ID As Integer)
            _ID = ID
        End Set
        Get
            Return _ID
        End Get
    End Property

    ''' <summary>
    ''' Holds the Connector given to the constructor; setValue and getValue cast it back with CType,
    ''' so they expect a Connector here.
    ''' </summary>
    Private _EAFObject As Object
    Public Property EAItemObject() As Object Implements I_xeaObject.EAItemObject
        Set(obj As Object)
            _EAFObject = obj
        End Set
        Get
            Return _EAFObject
        End Get
    End Property

    Private _ItemType As String
    Public Property EAItemType() As String Implements I_xeaObject.EAItemType
        Set(type As String)
            _ItemType = type
        End Set
        Get
            Return _ItemType
        End Get
    End Property

    Private _Stereotype As String
    Public Property EAStereotype() As String Implements I_xeaObject.EAStereotype
        Set(type As String)
            _Stereotype = type
        End Set
        Get
            Return _Stereotype
        End Get
    End Property

    Private _MetaType As String
    ''' <summary>
    ''' Not part of I_xeaObject; the constructor sets it to an empty string rather than reading
    ''' anything from the connector.
    ''' </summary>
    Public Property EAMetaType() As String
        Set(type As String)
            _MetaType = type
        End Set
        Get
            Return _MetaType
        End Get
    End Property

    ''' <summary>
    ''' Fixed for this class, so callers holding an I_xeaObject can tell it is a connector without
    ''' inspecting EAItemObject.
    ''' </summary>
    Public ReadOnly Property xeaType() As xeaObjectType Implements I_xeaObject.xeaType
        Get
            Return xeaObjectType.Connector
        End Get
    End Property

    ''' <summary>
    ''' EAItemObject is assigned first, so it is set even if a later read throws. Any exception, for
    ''' example from a Nothing pConnector, is logged and not rethrown, and the properties not yet
    ''' reached keep their defaults.
    ''' </summary>
    Sub New(pConnector As Connector)

        Try
            EAItemObject = pConnector
            EAName = pConnector.Name
            EAID = pConnector.ConnectorID
            EAItemType = pConnector.Type
            EAStereotype = pConnector.Stereotype
            EAMetaType = ""
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when ValidObjectGUID accepts the GUID and the repository lookup then
    ''' completes; any exception is logged and gives False.
    ''' </summary>
    Public Shared Function isValidConnectorGUIDForThisModel(pRepository As Repository, pGUID As String) As Boolean

        Try
            If ValidObjectGUID(pRepository, pGUID) Then

                ' Reaching the next line without a throw is what makes the result True; the lookup
                ' result itself is not inspected.
                Dim tConnector As Connector = pRepository.GetConnectorByGuid(pGUID)
                Return True
            End If
        Catch ex As Exception
            xeaLogger.reportException("XEA Item Checks - isValidConnectorGUIDForThisModel exception", ex.ToString)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Exact, case-sensitive match against xeaConnectorDefinitions.validConnectorTypes:
    ''' "Dependency" gives True, "dependency" gives False.
    ''' </summary>
    Public Shared Function isValidConnectorType(pType As String) As Boolean
        Try
            If xeaConnectorDefinitions.validConnectorTypes.Contains(pType) Then
                Return True
            End If
        Catch ex As Exception
            xeaLogger.reportException("CF_ModelInformation - isValidConnectorType exception", ex.ToString())
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Returns False only when an exception is caught; unknown fields and rejected types are logged
    ''' but still return True.
    ''' </summary>
    Public Function setValue(ByRef pRepository As Repository, pField As String, pValue As String, isRTF As Boolean) As Boolean Implements I_xeaObject.setValue

        Try
            Dim tConnector As Connector = CType(EAItemObject, Connector)

            ' "TV.Owner" sends the tag name "Owner" to the tagged-value handler, with True always
            ' passed as its fifth argument.
            If Left(pField, 3) = "TV." Then
                xeaConnectorTaggedValues.setValue(pRepository, tConnector, Right(pField, Len(pField) - 3), pValue, True, isRTF)
                Return True
            End If

            Select Case pField
                Case "connector.Alias"
                    tConnector.Alias = convertToCorrectFormatForEA(pRepository, pValue, EATypes.EAString, False)
                    ' Each branch calls Update so the changed property is written to the
                    ' repository.
                    tConnector.Update()
                Case "connector.Name"
                    ' Name is the one field assigned as given, without passing through
                    ' convertToCorrectFormatForEA.
                    tConnector.Name = pValue
                    tConnector.Update()
                Case "connector.Notes"
                    ' Notes is the only field where the caller's isRTF flag reaches the
                    ' conversion; the other fields always pass False.
                    tConnector.Notes = convertToCorrectFormatForEA(pRepository, pValue, EATypes.EAString, isRTF)
                    tConnector.Update()
                Case "connector.Stereotype"
                    tConnector.Stereotype = convertToCorrectFormatForEA(pRepository, pValue, EATypes.EAString, False)
                    tConnector.Update()
                Case "connector.Direction"
                    tConnector.Direction = convertToCorrectFormatForEA(pRepository, pValue, EATypes.EAString, False)
                    tConnector.Update()
                Case "connector.Type"
                    ' The raw value is checked before conversion, so it must already match a type
                    ' name exactly.
                    If isValidConnectorType(pValue) Then
                        tConnector.Type = convertToCorrectFormatForEA(pRepository, pValue, EATypes.EAString, False)
                        tConnector.Update()
                    Else
                        xeaLogger.write("Value for connector " & tConnector.Name & " type not valid - ignored")
                    End If

                Case Else
                    xeaLogger.reportException("Set connector value from control error : " & pField & " text " & pValue)
            End Select


        Catch ex As Exception
            xeaLogger.reportException(" set connector value from control exception : " & ex.ToString)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Unknown field names and caught exceptions both yield an empty string, so callers cannot tell
    ''' them apart from an empty field.
    ''' </summary>
    Public Function getValue(ByRef pRepository As Repository, pField As String) As String Implements I_xeaObject.getValue

        ' This cast and the tagged-value call below sit outside the Try, so anything they throw
        ' reaches the caller.
        Dim tConnector As Connector = CType(EAItemObject, Connector)

        ' "n/a" marks a field with nothing to read and returns an empty string without touching
        ' the connector.
        If pField = "n/a" Then
            Return ""
        End If
        If Left(pField, 3) = "TV." Then
            Return xeaConnectorTaggedValues.getValue(pRepository, tConnector, Right(pField, Len(pField) - 3))
        End If

        Dim rValue = ""
        Try

            Select Case pField

                Case "connector.Alias"
                    rValue = tConnector.Alias
                    Exit Select
                Case "connector.Name"
                    rValue = tConnector.Name
                    Exit Select
                Case "connector.Notes"
                    rValue = tConnector.Notes
                    Exit Select
                Case "connector.Stereotype"
                    rValue = tConnector.Stereotype
                    Exit Select

                Case "connector.Type"
                    rValue = tConnector.Type
                    Exit Select
                Case "connector.Direction"
                    rValue = tConnector.Direction
                    Exit Select

            End Select
        Catch ex As Exception
            xeaLogger.reportException("XEA Connector Content -  get connector value exception " & ex.ToString)
        End Try

        Return rValue
    End Function

    ''' <summary>
    ''' Builds the stereotype names whose AppliesTo equals the lowercased connector type. An empty
    ''' stereotype is listed as "&lt;All&gt;", and duplicates are dropped.
    ''' </summary>
    Public Shared Function getListOfConnectorStereotypes(pRepository As Repository, Optional pConnectorType As String = "Dependency") As ArrayList

        Dim rList = New ArrayList

        ' With no repository, an empty list is returned and no query runs.
        If pRepository Is Nothing Then Return rList

        ' The default "Dependency" becomes "dependency" before it is placed in the query.
        pConnectorType = pConnectorType.ToLower()
        Try

            rList.Clear()
            ' Single quotes are doubled so the value stays inside the SQL literal: "a'b" becomes
            ' 'a''b'.
            Dim tSQL = "select Distinct Stereotype FROM t_stereotypes where (AppliesTo = '" & pConnectorType.Replace("'", "''") & "' )  "
            Dim tResults = pRepository.SQLQuery(tSQL)
            ' SQLQuery returns the rows as XML text, so the rows and the Stereotype column are cut
            ' out as text between tags.
            Dim tRows = EADatabaseResults.findTextBetween(tResults, "<Row>", "</Row>")
            For Each iRow As String In tRows
                Dim tStereotype = EADatabaseResults.findFirstTextBetween(iRow, "<Stereotype>", "</Stereotype>")
                If tStereotype = "" Then
                    tStereotype = "<All>"
                End If
                rList.Add(tStereotype)
            Next


            ' Second pass over the undistinct rows; only names not already present are added
            ' (ArrayList.Contains, case-sensitive), so the first pass's order is kept.
            tSQL = "select Stereotype FROM t_stereotypes where (AppliesTo = '" & pConnectorType.Replace("'", "''") & "' )  "
            tResults = pRepository.SQLQuery(tSQL)

            tRows = EADatabaseResults.findTextBetween(tResults, "<Row>", "</Row>")
            For Each iRow As String In tRows
                Dim tStereotype = EADatabaseResults.findFirstTextBetween(iRow, "<Stereotype>", "</Stereotype>")
                If tStereotype = "" Then
                    tStereotype = "<All>"
                End If
                If Not rList.Contains(tStereotype) Then
                    rList.Add(tStereotype)
                End If
            Next

        Catch ex As Exception
            ' On an exception, whatever rows were already added are still returned.
            xeaLogger.reportException("XEA Connector Content - stereotype Create List exception", ex.ToString)
        End Try

        Return rList
    End Function
    ''' <summary>
    ''' Removes every connector between pElement and the element whose ElementID is pID that has
    ''' type pCT and stereotype pCST, in either direction.
    ''' </summary>
    Public Shared Function deleteConnectionBetweenElements(pRepository As Repository, pElement As Element, pID As Integer, pCT As String, pCST As String) As Boolean

        Try
            If pElement Is Nothing Then
                xeaLogger.reportApplicationError("Element null")
                Return False
            End If

            Dim tDestElement As Element = pRepository.GetElementByID(pID)
            Dim tConnector As Connector = doesConnectorExistBetweenElements(pElement, tDestElement, pCT, pCST)
            Dim tI As Integer = 0
            ' Each pass deletes one match, then looks again, so several matching connectors are
            ' all removed.
            While Not (tConnector Is Nothing Or tI > 10)
                Dim tFoundConnector As Connector = Nothing
                ' Finds the match's index in pElement.Connectors by comparing ConnectorID, because
                ' Delete takes an index rather than a connector.
                For i As Integer = pElement.Connectors.Count - 1 To 0 Step -1
                    tFoundConnector = pElement.Connectors.GetAt(i)

                    If tConnector.ConnectorID = tFoundConnector.ConnectorID Then
                        tFoundConnector = pElement.Connectors.GetAt(i)
                        pElement.Connectors.Delete(i)
                        ' Refresh reloads the collection so the next lookup no longer sees the
                        ' deleted connector.
                        pElement.Connectors.Refresh()
                        Exit For
                    End If
                Next
                tConnector = doesConnectorExistBetweenElements(pElement, tDestElement, pCT, pCST)
            End While

            If tI > 10 Then
                xeaLogger.write("Lots of connections not deleted for between " & pElement.Name & " and " & tDestElement.Name)
                Return False
            End If
            ' True means no matching connector remains; an exception is logged and falls through
            ' to False.
            Return True

        Catch ex As Exception
            xeaLogger.reportException("FG_Buttonhandlers deleteExistingUnwantedMatchingConnections exception", ex.ToString)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Returns True only when a new connector was created. An existing match of the same type and
    ''' stereotype, in either direction, leaves the model unchanged and returns False.
    ''' </summary>
    Public Shared Function addConnectionBetweenElements(pRepository As Repository, pElement As Element, pID As Integer, pCT As String, pCST As String) As Boolean

        Try
            If pElement Is Nothing Then
                xeaLogger.reportApplicationError("Element null")
                Return False
            End If
            Dim tDestElement As Element = pRepository.GetElementByID(pID)
            Dim tExists = doesConnectorExistBetweenElements(pElement, tDestElement, pCT, pCST)
            If tExists Is Nothing Then
                Try
                    ' The connector is added to pElement's collection with an empty name and type
                    ' pCT; only the supplier end is set explicitly, to the destination element.
                    Dim tConnector As Connector = pElement.Connectors.AddNew("", pCT)
                    tConnector.SupplierID = tDestElement.ElementID
                    tConnector.Stereotype = pCST
                    tConnector.Update()
                    ' Both ends are refreshed so each element's connector collection includes the
                    ' new connector.
                    pElement.Connectors.Refresh()
                    tDestElement.Connectors.Refresh()
                    Return True
                Catch ex As Exception
                    ' A type the model rejects surfaces here. The user is warned and the exception
                    ' is logged, then execution falls through to return False.
                    Dim tMessage = "Failed to add connector of type: " & pCT & " between " & pElement.Name & " and " & tDestElement.Name & ControlChars.NewLine & "Possible illegal connection type required - if in related element check defined connection type"
                    eafMsgBox.say(tMessage, MsgBoxStyle.OkOnly, MsgBoxStyle.Exclamation, "Illegal connection type", 0)
                    xeaLogger.reportException("Failed to add connector of type: " & pCT & " possibly illegal connection: ", ex.ToString)
                End Try

            End If
        Catch ex As Exception
            xeaLogger.reportException("FG_Buttonhandlers connectCurrentElementToListOfElements exception", ex.ToString)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Returns the first connector in pSrcElement.Connectors whose ends join the two elements and
    ''' whose Type and Stereotype equal pCT and pCST, or Nothing when none matches or an error
    ''' occurs.
    ''' </summary>
    Friend Shared Function doesConnectorExistBetweenElements(pSrcElement As Element, pDesElement As Element, pCT As String, pCST As String) As Connector


        Try
            If pSrcElement Is Nothing Or pDesElement Is Nothing Then
                xeaLogger.reportApplicationError("Either Source or Destination element is null")
                Return Nothing
            End If
            ' For a self-link both ends are the same element, so client and supplier IDs must
            ' both match it.
            If pSrcElement.ElementID = pDesElement.ElementID Then
                For Each iConnector As Connector In pSrcElement.Connectors
                    If iConnector.ClientID = pSrcElement.ElementID And iConnector.SupplierID = pDesElement.ElementID Then
                        If iConnector.Type = pCT And iConnector.Stereotype = pCST Then
                            Return iConnector
                        End If
                    End If
                Next
            Else
                For Each iConnector As Connector In pSrcElement.Connectors
                    ' And binds tighter than Or, so this reads as (A And B) Or (C And D). With
                    ' source 5 and destination 9, a connector with Client 5/Supplier 9 or Client
                    ' 9/Supplier 5 matches.
                    If iConnector.SupplierID = pSrcElement.ElementID And iConnector.ClientID = pDesElement.ElementID Or
                       iConnector.SupplierID = pDesElement.ElementID And iConnector.ClientID = pSrcElement.ElementID Then
                        If iConnector.Type = pCT And iConnector.Stereotype = pCST Then
                            Return iConnector
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            xeaLogger.reportException("FG_Buttonhandlers isLinkBetweenElements exception", ex.ToString)
        End Try

        Return Nothing
    End Function

End Class
End Namespace
