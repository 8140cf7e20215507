' Stand-in for the host's object model (namespace EA): the interfaces the add-in calls. Not the host itself.
Namespace EA
    Public Interface IDualCollection
        Inherits IEnumerable
        Function AddNew(Name As String, Type As String) As Object
        ReadOnly Property Count As Short
        Sub Delete(index As Short)
        Sub DeleteAt(index As Short, Refresh As Boolean)
        Function GetAt(index As Short) As Object
        Function GetByName(Name As String) As Object
        Function GetLastError() As String
        Sub Refresh()
    End Interface
    Public Interface Collection
        Inherits IDualCollection
    End Interface
    ''' <summary>
    ''' Only part of EA's Repository is declared here. The real one also offers members such as
    ''' Models, which the example host instead reaches through StandInRepository.
    ''' </summary>
    Public Interface Repository
        Function ActivateDiagram(DiagramID As Integer) As Boolean
        Function ActivateTechnology(ID As String) As Boolean
        Function AddTab(TabName As String, ControlID As String) As Object
        Sub AdviseConnectorChange(ConnectorID As Integer)
        Sub AdviseElementChange(ObjectID As Integer)
        ReadOnly Property Authors As Collection
        ReadOnly Property ConnectionString As String
        Function GetAttributeByGuid(GUID As String) As Attribute
        Function GetAttributeByID(AttributeID As Integer) As Attribute
        Function GetConnectorByGuid(GUID As String) As Connector
        Function GetConnectorByID(ConnectorID As Integer) As Connector
        Function GetContextItemType() As ObjectType
        Function GetContextObject() As Object
        Function GetCurrentDiagram() As Diagram
        Function GetDiagramByGuid(GUID As String) As Object
        Function GetDiagramByID(DiagramID As Integer) As Diagram
        Function GetElementByGuid(GUID As String) As Element
        Function GetElementByID(ElementID As Integer) As Element
        Function GetElementsByQuery(QueryName As String, SearchTerm As String) As Collection
        Function GetFieldFromFormat(Format As String, Text As String) As String
        Function GetFormatFromField(Format As String, Text As String) As String
        Function GetMethodByGuid(GUID As String) As Method
        Function GetMethodByID(MethodID As Integer) As Method
        Function GetPackageByGuid(GUID As String) As Package
        Function GetPackageByID(PackageID As Integer) As Package
        Function GetReferenceList(ListName As String) As Reference
        Function GetTreeSelectedPackage() As Package
        Function HideAddinWindow() As Boolean
        Function InvokeConstructPicker(ConstructType As String) As Integer
        Function IsTechnologyEnabled(ID As String) As Boolean
        ReadOnly Property LibraryVersion As Integer
        Function OpenDiagram(DiagramID As Integer) As Boolean
        ReadOnly Property ProjectGUID As String
        ReadOnly Property PropertyTypes As Collection
        Sub RefreshOpenDiagrams(FullReload As Boolean)
        Sub ReloadDiagram(DiagramID As Integer)
        Function RemoveTab(Name As String) As Boolean
        Sub SaveDiagram(DiagramID As Integer)
        Function ShowAddinWindow(WindowName As String) As Boolean
        Sub ShowInProjectView(Obj As Object)
        Function SQLQuery(SQL As String) As String
        Property SuppressEADialogs As Boolean
    End Interface
    Public Interface Element
        Property [Alias] As String
        ReadOnly Property Attributes As Collection
        ReadOnly Property AttributesEx As Collection
        Property Author As String
        ReadOnly Property BaseClasses As Collection
        Property Complexity As String
        ReadOnly Property Connectors As Collection
        ReadOnly Property Constraints As Collection
        ReadOnly Property ConstraintsEx As Collection
        Property Created As Date
        ReadOnly Property CustomProperties As Collection
        ReadOnly Property Diagrams As Collection
        Property Difficulty As String
        ReadOnly Property Efforts As Collection
        Property ElementGUID As String
        ReadOnly Property ElementID As Integer
        ReadOnly Property Elements As Collection
        ReadOnly Property EmbeddedElements As Collection
        ReadOnly Property Files As Collection
        Property Genfile As String
        Property Gentype As String
        Function GetLastError() As String
        ReadOnly Property IsComposite As Boolean
        ReadOnly Property Issues As Collection
        Property Locked As Boolean
        ReadOnly Property MetaType As String
        ReadOnly Property Methods As Collection
        ReadOnly Property MethodsEx As Collection
        ReadOnly Property Metrics As Collection
        Property Modified As Date
        Property Multiplicity As String
        Property Name As String
        Property Notes As String
        ReadOnly Property ObjectType As ObjectType
        Property PackageID As Integer
        Property ParentID As Integer
        ReadOnly Property Partitions As Collection
        Property Phase As String
        Property Priority As String
        ReadOnly Property Realizes As Collection
        Sub Refresh()
        ReadOnly Property Requirements As Collection
        ReadOnly Property RequirementsEx As Collection
        ReadOnly Property Resources As Collection
        ReadOnly Property Risks As Collection
        ReadOnly Property Scenarios As Collection
        ReadOnly Property StateTransitions As Collection
        Property Status As String
        Property Stereotype As String
        Property Tag As String
        ReadOnly Property TaggedValues As Collection
        ReadOnly Property TaggedValuesEx As Collection
        ReadOnly Property Tests As Collection
        Property TreePos As Integer
        Property Type As String
        Function Update() As Boolean
        Property Version As String
        Property Visibility As String
    End Interface
    Public Interface Package
        ReadOnly Property Element As Element
        ReadOnly Property Elements As Collection
        ReadOnly Property IsVersionControlled As Boolean
        Property Name As String
        ReadOnly Property ObjectType As ObjectType
        ReadOnly Property PackageID As Integer
        Property PackageGUID As String
        ReadOnly Property Packages As Collection
        ReadOnly Property Diagrams As Collection
        Property ParentID As Integer
        Property StereotypeEx As String
        Function Update() As Boolean
    End Interface
    Public Interface Connector
        Property [Alias] As String
        Property ClientID As Integer
        Property ConnectorGUID As String
        ReadOnly Property ConnectorID As Integer
        Property Direction As String
        Property Name As String
        Property Notes As String
        ReadOnly Property ObjectType As ObjectType
        Property Stereotype As String
        Property SupplierID As Integer
        ReadOnly Property TaggedValues As Collection
        Property Type As String
        Function Update() As Boolean
    End Interface
    Public Interface Attribute
        Property [Alias] As String
        Property AllowDuplicates As Boolean
        ReadOnly Property AttributeID As Integer
        Property AttributeGUID As String
        Property Container As String
        Property Containment As String
        Property [Default] As String
        Property IsCollection As Boolean
        Property IsConst As Boolean
        Property IsDerived As Boolean
        Property IsID As Boolean
        Property IsOrdered As Boolean
        Property IsStatic As Boolean
        Property Length As String
        Property LowerBound As String
        Property Name As String
        Property Notes As String
        ReadOnly Property ObjectType As ObjectType
        Property ParentID As Integer
        Property Pos As Integer
        Property Precision As String
        Property Scale As String
        Property Stereotype As String
        Property SubsettedProperty As String
        ReadOnly Property TaggedValues As Collection
        Property Type As String
        Function Update() As Boolean
        Property UpperBound As String
        Property Visibility As String
    End Interface
    Public Interface Method
        Property [Alias] As String
        ReadOnly Property MethodID As Integer
        Property MethodGUID As String
        Property Name As String
        Property Notes As String
        ReadOnly Property ObjectType As ObjectType
        ReadOnly Property Parameters As Collection
        Property ParentID As Integer
        Property ReturnType As String
        Property Stereotype As String
        Function Update() As Boolean
        Property Visibility As String
    End Interface
    Public Interface Parameter
        Property Name As String
        ReadOnly Property ObjectType As ObjectType
        Property Type As String
    End Interface
    Public Interface TaggedValue
        Property ElementID As Integer
        Property Name As String
        Property Notes As String
        ReadOnly Property ObjectType As ObjectType
        Function Update() As Boolean
        Property Value As String
    End Interface
    Public Interface ConnectorTag
        Property ConnectorID As Integer
        Property Name As String
        Property Notes As String
        ReadOnly Property ObjectType As ObjectType
        Function Update() As Boolean
        Property Value As String
    End Interface
    Public Interface AttributeTag
        Property AttributeID As Integer
        Property Name As String
        Property Notes As String
        ReadOnly Property ObjectType As ObjectType
        Function Update() As Boolean
        Property Value As String
    End Interface
    Public Interface Constraint
        Property Name As String
        Property Notes As String
        ReadOnly Property ObjectType As ObjectType
        Property Status As String
        Property Type As String
        Function Update() As Boolean
    End Interface
    ''' <summary>
    ''' EA's Diagram carries more than these members, for instance PackageID and DiagramLinks. This
    ''' stub offers only the ID, objects, GUID, name, notes and Update.
    ''' </summary>
    Public Interface Diagram
        ReadOnly Property DiagramID As Integer
        ReadOnly Property DiagramObjects As Collection
        Property DiagramGUID As String
        Function Update() As Boolean
        Property Name As String
        Property Notes As String
    End Interface
    Public Interface DiagramObject
        Property bottom As Integer
        Property ElementID As Integer
        Function GetLastError() As String
        Property left As Integer
        Property right As Integer
        Property Sequence As Integer
        Property top As Integer
        Function Update() As Boolean
    End Interface
    ''' <summary>
    ''' EA's EventProperties also has a Count property; this stub offers only Get.
    ''' </summary>
    Public Interface EventProperties
        Function [Get](Index As Object) As EventProperty
    End Interface
    ''' <summary>
    ''' EA's EventProperty also exposes Name and Description; here only Value can be read.
    ''' </summary>
    Public Interface EventProperty
        ReadOnly Property Value As Object
    End Interface
    Public Interface PropertyType
        Property Description As String
        Property Detail As String
        Property Tag As String
    End Interface
    Public Interface Reference
        ReadOnly Property Count As Integer
        Function GetAt(index As Integer) As String
    End Interface
    Public Interface Author
        Property Name As String
    End Interface
    ' Numbering as in EA's ObjectType enumeration (from memory of the EA reference; verify if exact numbers matter).
    Public Enum ObjectType
        otNone = 0
        otProject = 1
        otRepository = 2
        otCollection = 3
        otElement = 4
        otPackage = 5
        otModel = 6
        otConnector = 7
        otDiagram = 8
        otRequirement = 9
        otScenario = 10
        otConstraint = 11
        otTaggedValue = 12
        otFile = 13
        otEffort = 14
        otMetric = 15
        otIssue = 16
        otRisk = 17
        otTest = 18
        otDiagramObject = 19
        otDiagramLink = 20
        otResource = 21
        otConnectorEnd = 22
        otAttribute = 23
        otMethod = 24
        otParameter = 25
        otClient = 26
        otAuthor = 27
        otDatatype = 28
        otStereotype = 29
        otTask = 30
        otTerm = 31
        otProjectIssues = 32
        otAttributeConstraint = 33
        otAttributeTag = 34
        otMethodConstraint = 35
        otMethodTag = 36
        otConnectorConstraint = 37
        otConnectorTag = 38
        otProjectResource = 39
        otReference = 40
        otRoleTag = 41
        otCustomProperty = 42
        otPartition = 43
        otTransition = 44
        otEventProperty = 45
        otEventProperties = 46
        otPropertyType = 47
        otProperties = 48
        otProperty = 49
        otSwimlaneDef = 50
        otSwimlanes = 51
        otSwimlane = 52
        otModelWatcher = 53
        otScenarioStep = 54
        otScenarioExtension = 55
        otParamTag = 56
        otProjectRole = 57
        otDocumentGenerator = 58
        otMailInterface = 59
    End Enum
End Namespace
