' Wraps one Enterprise Architect attribute so that it can be handled through the I_xeaObject
' interface, and reads or writes its properties by string field name. The constructor stores the
' EA.Attribute and copies its name, ID, type and stereotype into private fields, and nothing here
' refreshes those copies later. getValue and setValue cast the stored object back to EA.Attribute
' and dispatch on names of the form "attribute.X", working on the live EA object rather than the
' cached fields. Names that start with "TV." go to xeaAttributeTaggedValues with the prefix
' removed, so tagged values share the same field-name scheme. Most failures are sent to
' PririLia.xeaLogger and are not rethrown.
Option Explicit On

Imports EA
Namespace xeaObject
Public Class xeaAttribute
    Implements I_xeaObject
    ' ********************************************************************************
    ' * Class providing functional support for the Enterprise Architect Add-in SDK   ***
    ' ********************************************************************************
    '*********
    ' required for all xeaObjects
    '*********
#Region "    Inteface I_xeaObject 'Attribute'"
    ''' <summary>
    ''' Snapshot of the attribute name taken at construction; setValue("attribute.Name", ...)
    ''' changes the EA object but not this field.
    ''' </summary>
    Public Property EAName As String Implements I_xeaObject.EAName
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property
    ''' <summary>
    ''' Must hold an EA.Attribute, because getValue and setValue cast it with CType. A different
    ''' object makes the cast throw. In getValue that exception reaches the caller, while setValue
    ''' logs it and returns False.
    ''' </summary>
    Public Property EAItemObject As Object Implements I_xeaObject.EAItemObject
        Get
            Return _EAFObject
        End Get
        Set(value As Object)
            _EAFObject = value
        End Set
    End Property
    Public Property EAID As Integer Implements I_xeaObject.EAID
        Get
            Return _ID
        End Get
        Set(value As Integer)
            _ID = value
        End Set
    End Property
    Public Property EAItemType As String Implements I_xeaObject.EAItemType
        Get
            Return _ItemType
        End Get
        Set(value As String)
            _ItemType = value
        End Set
    End Property
    Public Property EAStereotype As String Implements I_xeaObject.EAStereotype
        Get
            Return _Stereotype
        End Get
        Set(value As String)
            _Stereotype = value
        End Set
    End Property
    ''' <summary>
    ''' Not part of I_xeaObject, and the constructor always sets it to an empty string.
    ''' </summary>
    Public Property EAMetaType As String
        Get
            Return _MetaType
        End Get
        Set(value As String)
            _MetaType = value
        End Set
    End Property
    ''' <summary>
    ''' Constant for this class, so callers can branch on the kind of wrapped item without
    ''' inspecting EAItemObject.
    ''' </summary>
    Public ReadOnly Property xeaType As xeaObjectType Implements I_xeaObject.xeaType
        Get
            Return xeaObjectType.Attribute
        End Get
    End Property
    '*********
    ' expand on the basic requirements with additional properties and functions
    '*********
#End Region

    Private _Name As String
    ''' <summary>
    ''' Backing store for EAItemObject, typed as Object so the interface can carry any kind of EA
    ''' item.
    ''' </summary>
    Private _EAFObject As Object
    Private _ID As Integer
    Private _ItemType As String
    Private _Stereotype As String
    Private _MetaType As String
#Region ".   Base object properties"

#End Region
#Region ".   extended object properties"

#End Region
    ''' <summary>
    ''' The EA object is stored first, so if a later property read throws, EAItemObject is already
    ''' set while the remaining cached fields keep their defaults (Nothing or 0).
    ''' </summary>
    Public Sub New(ByRef pAttribute As EA.Attribute)
        Try
            Me.EAItemObject = pAttribute
            Me.EAName = pAttribute.Name
            Me.EAID = pAttribute.AttributeID
            Me.EAItemType = pAttribute.Type
            Me.EAStereotype = pAttribute.Stereotype
            Me.EAMetaType = ""
        Catch ex As Exception
            ' Construction never fails outward: the exception is logged and a partly filled object
            ' is still returned to the caller.
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

