' Stand-in for the host's object model (namespace EA): the repository over a SQLite model (a file, or in
' memory), with the host services the add-in calls. Not the host itself. The host program (or a test) sets
' what the user has selected and receives the controls the add-in asks to show as tabs.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace EA

    ''' <summary>
    ''' Keeps the model in one SQLite connection, and each lookup queries it again and builds new
    ''' items from the rows. Calls that would change the host's views are recorded in Calls, and
    ''' some of them also raise events; they do not act on any view.
    ''' </summary>
    Public Class StandInRepository
        Implements EA.Repository

        ' Tables and columns of the model: "table(column, …)"; "*" marks the integer key, "#" an integer
        ' column; every other column is text compared case-insensitively, as the host's databases do.
        Private Shared ReadOnly Schema As String() = {
            "t_package(Package_ID*, Name, Parent_ID#, ea_guid, Notes, TPos#, IsControlled#, CreatedDate, ModifiedDate)",
            "t_object(Object_ID*, Object_Type, Name, Alias, Author, Version, Note, Package_ID#, Stereotype, Complexity, CreatedDate, ModifiedDate, " &
                "Status, Scope, Multiplicity, GenType, GenFile, Phase, ParentID#, ea_guid, TPos#, PDATA1, PDATA5, Priority, Difficulty, Locked#, MetaType, IsComposite#)",
            "t_objectproperties(PropertyID*, Object_ID#, Property, Value, Notes, ea_guid)",
            "t_attribute(ID*, Object_ID#, Name, Scope, Stereotype, Containment, IsStatic#, IsCollection#, IsOrdered#, AllowDuplicates#, LowerBound, UpperBound, " &
                "Container, Notes, Derived#, Pos#, Length, Precision, Scale, Const#, Style, Default, Type, ea_guid, IsID#, SubsettedProperty)",
            "t_attributetag(PropertyID*, ElementID#, Property, VALUE, NOTES, ea_guid)",
            "t_operation(OperationID*, Object_ID#, Name, Scope, Type, Stereotype, Notes, Pos#, Style, ea_guid)",
            "t_operationparams(ParamID*, OperationID#, Name, Type, Default, Notes, Pos#, Kind, ea_guid)",
            "t_connector(Connector_ID*, Name, Alias, Direction, Notes, Connector_Type, Start_Object_ID#, End_Object_ID#, Stereotype, ea_guid)",
            "t_connectortag(PropertyID*, ElementID#, Property, VALUE, NOTES, ea_guid)",
            "t_objectconstraint(ConstraintID*, Object_ID#, Constraint, ConstraintType, Notes, Status, Weight#)",
            "t_diagram(Diagram_ID*, Package_ID#, ParentID#, Diagram_Type, Name, Notes, ea_guid)",
            "t_diagramobjects(Instance_ID*, Diagram_ID#, Object_ID#, RectLeft#, RectRight#, RectTop#, RectBottom#, Sequence#)",
            "t_stereotypes(Stereotype, AppliesTo, Description, ea_guid)",
            "t_propertytypes(ID*, Property, Description, Notes)",
            "t_authors(AuthorID*, AuthorName, Roles, Notes)",
            "t_secuser(UserID, UserLogin, FirstName, Surname)",
            "t_image(ImageID*, Name, Type, Image)",
            "t_statustypes(Status, Description)",
            "t_requiretypes(Requirement, Description)"}

        Private ReadOnly _conn As SqliteConnection
        Private ReadOnly _path As String
        Private ReadOnly _tabs As New Dictionary(Of String, Object)

        ''' <summary>An empty model in memory.</summary>
        Public Sub New()
            Me.New(":memory:")
        End Sub

        Private Sub New(path As String)
            _path = path
            Dim isNew = path = ":memory:" OrElse Not File.Exists(path)
            _conn = New SqliteConnection("Data Source=" & path)
            _conn.Open()
            If isNew Then CreateSchema()
            ' A new GUID is made on every open, so reopening the same model file gives a different
            ' ProjectGUID, whereas the host keeps one GUID per project.
            ProjectGUID = "{" & Guid.NewGuid().ToString().ToUpperInvariant() & "}"
        End Sub

        ''' <summary>Opens the model file at path, creating an empty model when it does not exist.</summary>
        Public Shared Function Open(path As String) As StandInRepository
            Return New StandInRepository(System.IO.Path.GetFullPath(path))
        End Function

        Public Sub Close()
            _conn.Close()
        End Sub

        Private Sub CreateSchema()
            For Each t In Schema
                Dim name = t.Substring(0, t.IndexOf("("c))
                Dim cols = t.Substring(name.Length + 1).TrimEnd(")"c).Split(","c).Select(Function(c) c.Trim()).Select(
                    Function(c) If(c.EndsWith("*"), """" & c.TrimEnd("*"c) & """ INTEGER PRIMARY KEY",
                                If(c.EndsWith("#"), """" & c.TrimEnd("#"c) & """ INTEGER", """" & c & """ TEXT COLLATE NOCASE")))
                Execute("CREATE TABLE " & name & " (" & String.Join(", ", cols) & ")")
            Next
            For Each s In {"Approved", "Implemented", "Mandatory", "Proposed", "Validated"}
                Execute("INSERT INTO t_statustypes (Status, Description) VALUES (@p0, @p0)", s)
            Next
            For Each s In {"Functional", "Non-Functional"}
                Execute("INSERT INTO t_requiretypes (Requirement, Description) VALUES (@p0, @p0)", s)
            Next
        End Sub

#Region "Storage helpers"
        Private Function Command(sql As String, args As Object()) As SqliteCommand
            Dim cmd = New SqliteCommand(sql, _conn)
            For i = 0 To If(args, {}).Length - 1
                cmd.Parameters.Add(New SqliteParameter("@p" & i, args(i)))
            Next
            Return cmd
        End Function

        Friend Sub Execute(sql As String, ParamArray args As Object())
            Using cmd = Command(sql, args)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Friend Function Scalar(sql As String, ParamArray args As Object()) As Object
            Using cmd = Command(sql, args)
                Return cmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>Fresh items built from the rows the SQL selects.</summary>
        Friend Function Load(sql As String, make As Func(Of StandInItem), ParamArray args As Object()) As List(Of Object)
            Dim items As New List(Of Object)
            Using cmd = Command(sql, args), r = cmd.ExecuteReader()
                While r.Read()
                    Dim item = make()
                    item.Repo = Me
                    item.Load(r)
                    items.Add(item)
                End While
            End Using
            Return items
        End Function

        Private Function Find(Of T As {StandInItem, New})(column As String, value As Object) As T
            Dim blank As New T
            Return Load("SELECT * FROM " & blank.Map.Table & " WHERE """ & column & """=@p0", Function() New T, value).Cast(Of T).FirstOrDefault()
        End Function

        ''' <summary>By ID: throws when nothing is found, as the host does.</summary>
        Private Function ByID(Of T As {StandInItem, New})(id As Integer) As T
            Dim found = Find(Of T)((New T).Map.Key.Value, id)
            If found Is Nothing Then Throw New ArgumentException("Can't find matching ID")
            Return found
        End Function

        ''' <summary>By GUID: Nothing when nothing is found.</summary>
        Private Function ByGuid(Of T As {StandInItem, New})(guid As String) As T
            Return Find(Of T)("ea_guid", guid)
        End Function

        Private Function Ids(sql As String, ParamArray args As Object()) As List(Of Integer)
            Dim list As New List(Of Integer)
            Using cmd = Command(sql, args), r = cmd.ExecuteReader()
                While r.Read()
                    list.Add(Convert.ToInt32(r(0)))
                End While
            End Using
            Return list
        End Function

        ''' <summary>Deletes an element with its children, features, tags, connectors and, for a package element, the package.</summary>
        Friend Sub DeleteElement(id As Integer, Optional withPackage As Boolean = True)
            For Each child In Ids("SELECT Object_ID FROM t_object WHERE ParentID=@p0", id)
                DeleteElement(child)
            Next
            For Each conn In Ids("SELECT Connector_ID FROM t_connector WHERE Start_Object_ID=@p0 OR End_Object_ID=@p0", id)
                DeleteConnector(conn)
            Next
            For Each d In Ids("SELECT Diagram_ID FROM t_diagram WHERE ParentID=@p0", id)
                Execute("DELETE FROM t_diagramobjects WHERE Diagram_ID=@p0", d)
            Next
            Execute("DELETE FROM t_diagram WHERE ParentID=@p0", id)
            Execute("DELETE FROM t_attributetag WHERE ElementID IN (SELECT ID FROM t_attribute WHERE Object_ID=@p0)", id)
            Execute("DELETE FROM t_attribute WHERE Object_ID=@p0", id)
            Execute("DELETE FROM t_operationparams WHERE OperationID IN (SELECT OperationID FROM t_operation WHERE Object_ID=@p0)", id)
            Execute("DELETE FROM t_operation WHERE Object_ID=@p0", id)
            For Each table In {"t_objectproperties", "t_objectconstraint", "t_diagramobjects"}
                Execute("DELETE FROM " & table & " WHERE Object_ID=@p0", id)
            Next
            If withPackage Then
                For Each p In Ids("SELECT p.Package_ID FROM t_package p JOIN t_object o ON o.ea_guid=p.ea_guid WHERE o.Object_ID=@p0 AND o.Object_Type='Package'", id)
                    DeletePackage(p, False)
                Next
            End If
            Execute("DELETE FROM t_object WHERE Object_ID=@p0", id)
        End Sub

        ''' <summary>Deletes a package with its sub-packages, elements, diagrams and its own element.</summary>
        Friend Sub DeletePackage(id As Integer, Optional withElement As Boolean = True)
            For Each child In Ids("SELECT Package_ID FROM t_package WHERE Parent_ID=@p0", id)
                DeletePackage(child)
            Next
            For Each el In Ids("SELECT Object_ID FROM t_object WHERE Package_ID=@p0 AND Object_Type<>'Package'", id)
                DeleteElement(el)
            Next
            Execute("DELETE FROM t_diagramobjects WHERE Diagram_ID IN (SELECT Diagram_ID FROM t_diagram WHERE Package_ID=@p0)", id)
            Execute("DELETE FROM t_diagram WHERE Package_ID=@p0", id)
            If withElement Then
                For Each el In Ids("SELECT o.Object_ID FROM t_object o JOIN t_package p ON o.ea_guid=p.ea_guid WHERE p.Package_ID=@p0", id)
                    DeleteElement(el, False)
                Next
            End If
            Execute("DELETE FROM t_package WHERE Package_ID=@p0", id)
        End Sub

        Friend Sub DeleteConnector(id As Integer)
            Execute("DELETE FROM t_connectortag WHERE ElementID=@p0", id)
            Execute("DELETE FROM t_connector WHERE Connector_ID=@p0", id)
        End Sub
#End Region

#Region "Host state, set by the host program or a test"
        Public Property ContextObject As Object
        Public Property ContextItemType As ObjectType
        Public Property CurrentDiagram As Diagram
        Public Property TreeSelectedPackage As Package
        ''' <summary>Answers InvokeConstructPicker(construct type) with an element ID (0 = cancelled).</summary>
        Public Property ConstructPicker As Func(Of String, Integer)
        ''' <summary>Named model searches for GetElementsByQuery: SQL selecting ea_guid, with &lt;Search Term&gt; for the term.</summary>
        Public ReadOnly Property Searches As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Property EnabledTechnologies As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>The diagram, advise and window calls made, e.g. "AdviseElementChange 12".</summary>
        Public ReadOnly Property Calls As New List(Of String)
        Public Property LastSqlError As String = ""

        ''' <summary>Raised by AddTab with the control to show under that name.</summary>
        Public Event TabAdded(name As String, ctl As Control)
        ''' <summary>Raised by RemoveTab before the control is disposed.</summary>
        Public Event TabRemoved(name As String)
        ''' <summary>
        ''' Raised by the calls that ask the host to bring its views up to date (AdviseElementChange,
        ''' AdviseConnectorChange, ReloadDiagram, RefreshOpenDiagrams) or to show an item in its
        ''' tree (ShowInProjectView): the call's name and its argument.
        ''' </summary>
        Public Event Advised(name As String, arg As Object)

        ''' <summary>Sets the item the user selected; the type is read from the item when not given.</summary>
        Public Sub SetContext(item As Object, Optional type As ObjectType = ObjectType.otNone)
            If type = ObjectType.otNone AndAlso item IsNot Nothing Then
                Try
                    type = CType(CObj(item).ObjectType, ObjectType)
                Catch
                End Try
            End If
            ContextObject = item
            ContextItemType = type
        End Sub

        Public Sub SetTreeSelectedPackage(pkg As Package)
            TreeSelectedPackage = pkg
        End Sub

        Public Sub SetCurrentDiagram(d As Diagram)
            CurrentDiagram = d
        End Sub

        ''' <summary>The root packages (models); AddNew makes a new root.</summary>
        Public ReadOnly Property Models As Collection
            Get
                Return New StandInCollection(Me, "SELECT * FROM t_package WHERE IFNULL(Parent_ID,0)=0 ORDER BY TPos, Package_ID", {},
                                             Function() New StandInPackage, Function(n, t) New StandInPackage With {.Name = n})
            End Get
        End Property

        ''' <summary>The tabs shown by AddTab and not yet removed, by name.</summary>
        Public ReadOnly Property Tabs As IReadOnlyDictionary(Of String, Object)
            Get
                Return _tabs
            End Get
        End Property
#End Region

#Region "Lookups"
        Public Function GetElementByID(ElementID As Integer) As Element Implements EA.Repository.GetElementByID
            Return ByID(Of StandInElement)(ElementID)
        End Function
        Public Function GetElementByGuid(GUID As String) As Element Implements EA.Repository.GetElementByGuid
            Return ByGuid(Of StandInElement)(GUID)
        End Function
        Public Function GetPackageByID(PackageID As Integer) As Package Implements EA.Repository.GetPackageByID
            Return ByID(Of StandInPackage)(PackageID)
        End Function
        Public Function GetPackageByGuid(GUID As String) As Package Implements EA.Repository.GetPackageByGuid
            Return ByGuid(Of StandInPackage)(GUID)
        End Function
        Public Function GetConnectorByID(ConnectorID As Integer) As Connector Implements EA.Repository.GetConnectorByID
            Return ByID(Of StandInConnector)(ConnectorID)
        End Function
        Public Function GetConnectorByGuid(GUID As String) As Connector Implements EA.Repository.GetConnectorByGuid
            Return ByGuid(Of StandInConnector)(GUID)
        End Function
        Public Function GetAttributeByID(AttributeID As Integer) As Attribute Implements EA.Repository.GetAttributeByID
            Return ByID(Of StandInAttribute)(AttributeID)
        End Function
        Public Function GetAttributeByGuid(GUID As String) As Attribute Implements EA.Repository.GetAttributeByGuid
            Return ByGuid(Of StandInAttribute)(GUID)
        End Function
        Public Function GetMethodByID(MethodID As Integer) As Method Implements EA.Repository.GetMethodByID
            Return ByID(Of StandInMethod)(MethodID)
        End Function
        Public Function GetMethodByGuid(GUID As String) As Method Implements EA.Repository.GetMethodByGuid
            Return ByGuid(Of StandInMethod)(GUID)
        End Function
        Public Function GetDiagramByID(DiagramID As Integer) As Diagram Implements EA.Repository.GetDiagramByID
            Return ByID(Of StandInDiagram)(DiagramID)
        End Function
        Public Function GetDiagramByGuid(GUID As String) As Object Implements EA.Repository.GetDiagramByGuid
            Return ByGuid(Of StandInDiagram)(GUID)
        End Function

        ''' <summary>Runs the named search (see Searches) and returns the elements whose ea_guid (or CLASSGUID) it selects.</summary>
        Public Function GetElementsByQuery(QueryName As String, SearchTerm As String) As Collection Implements EA.Repository.GetElementsByQuery
            ' The host looks the name up among its own and user-defined searches; this stub knows
            ' only the SQL placed in Searches and throws ArgumentException for any other name.
            If Not Searches.ContainsKey(QueryName) Then Throw New ArgumentException("Unknown search: " & QueryName)
            ' The term goes in as a parameter, also where the placeholder stands inside a quoted text.
            Dim sql = Regex.Replace(Searches(QueryName), "'([^']*)<Search Term>([^']*)'", "('$1' || @p0 || '$2')").Replace("<Search Term>", "@p0")
            Dim found As New List(Of Object)
            Using cmd = Command(sql, {If(SearchTerm, "")}), r = cmd.ExecuteReader()
                While r.Read()
                    For i = 0 To r.FieldCount - 1
                        If {"ea_guid", "CLASSGUID"}.Contains(r.GetName(i), StringComparer.OrdinalIgnoreCase) Then
                            Dim el = GetElementByGuid(Convert.ToString(r(i)))
                            If el IsNot Nothing Then found.Add(el)
                            Exit For
                        End If
                    Next
                End While
            End Using
            Return New StandInCollection(found)
        End Function

        Public ReadOnly Property Authors As Collection Implements EA.Repository.Authors
            Get
                Return New StandInCollection(Me, "SELECT * FROM t_authors ORDER BY AuthorID", {}, Function() New StandInAuthor,
                                             Function(n, t) New StandInAuthor With {.Name = n, .Roles = t})
            End Get
        End Property

        Public ReadOnly Property PropertyTypes As Collection Implements EA.Repository.PropertyTypes
            Get
                Return New StandInCollection(Me, "SELECT * FROM t_propertytypes ORDER BY ID", {}, Function() New StandInPropertyType,
                                             Function(n, t) New StandInPropertyType With {.Tag = n, .Detail = t})
            End Get
        End Property

        ''' <summary>"Status" or "Requirement": the names in the model's status or requirement types.</summary>
        Public Function GetReferenceList(ListName As String) As Reference Implements EA.Repository.GetReferenceList
            Dim names As New List(Of String)
            Dim sql = ReferenceSql(ListName)
            If sql IsNot Nothing Then
                Using cmd = Command(sql, Nothing), r = cmd.ExecuteReader()
                    While r.Read()
                        names.Add(Convert.ToString(r(0)))
                    End While
                End Using
            End If
            Return New StandInReference(names)
        End Function

        Private Shared Function ReferenceSql(listName As String) As String
            Select Case If(listName, "").ToLowerInvariant()
                Case "status" : Return "SELECT Status FROM t_statustypes ORDER BY Status"
                Case "requirement" : Return "SELECT Requirement FROM t_requiretypes ORDER BY Requirement"
            End Select
            ' Only "Status" and "Requirement" are known here; any other list name the host
            ' supports, such as "Element" or "Diagram", gives an empty Reference in this stub.
            Return Nothing
        End Function
#End Region

#Region "SQL"
        ''' <summary>Runs the SQL on the model and returns the rows in the host's XML: one Row a line, each
        ''' column under the name the select list spells; no Row (and no column name) when nothing is found.</summary>
        Public Function SQLQuery(SQL As String) As String Implements EA.Repository.SQLQuery
            Dim sb As New StringBuilder("<?xml version=""1.0""?>" & vbCrLf & "<EADATA version=""1.0"" exporter=""Interop.EA stand-in""><Dataset_0><Data>" & vbCrLf)
            LastSqlError = ""
            Try
                Dim spelled = SelectNames(SQL)
                Using cmd = Command(SQL, Nothing), r = cmd.ExecuteReader()
                    While r.Read()
                        sb.Append("<Row>")
                        For i = 0 To r.FieldCount - 1
                            Dim name = r.GetName(i)
                            If i < spelled.Count AndAlso String.Equals(spelled(i), name, StringComparison.OrdinalIgnoreCase) Then name = spelled(i)
                            sb.Append("<").Append(name).Append(">").Append(XmlText(r(i))).Append("</").Append(name).Append(">")
                        Next
                        sb.Append("</Row>" & vbCrLf)
                    End While
                End Using
            Catch ex As Exception
                LastSqlError = ex.Message
            End Try
            Return sb.Append("</Data></Dataset_0></EADATA>").ToString()
        End Function

        ''' <summary>The result column names as the select list spells them (alias, or column without table and brackets).</summary>
        Private Shared Function SelectNames(sql As String) As List(Of String)
            Dim names As New List(Of String)
            Dim m = Regex.Match(sql, "^\s*select\s+((distinct|all)\s+)?", RegexOptions.IgnoreCase)
            If Not m.Success Then Return names
            Dim depth = 0, start = m.Length, inQuote = False
            For i = m.Length To sql.Length - 1
                Dim c = sql(i)
                If c = "'"c Then inQuote = Not inQuote
                If inQuote Then Continue For
                If c = "("c Then depth += 1
                If c = ")"c Then depth -= 1
                Dim atFrom = depth = 0 AndAlso Regex.IsMatch(sql.Substring(i), "^\sfrom\s", RegexOptions.IgnoreCase)
                If depth = 0 AndAlso (c = ","c OrElse atFrom) Then
                    names.Add(ItemName(sql.Substring(start, i - start)))
                    start = i + 1
                    If atFrom Then Exit For
                End If
            Next
            Return names
        End Function

        Private Shared Function ItemName(item As String) As String
            item = item.Trim()
            Dim asMatch = Regex.Match(item, "\s+as\s+(\S+)$", RegexOptions.IgnoreCase)
            If asMatch.Success Then item = asMatch.Groups(1).Value
            item = item.Substring(item.LastIndexOf("."c) + 1)
            Return item.Trim("["c, "]"c, """"c, "`"c, " "c)
        End Function

        Private Shared Function XmlText(v As Object) As String
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            Dim s As String
            If TypeOf v Is Date Then
                s = CDate(v).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            ElseIf TypeOf v Is Byte() Then
                s = Convert.ToBase64String(CType(v, Byte()))
            Else
                s = Convert.ToString(v, CultureInfo.InvariantCulture)
            End If
            Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace(vbCr, "&#xD;").Replace(vbLf, "&#xA;")
        End Function

        Public ReadOnly Property ConnectionString As String Implements EA.Repository.ConnectionString
            Get
                Return _path
            End Get
        End Property
#End Region

#Region "Host services"
        Public Function GetContextObject() As Object Implements EA.Repository.GetContextObject
            Return ContextObject
        End Function
        Public Function GetContextItemType() As ObjectType Implements EA.Repository.GetContextItemType
            Return ContextItemType
        End Function
        Public Function GetCurrentDiagram() As Diagram Implements EA.Repository.GetCurrentDiagram
            Return CurrentDiagram
        End Function
        Public Function GetTreeSelectedPackage() As Package Implements EA.Repository.GetTreeSelectedPackage
            Return TreeSelectedPackage
        End Function
        Public Function InvokeConstructPicker(ConstructType As String) As Integer Implements EA.Repository.InvokeConstructPicker
            Calls.Add("InvokeConstructPicker " & ConstructType)
            ' No picker dialog is shown here, unlike the host: the answer comes only from
            ' ConstructPicker, or is 0 when none is set.
            Return If(ConstructPicker Is Nothing, 0, ConstructPicker(ConstructType))
        End Function

        ''' <summary>Creates the control whose full type name is ControlID, hands it to the host program (TabAdded) and returns it.</summary>
        Public Function AddTab(TabName As String, ControlID As String) As Object Implements EA.Repository.AddTab
            ' The host takes the ProgID of a registered COM control here; this stub instead looks
            ' for a .NET type by its full name in the loaded assemblies, ignoring case, and throws
            ' ArgumentException when none matches.
            Dim type = AppDomain.CurrentDomain.GetAssemblies().Select(Function(a) a.GetType(ControlID, False, True)).FirstOrDefault(Function(t) t IsNot Nothing)
            If type Is Nothing Then Throw New ArgumentException("No control type " & ControlID)
            Dim ctl = Activator.CreateInstance(type)
            _tabs(TabName) = ctl
            RaiseEvent TabAdded(TabName, TryCast(ctl, Control))
            Return ctl
        End Function

        ''' <summary>Tells the host program to drop the tab, and disposes its control.</summary>
        Public Function RemoveTab(Name As String) As Boolean Implements EA.Repository.RemoveTab
            If Not _tabs.ContainsKey(Name) Then Return False
            Dim ctl = TryCast(_tabs(Name), Control)
            _tabs.Remove(Name)
            RaiseEvent TabRemoved(Name)
            If ctl IsNot Nothing AndAlso Not ctl.IsDisposed Then ctl.Dispose()
            Return True
        End Function

        Public Sub AdviseConnectorChange(ConnectorID As Integer) Implements EA.Repository.AdviseConnectorChange
            Calls.Add("AdviseConnectorChange " & ConnectorID)
            RaiseEvent Advised("AdviseConnectorChange", ConnectorID)
        End Sub
        Public Sub AdviseElementChange(ObjectID As Integer) Implements EA.Repository.AdviseElementChange
            Calls.Add("AdviseElementChange " & ObjectID)
            RaiseEvent Advised("AdviseElementChange", ObjectID)
        End Sub
        ''' <summary>
        ''' This, OpenDiagram and SaveDiagram only record the call and return True, or return
        ''' nothing for SaveDiagram; unlike the host, no diagram is activated, opened or saved.
        ''' </summary>
        Public Function ActivateDiagram(DiagramID As Integer) As Boolean Implements EA.Repository.ActivateDiagram
            Calls.Add("ActivateDiagram " & DiagramID)
            Return True
        End Function
        Public Function OpenDiagram(DiagramID As Integer) As Boolean Implements EA.Repository.OpenDiagram
            Calls.Add("OpenDiagram " & DiagramID)
            Return True
        End Function
        Public Sub SaveDiagram(DiagramID As Integer) Implements EA.Repository.SaveDiagram
            Calls.Add("SaveDiagram " & DiagramID)
        End Sub
        Public Sub ReloadDiagram(DiagramID As Integer) Implements EA.Repository.ReloadDiagram
            Calls.Add("ReloadDiagram " & DiagramID)
            RaiseEvent Advised("ReloadDiagram", DiagramID)
        End Sub
        Public Sub RefreshOpenDiagrams(FullReload As Boolean) Implements EA.Repository.RefreshOpenDiagrams
            Calls.Add("RefreshOpenDiagrams " & FullReload)
            RaiseEvent Advised("RefreshOpenDiagrams", FullReload)
        End Sub
        Public Sub ShowInProjectView(Obj As Object) Implements EA.Repository.ShowInProjectView
            Calls.Add("ShowInProjectView")
            RaiseEvent Advised("ShowInProjectView", Obj)
        End Sub
        ''' <summary>
        ''' Only records the call and returns True; unlike the host, no add-in window is shown.
        ''' HideAddinWindow likewise hides nothing.
        ''' </summary>
        Public Function ShowAddinWindow(WindowName As String) As Boolean Implements EA.Repository.ShowAddinWindow
            Calls.Add("ShowAddinWindow " & WindowName)
            Return True
        End Function
        Public Function HideAddinWindow() As Boolean Implements EA.Repository.HideAddinWindow
            Calls.Add("HideAddinWindow")
            Return True
        End Function

        Public Function IsTechnologyEnabled(ID As String) As Boolean Implements EA.Repository.IsTechnologyEnabled
            Return EnabledTechnologies.Contains(ID)
        End Function
        Public Function ActivateTechnology(ID As String) As Boolean Implements EA.Repository.ActivateTechnology
            ' Always returns True, whether or not the ID is new, and only adds it to
            ' EnabledTechnologies; the host loads and activates the technology itself.
            Return EnabledTechnologies.Add(ID) OrElse True
        End Function

        Public ReadOnly Property LibraryVersion As Integer = 1558 Implements EA.Repository.LibraryVersion
        Public ReadOnly Property ProjectGUID As String Implements EA.Repository.ProjectGUID
        ''' <summary>
        ''' This stub shows no dialogs, so setting this changes nothing here.
        ''' </summary>
        Public Property SuppressEADialogs As Boolean Implements EA.Repository.SuppressEADialogs

        ''' <summary>Text in Format ("RTF" or "TXT") to the model's notes field (plain text here).</summary>
        Public Function GetFieldFromFormat(Format As String, Text As String) As String Implements EA.Repository.GetFieldFromFormat
            If String.Equals(Format, "RTF", StringComparison.OrdinalIgnoreCase) Then Return RtfToText(If(Text, ""))
            Return If(Text, "")
        End Function

        ''' <summary>A notes field to Format: "RTF" wraps it as a plain RTF document, "TXT" drops markup.</summary>
        Public Function GetFormatFromField(Format As String, Text As String) As String Implements EA.Repository.GetFormatFromField
            Text = If(Text, "")
            If String.Equals(Format, "RTF", StringComparison.OrdinalIgnoreCase) Then
                Dim body As New StringBuilder
                For Each c In Text.Replace(vbCrLf, vbLf)
                    Select Case c
                        Case "\"c, "{"c, "}"c : body.Append("\"c).Append(c)
                        Case ChrW(10) : body.Append("\par" & vbCrLf)
                        Case Else : body.Append(If(AscW(c) > 127, "\u" & AscW(c) & "?", CStr(c)))
                    End Select
                Next
                Return "{\rtf1\ansi\deff0 " & body.ToString() & "}"
            End If
            Return Regex.Replace(Text, "<[^>]+>", "")
        End Function

        ''' <summary>The plain text of an RTF document (text that is not RTF comes back as it is).</summary>
        Private Shared Function RtfToText(rtf As String) As String
            If Not rtf.TrimStart().StartsWith("{\rtf") Then Return rtf
            Dim sb As New StringBuilder
            Dim skip As New Stack(Of Boolean)
            Dim skipping = False
            Dim i = 0
            While i < rtf.Length
                Dim c = rtf(i)
                If c = "{"c Then
                    skip.Push(skipping) : i += 1
                ElseIf c = "}"c Then
                    skipping = If(skip.Count > 0, skip.Pop(), False) : i += 1
                ElseIf c = "\"c AndAlso i + 1 < rtf.Length Then
                    Dim m = Regex.Match(rtf.Substring(i), "^\\([a-zA-Z]+)(-?\d+)? ?|^\\'([0-9a-fA-F]{2})|^\\(.)")
                    Dim word = m.Groups(1).Value
                    If m.Groups(3).Success Then
                        If Not skipping Then sb.Append(ChrW(Convert.ToInt32(m.Groups(3).Value, 16)))
                    ElseIf m.Groups(4).Success Then
                        If m.Groups(4).Value = "*" Then skipping = True Else If Not skipping AndAlso "\{}".Contains(m.Groups(4).Value) Then sb.Append(m.Groups(4).Value)
                    ElseIf {"fonttbl", "colortbl", "stylesheet", "info", "pict"}.Contains(word) Then
                        skipping = True
                    ElseIf Not skipping Then
                        Select Case word
                            Case "par", "line" : sb.Append(vbCrLf)
                            Case "tab" : sb.Append(vbTab)
                            Case "u"
                                sb.Append(ChrW(CInt(m.Groups(2).Value) And &HFFFF))
                                If m.Index + m.Length < rtf.Length - i AndAlso rtf(i + m.Length) = "?"c Then i += 1
                        End Select
                    End If
                    i += Math.Max(m.Length, 1)
                Else
                    If Not skipping AndAlso c <> vbCr AndAlso c <> vbLf Then sb.Append(c)
                    i += 1
                End If
            End While
            Return sb.ToString().TrimEnd(ChrW(13), ChrW(10))
        End Function
#End Region
    End Class
End Namespace
