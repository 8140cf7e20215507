' Reads and writes tagged values on EA attributes and lists tag names for attribute forms,
' alongside a set of "attribute.X" field-name keys and a small wrapper for EA methods. getValue
' finds a tag by name and hands it to tvAttributeValueFrom, which re-reads it from the repository
' and returns its Notes when the value is the memo marker. setValue decides between a plain value
' and a memo tag with Notes from the text length and the RTF flag, then saves and refreshes.
' getListOfTaggedValuesForAttribute either queries the attribute tag table directly or merges the
' MDG stereotype's tags with a stereotyped-element lookup.
Imports PririLia

Namespace xeaObject

''' <summary>
''' Field-name keys of the form "attribute.&lt;Property&gt;"; cAttributeLength is the length of the
''' "attribute" prefix (9 characters), not counting the dot.
''' </summary>
Public Class xeaAttributeDefinitions
    Public Const cAttribute As String = "attribute"
    Public Const cAttributeLength As Integer = 9
    Public Const aAlias As String = "attribute.Alias"
    Public Const aAllowDuplicates As String = "attribute.AllowDuplicates"
    Public Const aID As String = "attribute.ID"
    Public Const aGUID As String = "attribute.GUID"
    Public Const aClassifiedID As String = "attribute.ClassifiedID"
    Public Const aContainer As String = "attribute.Container"
    Public Const aContainment As String = "attribute.Containment"
    Public Const aDefault As String = "attribute.Default"
    Public Const aIsCollection As String = "attribute.IsCollection"
    Public Const aIsConst As String = "attribute.IsConst"
    Public Const aIsDerived As String = "attribute.IsDerived"
    Public Const aIsID As String = "attribute.IsID"
    Public Const aIsOrdered As String = "attribute.IsOrdered"
    Public Const aIsStatic As String = "attribute.IsStatic"
    Public Const aLength As String = "attribute.Length"
    Public Const aLowerBound As String = "attribute.LowerBound"
    Public Const aName As String = "attribute.Name"
    Public Const aNotes As String = "attribute.Notes"
    Public Const aPos As String = "attribute.Pos"
    Public Const aPrecision As String = "attribute.Precision"
    Public Const aScale As String = "attribute.Scale"
    Public Const aStyle As String = "attribute.Style"
    Public Const aStereotype As String = "attribute.Stereotype"
    Public Const aSubsettedProperty As String = "attribute.SubsettedProperty"
    Public Const aType As String = "attribute.Type"
    Public Const aUpperBound As String = "attribute.UpperBound"
    Public Const aVisibility As String = "attribute.Visibility"
    Public Const aObjectType As String = "attribute.ObjectType"

    ''' <summary>
    ''' Private constructor, so no instance can be created outside the class; only the constants are
    ''' used.
    ''' </summary>
    Private Sub New()
    End Sub
End Class