#Region "   General functions"
#End Region


    'Overload "New" 
    Private Sub New()
        'This class will only be initialized by the above constructor
    End Sub
    ' provide additional functionality

    Public Function getValue(ByRef pRepository As Repository, ByVal pField As String) As String Implements I_xeaObject.getValue
        ' The cast sits outside the Try, so an EAItemObject of the wrong type raises to the caller
        ' instead of being logged.
        Dim pAttribute As EA.Attribute = CType(Me.EAItemObject, EA.Attribute)
        Dim ltext As String = ""
        ' The literal "n/a" means no field and short-circuits to an empty result.
        If pField = "n/a" Then Return ""
        ' Tagged-value fields are addressed as "TV.<name>": for "TV.Owner", Len is 8 and Right(…,
        ' 5) passes "Owner" to the tagged-value reader.
        If Left(pField, 3) = "TV." Then
            Return xeaObject.xeaAttributeTaggedValues.getValue(pRepository, pAttribute, Right(pField, Len(pField) - 3))
        End If
        ltext = ""
        Try
            ' Any field name not listed falls through the Select, and the method returns the empty
            ' string set above, with no log entry.
            Select Case pField
                Case "attribute.Alias"
                    ltext = pAttribute.Alias
                Case "attribute.AllowDuplicates"
                    ' Boolean members are turned into text with CStr, giving "True" or "False".
                    ltext = CStr(pAttribute.AllowDuplicates)
                Case "attribute.ClassifiedID"
                    ' ClassifiedID is reached through CObj, so the member is resolved by late
                    ' binding at run time rather than through the typed interop interface.
                    ltext = CStr(CObj(pAttribute).ClassifiedID)
                Case "attribute.Container"
                    ltext = pAttribute.Container
                Case "attribute.Containment"
                    ltext = pAttribute.Containment
                Case "attribute.Default"
                    ltext = pAttribute.Default
                Case "attribute.IsCollection"
                    ltext = CStr(pAttribute.IsCollection)
                Case "attribute.IsConst"
                    ltext = CStr(pAttribute.IsConst)
                Case "attribute.IsDerived"
                    ltext = CStr(pAttribute.IsDerived)
                Case "attribute.IsID"
                    ltext = CStr(pAttribute.IsID)
                Case "attribute.IsOrdered"
                    ltext = CStr(pAttribute.IsOrdered)
                Case "attribute.IsStatic"
                    ltext = CStr(pAttribute.IsStatic)
                Case "attribute.Length"
                    ' Length, LowerBound, UpperBound, Precision and Scale are string members on
                    ' the EA attribute and are returned unchanged.
                    ltext = pAttribute.Length
                Case "attribute.LowerBound"
                    ltext = pAttribute.LowerBound
                Case "attribute.Name"
                    ltext = pAttribute.Name
                Case "attribute.Notes"
                    ltext = pAttribute.Notes
                Case "attribute.Pos"
                    ltext = CStr(pAttribute.Pos)
                Case "attribute.Precision"
                    ltext = pAttribute.Precision
                Case "attribute.Scale"
                    ltext = pAttribute.Scale
                Case "attribute.Stereotype"
                    ltext = pAttribute.Stereotype
                Case "attribute.SubsettedProperty"
                    ltext = pAttribute.SubsettedProperty
                Case "attribute.Type"
                    ltext = pAttribute.Type
                Case "attribute.UpperBound"
                    ltext = pAttribute.UpperBound
                Case "attribute.Visibility"
                    ltext = pAttribute.Visibility
            End Select

        Catch ex As Exception
            ' If reading a member throws, the exception is logged and ltext is returned as it
            ' stood, which is the empty string from before the Select.
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
        Return ltext
    End Function

    ''' <summary>
    ''' Writes one named property back to EA and saves it. It returns False only when an exception
    ''' occurs, and True otherwise, including for unknown names.
    ''' </summary>
    Public Function setValue(ByRef pRepository As Repository, ByVal pField As String, ByVal pValue As String, ByVal isRTF As Boolean) As Boolean Implements I_xeaObject.setValue
        Dim pAttribute As EA.Attribute

        Try
            pAttribute = CType(Me.EAItemObject, EA.Attribute)
            ' The Boolean from the tagged-value setter is returned directly, so the Select below
            ' is not reached.
            If Left(pField, 3) = "TV." Then
                ' The literal True is passed as the fifth argument of the tagged-value setter, and
                ' isRTF is forwarded unchanged.
                Return xeaObject.xeaAttributeTaggedValues.setValue(pRepository, pAttribute, Right(pField, Len(pField) - 3), pValue, True, isRTF)
            End If

            Select Case pField
                Case "attribute.Alias"
                    ' Each case converts the incoming text with
                    ' util.TextConversion.convertToCorrectFormatForEA for the member's EA type,
                    ' assigns it, and calls Update() straight away, so every change is saved on
                    ' its own.
                    pAttribute.Alias = CStr(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False))
                    pAttribute.Update()
                Case "attribute.AllowDuplicates"
                    pAttribute.AllowDuplicates = CBool(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EABoolean, False))
                    pAttribute.Update()
                Case "attribute.ClassifiedID"
                    ' Late-bound like the getter. The converted EALong value is assigned without a
                    ' VB cast, so its run-time type decides whether the assignment succeeds.
                    CObj(pAttribute).ClassifiedID = util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EALong, False)
                    pAttribute.Update()
                Case "attribute.Container"
                    pAttribute.Container = CStr(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False))
                    pAttribute.Update()
                Case "attribute.Containment"
                    pAttribute.Containment = CStr(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False))
                    pAttribute.Update()
                Case "attribute.Default"
                    pAttribute.Default = CStr(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False))
                    pAttribute.Update()
                Case "attribute.IsCollection"
                    pAttribute.IsCollection = CBool(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EABoolean, False))
                    pAttribute.Update()
                Case "attribute.IsConst"
                    pAttribute.IsConst = CBool(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EABoolean, False))
                    pAttribute.Update()
                Case "attribute.IsDerived"
                    pAttribute.IsDerived = CBool(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EABoolean, False))
                    pAttribute.Update()
                Case "attribute.IsID"
                    pAttribute.IsID = CBool(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EABoolean, False))
                    pAttribute.Update()
                Case "attribute.IsOrdered"
                    pAttribute.IsOrdered = CBool(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EABoolean, False))
                    pAttribute.Update()
                Case "attribute.IsStatic"
                    pAttribute.IsStatic = CBool(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EABoolean, False))
                    pAttribute.Update()
                Case "attribute.Length"
                    pAttribute.Length = CStr(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False))
                    pAttribute.Update()
                Case "attribute.LowerBound"
                    pAttribute.LowerBound = CStr(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False))
                    pAttribute.Update()
                Case "attribute.Name"
                    ' Name is the only member assigned from pValue without going through the
                    ' format conversion.
                    pAttribute.Name = pValue
                    pAttribute.Update()
                Case "attribute.Notes"
                    ' Notes is the only member whose conversion receives the caller's isRTF flag,
                    ' and every other call passes False.
                    pAttribute.Notes = CStr(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, isRTF))
                    pAttribute.Update()
                Case "attribute.Pos"
                    ' Pos is converted as an EAString and then narrowed with CInt, so non-numeric
                    ' text throws here and the method returns False.
                    pAttribute.Pos = CInt(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False))
                    pAttribute.Update()
                Case "attribute.Precision"
                    pAttribute.Precision = CStr(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False))
                    pAttribute.Update()
                Case "attribute.Scale"
                    pAttribute.Scale = CStr(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False))
                    pAttribute.Update()
                Case "attribute.Stereotype"
                    pAttribute.Stereotype = CStr(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False))
                    pAttribute.Update()
                Case "attribute.SubsettedProperty"
                    pAttribute.SubsettedProperty = CStr(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False))
                    pAttribute.Update()
                Case "attribute.Type"
                    pAttribute.Type = CStr(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False))
                    pAttribute.Update()
                Case "attribute.UpperBound"
                    pAttribute.UpperBound = CStr(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False))
                    pAttribute.Update()
                Case "attribute.Visibility"
                    pAttribute.Visibility = CStr(util.TextConversion.convertToCorrectFormatForEA(pRepository, pValue, util.TextConversion.EATypes.EAString, False))
                    pAttribute.Update()
                Case Else
                    ' Unknown field names are only logged, and the method still returns True.
                    PririLia.xeaLogger.reportException("Set attribute value from control error : " & pField & " text " & pValue, "")
            End Select
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
            ' Any exception from the cast, the conversion, the assignment or Update() ends the
            ' write with False after logging it.
            Return False
        End Try
        Return True
    End Function

End Class
End Namespace
