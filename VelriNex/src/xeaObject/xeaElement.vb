Option Strict Off

Imports System.Linq
Imports EA
Imports PririLia
Imports EAConstants = EA.ObjectType

Namespace xeaObject
''' <summary>
''' Element related functionality 
''' </summary>
''' <remarks></remarks>
Public Class xeaElement
    Implements I_xeaObject
#Region " Object Model - Accessors "

    ''' <summary>
    ''' The wrapped EA.Element is held as Object, and Option Strict Off lets its members be reached
    ''' by late binding.
    ''' </summary>
    Private _EAFObject As Object

    Private Const cGTStatus As String = "Status"
    Private Const cGTConstraint As String = "Constraint"
    Private Const cGTConstraintStaus As String = "Constraint Status"
    Private Const cGTDifficulty As String = "Difficulty"
    Private Const cGTPriority As String = "Priority"
    Private Const cGTTestStatus As String = "Test Status"
    Private Const cGTRequirement As String = "Requirement"
    Private Const cGTScenario As String = "Scenario"

    ''' <summary>
    ''' The name of the object - for all objects types - EA standard
    ''' </summary>
    ''' <remarks></remarks>
    Public Property EAName As String Implements I_xeaObject.EAName


    ''' <summary>
    ''' The EA Framework object represented in the model
    ''' </summary>
    ''' <remarks></remarks>
    Public Property EAItemObject As Object Implements I_xeaObject.EAItemObject
        Get
            Return _EAFObject
        End Get
        Set(value As Object)
            _EAFObject = value
        End Set
    End Property


    ''' <summary>
    ''' The ID of the item in the model - for all objects types - EA standard
    ''' </summary>
    ''' <remarks></remarks>
    Public Property EAID As Integer Implements I_xeaObject.EAID

    ''' <summary>
    ''' The actual object of the element within the model - for all objects - EA standard
    ''' </summary>
    ''' <remarks></remarks>
    Public Property EAItemType As String Implements I_xeaObject.EAItemType

    ''' <summary>
    ''' The optional sub type of the element - based on strereotypes
    ''' </summary>
    ''' <remarks></remarks>
    Public Property EAStereotype As String Implements I_xeaObject.EAStereotype


    ''' <summary>
    ''' The meta type of the element of the element  - for all objects types - EA standard
    ''' </summary>
    ''' <remarks></remarks>
    Public Property EAMetaType As String

    ''' <summary>
    ''' The xea object type - element
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property xeaType As xeaObjectType Implements I_xeaObject.xeaType
        Get
            Return xeaObjectType.Element
        End Get
    End Property


#End Region

