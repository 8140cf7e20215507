' Reads, writes and lists tagged values on Enterprise Architect connectors, using a connector's
' TaggedValues collection or the repository database. Lookups match a tag by exact name. When a
' tag's Value is the "<memo>" marker, the real text is taken from Notes, and setValue writes long
' or RTF text that way so the two sides agree. The listing function either queries the distinct
' property names stored in the connector tag table, or builds a sorted list from the currently
' selected MDG's definition for a connector type. It then merges in names from
' getListOfTaggedValuesForStereotypedConnector. Errors are logged through PririLia.xeaLogger and
' turn into empty, Nothing or False results.
Imports EA

Namespace xeaObject
Public Class xeaConnectorTaggedValues
    ''' <summary>
    ''' Returns the text of the first tag whose name equals pTV exactly. If there is no match or an
    ''' exception occurs, it returns an empty string.
    ''' </summary>
    Public Shared Function getValue(ByVal pRepository As EA.Repository, ByVal pConnector As EA.Connector, ByVal pTV As String) As String
        Try
            For Each tvPair As EA.ConnectorTag In pConnector.TaggedValues
                If (tvPair.Name = pTV) Then
                    Return tvConnectorValueFrom(pRepository, tvPair)
                End If
            Next
        Catch ex As Exception
            PririLia.xeaLogger.reportException("VelriNex Tagged Value Functions - Get Tagged value Data error ", ex.ToString)
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Return the Tagged value for thte connector for the pTV
    ''' </summary>
    Public Shared Function getConnectorTaggedValue(ByVal pRepository As EA.Repository, ByVal pConnector As EA.Connector, ByVal pTV As String) As EA.ConnectorTag
        ' Same exact-name search as getValue, but returns the ConnectorTag object itself so the
        ' caller can read Value and Notes or change them. It returns Nothing when no tag matches.
        Try
            For Each tvPair As EA.ConnectorTag In pConnector.TaggedValues
                If (tvPair.Name = pTV) Then
                    Return tvPair
                End If
            Next
        Catch ex As Exception
            PririLia.xeaLogger.reportException("VelriNex Tagged Value Functions - Get Tagged value Data error ", ex.ToString)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' take a tagged value and get the text value (this manages not showing memo for example )
    ''' </summary>
    Private Shared Function tvConnectorValueFrom(ByRef pRepository As EA.Repository, ByVal tv As EA.ConnectorTag) As String
        ' Any failure in this function, including a lookup that finds no tag, is logged and yields
        ' an empty string.
        Try
            For Each lPropertyType As PropertyType In pRepository.PropertyTypes
                If lPropertyType.Tag = tv.Name Then
                    If lPropertyType.Detail.Contains("Authors") Then
                        For Each author In pRepository.Authors
                        Next
                    End If
                End If
            Next

            ' The connector is fetched again by the tag's ConnectorID and the tag is found afresh
            ' by name. Because the loop does not exit early, the last tag with that name is the
            ' one used.
            Dim connector As EA.Connector = pRepository.GetConnectorByID(tv.ConnectorID)
            Dim temp As String
            Dim lNewtv As EA.ConnectorTag = Nothing
            For Each testtv As EA.ConnectorTag In connector.TaggedValues
                If testtv.Name = tv.Name Then
                    lNewtv = testtv
                End If
            Next
            ' If no tag on the re-read connector has the name, lNewtv is still Nothing and this
            ' line throws, which leads to the Catch below.
            temp = lNewtv.Value
            tv = lNewtv
            ' "<memo>" in Value marks text kept in Notes, matching how setValue stores values
            ' longer than 255 characters or RTF.
            If tv.Value = "<memo>" Then
                Return tv.Notes
            End If
            Return tv.Value
        Catch ex As Exception
            PririLia.xeaLogger.reportException("VelriNex Tagged Value Functions - Unable to print tagged value for TV: " & tv.Name, ex.ToString)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' set the tagged value on the Connector to the value
    ''' </summary>
    Public Shared Function setValue(ByRef pRepository As EA.Repository, ByRef pConnector As EA.Connector, ByVal pTVName As String, ByVal pValue As String, Optional ByVal pAllowNullValue As Boolean = True, Optional ByVal isRTF As Boolean = False) As Boolean
        Try
            ' An empty value is refused only when the caller passes pAllowNullValue = False, and
            ' the default True allows blank tags.
            If (Len(pValue) < 1) And (pAllowNullValue = False) Then
                Return False
            Else
                Dim lTag As EA.ConnectorTag = Nothing
                Try
                    ' GetByName is called only on a non-empty collection. Any lookup exception is
                    ' swallowed so lTag stays Nothing and a new tag is added instead.
                    If (pConnector.TaggedValues.Count > 0) Then
                        lTag = pConnector.TaggedValues.GetByName(pTVName)
                    End If
                Catch lexc As Exception

                End Try
                If lTag Is Nothing Then
                    ' Values longer than 255 characters or flagged as RTF go to Notes with Value
                    ' set to "<memo>". For example, a 300-character text becomes Value "<memo>"
                    ' with the text in Notes.
                    If (Len(pValue) > 255) Or (isRTF = True) Then
                        lTag = pConnector.TaggedValues.AddNew(pTVName, "<memo>")
                        lTag.Notes = pValue
                        If (isRTF = True) Then
                            ' For RTF the plain assignment above is replaced by the repository's
                            ' conversion of pValue from RTF format.
                            lTag.Notes = pRepository.GetFieldFromFormat("RTF", pValue)
                        End If
                    Else
                        lTag = pConnector.TaggedValues.AddNew(pTVName, pValue)
                    End If
                Else
                    If (Len(pValue) > 255) Or (isRTF = True) Then
                        lTag.Value = "<memo>"
                        lTag.Notes = pValue
                        If (isRTF = True) Then
                            lTag.Notes = pRepository.GetFieldFromFormat("RTF", pValue)
                        End If
                    Else
                        ' A short non-RTF value replaces Value only, and any earlier Notes text on
                        ' the existing tag is left as it was.
                        lTag.Value = pValue
                    End If
                End If
                If (Not lTag Is Nothing) Then
                    ' The collection is refreshed and the connector saved only when the tag's own
                    ' Update reports success. Otherwise the function falls through to return
                    ' False.
                    If (lTag.Update) Then
                        pConnector.TaggedValues.Refresh()
                        pConnector.Update()
                        Return True
                    End If
                End If
            End If
        Catch ex As Exception
            PririLia.xeaLogger.reportException("VelriNex Tagged Value Functions - Set Tagged value Data error ", ex.ToString)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Lists all the Tagged Values availible for the MDG type
    ''' uses the MDG XML files for the definitions, use the default EA if using that 
    ''' </summary>
    Friend Shared Function getListOfTaggedValuesForConnector(ByVal pRepository As EA.Repository, ByVal pConnectorType As String, ByVal pMDG As String) As ArrayList
        Dim listOfTV As ArrayList = New ArrayList
        ' The lowercase table name is used when the repository database is MySQL, and the
        ' uppercase form is used otherwise.
        Dim tblName As String = "T_CONNECTORTAG"
        If (EAUtil.EADatabaseSupportFunctions.databaseType(pRepository) = EAUtil.EADatabaseSupportFunctions.dbmsType.dbmsMySql) Then
            tblName = "t_connectortag"
        End If
        ' With no MDG or "EA Core Elements", every distinct property name stored on any connector
        ' in the repository is listed.
        If (pMDG = "") Or (pMDG = "EA Core Elements") Then
            Try
                listOfTV.Clear()
                Dim sql As String = "select Distinct Property FROM " & tblName
                Dim sqlQueryResponse As String = pRepository.SQLQuery(sql)
                ' SQLQuery returns XML text, and each <Row> block is parsed for its <Property>
                ' value.
                For Each line As String In EAUtil.EADatabaseResults.findTextBetween(sqlQueryResponse, "<Row>", "</Row>")
                    Dim propertyname As String = EAUtil.EADatabaseResults.findFirstTextBetween(line, "<Property>", "</Property>")
                    ' Names starting with "eaForms" are left out of the list.
                    If (Left(propertyname, Len("eaForms")) = "eaForms") Then
                        'Not incuded in the list 

                    Else
                        listOfTV.Add(propertyname)

                    End If

                Next
                Return listOfTV

            Catch ex As Exception
                PririLia.xeaLogger.reportException("getListOfTaggedValuesForConnector exception", ex.ToString)
            End Try

        Else
            Try
                listOfTV.Clear()
                ' The MDG must be selected first, because
                ' currentMDGStereoTypedConnectorInformation refers to the selected MDG.
                MDG.MDGInformation.setMDG(pMDG)
                ' An unknown connector type leaves the list empty, and an empty list rather than
                ' Nothing is returned.
                If MDG.MDGInformation.currentMDGStereoTypedConnectorInformation.ContainsKey(pConnectorType) Then
                    With MDG.MDGInformation.currentMDGStereoTypedConnectorInformation(pConnectorType)
                        For Each tag As MDG.TagItem In .TagItems
                            listOfTV.Add(tag.tTagname)
                        Next

                        ' Names from the stereotyped-connector query are appended only when not
                        ' already present, then the combined list is sorted.
                        Dim listOfStereotyped = getListOfTaggedValuesForStereotypedConnector(pRepository, .MDGType, .StereotypedItem)
                        If Not (listOfStereotyped Is Nothing) Then
                            For Each tv As String In listOfStereotyped
                                If (listOfTV.Contains(tv) = False) Then
                                    listOfTV.Add(tv)
                                End If
                            Next
                        End If
                        listOfTV.Sort()
                    End With

                End If
                Return listOfTV
            Catch ex As Exception
                PririLia.xeaLogger.reportException("getListOfTaggedValuesForConnectors MDG exception", ex.ToString)
            End Try
        End If
        ' Reached only after an exception in either branch, since both branches return their list
        ' from inside the Try.
        Return Nothing
    End Function

    ''' <summary>
    ''' Lists all the Tagged Values used on connectors in the repository
    ''' </summary>
    Friend Shared Function getListOfTaggedValuesForStereotypedConnector(ByVal pRepository As EA.Repository, ByVal pElementType As String, ByVal pStereotype As String) As ArrayList
        Dim listOfTV As ArrayList = New ArrayList
        Try
            ' The query is not filtered, so the result holds every distinct property name in
            ' T_CONNECTORTAG.
            Dim sql As String = "select distinct T_CONNECTORTAG.PROPERTY from T_CONNECTORTAG"
            listOfTV.Clear()
            Dim sqlQueryResponse As String = pRepository.SQLQuery(sql)
            For Each line As String In EAUtil.EADatabaseResults.findTextBetween(sqlQueryResponse, "<Row>", "</Row>")
                ' The tag searched for is <PROPERTY>, matching the column as written in this
                ' query.
                listOfTV.Add(EAUtil.EADatabaseResults.findFirstTextBetween(line, "<PROPERTY>", "</PROPERTY>"))
            Next

        Catch ex As Exception
            PririLia.xeaLogger.reportException("getListOfTaggedValuesForStereotypedElement MDG exception", ex.ToString)
        End Try
        ' Returns the list even after an exception, so the caller receives whatever rows were read
        ' before the failure and never Nothing.
        Return listOfTV
    End Function

    ''' <summary>
    ''' Private constructor, so the class serves only as a holder for its Shared functions.
    ''' </summary>
    Private Sub New()
    End Sub
End Class
End Namespace
