Namespace xeaObject

''' <summary>
''' Common wrapper over a model item; setValue returns whether the write succeeded.
''' </summary>
Public Interface I_xeaObject
    ReadOnly Property xeaType As xeaObjectType
    Property EAItemObject As Object
    Function getValue(ByRef pRepository As EA.Repository, ByVal pFieldName As String) As String
    Function setValue(ByRef pRepository As EA.Repository, ByVal pFieldName As String, ByVal pValue As String, ByVal isRTF As Boolean) As Boolean
End Interface

''' <summary>
''' Zero means no item type was assigned.
''' </summary>
Public Enum xeaObjectType
    NotDefined = 0
    Element = 1
    Connector = 2
    Attribute = 3
    Method = 4
End Enum

End Namespace