#Region " Object Model - Object Model Functions "

    ''' <summary>
    ''' Create the fundamental XEA new Object from an existing (known to EA) object
    ''' </summary>
    ''' <param name="pElement">THe EA Element that represents the object</param>
    ''' <remarks>All of the other properties of the XEA object are defined here as well</remarks>
    Public Sub New(ByRef pElement As EA.Element)
        ' A failure is only logged. The object can be left with default values for any property
        ' not yet copied from the element.
        Try
            Me.EAItemObject = pElement

            'set the general properties that are held the same across the xeaObjects

            Me.EAName = pElement.Name
            Me.EAID = pElement.ElementID
            Me.EAItemType = pElement.Type
            Me.EAStereotype = pElement.Stereotype
            Me.EAMetaType = pElement.MetaType

        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub


#End Region

#Region "Element Checks"

    ''' <summary>
    ''' Checks if a GUID is a valid element , in the current model, with a specific type
    ''' </summary>
    ''' <param name="pGUID">GUID to check</param>
    ''' <param name="pRepository">The EA repository being accessed</param>                  
    ''' <returns>True if valid element GUID</returns>
    ''' <remarks></remarks>
    Public Shared Function isValidElementGUID(pRepository As Repository, pGUID As String) As Boolean

        Dim lRC As Boolean = False

        Try

            ' The result is True only when the GUID check passes. Any exception is logged and
            ' gives False.
            If EAUtil.EAObjectChecks.ValidObjectGUID(pRepository, pGUID) Then
                Return True
            End If

        Catch ex As Exception
            xeaLogger.reportException("XEA Item Checks - isValidElementGUIDForThisModel exception", ex.ToString)
        End Try

        Return lRC

    End Function

    ''' <summary>
    ''' Identifies if a ElementID is a valid ID in the repository based on a specific type 
    ''' </summary>
    ''' <param name="pRepository">The EA repositiory being accessed</param>
    ''' <param name="pID">The ID being validated</param>
    ''' <param name="pElementType">The type which the ID should belong to</param>
    ''' <returns>Boolean - where the ID is valid and a member of the package</returns>
    ''' <remarks></remarks>
    Public Shared Function isValidElementAndTypeinModel(ByVal pRepository As Repository, ByVal pID As Integer, _
                                        ByVal pElementType As String) As Boolean

        Dim lRC As Boolean = False

        Try
            Dim lElement As EA.Element
            ' An unknown ID throws and is caught, so the result is False. A found element is
            ' accepted only when its Type equals pElementType exactly.
            lElement = pRepository.GetElementByID(pID)

            If lElement.Type = pElementType Then
                Return True
            End If

        Catch ex As Exception
            xeaLogger.reportException( _
                       "XEA Item Checks - Valid Element in Model error " & ex.Message, _
                                                    ex.ToString)
        End Try

        Return lRC
    End Function

    ''' <summary>
    ''' Identifies if a ElementID is a valid ID in the package of the type specified
    ''' </summary>
    ''' <param name="pRepository">The EA repositiory being accessed</param>
    ''' <param name="pID">The ID being validated</param>
    ''' <returns>boolean - ID is valid and a member of the package</returns>
    ''' <remarks></remarks>
    Public Shared Function isValidElementinModel(ByVal pRepository As Repository, _
                                        ByVal pID As Integer) As Boolean

        ' The lookup result is never inspected. Validity rests on GetElementByID throwing for an
        ' unknown ID, which the Catch turns into False.
        Try
            Dim lElement As EA.Element
            lElement = pRepository.GetElementByID(pID)
            Return True

        Catch ex As Exception
            xeaLogger.reportException( _
                       "XEA Item Checks - Valid Element in Model error " & ex.Message, _
                                                    ex.ToString)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Validate the existence of a XEA object based on its ID
    ''' </summary>
    ''' <param name="pRepository">Repository containing the object</param>
    ''' <param name="pID">ID to be tested</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Shared Function isValidObjectID(ByVal pRepository As Repository, ByVal pID As Integer) As Boolean

        ' ID 0 is treated as no object and never reaches the repository.
        If pID = 0 Then Return False

        Try
            Return EAUtil.EAObjectChecks.ObjectExistsID(pRepository, pID)

        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Identifies if an element is shown in a diagram
    ''' </summary>
    ''' <param name="pDiagram">The diagram being searched</param>
    ''' <param name="pElement">The Element being tested</param>
    ''' <returns>Boolean - ID is valid and a member of the diagram
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function isElementInDiagram(ByVal pDiagram As EA.Diagram, ByVal pElement As Element) As Boolean

        Try
            ' A Nothing diagram gives False. Any diagram object that refers to the element's
            ' ElementID counts as a match.
            If pDiagram IsNot Nothing Then
                For Each lDiagramObject As EA.DiagramObject In pDiagram.DiagramObjects
                    If pElement.ElementID = lDiagramObject.ElementID Then
                        Return True
                    End If
                Next

            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Check whether a specific element string is valid within the types allowed for elements
    ''' </summary>
    ''' <param name="pType">String to check</param>
    ''' <returns>Boolean - true where its a valid string</returns>
    ''' <remarks>this is 'hard coded' in this function and linked via constants</remarks>
    Public Shared Function isValidElementType(ByVal pType As String) As Boolean

        Try


            ' The type is accepted only if it appears exactly as listed in validElementTypes. An
            ' exception also gives False.
            If xeaElementDefinitions.validElementTypes.Contains(pType) Then
                Return True
            End If

        Catch ex As Exception
            xeaLogger.reportException("CF_ModelInformation - isValidElementType exception", ex.ToString)
        End Try


        Return False

    End Function

    Friend Shared Function isValidSupportedElementType(ByVal pType As String) As Boolean
        Try

            ' This checks against SupportedElementFormTypes, a separate list from
            ' validElementTypes, so a type can be valid without being supported here.
            If xeaElementDefinitions.SupportedElementFormTypes.Contains(pType) Then Return True


            Return False
        Catch ex As Exception
            xeaLogger.reportException("CF_ModelInformation - isValidSupportedElementType exception", ex.ToString)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Validate that a visibility value is valid value 
    ''' </summary>
    ''' <param name="pValue">Vlaue to be tested</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Friend Shared Function isValidVisibility(ByVal pValue As String) As Boolean


        Try

            If xeaElementDefinitions.validVisibilityValues.Contains(pValue) Then
                Return True
            End If

        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Validate that a priority value is valid value 
    ''' </summary>
    ''' <param name="pValue">Vlaue to be tested</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Friend Shared Function isValidPriority(ByVal pValue As String) As Boolean


        Try

            If xeaElementDefinitions.validPriorityValues.Contains(pValue) Then
                Return True
            End If

        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Validates a sub element object (method or attribute) ID is a valid object
    ''' </summary>
    ''' <param name="pRepository">The EA repositiory being accessed</param>
    ''' <param name="pID"> method or attribute ID property being queried</param>
    ''' <param name="pType"> type of subelement being queried</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Shared Function isValidSubElementInModel(ByVal pRepository As Repository, ByVal pID As Integer, ByVal pType As String) As Boolean

        Dim lAttribute As EA.Attribute = Nothing
        Dim lOperation As EA.Method = Nothing

        Try

            ' Only "Attribute" and "Operation" are recognised, and an operation is looked up as a
            ' method. Any other type string is False without a lookup.
            Select Case pType

                Case "Attribute"
                    lAttribute = pRepository.GetAttributeByID(pID)
                    If lAttribute IsNot Nothing Then
                        Return True
                    End If

                Case "Operation"
                    lOperation = pRepository.GetMethodByID(pID)
                    If lOperation IsNot Nothing Then
                        Return True
                    End If

                Case Else

                    Return False

            End Select

        Catch ex As Exception
            xeaLogger.reportException( _
                "XEA Item Checks - Valid subElement in Model exception " & ex.Message, _
                                                           ex.ToString)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Get object reference to EA grouped collections 
    ''' </summary>
    ''' <param name="pElement">The elemtent that owns the collection </param>
    ''' <param name="pCollectionSet">The collection being queried</param>
    ''' <returns>Object reference to the collection</returns>
    ''' <remarks></remarks>
    Public Shared Function getCollection(ByRef pElement As EA.Element, ByVal pCollectionSet As String) As reference.CollectionInformation

        Dim lReturn As New reference.CollectionInformation

        Try

            lReturn.CollectionType = pCollectionSet

            ' The names accepted here must stay in step with standardCollections, so that
            ' isCollection agrees with what this method can resolve. IDAvailable is True only for
            ' Attributes, AttributesEx, Elements, EmbeddedElements, Methods and MethodsEx.
            Select Case pCollectionSet

                Case "element.Attributes"
                    lReturn.Collection = pElement.Attributes
                    lReturn.IDAvailable = True
                Case "element.AttributesEx"
                    lReturn.Collection = pElement.AttributesEx
                    lReturn.IDAvailable = True
                Case "element.BaseClasses"
                    lReturn.Collection = pElement.BaseClasses
                    lReturn.IDAvailable = False
                Case "element.Connectors"
                    lReturn.Collection = pElement.Connectors
                    lReturn.IDAvailable = False
                Case "element.Constraints"
                    lReturn.Collection = pElement.Constraints
                    lReturn.IDAvailable = False
                Case "element.ConstraintsEx"
                    lReturn.Collection = pElement.ConstraintsEx
                    lReturn.IDAvailable = False
                Case "element.CustomProperties"
                    lReturn.Collection = pElement.CustomProperties
                    lReturn.IDAvailable = False
                Case "element.Diagrams"
                    lReturn.Collection = pElement.Diagrams
                    lReturn.IDAvailable = False
                Case "element.Efforts"
                    lReturn.Collection = pElement.Efforts
                    lReturn.IDAvailable = False
                Case "element.Elements"
                    lReturn.Collection = pElement.Elements
                    lReturn.IDAvailable = True
                Case "element.EmbeddedElements"
                    lReturn.Collection = pElement.EmbeddedElements
                    lReturn.IDAvailable = True
                Case "element.Files"
                    lReturn.Collection = pElement.Files
                    lReturn.IDAvailable = False
                Case "element.Issues"
                    lReturn.Collection = pElement.Issues
                    lReturn.IDAvailable = False
                Case "element.Methods"
                    lReturn.Collection = pElement.Methods
                    lReturn.IDAvailable = True
                Case "element.MethodsEx"
                    lReturn.Collection = pElement.MethodsEx
                    lReturn.IDAvailable = True
                Case "element.Metrics"
                    lReturn.Collection = pElement.Metrics
                    lReturn.IDAvailable = False
                Case "element.Partitions"
                    lReturn.Collection = pElement.Partitions
                    lReturn.IDAvailable = False
                Case "element.Realizes"
                    lReturn.Collection = pElement.Realizes
                    lReturn.IDAvailable = False
                Case "element.Requirements"
                    lReturn.Collection = pElement.Requirements
                    lReturn.IDAvailable = False
                Case "element.RequirementsEx"
                    lReturn.Collection = pElement.RequirementsEx
                    lReturn.IDAvailable = False
                Case "element.Resources"
                    lReturn.Collection = pElement.Resources
                    lReturn.IDAvailable = False
                Case "element.Risks"
                    lReturn.Collection = pElement.Risks
                    lReturn.IDAvailable = False
                Case "element.Scenarios"
                    lReturn.Collection = pElement.Scenarios
                    lReturn.IDAvailable = False
                Case "element.StateTransitions"
                    lReturn.Collection = pElement.StateTransitions
                    lReturn.IDAvailable = False
                Case "element.TaggedValues"
                    lReturn.Collection = pElement.TaggedValues
                    lReturn.IDAvailable = False
                Case "element.TaggedValuesEx"
                    lReturn.Collection = pElement.TaggedValuesEx
                    lReturn.IDAvailable = False
                Case "element.Tests"
                    lReturn.Collection = pElement.Tests
                    lReturn.IDAvailable = False
                ' An unknown collection name returns Nothing, not an empty CollectionInformation,
                ' so callers must test for Nothing. On an exception the partly filled object is
                ' returned instead, with CollectionType set.
                Case Else
                    lReturn.Collection = Nothing
                    lReturn.IDAvailable = False
                    Return Nothing
            End Select

        Catch ex As Exception
            xeaLogger.reportException("Get collection exception", ex.ToString)
        End Try

        Return lReturn

    End Function

    ''' <summary>
    ''' Returns an array of collection types related to an element object
    ''' </summary>
    ''' <returns>ArrayList - list of collection types
    ''' </returns>
    ''' <remarks></remarks>
    Private Shared Function standardCollections() As ArrayList

        ' A new list is built on each call, so callers cannot change the shared set of names.
        Dim lList As New ArrayList

        Try

            lList.Add("element.Attributes")
            lList.Add("element.AttributesEx")
            lList.Add("element.BaseClasses")
            lList.Add("element.Connectors")
            lList.Add("element.Constraints")
            lList.Add("element.ConstraintsEx")
            lList.Add("element.CustomProperties")
            lList.Add("element.Diagrams")
            lList.Add("element.Efforts")
            lList.Add("element.Elements")
            lList.Add("element.EmbeddedElements")
            lList.Add("element.Files")
            lList.Add("element.Issues")
            lList.Add("element.Methods")
            lList.Add("element.MethodsEx")
            lList.Add("element.Metrics")
            lList.Add("element.Partitions")
            lList.Add("element.Realizes")
            lList.Add("element.Requirements")
            lList.Add("element.RequirementsEx")
            lList.Add("element.Resources")
            lList.Add("element.Risks")
            lList.Add("element.Scenarios")
            lList.Add("element.StateTransitions")
            lList.Add("element.TaggedValues")
            lList.Add("element.TaggedValuesEx")
            lList.Add("element.Tests")

        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try

        Return lList

    End Function

    ''' <summary>
    ''' Validate a collection type is a standard one 
    ''' </summary>
    ''' <param name="pSource">Source value for validation</param>
    ''' <returns>True if a known Mapping Source type
    ''' </returns>
    Public Shared Function isCollection(pSource As String) As Boolean

        Try

            ' The full list is rebuilt on every call. Contains compares with Equals, so the name
            ' must match exactly, including case.
            If standardCollections.Contains(pSource) Then Return True

        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try

        Return False

    End Function

#End Region

#Region "Get and Set EA Data in an Element"

    ''' <summary>
    ''' Set the value of a single EA element property based on js action field (used by js action control)
    ''' </summary>
    ''' <param name="pRepository">EA reporsitory being updated</param>
    ''' <param name="pField">Field name property to be set</param>
    ''' <param name="pValue">Value of field to be set</param>
    ''' <returns>Success of set
    ''' </returns>
    ''' <remarks></remarks>
    Public Function setValue(ByRef pRepository As Repository, ByVal pField As String, ByVal pValue As String, ByVal isRTF As Boolean) As Boolean Implements I_xeaObject.setValue

        Try

            ' An empty field name means there is nothing to set, and it counts as success.
            If pField = "" Then Return True

            Dim lElement As EA.Element = EAItemObject
            Dim lLogString As String

            ' check that protection level for this object supports the action

            If lElement.Locked And pField <> "element.Locked" Then
                lLogString = "Element " & lElement.Name & " locked - field " & pField & " not updated"
                xeaLogger.write(lLogString, xeaLogger.XEALogLevel.Detail, "")
                Return False
            End If

            'support setting tagged values 

            If Left(pField, 3) = "TV." Then
                Return xeaElementTaggedValues.setElementTaggedValue(pRepository, lElement, Right(pField, Len(pField) - 3), pValue, True, isRTF)
            End If

            'now just set single element object values

            Select Case pField

                Case "element.SortOrder"       'has to be a number
                    lElement.TreePos = util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False)
                    lElement.Update()

                Case "element.Genfile"
                    lElement.Genfile = util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False)
                    lElement.Update()

                Case "element.Alias"
                    lElement.Alias = util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False)
                    lElement.Update()

                Case "element.Author"
                    lElement.Author = util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False)
                    lElement.Update()

                ' The words Easy, Medium and Difficult map to 1, 2 and 3, the reverse of getValue.
                ' Any other word leaves Complexity unchanged, although Update still runs.
                Case "element.Complexity"      'complexity held as string numbers - convert to numbers
                    Select Case pValue
                        Case "Easy"
                            lElement.Complexity = 1
                        Case "Medium"
                            lElement.Complexity = 2
                        Case "Difficult"
                            lElement.Complexity = 3
                    End Select
                    lElement.Update()

                Case "element.Created"
                    lElement.Created = util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False)   'Date always in ISO format so is safe
                    lElement.Update()

                Case "element.Difficulty"
                    lElement.Difficulty = util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False)
                    lElement.Update()

                Case "element.GenType"
                    lElement.Gentype = util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False)
                    lElement.Update()

                Case "element.Keywords"
                    lElement.Tag = util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False)
                    lElement.Update()

                Case "element.Locked"

                    'as a locked element cannot be updated - the check to see if pField can be set and then update 
                    '  - so this gives us a chance to catch it

                    If lElement.Locked And pValue = "True" Then
                        Return True
                    End If

                    'note that it means that a locked item has to be unlocked separately and then relocked separately

                    lElement.Locked = util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EABoolean, False)

                    If lElement.Locked = False Then
                        lElement.Update()
                    End If

                Case "element.Modified"
                    ' CDate parses with the current culture settings. A string it cannot parse
                    ' throws, which is caught below and makes the method return False.
                    lElement.Modified = CDate(pValue)
                    lElement.Update()

                Case "element.Multiplicity"
                    lElement.Multiplicity = pValue
                    lElement.Update()

                Case "element.Name"
                    lElement.Name = pValue
                    lElement.Update()

                Case "element.Notes"
                    lElement.Notes = util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, isRTF)
                    lElement.Update()

                Case "element.Phase"
                    lElement.Phase = pValue
                    lElement.Update()

                Case "element.Priority"
                    ' An invalid priority, type or visibility is logged and skipped, yet the
                    ' method still returns True. Only the lock check, a tagged value failure or an
                    ' exception give False.
                    If isValidPriority(pValue) Then
                        lElement.Priority = (util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False))
                        lElement.Update()
                    Else
                        xeaLogger.write("Invalid priority - " & pValue & " - ignored", xeaLogger.XEALogLevel.Detail, "")
                    End If

                Case "element.Status"
                    lElement.Status = util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False)
                    lElement.Update()

                Case "element.Stereotype"
                    lElement.Stereotype = util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False)
                    lElement.Update()

                Case "element.Type"
                    If isValidElementType(pValue) Then
                        lElement.Type = util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False)
                        lElement.Update()
                    Else
                        xeaLogger.write("Invalid element type - " & pValue & " - ignored", xeaLogger.XEALogLevel.Detail, "")
                    End If

                Case "element.Version"
                    lElement.Version = pValue
                    lElement.Update()

                Case "element.Visibility"
                    If isValidVisibility(pValue) Then
                        lElement.Visibility = pValue
                        lElement.Update()
                    Else
                        xeaLogger.write("Invalid visibility - " & pValue & " - ignored", xeaLogger.XEALogLevel.Detail, "")
                    End If

                ' An unknown field name is reported but still ends in True.
                Case Else
                    xeaLogger.reportException( _
                    "Set element value from control error : " & pField & " text " & pValue, "")

            End Select

            ' This runs after every field branch that did not return early, including ignored
            ' invalid values. The element is re-read, and EA is told it changed so open views show
            ' the new value.
            lElement.Refresh()
            pRepository.AdviseElementChange(lElement.ElementID)


        Catch ex As Exception
            xeaLogger.reportException(" set element value from control exception : " & ex.ToString, "")
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Extract the value of a single property of an EA object based on string field definition
    ''' </summary>
    ''' <param name="pRepository">EA reporsitory being updated</param>
    ''' <param name="pFieldName">Field name as string for the value to be recovered</param>
    ''' <returns>String representation of the value to be retrieved</returns>
    ''' <remarks></remarks>
    Public Function getValue(ByRef pRepository As Repository, ByVal pFieldName As String) As String Implements I_xeaObject.getValue
        Dim lReturn As String

        Dim lElement As EA.Element = Me.EAItemObject

        'check for a top level field that includes this - no field to be set

        If pFieldName = "n/a" Then Return ""

        ' The test matches the two-character prefix "TV", but three characters are stripped. A
        ' field written "TV.Owner" therefore reads the tagged value "Owner" (8 - 3 = 5 right-hand
        ' characters). This call sits outside the Try, so its exceptions reach the caller instead
        ' of being logged here.
        If Left(pFieldName, 2) = "TV" Then Return xeaElementTaggedValues.getElementTaggedValueValue(pRepository, lElement, Right(pFieldName, Len(pFieldName) - 3))
        lReturn = ""

        Try

            ' An unknown field name returns "" and is not reported.
            Select Case pFieldName

                Case "elementID"
                    lReturn = lElement.ElementID
                Case "elementGUID"
                    lReturn = lElement.ElementGUID
                Case "elementObjectType"
                    lReturn = lElement.ObjectType
                Case "elementMetaType"
                    lReturn = lElement.MetaType
                Case "element.SortOrder"
                    lReturn = lElement.TreePos
                Case "element.Genfile"
                    lReturn = lElement.Genfile
                Case "element.Alias"
                    lReturn = lElement.Alias
                Case "element.Author"
                    lReturn = lElement.Author
                Case "element.Complexity"      'complexity held as string numbers - convert to numbers
                    ' A Complexity outside 1 to 3 returns "".
                    Select Case lElement.Complexity
                        Case 1
                            lReturn = "Easy"
                        Case 2
                            lReturn = "Medium"
                        Case 3
                            lReturn = "Difficult"
                    End Select
                Case "element.Created"
                    lReturn = lElement.Created
                Case "element.Difficulty"
                    lReturn = lElement.Difficulty
                Case "element.GenType"
                    lReturn = lElement.Gentype
                Case "element.Keywords"
                    lReturn = lElement.Tag
                Case "element.Modified"
                    lReturn = lElement.Modified
                Case "element.Name"
                    lReturn = lElement.Name
                Case "element.Notes"
                    lReturn = lElement.Notes
                    ' Trailing line feeds and carriage returns are trimmed from the notes, but
                    ' leading ones are kept.
                    Dim charsToTrim() As Char = {Chr(10), Chr(13)}
                    lReturn = lReturn.TrimEnd(charsToTrim)
                Case "element.Phase"
                    lReturn = lElement.Phase
                Case "element.Priority"
                    lReturn = lElement.Priority
                Case "element.Status"
                    lReturn = lElement.Status
                Case "element.Stereotype"
                    lReturn = lElement.Stereotype
                Case "element.Type"
                    lReturn = lElement.Type
                Case "element.Version"
                    lReturn = lElement.Version
                Case "element.Visibility"
                    lReturn = lElement.Visibility
                Case "element.Multiplicity"
                    lReturn = lElement.Multiplicity
                Case "element.Locked"
                    ' With Option Strict Off, non-string values such as Locked, ElementID and
                    ' Modified are turned into their default string form, for example "True".
                    lReturn = lElement.Locked

                ' Only an element of type Package has this value. The package is found through the
                ' element's GUID, which relies on the package and its element sharing that GUID.
                ' Any other element returns "".
                Case "package.IsVersionControlled"
                    If lElement.Type = "Package" Then
                        Dim lPackage As Package
                        lPackage = pRepository.GetPackageByGuid(lElement.ElementGUID)
                        lReturn = lPackage.IsVersionControlled

                    End If

            End Select

        Catch ex As Exception
            xeaLogger.reportException("XEA Element Content -  get element value exception " & ex.ToString, "")
        End Try

        Return lReturn

    End Function

#End Region

#Region "Issue , Feature and Requirement - dynamic browser lists"

    ''' <summary>
    ''' Gets a list of general type data (Requirement, Issue, Feature et) for an element type 
    ''' For a certain model element type (issues, features, requirements)
    ''' </summary>
    ''' <param name="pRepository">The EA repositiory being accessed</param>
    ''' <param name="pElementType">The element sub type to return results for</param>
    ''' <returns>An array list object containing list of elements meeting the selection criteria
    ''' Please note that it retrieves the variable name only
    ''' </returns>
    ''' <remarks>HTML tags and XML strings will still be included in the output</remarks>
    Public Shared Function getGeneralTypeDataForElement(pRepository As Repository, ByVal pElementType As String) As ArrayList

        Dim lReturn As New ArrayList
        Dim lReference As EA.Reference
        Dim i As Integer

        Try

            lReturn.Clear()

            ' Reference lists are read only for "Requirement" and "Status". Any other type gives
            ' an empty list.
            Select Case pElementType
                Case cGTRequirement, cGTStatus

                    lReference = pRepository.GetReferenceList(pElementType)

                    ' GetAt is zero-based. An empty reference list leaves the loop unrun and
                    ' returns an empty list.
                    For i = 0 To lReference.Count - 1
                        lReturn.Add(lReference.GetAt(i))
                    Next

                Case Else

                    'Nothing - future functionality capability

            End Select


        Catch ex As Exception
            xeaLogger.reportException("XEA Element Content - getGeneral Type Data For Element exception", ex.ToString)
            Return lReturn
        End Try

        Return lReturn

    End Function

    ''' <summary>
    ''' Builds the combo list of stereotypes that relate to an element type
    ''' Based on the stereotypes of an element type in the model plus buil-in applicable stereotypes
    ''' </summary>
    ''' <param name="pRepository">The EA repositiory being accessed</param>
    ''' <returns>An array of possible stereotypes</returns>
    ''' <remarks></remarks>
    Public Shared Function getListOfElementStereotypes(ByVal pRepository As Repository,
                                                        Optional ByVal pElementType As String = "Class") As ArrayList

        Dim lReturn As New ArrayList
        Dim lSQL As String
        Dim lXML As String
        Dim lStereotypeItem As String
        Dim lStereotype As String
        Dim lStereoTypeOutput As String

        ' If pRepository is not initialized ignore
        If pRepository Is Nothing Then
            ' A missing repository gives an empty list, never an exception.
            Return lReturn

        End If

        ' The type is lower-cased before it is used in both queries. A Nothing type throws here,
        ' before the Try.
        pElementType = pElementType.ToLower

        Try

            lReturn.Clear()

            '' identify all stereotypes currently in use in the model

            lSQL = "select Distinct Stereotype " & _
                   "FROM t_object " & _
                   "where (Object_Type = '" & Replace(pElementType, "'", "''") & "' )  "

            lXML = pRepository.SQLQuery(lSQL)

            ' SQLQuery returns XML text. Each result row is cut out between its Row tags, and the
            ' Stereotype value is taken from inside it.
            For Each lStereotypeItem In EAUtil.EADatabaseResults.findTextBetween(lXML, "<Row>", "</Row>")

                lStereoTypeOutput = EAUtil.EADatabaseResults.findFirstTextBetween(lStereotypeItem, "<Stereotype>", "</Stereotype>")

                ' An element with no stereotype is listed as "<All>", not as an empty string.
                If lStereoTypeOutput = "" Then lStereoTypeOutput = "<All>"

                lReturn.Add(lStereoTypeOutput)

            Next

            'add standard stereotypes for UML package set

            lSQL = "select Stereotype " & _
                   "FROM t_stereotypes " & _
                   "where (AppliesTo = '" & Replace(pElementType, "'", "''") & "' )  "

            lXML = pRepository.SQLQuery(lSQL)

            For Each lStereotypeItem In EAUtil.EADatabaseResults.findTextBetween(lXML, "<Row>", "</Row>")

                lStereotype = EAUtil.EADatabaseResults.findFirstTextBetween(lStereotypeItem, "<Stereotype>", "</Stereotype>")

                ' The first query uses DISTINCT, so the in-use list has no repeats. Profile
                ' stereotypes are added only when they are not already in the list, so a
                ' stereotype both defined and in use appears once.
                If lStereotype = "" Then lStereotype = "<All>"
                If Not lReturn.Contains(lStereotype) Then

                    lReturn.Add(lStereotype)

                End If

            Next

        Catch ex As Exception
            xeaLogger.reportException("XEA Element Content - stereotype Create List exception", ex.ToString)
        End Try

        Return lReturn

    End Function

