Imports PririLia
Imports System.Windows.Forms
Imports VelriNex.EAUtil
Imports VelriNex.MDG

Namespace xeaObject
    ''' <summary>
    ''' xTool functions and operations for the tagged values.
    ''' This class contains just the xTool & Element TaggeValues routiness 
    ''' Use velvivanObjectTags() for Tagged Value information not from element or project
    ''' </summary>
    ''' <remarks></remarks>
    Public Class xeaElementTaggedValues

        ''' <summary>
        ''' Get the value of a Tagged Value from an element
        ''' </summary>
        ''' <param name="pRepository">EA Repository</param>
        ''' <param name="pElement">The element</param>
        ''' <param name="pTV">the tagged value to find ofr this element</param>
        ''' <returns>return the value </returns>
        ''' <remarks></remarks>
        Public Shared Function getElementTaggedValueValue(pRepository As EA.Repository, ByVal pElement As EA.Element, ByVal pTV As String) As String
            ' Only the first tag whose name equals pTV is read. "" is returned when none matches,
            ' when the tag's value is empty, or when anything throws, a Nothing element included.
            ' The caller cannot tell these cases apart.
            Dim vTV As EA.TaggedValue
            Try
                For Each vTV In pElement.TaggedValues()
                    If vTV.Name = pTV Then
                        ' The value is read again through the repository, and a "<memo>" value is
                        ' replaced by the tag's Notes.
                        Return tvElementValueFrom(pRepository, vTV)
                    End If
                Next
            Catch ex As Exception
                xeaLogger.reportException("VelriNex Tagged Value Functions - Get Tagged value Data error ", ex.ToString)
            End Try
            Return ""
        End Function
        ''' <summary>
        ''' Get a Tagged Value from an element
        ''' </summary>
        ''' <param name="pRepository">EA Repository</param>
        ''' <param name="pElement">The element</param>
        ''' <param name="pTV">the tagged value to find ofr this element</param>
        ''' <returns>returns the tagged value</returns>
        ''' <remarks></remarks>
        Public Shared Function getElementTaggedValue(pRepository As EA.Repository, pElement As EA.Element, pTV As String) As EA.TaggedValue
            ' Returns Nothing both when no tag has that name and when reading the collection
            ' throws.
            Dim vTV As EA.TaggedValue
            Try
                For Each vTV In pElement.TaggedValues()
                    If vTV.Name = pTV Then
                        Return vTV
                    End If
                Next
            Catch ex As Exception
                xeaLogger.reportException("VelriNex Tagged Value Functions - Get Tagged value Data error ", ex.ToString)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Save the input tagged value to the repository element
        ''' </summary>
        ''' <param name="pRepository">EA Repository</param>
        ''' <param name="pElement">The Repository element</param>
        ''' <param name="pTVName">The tagged value type to be written</param>
        ''' <param name="pValue">The tagged value</param>
        ''' <returns>true if successful</returns>
        ''' <remarks>false if an error occurs</remarks>
        Public Shared Function setElementTaggedValue(ByRef pRepository As EA.Repository,
                                                     ByRef pElement As EA.Element,
                                                     pTVName As String,
                                                     pValue As String,
                                                     Optional pAllowNullValue As Boolean = True,
                                                     Optional isRTF As Boolean = False) As Boolean
            Try
                ' A locked element is left alone, and False is returned before any lookup.
                If pElement.Locked Then
                    xeaLogger.write("Element " & pElement.Name & "islocked so tagged value " & pTVName & " has not been updated", xeaLogger.XEALogLevel.Info, "")
                    Return False
                End If
                'do not set the tagged value to nullif it has not got data
                If Len(pValue) < 1 And pAllowNullValue = False Then Return False
                '
                'Find if tagged value exists - if not add it to the element From the repository
                '
                Dim eaTV As EA.TaggedValue = Nothing
                ' When GetByName throws, eaTV stays Nothing and the tag is added as new. The Count
                ' test skips the lookup on an element with no tags.
                Try
                    If pElement.TaggedValues.Count > 0 Then
                        eaTV = pElement.TaggedValues.GetByName(pTVName)
                    End If
                Catch ex As Exception
                    'item was not found - proceed to add the tagged value
                End Try
                '
                ' If the tagged value was not found a new tagged value needs to be created and save the new set value
                '
                If eaTV Is Nothing Then
                    ' A value longer than 255 characters, or any RTF value, goes to Notes with
                    ' Value set to "<memo>". A 256-character value is stored in Notes, while one
                    ' of exactly 255 stays in Value.
                    If Len(pValue) > 255 Or isRTF Then
                        eaTV = pElement.TaggedValues.AddNew(pTVName, "<memo>")
                        eaTV.Notes = pValue 'save memo to the notes section
                        ' The plain copy just written is replaced by the text GetFieldFromFormat
                        ' produces from the RTF input.
                        If isRTF = True Then
                            eaTV.Notes = pRepository.GetFieldFromFormat("RTF", pValue)
                        End If
                    Else
                        eaTV = pElement.TaggedValues.AddNew(pTVName, pValue)
                    End If
                Else 'name was found in repository so save the new value
                    ' Same 255-character rule as for a new tag. A short value only replaces Value;
                    ' Notes keeps what it held before.
                    If Len(pValue) > 255 Or isRTF Then  'edit box character limit
                        eaTV.Value = "<memo>"
                        eaTV.Notes = pValue 'save memo to the notes section
                        If isRTF = True Then
                            eaTV.Notes = pRepository.GetFieldFromFormat("RTF", pValue)
                        End If
                    Else
                        eaTV.Value = pValue
                    End If
                End If
                'Update the EA engine
                If eaTV IsNot Nothing Then
                    ' The element is updated and refreshed only when the tag's own Update returns
                    ' True. Otherwise False is returned and the element is not touched.
                    If eaTV.Update Then 'update repository with any changes
                        ' The collection is refreshed before the element itself is updated and
                        ' re-read.
                        pElement.TaggedValues.Refresh() 'refresh the object value details into the xTool
                        'UPDATE THE EA ENGINE
                        pElement.Update()
                        pElement.Refresh()
                        Return True 'tagged value was set prior to setup completion
                    End If
                End If
            Catch ex As Exception
                xeaLogger.reportException("VelriNex Tagged Value Functions - Set Tagged value Data error ", ex.ToString)
            End Try

            ' False is also returned when pValue is empty and pAllowNullValue is False, and after
            ' any exception.
            Return False
        End Function

        Public Sub outputElementTVsToDebugWindow(ByVal pMessage As String, ByVal pElement As EA.Element)
            Try
                Dim vDBG As Object = ""
                If pElement.TaggedValues.Count > 0 Then
                    For i As Integer = 0 To pElement.TaggedValues.Count - 1
                        vDBG = "Name = " & pElement.TaggedValues.GetAt(i).name & " value = " & pElement.TaggedValues.GetAt(i).value
                    Next
                End If
            Catch ex As Exception
                xeaLogger.reportException("VelriNex Tagged Value Functions -  out TVs exception", ex.ToString)
            End Try


        End Sub
        ''' <summary>
        ''' getListOfTaggedValuesForElement
        ''' Method that returns a list of Tagged values for an element type.
        ''' The returned list from EA tool box does not return all the tagged values
        ''' associated and registered in the EA XML
        ''' Some tagged values are stored either as:
        '''   the base class tagged value (not custom and amtched the EA core tagged values) or 
        '''   Extended tagged values - the stereotyped values associated with the base class
        ''' The method uses EA native SQL query instead of the provided XML methods
        ''' SQL query's result (NUI or GUI) are expected to be XML structured.
        ''' The method queries the EA database based on the element type thru the EA SQL query.
        ''' </summary>
        ''' <param name="pRepository">EA Baseclass element type</param>
        ''' <param name="pElementType">Base class type name for which the Tagged values are listed</param>
        ''' <param name="pMDG">MDG technology name</param>
        ''' <returns>ArrayList of tagged values strings</returns>
        ''' <remarks></remarks>
        Public Shared Function getListOfTaggedValuesForElement(pRepository As EA.Repository, pElementType As String, pMDG As String) As ArrayList
            ' pElementType is used only on the MDG path. The database path lists tag names from
            ' every element.
            Dim vReturnTaggedValues As New ArrayList
            Dim vElementTaggedValues As ArrayList
            'the table naem is different in MySQL and SQL Server.  Both case but different so get it right!
            Dim pObjectProperties As String = "T_OBJECTPROPERTIES"
            ' MySQL gets the lower-case table name; every other database keeps the upper-case one.
            If VelriNex.EAUtil.EADatabaseSupportFunctions.databaseType(pRepository) = VelriNex.EAUtil.EADatabaseSupportFunctions.dbmsType.dbmsMySql Then
                pObjectProperties = "t_objectproperties"
            End If
            ' An empty name and cNOMDG both mean that no technology is selected.
            If pMDG = "" Or pMDG = xeaElementDefinitions.cNOMDG Then 'no MDG selected, return the EA tagged values
                Try
                    vReturnTaggedValues.Clear()
                    ' Distinct removes repeats. The list is returned in the order the database
                    ' gives, unsorted, unlike the MDG path.
                    Dim vTV_SQLquery As String = "select Distinct Property FROM " & pObjectProperties
                    Dim vQueryResult As String = pRepository.SQLQuery(vTV_SQLquery)
                    ' retrieve the tagged value list thru XML response mechanism
                    For Each vTV As String In EADatabaseResults.findTextBetween(vQueryResult, "<Row>", "</Row>")
                        Dim vTaggedValue As String = EADatabaseResults.findFirstTextBetween(vTV, "<Property>", "</Property>")
                        ' Names starting with "eaForms" are left out; the test compares the first
                        ' seven characters.
                        If Left(vTaggedValue, Len("eaForms")) <> "eaForms" Then
                            vReturnTaggedValues.Add(vTaggedValue)
                        End If
                    Next
                    Return vReturnTaggedValues
                Catch ex As Exception
                    xeaLogger.reportException("getListOfTaggedValuesForElement exception", ex.ToString)
                End Try
            Else 'use the MDG definitions
                Try 'populating tagged values from MDG
                    vReturnTaggedValues.Clear()
                    ' setMDG runs before currentMDGStereoTypedElementInformation is read, so the
                    ' calls must stay in this order.
                    MDGInformation.setMDG(pMDG)
                    ' An element type the technology does not list yields an empty list, not
                    ' Nothing.
                    If MDGInformation.currentMDGStereoTypedElementInformation.ContainsKey(pElementType) Then
                        Dim vStereotypedInformation As MDG.StereotypedMDGInformation = MDGInformation.currentMDGStereoTypedElementInformation(pElementType)
                        For Each vTagItem As TagItem In vStereotypedInformation.TagItems
                            vReturnTaggedValues.Add(vTagItem.tTagname)
                        Next
                        'get the tagged values defined for the BaseClass type stereotyped elements
                        vElementTaggedValues = getListOfTaggedValuesForStereotypedElement(pRepository, vStereotypedInformation.MDGType, vStereotypedInformation.StereotypedItem)
                        ' The database list repeats a name once per stereotyped object. Contains
                        ' keeps only one copy, and the TagItems names are added first, before the
                        ' sort.
                        If Not vElementTaggedValues Is Nothing Then
                            For Each vTaggedValue As String In vElementTaggedValues
                                If Not vReturnTaggedValues.Contains(vTaggedValue) Then
                                    vReturnTaggedValues.Add(vTaggedValue)
                                End If

                            Next
                        End If
                        'modifye return data
                        vReturnTaggedValues.Sort()
                    End If
                    Return vReturnTaggedValues
                Catch ex As Exception
                    xeaLogger.reportException("getListOfTaggedValuesForElement MDG exception", ex.ToString)
                End Try
            End If
            ' Reached only after an exception. Nothing means failure, while an empty list means no
            ' names were found.
            Return Nothing 'exception or TV associated were not found under the EA design repository for the given element type
        End Function


        ''' <summary>
        ''' getListOfTaggedValuesForStereotypedElement
        ''' provided that an element has a not null stereoptype and it has xTool and original EA defined tagged values,
        ''' the tagged values will be stored as the list of those items. A SQL query should be conducted within the 
        ''' EA database to get the real corresponding tagged values.
        ''' </summary>
        ''' <param name="pRepository"></param>
        ''' <param name="pElementType">Name of the base class to which TV are assigned.</param>
        ''' <param name="pStereotype">the XML name of the stereotype set on a base class type</param>
        ''' <returns>the return strings lists the tagged values assigned to a stereotyped resource</returns>
        ''' <remarks></remarks>
        Friend Shared Function getListOfTaggedValuesForStereotypedElement(pRepository As EA.Repository, pElementType As String, pStereotype As String) As ArrayList
            Dim vReturnTaggedValues As New ArrayList
            Try
                ' Single quotes are doubled so each name stays inside its SQL literal: a'b becomes
                ' a''b. One row comes back per object and property, so a property set on many
                ' objects repeats.
                Dim vQueryResult As String, vTV_SQLquery As String = "Select T_OBJECT.Object_Type,T_OBJECT.Object_ID,T_OBJECT.Stereotype,T_OBJECTPROPERTIES.Object_ID,T_OBJECTPROPERTIES.Property FROM T_OBJECT,T_OBJECTPROPERTIES WHERE T_Object.Object_ID = T_OBJECTPROPERTIES.Object_ID AND T_OBJECT.Object_Type='" & Replace(pElementType, "'", "''") & "' AND T_OBJECT.Stereotype='" & Replace(pStereotype, "'", "''") & "'"
                ' Same query with lower-case table names for MySQL.
                If VelriNex.EAUtil.EADatabaseSupportFunctions.databaseType(pRepository) = VelriNex.EAUtil.EADatabaseSupportFunctions.dbmsType.dbmsMySql Then
                    vTV_SQLquery = "Select t_object.Object_Type,t_object.Object_ID,t_object.Stereotype,t_objectproperties.Object_ID,t_objectproperties.Property FROM t_object,t_objectproperties WHERE t_object.Object_ID = t_objectproperties.Object_ID AND t_object.Object_Type='" & Replace(pElementType, "'", "''") & "' AND t_object.Stereotype='" & Replace(pStereotype, "'", "''") & "'"
                End If
                vReturnTaggedValues.Clear()
                ' SQLQuery returns XML text. Each <Row> element yields one Property value.
                vQueryResult = pRepository.SQLQuery(vTV_SQLquery)
                ' retrieve the tagged value list thru XML response mechanism
                For Each vTV As String In EADatabaseResults.findTextBetween(vQueryResult, "<Row>", "</Row>")
                    vReturnTaggedValues.Add(EADatabaseResults.findFirstTextBetween(vTV, "<Property>", "</Property>"))
                Next
            Catch ex As Exception
                xeaLogger.reportException("getListOfTaggedValuesForStereotypedElement MDG exception", ex.ToString)
            End Try
            ' Always returns a list, empty after an exception, never Nothing.
            Return vReturnTaggedValues
        End Function

        Private Shared Function tvElementValueFrom(ByRef pRepository As EA.Repository, ByVal tv As EA.TaggedValue) As String
            '
            ' So find the element that is the tagged value owner
            ' Open up the element and print out the tagged values
            ' must check item type against tag and if EnumerationValue against Items
            '
            Try
                For Each TV_Item As EA.PropertyType In pRepository.PropertyTypes
                    Dim vDUMMY As String = ""
                    vDUMMY = "PropertyTypes" & vbCrLf
                    vDUMMY &= "Description " & TV_Item.Description & vbCrLf
                    vDUMMY &= "Detail " & TV_Item.Detail & vbCrLf
                    vDUMMY &= "Tag " & TV_Item.Tag & vbCrLf
                    vDUMMY &= "=============================================" & vbCrLf
                    If TV_Item.Tag = tv.Name Then
                        If TV_Item.Detail.Contains("Authors") Then
                            For Each A As Object In pRepository.Authors
                                ' A.Name will get you the name of the person.
                            Next
                        End If
                    End If
                Next
                '
                ' Step 1 find element - ensure that the element can be opened
                '
                Dim pElement As EA.Element
                ' The tag is looked up again on the element fetched by its ElementID, rather than
                ' read from the passed object.
                pElement = pRepository.GetElementByID(tv.ElementID)
                '
                ' Step 2 find the element tagged value from the element
                '
                Dim eaTV As EA.TaggedValue = Nothing
                ' There is no Exit For, so the last tag with that name wins, while
                ' getElementTaggedValueValue picks the first.
                For Each elTV As EA.TaggedValue In pElement.TaggedValues
                    If elTV.Name = tv.Name Then
                        eaTV = elTV
                    End If
                Next
                ' If no tag matched, eaTV is Nothing, this line throws, and "" is returned.
                Dim returnTV As String = eaTV.Value
                tv = eaTV
                'need to get the notes if this is a WFT<memo> thing
                If tv.Value = "<memo>" Then
                    Return tv.Notes
                Else
                    Return tv.Value
                End If
            Catch ex As Exception
                xeaLogger.reportException("VelriNex Tagged Value Functions - Unable to print tagged value for TV: " & tv.Name, ex.ToString)
                Return ""
            End Try
        End Function

        Private Sub New()
            'Class cannot be created
        End Sub

    End Class
End Namespace