Public Class xeaAttributeTaggedValues
    ''' <summary>
    ''' Returns the value of the first tag named pTV, resolved through tvAttributeValueFrom; yields
    ''' an empty string when no tag matches, or when enumerating throws, in which case the exception
    ''' is logged.
    ''' </summary>
    Public Shared Function getValue(ByVal pRepository As EA.Repository, ByVal pAttribute As EA.Attribute, ByVal pTV As String) As String
        Try
            For Each tv As EA.AttributeTag In pAttribute.TaggedValues
                If tv.Name = pTV Then
                    Return tvAttributeValueFrom(pRepository, tv)
                End If
            Next
        Catch e As Exception
            xeaLogger.reportException("VelriNex Tagged Value Functions - Get Tagged value Data error ", e.ToString)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Same search as getValue, but returns the AttributeTag object itself, or Nothing when no tag
    ''' matches or an exception is logged.
    ''' </summary>
    Public Shared Function getAttributeTaggedValue(ByVal pRepository As EA.Repository, ByVal pAttribute As EA.Attribute, ByVal pTV As String) As EA.AttributeTag
        Try
            For Each tv As EA.AttributeTag In pAttribute.TaggedValues
                If tv.Name = pTV Then
                    Return tv
                End If
            Next
        Catch e As Exception
            xeaLogger.reportException("VelriNex Tagged Value Functions - Get Tagged value Data error ", e.ToString)
        End Try
        Return Nothing
    End Function

    Private Shared Function tvAttributeValueFrom(ByRef pRepository As EA.Repository, ByVal tv As EA.AttributeTag) As String
        Try

            For Each pType As EA.PropertyType In pRepository.PropertyTypes
                If pType.Tag = tv.Name Then
                    If pType.Detail.Contains("Authors") Then
                        For Each a In pRepository.Authors
                        Next
                    End If
                End If
            Next

            ' Reloads the owning attribute by the tag's AttributeID and keeps the last tag with
            ' the same name, so the value is read from a fresh copy rather than from the passed
            ' tag.
            Dim ePackage As EA.Attribute
            ePackage = pRepository.GetAttributeByID(tv.AttributeID)

            Dim packageTV As EA.AttributeTag
            packageTV = Nothing
            For Each tag As EA.AttributeTag In ePackage.TaggedValues
                If tag.Name = tv.Name Then
                    packageTV = tag
                End If
            Next
            Dim tvVal As String = packageTV.Value
            tv = packageTV
            ' A value equal to the memo marker means the text is held in Notes; e.g. a
            ' 300-character value written by setValue has Value "<memo>" and is returned from
            ' Notes.
            If tv.Value = xeaTaggedValues.tv_memo Then
                Return tv.Notes
            End If
            Return tv.Value

        Catch e As Exception
            ' Any failure, including no tag of that name on the reloaded attribute (packageTV left
            ' Nothing), is logged with the tag name and yields an empty string.
            xeaLogger.reportException("VelriNex Tagged Value Functions - Unable to print tagged value for TV: " + tv.Name, e.ToString)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Creates or updates the tag named pTVName and saves it, returning True only when the tag's
    ''' Update succeeds; an empty value is rejected only if pAllowNullValue is False.
    ''' </summary>
    Public Shared Function setValue(ByRef pRepository As EA.Repository, ByRef pAttribute As EA.Attribute, ByVal pTVName As String, ByVal pValue As String, Optional ByVal pAllowNullValue As Boolean = True, Optional ByVal isRTF As Boolean = False) As Boolean
        ' Collections all have a "Count" Method/Property

        Try

            ' Len of Nothing is 0, so a Nothing value also counts as empty here.
            If (Len(pValue) < 1 And pAllowNullValue = False) Then
                Return False
            End If

            ' necessary as of 3.2 in case a tv of the same name already exists in this element
            Dim tvFound As EA.AttributeTag = Nothing
            ' GetByName is only called when tags exist; any exception it throws is swallowed and
            ' leaves tvFound Nothing, so a new tag is added instead.
            Try
                If pAttribute.TaggedValues.Count > 0 Then
                    tvFound = pAttribute.TaggedValues.GetByName(pTVName)
                End If
            Catch ex As Exception

            End Try

            ' if there is no tagged value, create one
            If tvFound Is Nothing Then
                ' 255 takes care of tvs greater than 255 or tvs that require rtf notes
                If Len(pValue) > xeaTaggedValues.MaxSizeOfTaggedValue Or isRTF = True Then
                    ' Values over MaxSizeOfTaggedValue (255) or RTF text go into Notes, with Value
                    ' set to the memo marker; e.g. a 256-character string takes this path and a
                    ' 255-character one does not.
                    tvFound = pAttribute.TaggedValues.AddNew(pTVName, xeaTaggedValues.tv_memo)
                    tvFound.Notes = pValue
                    If isRTF Then
                        ' For RTF, Notes is overwritten with the text converted from RTF by the
                        ' repository's GetFieldFromFormat.
                        tvFound.Notes = pRepository.GetFieldFromFormat("RTF", pValue)
                    End If
                Else
                    tvFound = pAttribute.TaggedValues.AddNew(pTVName, pValue)
                End If
            Else
                If Len(pValue) > xeaTaggedValues.MaxSizeOfTaggedValue Or isRTF = True Then
                    ' An existing tag switching to memo form keeps its name, with Value becoming
                    ' the marker and Notes holding the text; a tag going back to short form only
                    ' has Value overwritten, so earlier Notes stay in place.
                    tvFound.Value = xeaTaggedValues.tv_memo
                    tvFound.Notes = pValue
                    If isRTF Then
                        tvFound.Notes = pRepository.GetFieldFromFormat("RTF", pValue)
                    End If
                Else
                    tvFound.Value = pValue
                End If
            End If

            If Not tvFound Is Nothing Then
                ' The collection refresh and the attribute update run only after a successful tag
                ' Update; a failed Update falls through to return False.
                If tvFound.Update Then
                    pAttribute.TaggedValues.Refresh()
                    pAttribute.Update()
                    Return True
                End If
            End If

        Catch e As Exception
            xeaLogger.reportException("VelriNex Tagged Value Functions - Set Tagged value Data error ", e.ToString)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns distinct tag names for the tag picker, or Nothing when an exception is logged.
    ''' </summary>
    Public Shared Function getListOfTaggedValuesForAttribute(ByVal pRepository As EA.Repository, ByVal pEAItemType As String, ByVal pMDG As String) As ArrayList
        Dim TagList As ArrayList = New ArrayList

        ' The upper-case table name is used except on MySQL, where the lower-case name is queried.
        Dim TVTable As String = "T_ATTRIBUTETAG"
        If EAUtil.EADatabaseSupportFunctions.databaseType(pRepository) = EAUtil.EADatabaseSupportFunctions.dbmsType.dbmsMySql Then
            TVTable = "t_attributetag"
        End If

        ' Core path: lists every PROPERTY in the attribute tag table across the repository, pulled
        ' out of the XML result text, skipping names that start with the eaForms prefix and
        ' repeats; pEAItemType is not used, and the list keeps query order.
        If pMDG = "" Or pMDG = "EA Core Elements" Then
            Try
                TagList.Clear()
                Dim sqlGet As String
                sqlGet = "select " & TVTable & ".PROPERTY from " & TVTable
                Dim sqlXMLResults As String
                sqlXMLResults = pRepository.SQLQuery(sqlGet)
                For Each Str As String In EAUtil.EADatabaseResults.findTextBetween(sqlXMLResults, "<PROPERTY>", "</PROPERTY>")
                    If Left(Str, Len(xeaTaggedValues.ceaForms)) <> xeaTaggedValues.ceaForms Then
                        If Not TagList.Contains(Str) Then
                            TagList.Add(Str)
                        End If
                    End If
                Next
                Return TagList
            Catch ex As Exception
                xeaLogger.reportException("getListOfTaggedValuesForElement exception", ex.ToString())
                Return Nothing
            End Try
        End If

        Try
            TagList.Clear()
            Dim XMLList As ArrayList = Nothing
            Dim oStereotypeInfo As MDG.StereotypedMDGInformation
            ' setMDG selects the profile whose stereotype information is read next, so it must run
            ' before currentMDGStereoTypedElementInformation is consulted.
            MDG.MDGInformation.setMDG(pMDG)
            ' An unknown stereotype gives an empty list, not Nothing; otherwise the profile's tag
            ' names come first, names from the stereotyped-element lookup not already present are
            ' appended, and the whole list is sorted.
            If MDG.MDGInformation.currentMDGStereoTypedElementInformation.ContainsKey(pEAItemType) Then
                oStereotypeInfo = MDG.MDGInformation.currentMDGStereoTypedElementInformation(pEAItemType)
                For Each tagitem As MDG.TagItem In oStereotypeInfo.TagItems
                    TagList.Add(tagitem.tTagname)
                Next

                XMLList = xeaElementTaggedValues.getListOfTaggedValuesForStereotypedElement(pRepository, oStereotypeInfo.MDGType, oStereotypeInfo.StereotypedItem)

                If Not XMLList Is Nothing Then
                    For Each Str As String In XMLList
                        If Not TagList.Contains(Str) Then
                            TagList.Add(Str)
                        End If
                    Next
                End If
                TagList.Sort()
            End If
            Return TagList
        Catch ex As Exception
            xeaLogger.reportException("getListOfTaggedValuesForElement MDG exception", ex.ToString())
        End Try
        Return Nothing

    End Function

    Private Sub New()
    End Sub

