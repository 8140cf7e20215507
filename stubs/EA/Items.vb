' Stand-in for the host's object model (namespace EA): the model items and collections, each kept in a
' row of the SQLite model. Not the host itself. Update() writes the row (a new item gets its ID and GUID
' there); lookups and collections build fresh objects from the stored rows.
Imports System.Globalization
Imports System.Reflection

Namespace EA

    ''' <summary>Which table and columns hold the properties of an item class. The first pair is the key.</summary>
    Friend Class TableMap
        Friend ReadOnly Table As String
        Friend ReadOnly Fields As New List(Of KeyValuePair(Of PropertyInfo, String))

        ''' <param name="spec">"Property=Column;Property;…" (a lone name is both), key first.</param>
        Friend Sub New(type As Type, table As String, spec As String)
            Me.Table = table
            For Each part In spec.Split(";"c)
                Dim pc = part.Split("="c)
                Dim prop = type.GetProperty(pc(0), BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
                Fields.Add(New KeyValuePair(Of PropertyInfo, String)(prop, pc(pc.Length - 1)))
            Next
        End Sub

        Friend ReadOnly Property Key As KeyValuePair(Of PropertyInfo, String)
            Get
                Return Fields(0)
            End Get
        End Property
    End Class

    ''' <summary>Common part of the stored items: loading from and saving to their row.</summary>
    Public MustInherit Class StandInItem
        Friend Repo As StandInRepository
        Friend LastError As String = ""
        Friend MustOverride ReadOnly Property Map As TableMap

        Friend Property Key As Integer
            Get
                Return CInt(Map.Key.Key.GetValue(Me))
            End Get
            Set(value As Integer)
                Map.Key.Key.SetValue(Me, value)
            End Set
        End Property

        Friend Sub Load(r As IDataRecord)
            For Each f In Map.Fields
                f.Key.SetValue(Me, FromDb(r(f.Value), f.Key.PropertyType))
            Next
        End Sub

        ''' <summary>Inserts (assigning ID and GUID) or updates the row. False with LastError on failure.</summary>
        Friend Function Save() As Boolean
            Try
                LastError = ""
                Dim cols = Map.Fields.Skip(1).ToList()
                For Each f In cols
                    If f.Value = "ea_guid" AndAlso String.IsNullOrEmpty(CStr(f.Key.GetValue(Me))) Then
                        f.Key.SetValue(Me, "{" & Guid.NewGuid().ToString().ToUpperInvariant() & "}")
                    End If
                Next
                Dim values = cols.Select(Function(f) ToDb(f.Key.GetValue(Me))).ToList()
                If Key = 0 Then
                    Repo.Execute("INSERT INTO " & Map.Table & " (" & String.Join(",", cols.Select(Function(f) """" & f.Value & """")) &
                                 ") VALUES (" & String.Join(",", cols.Select(Function(f, i) "@p" & i)) & ")", values.ToArray())
                    Key = CInt(Repo.Scalar("SELECT last_insert_rowid()"))
                Else
                    values.Add(Key)
                    Repo.Execute("UPDATE " & Map.Table & " SET " & String.Join(",", cols.Select(Function(f, i) """" & f.Value & """=@p" & i)) &
                                 " WHERE """ & Map.Key.Value & """=@p" & cols.Count, values.ToArray())
                End If
                Return True
            Catch ex As Exception
                LastError = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Deletes the row at once (with what hangs on it, where a subclass says so).</summary>
        Friend Overridable Sub Delete()
            Repo.Execute("DELETE FROM " & Map.Table & " WHERE """ & Map.Key.Value & """=@p0", Key)
        End Sub

        Friend Shared Function FromDb(v As Object, t As Type) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return If(t Is GetType(String), "", If(t Is GetType(Date), Date.MinValue, Activator.CreateInstance(t)))
            If t Is GetType(String) Then Return Convert.ToString(v, CultureInfo.InvariantCulture)
            If t Is GetType(Boolean) Then Return Convert.ToInt64(v) <> 0
            If t Is GetType(Date) Then
                Dim d As Date
                Return If(Date.TryParse(CStr(v), CultureInfo.InvariantCulture, DateTimeStyles.None, d), d, Date.MinValue)
            End If
            Return Convert.ChangeType(v, t, CultureInfo.InvariantCulture)
        End Function

        Friend Shared Function ToDb(v As Object) As Object
            If v Is Nothing Then Return ""
            If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
            If TypeOf v Is Date Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            Return v
        End Function
    End Class

    ''' <summary>A collection of model items: a query on the owner's ID, cached until Refresh.</summary>
    Public Class StandInCollection
        Implements EA.Collection
        Private ReadOnly _repo As StandInRepository
        Private ReadOnly _sql As String
        Private ReadOnly _args As Object()
        Private ReadOnly _make As Func(Of StandInItem)
        Private ReadOnly _addNew As Func(Of String, String, StandInItem)
        Private _items As List(Of Object)
        Private _lastError As String = ""

        ''' <summary>sql selects the rows (parameters @p0… from args); make builds an empty item; addNew an unsaved child.</summary>
        Friend Sub New(repo As StandInRepository, sql As String, args As Object(), make As Func(Of StandInItem), Optional addNew As Func(Of String, String, StandInItem) = Nothing)
            _repo = repo : _sql = sql : _args = args : _make = make : _addNew = addNew
        End Sub

        ''' <summary>A fixed list (search results, empty collections).</summary>
        Friend Sub New(items As IEnumerable(Of Object))
            _items = items.ToList()
        End Sub

        Private ReadOnly Property Items As List(Of Object)
            Get
                If _items Is Nothing Then _items = _repo.Load(_sql, _make, _args)
                Return _items
            End Get
        End Property

        Public Function AddNew(Name As String, Type As String) As Object Implements EA.IDualCollection.AddNew
            _lastError = ""
            If _addNew Is Nothing Then
                _lastError = "AddNew is not supported on this collection"
                Throw New InvalidOperationException(_lastError)
            End If
            Dim item = _addNew(Name, Type)
            item.Repo = _repo
            Return item
        End Function

        Public ReadOnly Property Count As Short Implements EA.IDualCollection.Count
            Get
                Return CShort(Items.Count)
            End Get
        End Property

        Public Sub Delete(index As Short) Implements EA.IDualCollection.Delete
            CType(Items(index), StandInItem).Delete()
            Items.RemoveAt(index)
        End Sub

        Public Sub DeleteAt(index As Short, Refresh As Boolean) Implements EA.IDualCollection.DeleteAt
            Delete(index)
            If Refresh Then Me.Refresh()
        End Sub

        Public Function GetAt(index As Short) As Object Implements EA.IDualCollection.GetAt
            Return Items(index)
        End Function

        ''' <summary>The first item of that name; throws when there is none.</summary>
        Public Function GetByName(Name As String) As Object Implements EA.IDualCollection.GetByName
            For Each item In Items
                If String.Equals(CStr(CObj(item).Name), Name, StringComparison.OrdinalIgnoreCase) Then Return item
            Next
            _lastError = "Can't find matching name: " & Name
            Throw New ArgumentException(_lastError)
        End Function

        Public Function GetLastError() As String Implements EA.IDualCollection.GetLastError
            Return _lastError
        End Function

        Public Sub Refresh() Implements EA.IDualCollection.Refresh
            If _sql IsNot Nothing Then _items = Nothing
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToList().GetEnumerator()
        End Function
    End Class

    Public Class StandInElement
        Inherits StandInItem
        Implements EA.Element
        Private Shared ReadOnly _map As New TableMap(GetType(StandInElement), "t_object",
            "ElementID=Object_ID;ElementGUID=ea_guid;Type=Object_Type;Name;Alias;Author;Version;Notes=Note;PackageID=Package_ID;" &
            "Stereotype;Complexity;Created=CreatedDate;Modified=ModifiedDate;Status;Visibility=Scope;Multiplicity;Gentype=GenType;" &
            "Genfile=GenFile;Phase;ParentID;TreePos=TPos;Tag=PDATA5;PData1=PDATA1;Priority;Difficulty;StoredLocked=Locked;" &
            "StoredMetaType=MetaType;IsComposite")
        Friend Overrides ReadOnly Property Map As TableMap
            Get
                Return _map
            End Get
        End Property

        Public Property ElementID As Integer Implements EA.Element.ElementID
        Public Property ElementGUID As String = "" Implements EA.Element.ElementGUID
        Public Property Type As String = "" Implements EA.Element.Type
        Public Property Name As String = "" Implements EA.Element.Name
        Public Property [Alias] As String = "" Implements EA.Element.Alias
        Public Property Author As String = "" Implements EA.Element.Author
        Public Property Version As String = "1.0" Implements EA.Element.Version
        Public Property Notes As String = "" Implements EA.Element.Notes
        Public Property PackageID As Integer Implements EA.Element.PackageID
        Public Property Stereotype As String = "" Implements EA.Element.Stereotype
        Public Property Complexity As String = "1" Implements EA.Element.Complexity
        Public Property Created As Date = Now Implements EA.Element.Created
        Public Property Modified As Date = Now Implements EA.Element.Modified
        Public Property Status As String = "Proposed" Implements EA.Element.Status
        Public Property Visibility As String = "Public" Implements EA.Element.Visibility
        Public Property Multiplicity As String = "" Implements EA.Element.Multiplicity
        Public Property Gentype As String = "" Implements EA.Element.Gentype
        Public Property Genfile As String = "" Implements EA.Element.Genfile
        Public Property Phase As String = "1.0" Implements EA.Element.Phase
        Public Property ParentID As Integer Implements EA.Element.ParentID
        Public Property TreePos As Integer Implements EA.Element.TreePos
        Public Property Tag As String = "" Implements EA.Element.Tag
        Public Property Priority As String = "" Implements EA.Element.Priority
        Public Property Difficulty As String = "" Implements EA.Element.Difficulty
        Public Property IsComposite As Boolean Implements EA.Element.IsComposite
        Friend Property PData1 As String = ""
        Friend Property StoredLocked As Boolean
        Friend Property StoredMetaType As String = ""

        ''' <summary>The lock is applied and read at once, as the host does, without Update.</summary>
        Public Property Locked As Boolean Implements EA.Element.Locked
            Get
                If ElementID <> 0 Then StoredLocked = CInt(If(Repo.Scalar("SELECT IFNULL(Locked, 0) FROM t_object WHERE Object_ID=@p0", ElementID), 0)) <> 0
                Return StoredLocked
            End Get
            Set(value As Boolean)
                StoredLocked = value
                If ElementID <> 0 Then Repo.Execute("UPDATE t_object SET Locked=@p0 WHERE Object_ID=@p1", If(value, 1, 0), ElementID)
            End Set
        End Property

        Public ReadOnly Property MetaType As String Implements EA.Element.MetaType
            Get
                Return If(StoredMetaType <> "", StoredMetaType, Type)
            End Get
        End Property

        Public ReadOnly Property ObjectType As ObjectType Implements EA.Element.ObjectType
            Get
                Return ObjectType.otElement
            End Get
        End Property

        Public Function GetLastError() As String Implements EA.Element.GetLastError
            Return LastError
        End Function

        Public Function Update() As Boolean Implements EA.Element.Update
            If PackageID = 0 Then LastError = "Element has no package" : Return False
            If Not Save() Then Return False
            If String.Equals(Type, "Package", StringComparison.OrdinalIgnoreCase) Then
                ' A package element stands for a package with the same GUID; make it when missing.
                Dim pkg = Repo.GetPackageByGuid(ElementGUID)
                If pkg Is Nothing Then
                    pkg = New StandInPackage With {.Repo = Repo, .Name = Name, .ParentID = PackageID, .PackageGUID = ElementGUID}
                    If Not pkg.Update() Then Return False
                    PData1 = CStr(pkg.PackageID)
                    Return True
                End If
                Repo.Execute("UPDATE t_package SET Name=@p0, Notes=@p1 WHERE ea_guid=@p2", Name, Notes, ElementGUID)
            End If
            Return True
        End Function

        Public Sub Refresh() Implements EA.Element.Refresh
            _cols.Clear()
        End Sub

        Friend Overrides Sub Delete()
            Repo.DeleteElement(ElementID)
        End Sub

        ' Collections, cached per object until Refresh.
        Private ReadOnly _cols As New Dictionary(Of String, StandInCollection)
        Private Function Col(name As String, sql As String, make As Func(Of StandInItem), Optional addNew As Func(Of String, String, StandInItem) = Nothing) As StandInCollection
            If Not _cols.ContainsKey(name) Then _cols(name) = New StandInCollection(Repo, sql, {ElementID}, make, addNew)
            Return _cols(name)
        End Function
        Private Function Empty(name As String) As StandInCollection
            If Not _cols.ContainsKey(name) Then _cols(name) = New StandInCollection(New Object() {})
            Return _cols(name)
        End Function

        Public ReadOnly Property Attributes As Collection Implements EA.Element.Attributes
            Get
                Return Col("Attributes", "SELECT * FROM t_attribute WHERE Object_ID=@p0 ORDER BY Pos, ID", Function() New StandInAttribute,
                           Function(n, t) New StandInAttribute With {.Name = n, .Type = t, .ParentID = ElementID})
            End Get
        End Property
        Public ReadOnly Property AttributesEx As Collection Implements EA.Element.AttributesEx
            Get
                ' Returns the same cached collection as Attributes, so only the element's own
                ' attributes appear here, whereas the host's AttributesEx also lists attributes
                ' inherited from parent elements.
                Return Attributes
            End Get
        End Property
        Public ReadOnly Property Methods As Collection Implements EA.Element.Methods
            Get
                Return Col("Methods", "SELECT * FROM t_operation WHERE Object_ID=@p0 ORDER BY Pos, OperationID", Function() New StandInMethod,
                           Function(n, t) New StandInMethod With {.Name = n, .ReturnType = t, .ParentID = ElementID})
            End Get
        End Property
        Public ReadOnly Property MethodsEx As Collection Implements EA.Element.MethodsEx
            Get
                ' Returns the same cached collection as Methods, so only the element's own
                ' operations appear here, whereas the host's MethodsEx also lists methods
                ' inherited from parent elements.
                Return Methods
            End Get
        End Property
        Public ReadOnly Property Elements As Collection Implements EA.Element.Elements
            Get
                Return Col("Elements", "SELECT * FROM t_object WHERE ParentID=@p0 ORDER BY TPos, Object_ID", Function() New StandInElement,
                           Function(n, t) New StandInElement With {.Name = n, .Type = t, .ParentID = ElementID, .PackageID = PackageID})
            End Get
        End Property
        Public ReadOnly Property EmbeddedElements As Collection Implements EA.Element.EmbeddedElements
            Get
                Return Col("EmbeddedElements", "SELECT * FROM t_object WHERE ParentID=@p0 AND Object_Type IN ('Port','Part','ActionPin','ActivityParameter') ORDER BY Object_ID",
                           Function() New StandInElement)
            End Get
        End Property
        ''' <summary>Connectors at either end of the element.</summary>
        Public ReadOnly Property Connectors As Collection Implements EA.Element.Connectors
            Get
                Return Col("Connectors", "SELECT * FROM t_connector WHERE Start_Object_ID=@p0 OR End_Object_ID=@p0 ORDER BY Connector_ID", Function() New StandInConnector,
                           Function(n, t) New StandInConnector With {.Name = n, .Type = t, .ClientID = ElementID})
            End Get
        End Property
        Public ReadOnly Property Constraints As Collection Implements EA.Element.Constraints
            Get
                Return Col("Constraints", "SELECT * FROM t_objectconstraint WHERE Object_ID=@p0 ORDER BY ConstraintID", Function() New StandInConstraint,
                           Function(n, t) New StandInConstraint With {.Name = n, .Type = t, .ParentID = ElementID})
            End Get
        End Property
        Public ReadOnly Property ConstraintsEx As Collection Implements EA.Element.ConstraintsEx
            Get
                ' Returns the same cached collection as Constraints, so only constraints stored on
                ' this element appear here, whereas the host's ConstraintsEx also lists
                ' constraints inherited from parent elements.
                Return Constraints
            End Get
        End Property
        Public ReadOnly Property TaggedValues As Collection Implements EA.Element.TaggedValues
            Get
                Return Col("TaggedValues", "SELECT * FROM t_objectproperties WHERE Object_ID=@p0 ORDER BY PropertyID", Function() New StandInTaggedValue,
                           Function(n, t) New StandInTaggedValue With {.Name = n, .Value = t, .ElementID = ElementID})
            End Get
        End Property
        Public ReadOnly Property TaggedValuesEx As Collection Implements EA.Element.TaggedValuesEx
            Get
                ' Returns the same cached collection as TaggedValues, so only the element's own
                ' tagged values appear here, whereas the host's TaggedValuesEx also lists tagged
                ' values inherited from parent elements.
                Return TaggedValues
            End Get
        End Property
        Public ReadOnly Property Diagrams As Collection Implements EA.Element.Diagrams
            Get
                Return Col("Diagrams", "SELECT * FROM t_diagram WHERE ParentID=@p0 ORDER BY Diagram_ID", Function() New StandInDiagram,
                           Function(n, t) New StandInDiagram With {.Name = n, .Type = t, .ParentID = ElementID, .PackageID = PackageID})
            End Get
        End Property
        Public ReadOnly Property BaseClasses As Collection Implements EA.Element.BaseClasses
            Get
                Return Col("BaseClasses", "SELECT o.* FROM t_object o JOIN t_connector c ON c.End_Object_ID=o.Object_ID WHERE c.Start_Object_ID=@p0 AND c.Connector_Type='Generalization'",
                           Function() New StandInElement)
            End Get
        End Property
        Public ReadOnly Property Realizes As Collection Implements EA.Element.Realizes
            Get
                Return Col("Realizes", "SELECT o.* FROM t_object o JOIN t_connector c ON c.End_Object_ID=o.Object_ID WHERE c.Start_Object_ID=@p0 AND c.Connector_Type IN ('Realisation','Realization')",
                           Function() New StandInElement)
            End Get
        End Property
        Public ReadOnly Property CustomProperties As Collection Implements EA.Element.CustomProperties
            Get
                Return Empty("CustomProperties")
            End Get
        End Property
        ''' <summary>
        ''' From here down to Tests, each collection is a fixed empty list with no AddNew, so it
        ''' always counts zero and AddNew throws InvalidOperationException. The host's element keeps
        ''' items such as files, requirements, tests, risks, issues and efforts in the model, lists
        ''' them in these collections and accepts AddNew on them.
        ''' </summary>
        Public ReadOnly Property Efforts As Collection Implements EA.Element.Efforts
            Get
                Return Empty("Efforts")
            End Get
        End Property
        Public ReadOnly Property Files As Collection Implements EA.Element.Files
            Get
                Return Empty("Files")
            End Get
        End Property
        Public ReadOnly Property Issues As Collection Implements EA.Element.Issues
            Get
                Return Empty("Issues")
            End Get
        End Property
        Public ReadOnly Property Metrics As Collection Implements EA.Element.Metrics
            Get
                Return Empty("Metrics")
            End Get
        End Property
        Public ReadOnly Property Partitions As Collection Implements EA.Element.Partitions
            Get
                Return Empty("Partitions")
            End Get
        End Property
        Public ReadOnly Property Requirements As Collection Implements EA.Element.Requirements
            Get
                Return Empty("Requirements")
            End Get
        End Property
        Public ReadOnly Property RequirementsEx As Collection Implements EA.Element.RequirementsEx
            Get
                Return Empty("Requirements")
            End Get
        End Property
        Public ReadOnly Property Resources As Collection Implements EA.Element.Resources
            Get
                Return Empty("Resources")
            End Get
        End Property
        Public ReadOnly Property Risks As Collection Implements EA.Element.Risks
            Get
                Return Empty("Risks")
            End Get
        End Property
        Public ReadOnly Property Scenarios As Collection Implements EA.Element.Scenarios
            Get
                Return Empty("Scenarios")
            End Get
        End Property
        Public ReadOnly Property StateTransitions As Collection Implements EA.Element.StateTransitions
            Get
                Return Empty("StateTransitions")
            End Get
        End Property
        Public ReadOnly Property Tests As Collection Implements EA.Element.Tests
            Get
                Return Empty("Tests")
            End Get
        End Property
    End Class

    Public Class StandInPackage
        Inherits StandInItem
        Implements EA.Package
        Private Shared ReadOnly _map As New TableMap(GetType(StandInPackage), "t_package",
            "PackageID=Package_ID;PackageGUID=ea_guid;Name;ParentID=Parent_ID;Notes;TreePos=TPos;IsVersionControlled=IsControlled;Created=CreatedDate;Modified=ModifiedDate")
        Friend Overrides ReadOnly Property Map As TableMap
            Get
                Return _map
            End Get
        End Property

        Public Property PackageID As Integer Implements EA.Package.PackageID
        Public Property PackageGUID As String = "" Implements EA.Package.PackageGUID
        Public Property Name As String = "" Implements EA.Package.Name
        Public Property ParentID As Integer Implements EA.Package.ParentID
        Public Property Notes As String = ""
        Public Property TreePos As Integer
        Public Property IsVersionControlled As Boolean Implements EA.Package.IsVersionControlled
        Public Property Created As Date = Now
        Public Property Modified As Date = Now
        Private _stereotypeEx As String

        Public ReadOnly Property ObjectType As ObjectType Implements EA.Package.ObjectType
            Get
                Return ObjectType.otPackage
            End Get
        End Property

        ''' <summary>The package's element (same GUID); Nothing for a root model.</summary>
        Public ReadOnly Property Element As Element Implements EA.Package.Element
            Get
                Return If(PackageGUID = "", Nothing, Repo.GetElementByGuid(PackageGUID))
            End Get
        End Property

        ''' <summary>The stereotype, which the package's element holds.</summary>
        Public Property StereotypeEx As String Implements EA.Package.StereotypeEx
            Get
                If _stereotypeEx Is Nothing Then
                    Dim el = Element
                    Return If(el Is Nothing, "", el.Stereotype)
                End If
                Return _stereotypeEx
            End Get
            Set(value As String)
                _stereotypeEx = value
            End Set
        End Property

        ''' <summary>Saves the package and, below a root model, its element with the same GUID.</summary>
        Public Function Update() As Boolean Implements EA.Package.Update
            If Not Save() Then Return False
            If ParentID = 0 Then Return True
            Dim el = CType(Repo.GetElementByGuid(PackageGUID), StandInElement)
            If el Is Nothing Then el = New StandInElement With {.Repo = Repo, .Type = "Package", .ElementGUID = PackageGUID}
            el.Name = Name : el.Notes = Notes : el.PackageID = ParentID : el.PData1 = CStr(PackageID) : el.TreePos = TreePos
            If _stereotypeEx IsNot Nothing Then el.Stereotype = _stereotypeEx
            If Not el.Save() Then LastError = el.LastError : Return False
            Return True
        End Function

        Friend Overrides Sub Delete()
            Repo.DeletePackage(PackageID)
        End Sub

        Private _packages, _elements, _diagrams As StandInCollection
        Public ReadOnly Property Packages As Collection Implements EA.Package.Packages
            Get
                If _packages Is Nothing Then _packages = New StandInCollection(Repo, "SELECT * FROM t_package WHERE Parent_ID=@p0 ORDER BY TPos, Package_ID", {PackageID},
                    Function() New StandInPackage, Function(n, t) New StandInPackage With {.Name = n, .ParentID = PackageID})
                Return _packages
            End Get
        End Property
        ''' <summary>The package's own elements: not nested ones, not those standing for sub-packages.</summary>
        Public ReadOnly Property Elements As Collection Implements EA.Package.Elements
            Get
                If _elements Is Nothing Then _elements = New StandInCollection(Repo, "SELECT * FROM t_object WHERE Package_ID=@p0 AND IFNULL(ParentID,0)=0 AND Object_Type<>'Package' ORDER BY TPos, Object_ID", {PackageID},
                    Function() New StandInElement, Function(n, t) New StandInElement With {.Name = n, .Type = t, .PackageID = PackageID})
                Return _elements
            End Get
        End Property
        Public ReadOnly Property Diagrams As Collection Implements EA.Package.Diagrams
            Get
                If _diagrams Is Nothing Then _diagrams = New StandInCollection(Repo, "SELECT * FROM t_diagram WHERE Package_ID=@p0 AND IFNULL(ParentID,0)=0 ORDER BY Diagram_ID", {PackageID},
                    Function() New StandInDiagram, Function(n, t) New StandInDiagram With {.Name = n, .Type = t, .PackageID = PackageID})
                Return _diagrams
            End Get
        End Property
    End Class

    Public Class StandInConnector
        Inherits StandInItem
        Implements EA.Connector
        Private Shared ReadOnly _map As New TableMap(GetType(StandInConnector), "t_connector",
            "ConnectorID=Connector_ID;ConnectorGUID=ea_guid;Name;Alias;Direction;Notes;Type=Connector_Type;ClientID=Start_Object_ID;SupplierID=End_Object_ID;Stereotype")
        Friend Overrides ReadOnly Property Map As TableMap
            Get
                Return _map
            End Get
        End Property

        Public Property ConnectorID As Integer Implements EA.Connector.ConnectorID
        Public Property ConnectorGUID As String = "" Implements EA.Connector.ConnectorGUID
        Public Property Name As String = "" Implements EA.Connector.Name
        Public Property [Alias] As String = "" Implements EA.Connector.Alias
        Public Property Direction As String = "Source -> Destination" Implements EA.Connector.Direction
        Public Property Notes As String = "" Implements EA.Connector.Notes
        Public Property Type As String = "" Implements EA.Connector.Type
        Public Property ClientID As Integer Implements EA.Connector.ClientID
        Public Property SupplierID As Integer Implements EA.Connector.SupplierID
        Public Property Stereotype As String = "" Implements EA.Connector.Stereotype

        Public ReadOnly Property ObjectType As ObjectType Implements EA.Connector.ObjectType
            Get
                Return ObjectType.otConnector
            End Get
        End Property

        Public Function Update() As Boolean Implements EA.Connector.Update
            If ClientID = 0 OrElse SupplierID = 0 Then LastError = "Connector end not set" : Return False
            Return Save()
        End Function

        Friend Overrides Sub Delete()
            Repo.DeleteConnector(ConnectorID)
        End Sub

        Private _tags As StandInCollection
        Public ReadOnly Property TaggedValues As Collection Implements EA.Connector.TaggedValues
            Get
                If _tags Is Nothing Then _tags = New StandInCollection(Repo, "SELECT * FROM t_connectortag WHERE ElementID=@p0 ORDER BY PropertyID", {ConnectorID},
                    Function() New StandInConnectorTag, Function(n, t) New StandInConnectorTag With {.Name = n, .Value = t, .ConnectorID = ConnectorID})
                Return _tags
            End Get
        End Property
    End Class

    Public Class StandInAttribute
        Inherits StandInItem
        Implements EA.Attribute
        Private Shared ReadOnly _map As New TableMap(GetType(StandInAttribute), "t_attribute",
            "AttributeID=ID;AttributeGUID=ea_guid;ParentID=Object_ID;Name;Visibility=Scope;Stereotype;Containment;IsStatic;IsCollection;IsOrdered;" &
            "AllowDuplicates;LowerBound;UpperBound;Container;Notes;IsDerived=Derived;Pos;Length;Precision;Scale;IsConst=Const;Alias=Style;" &
            "Default;Type;IsID;SubsettedProperty")
        Friend Overrides ReadOnly Property Map As TableMap
            Get
                Return _map
            End Get
        End Property

        Public Property AttributeID As Integer Implements EA.Attribute.AttributeID
        Public Property AttributeGUID As String = "" Implements EA.Attribute.AttributeGUID
        Public Property ParentID As Integer Implements EA.Attribute.ParentID
        Public Property Name As String = "" Implements EA.Attribute.Name
        Public Property Visibility As String = "Private" Implements EA.Attribute.Visibility
        Public Property Stereotype As String = "" Implements EA.Attribute.Stereotype
        Public Property Containment As String = "Not Specified" Implements EA.Attribute.Containment
        Public Property IsStatic As Boolean Implements EA.Attribute.IsStatic
        Public Property IsCollection As Boolean Implements EA.Attribute.IsCollection
        Public Property IsOrdered As Boolean Implements EA.Attribute.IsOrdered
        Public Property AllowDuplicates As Boolean Implements EA.Attribute.AllowDuplicates
        Public Property LowerBound As String = "1" Implements EA.Attribute.LowerBound
        Public Property UpperBound As String = "1" Implements EA.Attribute.UpperBound
        Public Property Container As String = "" Implements EA.Attribute.Container
        Public Property Notes As String = "" Implements EA.Attribute.Notes
        Public Property IsDerived As Boolean Implements EA.Attribute.IsDerived
        Public Property Pos As Integer Implements EA.Attribute.Pos
        Public Property Length As String = "" Implements EA.Attribute.Length
        Public Property Precision As String = "" Implements EA.Attribute.Precision
        Public Property Scale As String = "" Implements EA.Attribute.Scale
        Public Property IsConst As Boolean Implements EA.Attribute.IsConst
        Public Property [Alias] As String = "" Implements EA.Attribute.Alias
        Public Property [Default] As String = "" Implements EA.Attribute.Default
        Public Property Type As String = "" Implements EA.Attribute.Type
        Public Property IsID As Boolean Implements EA.Attribute.IsID
        Public Property SubsettedProperty As String = "" Implements EA.Attribute.SubsettedProperty

        Public ReadOnly Property ObjectType As ObjectType Implements EA.Attribute.ObjectType
            Get
                Return ObjectType.otAttribute
            End Get
        End Property

        Public Function Update() As Boolean Implements EA.Attribute.Update
            Return Save()
        End Function

        Friend Overrides Sub Delete()
            Repo.Execute("DELETE FROM t_attributetag WHERE ElementID=@p0", AttributeID)
            MyBase.Delete()
        End Sub

        Private _tags As StandInCollection
        Public ReadOnly Property TaggedValues As Collection Implements EA.Attribute.TaggedValues
            Get
                If _tags Is Nothing Then _tags = New StandInCollection(Repo, "SELECT * FROM t_attributetag WHERE ElementID=@p0 ORDER BY PropertyID", {AttributeID},
                    Function() New StandInAttributeTag, Function(n, t) New StandInAttributeTag With {.Name = n, .Value = t, .AttributeID = AttributeID})
                Return _tags
            End Get
        End Property
    End Class

    ''' <summary>An operation. Like the host's, it has ReturnType and no Type property.</summary>
    Public Class StandInMethod
        Inherits StandInItem
        Implements EA.Method
        Private Shared ReadOnly _map As New TableMap(GetType(StandInMethod), "t_operation",
            "MethodID=OperationID;MethodGUID=ea_guid;ParentID=Object_ID;Name;Visibility=Scope;ReturnType=Type;Stereotype;Notes;Pos;Alias=Style")
        Friend Overrides ReadOnly Property Map As TableMap
            Get
                Return _map
            End Get
        End Property

        Public Property MethodID As Integer Implements EA.Method.MethodID
        Public Property MethodGUID As String = "" Implements EA.Method.MethodGUID
        Public Property ParentID As Integer Implements EA.Method.ParentID
        Public Property Name As String = "" Implements EA.Method.Name
        Public Property Visibility As String = "Public" Implements EA.Method.Visibility
        Public Property ReturnType As String = "" Implements EA.Method.ReturnType
        Public Property Stereotype As String = "" Implements EA.Method.Stereotype
        Public Property Notes As String = "" Implements EA.Method.Notes
        Public Property Pos As Integer
        Public Property [Alias] As String = "" Implements EA.Method.Alias

        Public ReadOnly Property ObjectType As ObjectType Implements EA.Method.ObjectType
            Get
                Return ObjectType.otMethod
            End Get
        End Property

        Public Function Update() As Boolean Implements EA.Method.Update
            Return Save()
        End Function

        Friend Overrides Sub Delete()
            Repo.Execute("DELETE FROM t_operationparams WHERE OperationID=@p0", MethodID)
            MyBase.Delete()
        End Sub

        Private _params As StandInCollection
        Public ReadOnly Property Parameters As Collection Implements EA.Method.Parameters
            Get
                If _params Is Nothing Then _params = New StandInCollection(Repo, "SELECT * FROM t_operationparams WHERE OperationID=@p0 ORDER BY Pos, ParamID", {MethodID},
                    Function() New StandInParameter, Function(n, t) New StandInParameter With {.Name = n, .Type = t, .OperationID = MethodID})
                Return _params
            End Get
        End Property
    End Class

    Public Class StandInParameter
        Inherits StandInItem
        Implements EA.Parameter
        Private Shared ReadOnly _map As New TableMap(GetType(StandInParameter), "t_operationparams",
            "ParameterID=ParamID;ParameterGUID=ea_guid;OperationID;Name;Type;Default;Notes;Pos;Kind")
        Friend Overrides ReadOnly Property Map As TableMap
            Get
                Return _map
            End Get
        End Property

        Public Property ParameterID As Integer
        Public Property ParameterGUID As String = ""
        Public Property OperationID As Integer
        Public Property Name As String = "" Implements EA.Parameter.Name
        Public Property Type As String = "" Implements EA.Parameter.Type
        Public Property [Default] As String = ""
        Public Property Notes As String = ""
        Public Property Pos As Integer
        Public Property Kind As String = "in"

        Public ReadOnly Property ObjectType As ObjectType Implements EA.Parameter.ObjectType
            Get
                Return ObjectType.otParameter
            End Get
        End Property

        Public Function Update() As Boolean
            Return Save()
        End Function
    End Class

    ''' <summary>Element tagged value. A value of "&lt;memo&gt;" means the text is in Notes.</summary>
    Public Class StandInTaggedValue
        Inherits StandInItem
        Implements EA.TaggedValue
        Private Shared ReadOnly _map As New TableMap(GetType(StandInTaggedValue), "t_objectproperties",
            "PropertyID;PropertyGUID=ea_guid;ElementID=Object_ID;Name=Property;Value;Notes")
        Friend Overrides ReadOnly Property Map As TableMap
            Get
                Return _map
            End Get
        End Property

        Public Property PropertyID As Integer
        Public Property PropertyGUID As String = ""
        Public Property ElementID As Integer Implements EA.TaggedValue.ElementID
        Public Property Name As String = "" Implements EA.TaggedValue.Name
        Public Property Value As String = "" Implements EA.TaggedValue.Value
        Public Property Notes As String = "" Implements EA.TaggedValue.Notes

        Public ReadOnly Property ObjectType As ObjectType Implements EA.TaggedValue.ObjectType
            Get
                Return ObjectType.otTaggedValue
            End Get
        End Property

        Public Function Update() As Boolean Implements EA.TaggedValue.Update
            Return Save()
        End Function
    End Class

    Public Class StandInConnectorTag
        Inherits StandInItem
        Implements EA.ConnectorTag
        Private Shared ReadOnly _map As New TableMap(GetType(StandInConnectorTag), "t_connectortag",
            "PropertyID;TagGUID=ea_guid;ConnectorID=ElementID;Name=Property;Value=VALUE;Notes=NOTES")
        Friend Overrides ReadOnly Property Map As TableMap
            Get
                Return _map
            End Get
        End Property

        Public Property PropertyID As Integer
        Public Property TagGUID As String = ""
        Public Property ConnectorID As Integer Implements EA.ConnectorTag.ConnectorID
        Public Property Name As String = "" Implements EA.ConnectorTag.Name
        Public Property Value As String = "" Implements EA.ConnectorTag.Value
        Public Property Notes As String = "" Implements EA.ConnectorTag.Notes

        Public ReadOnly Property ObjectType As ObjectType Implements EA.ConnectorTag.ObjectType
            Get
                Return ObjectType.otConnectorTag
            End Get
        End Property

        Public Function Update() As Boolean Implements EA.ConnectorTag.Update
            Return Save()
        End Function
    End Class

    Public Class StandInAttributeTag
        Inherits StandInItem
        Implements EA.AttributeTag
        Private Shared ReadOnly _map As New TableMap(GetType(StandInAttributeTag), "t_attributetag",
            "PropertyID;TagGUID=ea_guid;AttributeID=ElementID;Name=Property;Value=VALUE;Notes=NOTES")
        Friend Overrides ReadOnly Property Map As TableMap
            Get
                Return _map
            End Get
        End Property

        Public Property PropertyID As Integer
        Public Property TagGUID As String = ""
        Public Property AttributeID As Integer Implements EA.AttributeTag.AttributeID
        Public Property Name As String = "" Implements EA.AttributeTag.Name
        Public Property Value As String = "" Implements EA.AttributeTag.Value
        Public Property Notes As String = "" Implements EA.AttributeTag.Notes

        Public ReadOnly Property ObjectType As ObjectType Implements EA.AttributeTag.ObjectType
            Get
                Return ObjectType.otAttributeTag
            End Get
        End Property

        Public Function Update() As Boolean Implements EA.AttributeTag.Update
            Return Save()
        End Function
    End Class

    Public Class StandInConstraint
        Inherits StandInItem
        Implements EA.Constraint
        Private Shared ReadOnly _map As New TableMap(GetType(StandInConstraint), "t_objectconstraint",
            "ConstraintID;ParentID=Object_ID;Name=Constraint;Type=ConstraintType;Notes;Status;Weight")
        Friend Overrides ReadOnly Property Map As TableMap
            Get
                Return _map
            End Get
        End Property

        Public Property ConstraintID As Integer
        Public Property ParentID As Integer
        Public Property Name As String = "" Implements EA.Constraint.Name
        Public Property Type As String = "" Implements EA.Constraint.Type
        Public Property Notes As String = "" Implements EA.Constraint.Notes
        Public Property Status As String = "Approved" Implements EA.Constraint.Status
        Public Property Weight As Double

        Public ReadOnly Property ObjectType As ObjectType Implements EA.Constraint.ObjectType
            Get
                Return ObjectType.otConstraint
            End Get
        End Property

        Public Function Update() As Boolean Implements EA.Constraint.Update
            Return Save()
        End Function
    End Class

    Public Class StandInDiagram
        Inherits StandInItem
        Implements EA.Diagram
        Private Shared ReadOnly _map As New TableMap(GetType(StandInDiagram), "t_diagram",
            "DiagramID=Diagram_ID;DiagramGUID=ea_guid;PackageID=Package_ID;ParentID;Type=Diagram_Type;Name;Notes")
        Friend Overrides ReadOnly Property Map As TableMap
            Get
                Return _map
            End Get
        End Property

        Public Property DiagramID As Integer Implements EA.Diagram.DiagramID
        Public Property DiagramGUID As String = "" Implements EA.Diagram.DiagramGUID
        Public Property PackageID As Integer
        Public Property ParentID As Integer
        Public Property Type As String = "Logical"
        Public Property Name As String = "" Implements EA.Diagram.Name
        Public Property Notes As String = "" Implements EA.Diagram.Notes

        Public ReadOnly Property ObjectType As ObjectType
            Get
                Return ObjectType.otDiagram
            End Get
        End Property

        Public Function Update() As Boolean Implements EA.Diagram.Update
            Return Save()
        End Function

        Friend Overrides Sub Delete()
            Repo.Execute("DELETE FROM t_diagramobjects WHERE Diagram_ID=@p0", DiagramID)
            MyBase.Delete()
        End Sub

        Private _objects As StandInCollection
        ''' <summary>The placed elements. AddNew takes the position as "l=…;r=…;t=…;b=…".</summary>
        Public ReadOnly Property DiagramObjects As Collection Implements EA.Diagram.DiagramObjects
            Get
                If _objects Is Nothing Then _objects = New StandInCollection(Repo, "SELECT * FROM t_diagramobjects WHERE Diagram_ID=@p0 ORDER BY Sequence, Instance_ID", {DiagramID},
                    Function() New StandInDiagramObject, Function(n, t) StandInDiagramObject.Placed(DiagramID, n))
                Return _objects
            End Get
        End Property
    End Class

    Public Class StandInDiagramObject
        Inherits StandInItem
        Implements EA.DiagramObject
        Private Shared ReadOnly _map As New TableMap(GetType(StandInDiagramObject), "t_diagramobjects",
            "InstanceID=Instance_ID;DiagramID=Diagram_ID;ElementID=Object_ID;left=RectLeft;right=RectRight;top=RectTop;bottom=RectBottom;Sequence")
        Friend Overrides ReadOnly Property Map As TableMap
            Get
                Return _map
            End Get
        End Property

        Public Property InstanceID As Integer
        Public Property DiagramID As Integer
        Public Property ElementID As Integer Implements EA.DiagramObject.ElementID
        Public Property left As Integer Implements EA.DiagramObject.left
        Public Property right As Integer Implements EA.DiagramObject.right
        Public Property top As Integer Implements EA.DiagramObject.top
        Public Property bottom As Integer Implements EA.DiagramObject.bottom
        Public Property Sequence As Integer Implements EA.DiagramObject.Sequence

        Friend Shared Function Placed(diagramID As Integer, position As String) As StandInDiagramObject
            Dim o As New StandInDiagramObject With {.DiagramID = diagramID}
            For Each part In If(position, "").Split(";"c)
                Dim kv = part.Split("="c)
                If kv.Length <> 2 Then Continue For
                Dim v As Integer
                Integer.TryParse(kv(1).Trim(), v)
                Select Case kv(0).Trim().ToLowerInvariant()
                    Case "l" : o.left = v
                    Case "r" : o.right = v
                    Case "t" : o.top = v
                    Case "b" : o.bottom = v
                End Select
            Next
            Return o
        End Function

        Public Function Update() As Boolean Implements EA.DiagramObject.Update
            If ElementID = 0 Then LastError = "Diagram object has no element" : Return False
            Return Save()
        End Function

        Public Function GetLastError() As String Implements EA.DiagramObject.GetLastError
            Return LastError
        End Function
    End Class

    Public Class StandInPropertyType
        Inherits StandInItem
        Implements EA.PropertyType
        Private Shared ReadOnly _map As New TableMap(GetType(StandInPropertyType), "t_propertytypes", "PropertyTypeID=ID;Tag=Property;Description;Detail=Notes")
        Friend Overrides ReadOnly Property Map As TableMap
            Get
                Return _map
            End Get
        End Property

        Public Property PropertyTypeID As Integer
        Public Property Tag As String = "" Implements EA.PropertyType.Tag
        Public Property Description As String = "" Implements EA.PropertyType.Description
        Public Property Detail As String = "" Implements EA.PropertyType.Detail

        Public Function Update() As Boolean
            Return Save()
        End Function
    End Class

    Public Class StandInAuthor
        Inherits StandInItem
        Implements EA.Author
        Private Shared ReadOnly _map As New TableMap(GetType(StandInAuthor), "t_authors", "AuthorID;Name=AuthorName;Roles;Notes")
        Friend Overrides ReadOnly Property Map As TableMap
            Get
                Return _map
            End Get
        End Property

        Public Property AuthorID As Integer
        Public Property Name As String = "" Implements EA.Author.Name
        Public Property Roles As String = ""
        Public Property Notes As String = ""

        Public Function Update() As Boolean
            Return Save()
        End Function
    End Class

    ''' <summary>A reference list (e.g. the status types): a list of names.</summary>
    Public Class StandInReference
        Implements EA.Reference
        Private ReadOnly _names As List(Of String)

        Public Sub New(names As IEnumerable(Of String))
            _names = names.ToList()
        End Sub

        Public ReadOnly Property Count As Integer Implements EA.Reference.Count
            Get
                Return _names.Count
            End Get
        End Property

        Public Function GetAt(index As Integer) As String Implements EA.Reference.GetAt
            Return _names(index)
        End Function
    End Class

    ''' <summary>The data of an add-in event: (name, value) pairs; item 0 is e.g. "ElementID".</summary>
    Public Class StandInEventProperties
        Implements EA.EventProperties
        Private ReadOnly _items As New List(Of StandInEventProperty)

        ''' <param name="nameValues">name, value, name, value, …</param>
        Public Sub New(ParamArray nameValues As Object())
            For i = 0 To nameValues.Length - 2 Step 2
                _items.Add(New StandInEventProperty With {.Name = CStr(nameValues(i)), .Value = nameValues(i + 1)})
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        ''' <summary>By position or by name.</summary>
        Public Function [Get](Index As Object) As EventProperty Implements EA.EventProperties.Get
            If TypeOf Index Is String Then Return _items.First(Function(p) String.Equals(p.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
            Return _items(CInt(Index))
        End Function
    End Class

    Public Class StandInEventProperty
        Implements EA.EventProperty
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property Value As Object Implements EA.EventProperty.Value
    End Class
End Namespace