#End Region

#Region "Move / Change element position"

    ''' <summary>
    ''' Moves an owned element from one owner to another
    ''' </summary>
    ''' <param name="pOwnedElement">The owned element to be moved</param>
    ''' <param name="pCurrentOwingPackage">The current owning package</param>
    ''' <param name="pNewParentElement">The element which will be its owner</param>
    ''' <remarks>Note that this routine has dependacies on other parts of the model and this should be changed.</remarks>
    Public Shared Sub moveElementOwnerFromPackageToElement(ByVal pOwnedElement As EA.Element, _
                                                               ByVal pCurrentOwingPackage As EA.Package,
                                                               ByVal pNewParentElement As EA.Element)
        Try

            ' Ownership is changed only through ParentID, and the owned element is saved first.
            ' The old package and the new parent are then updated and their Elements collections
            ' refreshed, so neither keeps a stale cached list of children. The old package is used
            ' only for that refresh.
            pOwnedElement.ParentID = pNewParentElement.ElementID

            Dim lReturn As Object

            lReturn = pOwnedElement.Update()

            lReturn = pCurrentOwingPackage.Update()
            pCurrentOwingPackage.Elements.Refresh()

            lReturn = pNewParentElement.Update()
            pNewParentElement.Elements.Refresh()

        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes a package from the repository 
    ''' </summary>
    ''' <param name="pRepository">The EA repositiory being accessed</param>
    ''' <param name="pPackage">The package to be deleted</param>
    ''' <returns>Boolean - Success</returns>
    ''' <remarks>Make it a clean elegant delete</remarks>
    Public Shared Function deletePackage(pRepository As Repository, pPackage As EA.Package) As Boolean

        Try

            Dim lPackage As Package = Nothing
            Dim lParentPackage As Package

            Dim lPackageName As Object

            Dim lcount As Short
            Dim lOwnedPackage As EA.Package
            Dim lPackageToBeDeleted As Short

            ' The package is fetched again by GUID to get its ParentID. Deletion has to go through
            ' the parent's Packages collection by index, since there is no delete on the package
            ' itself.
            lOwnedPackage = pRepository.GetPackageByGuid(pPackage.PackageGUID)
            lParentPackage = pRepository.GetPackageByID(lOwnedPackage.ParentID)
            lcount = lParentPackage.Packages.Count

            ' The index is a Short, matching the collection's index type. This limits the walk to
            ' 32767 child packages.
            For lPackageToBeDeleted = 0 To lParentPackage.Packages.Count - 1

                lPackage = lParentPackage.Packages.GetAt(lPackageToBeDeleted)

                lPackageName = lPackage.Name

                If lPackage IsNot Nothing Then
                    If lPackage.PackageGUID = pPackage.PackageGUID Then
                        ' DeleteAt takes a position, so the loop first finds the index whose GUID
                        ' matches. True refreshes the parent's collection at once. The loop stops
                        ' at the first match. If no child matches, the result is False.
                        lParentPackage.Packages.DeleteAt(lPackageToBeDeleted, True)
                        lParentPackage.Update()
                        Return True
                    End If
                End If
            Next

        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Deletes an element from the repository 
    ''' </summary>
    ''' <param name="pRepository">The EA repositiory being accessed</param>
    ''' <param name="pElement">The element to be deleted</param>
    ''' <returns>Boolean - Success</returns>
    ''' <remarks></remarks>
    Public Shared Function deleteElement(pRepository As Repository, pElement As Element) As Boolean

        Try

            ' A non-zero ParentID means the element is nested inside another element. It has to be
            ' removed from that parent's Elements collection, not from the package's. Only
            ' elements with ParentID 0 are looked for in their package.
            If pElement.ParentID <> 0 Then

                Dim lElement As Element

                lElement = pRepository.GetElementByID(pElement.ParentID)

                For lElementLoop As Short = 0 To lElement.Elements.Count - 1

                    If lElement.Elements.GetAt(lElementLoop).elementID = pElement.ElementID Then
                        ' The element is located by matching ElementID, because DeleteAt works by
                        ' position. Only the first match is removed before returning True. The
                        ' False argument skips refreshing the collection, which is why the parent
                        ' is updated straight after.
                        lElement.Elements.DeleteAt(lElementLoop, False)
                        lElement.Update()
                        Return True
                    End If

                Next

            Else
                Dim lPackage As Package

                lPackage = pRepository.GetPackageByID(pElement.PackageID)

                ' The walk stops at the first match. If no element in the package has this
                ' ElementID, the result is False.
                For lElementLoop As Short = 0 To lPackage.Elements.Count - 1

                    If lPackage.Elements.GetAt(lElementLoop).elementID = pElement.ElementID Then
                        lPackage.Elements.DeleteAt(lElementLoop, False)
                        lPackage.Update()
                        Return True
                    End If

                Next

            End If


        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try

        Return False

    End Function

#End Region


End Class
End Namespace
