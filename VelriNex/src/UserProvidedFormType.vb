' Holds four values set once by the constructor: a form reference, the kind of EA item, and the
' target element type and stereotype it applies to.
Imports VelriNex.xeaObject

Public Class UserProvidedFormType
    Public FormReference As String

    Public ItemType As xeaObjectType

    Public TargetElement As String
    Public TargetStereotype As String

    Public Sub New(ByVal pItemType As xeaObjectType, ByVal pFormReference As String, ByVal pTargetElement As String, ByVal pTargetStereotype As String)

        FormReference = pFormReference

        ItemType = pItemType

        TargetElement = pTargetElement
        TargetStereotype = pTargetStereotype

    End Sub
End Class