End Class

Public Class xeaMethod
    Implements I_xeaObject

    Public Property EAName As String Implements I_xeaObject.EAName
    Public Property EAItemObject As Object Implements I_xeaObject.EAItemObject
    Public Property EAID As Integer Implements I_xeaObject.EAID
    Public Property EAItemType As String Implements I_xeaObject.EAItemType
    Public Property EAStereotype As String Implements I_xeaObject.EAStereotype
    ''' <summary>
    ''' EAMetaType is not part of I_xeaObject; the constructor sets it to an empty string.
    ''' </summary>
    Public Property EAMetaType As String

    Public ReadOnly Property xeaType As xeaObjectType Implements I_xeaObject.xeaType
        Get
            Return xeaObjectType.Method
        End Get
    End Property

    ''' <summary>
    ''' Stores the method as EAItemObject first, then copies its name, ID, stereotype and the Type
    ''' read late-bound through CObj; if a read throws, the exception is logged and the remaining
    ''' properties keep their defaults.
    ''' </summary>
    Public Sub New(ByRef pMethod As EA.Method)
        Try
            EAItemObject = pMethod
            EAName = pMethod.Name
            EAID = pMethod.MethodID
            EAItemType = CObj(pMethod).Type
            EAStereotype = pMethod.Stereotype
            EAMetaType = ""
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    Public Function getValue(ByRef pRepository As EA.Repository, ByVal pFieldName As String) As String Implements I_xeaObject.getValue
        Return ""
    End Function

    Public Function setValue(ByRef pRepository As EA.Repository, ByVal pFieldName As String, ByVal pValue As String, ByVal isRTF As Boolean) As Boolean Implements I_xeaObject.setValue
        ' Returns true if successful
        Return True
    End Function

End Class
End Namespace
