' Defines the shared contract for wrapped EA items: the item kind, the underlying EA object, name,
' ID, stereotype and item-type string, plus field reads and writes against a repository. It also
' defines the enum that tags which kind of item a wrapper holds.
Namespace xeaObject

Public Interface I_xeaObject
    ReadOnly Property xeaType As xeaObjectType
    Property EAItemObject As Object
    Property EAName As String
    Property EAID As Integer
    Property EAStereotype As String
    Property EAItemType As String
    Function getValue(ByRef pRepository As EA.Repository, ByVal pFieldName As String) As String
    Function setValue(ByRef pRepository As EA.Repository, ByVal pFieldName As String, ByVal pValue As String, ByVal isRTF As Boolean) As Boolean
End Interface

''' <summary>
''' NotDefined is 0, so an unassigned variable of this type reads as NotDefined; the aliases share
''' numeric values, so a Case on Element also matches etElement and the others.
''' </summary>
Public Enum xeaObjectType
    NotDefined = 0
    Element = 1
    Connector = 2
    Attribute = 3
    Method = 4
    ' The names the parts use for the same values.
    etElement = Element : otElement = Element : xeaElement = Element : eaElement = Element
    eaFormElement = Element : XObjectTypeElement = Element : EAElClassifier = Element : ElementItemType = Element
    etConnector = Connector : xeaConnector = Connector : eaConnector = Connector : eaFormConnector = Connector
    DiagramItemType = Connector
End Enum

End Namespace
