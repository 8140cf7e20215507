' Example host program: it plays the modelling tool's part for the eaForms add-in, and no more. It opens
' a model file through the stand-in in stubs/EA, loads the add-in (eaFormsCE.eaForms) and calls its
' EA_* entry points as the host does: model tree, menus, selection, double-click, new items,
' diagram, add-in tabs and file close. It is not the host itself.
Imports System.IO

Module HostProgram
    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread for its dialogs, clipboard
    ''' and drag-and-drop.
    ''' </summary>
    <STAThread>
    Sub Main(args As String())
        Application.EnableVisualStyles()
        Dim modelFile = If(args.Length > 0, args(0),
                           Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "eaForms-sample.eap"))
        Application.Run(New HostForm(Path.GetFullPath(modelFile)))
    End Sub
End Module

Public Class HostForm
    Inherits Form

    Private ReadOnly repo As EA.StandInRepository
    Private ReadOnly addIn As New eaFormsCE.eaForms
    Private ReadOnly tree As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False}
    Private ReadOnly tabs As New TabControl With {.Dock = DockStyle.Fill}
    Private ReadOnly bar As New MenuStrip
    Private ReadOnly split As New SplitContainer With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' At most one diagram is open at a time. diagram is Nothing when none is open, and diagramPage
    ''' is only meaningful while diagram is set.
    ''' </summary>
    Private diagramPage As TabPage
    Private diagram As EA.Diagram
    ''' <summary>
    ''' Centre-to-centre segments for the open diagram's connectors, refilled by DrawDiagram and
    ''' drawn by the diagram page's Paint handler.
    ''' </summary>
    Private ReadOnly lines As New List(Of Tuple(Of Point, Point))

    Public Sub New(modelFile As String)
        Text = "eaForms example host - " & modelFile
        Size = New Size(1200, 800)
        ' Tested before Open so that only a file absent at start receives the sample model.
        ' MakeSample runs here, before EA_Connect, so the add-in gets no post-new events for the
        ' sample items.
        Dim isNew = Not File.Exists(modelFile)
        repo = EA.StandInRepository.Open(modelFile)
        If isNew Then MakeSample()
        AddHandler repo.TabAdded, AddressOf ShowTab
        ' RemoveByKey matches the page Name, which ShowTab sets to the tab name.
        AddHandler repo.TabRemoved, Sub(name) tabs.TabPages.RemoveByKey(name)
        AddHandler repo.Advised, AddressOf Advised
        repo.ConstructPicker = AddressOf PickConstruct

        split.Panel1.Controls.Add(tree)
        split.Panel2.Controls.Add(tabs)
        ' The split is added before the menu bar because docking starts from the last-added
        ' control. The MenuStrip therefore takes the top edge first, and the Fill split gets what
        ' remains.
        Controls.Add(split)
        Controls.Add(bar)
        MainMenuStrip = bar
        Dim model As New ToolStripMenuItem("&Model")
        model.DropDownItems.Add("Add &Package...", Nothing, Sub() AddPackage())
        model.DropDownItems.Add("Add &Element...", Nothing, Sub() AddElement())
        model.DropDownItems.Add("Add &Connector...", Nothing, Sub() AddConnector())
        ' Opens the first diagram in tree order. With no diagram in the model, FirstDiagram gives
        ' Nothing and OpenDiagram does nothing.
        model.DropDownItems.Add("&Open Diagram", Nothing, Sub() OpenDiagram(FirstDiagram()))
        model.DropDownItems.Add("C&lose Diagram", Nothing, Sub() CloseDiagram())
        model.DropDownItems.Add("&Refresh", Nothing, Sub() LoadTree())
        model.DropDownItems.Add("E&xit", Nothing, Sub() Close())
        bar.Items.Add(model)

        tree.ContextMenuStrip = New ContextMenuStrip
        ' The tree menu is rebuilt each time it opens, so the add-in's TreeView entries are asked
        ' for against the current selection.
        AddHandler tree.ContextMenuStrip.Opening, Sub(s, e) TreeMenu(tree.ContextMenuStrip.Items)
        ' A right-click makes the clicked node the selection. That raises AfterSelect and so tells
        ' the add-in about the new context item.
        AddHandler tree.NodeMouseClick, Sub(s, e) If e.Button = MouseButtons.Right Then tree.SelectedNode = e.Node
        ' AddPackageNode and AddElementNode give every node a Tag, so SelectItem receives the
        ' model object behind the node.
        AddHandler tree.AfterSelect, Sub(s, e) SelectItem(e.Node.Tag)
        AddHandler tree.NodeMouseDoubleClick, Sub(s, e) DoubleClickItem(e.Node.Tag)
        AddHandler tabs.SelectedIndexChanged, AddressOf TabChanged
        LoadTree()
    End Sub

    ' The host loads the add-in once its window is up, then opens the model.
    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        split.SplitterDistance = 380
        ' Connect, then FileOpen, then the main menu: the add-in is asked for its menu entries
        ' only after it has been connected and told the model is open.
        addIn.EA_Connect(repo)
        addIn.EA_FileOpen(repo)
        AddInMenu(bar.Items, "MainMenu")
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        ' The diagram is closed first so EA_OnPostCloseDiagram reaches the add-in while the file
        ' is still open. EA_FileClose comes before the repository itself is closed.
        CloseDiagram()
        addIn.EA_FileClose(repo)
        repo.Close()
        MyBase.OnFormClosed(e)
    End Sub

    ' Adds the add-in's entries for a menu location. A name starting with "-" is a submenu, filled
    ' from EA_GetMenuItems when it opens; "-" alone is a separator; every other item is shown as
    ' EA_GetMenuState says and calls EA_MenuClick.
    Private Sub AddInMenu(items As ToolStripItemCollection, location As String, Optional menuName As String = "")
        Dim result = addIn.EA_GetMenuItems(repo, location, menuName)
        If result Is Nothing Then Return
        ' The add-in may answer with a single String or an array. A lone string is wrapped in a
        ' one-element array so the loop treats both alike. For example, "-&eaForms" becomes a
        ' submenu captioned "&eaForms".
        For Each name As String In If(TypeOf result Is String, {result}, result)
            If name = "-" Then
                items.Add(New ToolStripSeparator)
            ElseIf name.StartsWith("-") Then
                Dim subMenu As New ToolStripMenuItem(name.Substring(1))
                ' A blank placeholder gives the submenu its arrow so DropDownOpening can fire. The
                ' handler discards it and asks the add-in afresh each time, passing the submenu's
                ' name, leading "-" included, as menuName.
                subMenu.DropDownItems.Add("")
                AddHandler subMenu.DropDownOpening, Sub()
                                                        subMenu.DropDownItems.Clear()
                                                        AddInMenu(subMenu.DropDownItems, location, name)
                                                    End Sub
                items.Add(subMenu)
            Else
                ' Defaults that stand when the add-in leaves an item's state unchanged: enabled
                ' and unchecked.
                Dim enabled = True, checked = False
                addIn.EA_GetMenuState(repo, location, menuName, name, enabled, checked)
                Dim item As New ToolStripMenuItem(name) With {.Enabled = enabled, .Checked = checked}
                AddHandler item.Click, Sub()
                                           addIn.EA_MenuClick(repo, menuName, name)
                                           ' The click may have changed the model, so the tree is
                                           ' read again; LoadTree keeps the current selection.
                                           LoadTree()
                                       End Sub
                items.Add(item)
            End If
        Next
    End Sub

    Private Sub TreeMenu(items As ToolStripItemCollection)
        items.Clear()
        items.Add("Add Package...", Nothing, Sub() AddPackage())
        items.Add("Add Element...", Nothing, Sub() AddElement())
        items.Add("Add Connector...", Nothing, Sub() AddConnector())
        ' Open Diagram is offered only when the selected node is a diagram. The add-in's TreeView
        ' entries always follow the separator.
        If TypeOf tree.SelectedNode?.Tag Is EA.Diagram Then items.Add("Open Diagram", Nothing, Sub() OpenDiagram(tree.SelectedNode.Tag))
        items.Add(New ToolStripSeparator)
        AddInMenu(items, "TreeView")
    End Sub

    ' The model tree: packages hold diagrams, sub-packages and elements; elements hold their
    ' attributes, operations, child elements and the connectors they start.
    Private Sub LoadTree(Optional selected As String = Nothing)
        ' Node keys are GUIDs, so the selection is remembered by GUID before Clear destroys the
        ' nodes. A Nothing here compares equal to "" below and leaves nothing selected.
        selected = If(selected, tree.SelectedNode?.Name)
        tree.BeginUpdate()
        tree.Nodes.Clear()
        For Each m As EA.Package In repo.Models
            AddPackageNode(tree.Nodes, m)
        Next
        tree.ExpandAll()
        tree.EndUpdate()
        ' Find searches every level by key, and a GUID no longer in the model gives Nothing and
        ' clears the selection. Setting SelectedNode raises AfterSelect, so each reload that
        ' selects a node tells the add-in the context item again.
        If selected <> "" Then tree.SelectedNode = tree.Nodes.Find(selected, True).FirstOrDefault()
    End Sub

    Private Sub AddPackageNode(nodes As TreeNodeCollection, p As EA.Package)
        ' Children come in a fixed order: diagrams, then sub-packages, then elements. Each node is
        ' keyed by its GUID.
        Dim node = nodes.Add(p.PackageGUID, p.Name)
        node.Tag = p
        For Each d As EA.Diagram In p.Diagrams
            node.Nodes.Add(d.DiagramGUID, "[diagram] " & d.Name).Tag = d
        Next
        For Each sp As EA.Package In p.Packages
            AddPackageNode(node.Nodes, sp)
        Next
        For Each el As EA.Element In p.Elements
            AddElementNode(node.Nodes, el)
        Next
    End Sub

    Private Sub AddElementNode(nodes As TreeNodeCollection, el As EA.Element)
        ' Labels read like «Class» Order. Attributes show as "number : Integer" and operations as
        ' "calculateTotal() : Decimal".
        Dim node = nodes.Add(el.ElementGUID, "«" & el.Type & "» " & el.Name)
        node.Tag = el
        For Each a As EA.Attribute In el.Attributes
            node.Nodes.Add(a.AttributeGUID, a.Name & " : " & a.Type).Tag = a
        Next
        For Each m As EA.Method In el.Methods
            node.Nodes.Add(m.MethodGUID, m.Name & "() : " & m.ReturnType).Tag = m
        Next
        For Each child As EA.Element In el.Elements
            AddElementNode(node.Nodes, child)
        Next
        For Each c As EA.Connector In el.Connectors
            ' Only connectors this element starts are listed, so each connector appears once,
            ' under its client, with the supplier's name after the arrow. For example,
            ' "Aggregation → OrderLine" appears under Order.
            If c.ClientID = el.ElementID Then
                node.Nodes.Add(c.ConnectorGUID, c.Type & " → " & repo.GetElementByID(c.SupplierID).Name).Tag = c
            End If
        Next
    End Sub

    ''' <summary>
    ''' Select Case True takes the first type test that holds, and the GUID properties are reached
    ''' late-bound on Object. Any other object, Nothing included, gives otNone and an empty GUID.
    ''' </summary>
    Private Shared Function ItemGuid(item As Object, ByRef ot As EA.ObjectType) As String
        Select Case True
            Case TypeOf item Is EA.Package : ot = EA.ObjectType.otPackage : Return item.PackageGUID
            Case TypeOf item Is EA.Element : ot = EA.ObjectType.otElement : Return item.ElementGUID
            Case TypeOf item Is EA.Connector : ot = EA.ObjectType.otConnector : Return item.ConnectorGUID
            Case TypeOf item Is EA.Attribute : ot = EA.ObjectType.otAttribute : Return item.AttributeGUID
            Case TypeOf item Is EA.Method : ot = EA.ObjectType.otMethod : Return item.MethodGUID
            Case TypeOf item Is EA.Diagram : ot = EA.ObjectType.otDiagram : Return item.DiagramGUID
        End Select
        ot = EA.ObjectType.otNone
        Return ""
    End Function

    Private Sub SelectItem(item As Object)
        Dim ot As EA.ObjectType
        Dim guid = ItemGuid(item, ot)
        ' The repository's context is set before the add-in is notified, so the add-in can read
        ' the new item back from it.
        repo.SetContext(item, ot)
        ' The tree's package is the selected package or the one holding the selected item.
        If tree.SelectedNode?.Tag Is item Then repo.SetTreeSelectedPackage(SelectedPackage())
        ' The add-in is notified last. A diagram click leaves the tree-selected package as it was,
        ' because its item is not the selected node's Tag.
        addIn.EA_OnContextItemChanged(repo, guid, ot)
    End Sub

    ' Where the add-in does not handle the double-click (False), the host would show its own
    ' properties dialog; this example does nothing more.
    Private Sub DoubleClickItem(item As Object)
        ' The host opens diagrams itself and never passes them to the add-in's double-click
        ' handler.
        If TypeOf item Is EA.Diagram Then OpenDiagram(item) : Return
        Dim ot As EA.ObjectType
        Dim guid = ItemGuid(item, ot)
        ' A True answer means the add-in handled the double-click and may have edited the model,
        ' so the tree is reloaded.
        If addIn.EA_OnContextItemDoubleClicked(repo, guid, ot) Then LoadTree()
    End Sub

    ' The add-in asks the host to show an item in the tree, or to bring its views up to date: the
    ' tree is read again (keeping the selection) and the open diagram redrawn.
    Private Sub Advised(name As String, arg As Object)
        Dim ot As EA.ObjectType
        ' Only ShowInProjectView names an item to select, by its GUID. Any other advice passes
        ' Nothing, so the current selection is kept. The object type from ItemGuid is not used
        ' here.
        LoadTree(If(name = "ShowInProjectView", ItemGuid(arg, ot), Nothing))
        If diagram IsNot Nothing Then DrawDiagram()
    End Sub

    Private Function SelectedPackage() As EA.Package
        Dim node = tree.SelectedNode
        ' Walks up from the selected node to the nearest package. For example, attribute "number :
        ' Integer" leads to element Order and then to package Domain.
        While node IsNot Nothing AndAlso Not TypeOf node.Tag Is EA.Package
            node = node.Parent
        End While
        ' When no package lies above the selection, as with nothing selected, the first model root
        ' is used.
        Return If(node Is Nothing, repo.Models.GetAt(0), node.Tag)
    End Function

    Private Sub AddPackage()
        Dim name = InputBox("Name of the new package:", "Add package", "New package")
        ' InputBox returns "" when cancelled, which ends the action; an empty name is treated the
        ' same way.
        If name = "" Then Return
        Dim parent = SelectedPackage()
        ' Update stores the new package, and Refresh makes the parent's collection list it. Only
        ' then does the add-in hear of it by PackageID, and the tree reloads with the new package
        ' selected.
        Dim p As EA.Package = parent.Packages.AddNew(name, "Package")
        p.Update()
        parent.Packages.Refresh()
        addIn.EA_OnPostNewPackage(repo, New EA.StandInEventProperties("PackageID", p.PackageID))
        LoadTree(p.PackageGUID)
    End Sub

    Private Sub AddElement()
        ' The type comes from a fixed list. The name prompt then suggests "New Class", "New Actor"
        ' and so on.
        Dim type = Ask("Add element", "Type of the new element:", {"Class", "Requirement", "UseCase", "Actor", "Component", "Interface"})
        If type = "" Then Return
        Dim name = InputBox("Name of the new " & type & ":", "Add element", "New " & type)
        If name = "" Then Return
        Dim parent = SelectedPackage()
        Dim el As EA.Element = parent.Elements.AddNew(name, type)
        el.Update()
        parent.Elements.Refresh()
        ' Same order as AddPackage: Update, Refresh of the parent's collection, the add-in's
        ' post-new event, then a reload that selects the new element.
        addIn.EA_OnPostNewElement(repo, New EA.StandInEventProperties("ElementID", el.ElementID))
        LoadTree(el.ElementGUID)
    End Sub

    Private Sub AddConnector()
        ' The source must be an element node; packages, diagrams and members do not qualify.
        Dim source = TryCast(tree.SelectedNode?.Tag, EA.Element)
        If source Is Nothing Then MsgBox("Select the source element in the tree first.") : Return
        Dim type = Ask("Add connector", "Type of the new connector:", {"Association", "Dependency", "Generalization", "Aggregation", "Realisation"})
        If type = "" Then Return
        ' Targets are every element and package element in the tree, keyed by label plus GUID, so
        ' elements with the same name stay distinct.
        Dim elements = ElementChoices(Nothing)
        Dim target = Ask("Add connector", "Target element:", elements.Keys.ToArray())
        If target = "" Then Return
        Dim c As EA.Connector = source.Connectors.AddNew("", type)
        ' Looked up by the exact key Ask returned; the drop-down list only offers keys of this
        ' dictionary.
        c.SupplierID = elements(target).ElementID
        c.Update()
        source.Connectors.Refresh()
        ' Notified after Update and Refresh, as for packages and elements. The reload selects the
        ' connector under its source.
        addIn.EA_OnPostNewConnector(repo, New EA.StandInEventProperties("ConnectorID", c.ConnectorID))
        LoadTree(c.ConnectorGUID)
    End Sub

    ' The tree's elements (and package elements) of the given types, by "text  GUID", for the choice dialogs.
    Private Function ElementChoices(types As String()) As Dictionary(Of String, EA.Element)
        Dim result As New Dictionary(Of String, EA.Element)
        For Each n In AllNodes(tree.Nodes)
            ' A package node stands for its package element, found by the package GUID. When that
            ' lookup gives Nothing, the node is skipped.
            Dim el = If(TypeOf n.Tag Is EA.Package, repo.GetElementByGuid(n.Name), TryCast(n.Tag, EA.Element))
            ' A Nothing types array accepts any element, and type names match ignoring case. Keys
            ' look like «Class» Order, two spaces, then the GUID.
            If el IsNot Nothing AndAlso (types Is Nothing OrElse types.Contains(el.Type, StringComparer.OrdinalIgnoreCase)) Then result(n.Text & "  " & n.Name) = el
        Next
        Return result
    End Function

    ' InvokeConstructPicker ("IncludedTypes=Actor"): the user picks an element; 0 when cancelled.
    Private Function PickConstruct(constructType As String) As Integer
        ' The element types are the text after the first "=", split at commas:
        ' "IncludedTypes=Actor,Class" gives Actor and Class. With no "=", IndexOf is -1 and the
        ' whole string is split.
        Dim choices = ElementChoices(constructType.Substring(constructType.IndexOf("="c) + 1).Split(","c))
        ' No candidate means no dialog and a result of 0, the same as a cancel.
        Dim picked = If(choices.Count = 0, "", Ask("Select element", "Pick an element (" & constructType & "):", choices.Keys.ToArray()))
        Return If(picked = "", 0, choices(picked).ElementID)
    End Function

    Private Shared Function AllNodes(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        ' Pre-order and lazy: each node is yielded before its descendants, so FirstDiagram finds
        ' diagrams in the order the tree shows them.
        Return nodes.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    Private Function FirstDiagram() As EA.Diagram
        Return AllNodes(tree.Nodes).Select(Function(n) TryCast(n.Tag, EA.Diagram)).FirstOrDefault(Function(d) d IsNot Nothing)
    End Function

    ' A small choice dialog: returns the chosen text, or "" when cancelled.
    Private Function Ask(title As String, prompt As String, choices As String()) As String
        Using f As New Form With {.Text = title, .Size = New Size(460, 150), .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent}
            Dim box As New ComboBox With {.Location = New Point(10, 30), .Width = 420, .DropDownStyle = ComboBoxStyle.DropDownList}
            box.Items.AddRange(choices)
            ' Preselecting the first entry requires at least one choice; PickConstruct checks for
            ' an empty list before calling.
            box.SelectedIndex = 0
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(270, 70)}
            Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(355, 70)}
            f.Controls.AddRange({New Label With {.Text = prompt, .Location = New Point(10, 8), .AutoSize = True}, box, ok, cancel})
            f.AcceptButton = ok
            f.CancelButton = cancel
            ' The drop-down list style lets box.Text be only one of the given choices.
            Return If(f.ShowDialog(Me) = DialogResult.OK, box.Text, "")
        End Using
    End Function

    ' The diagram view: a box per diagram object and a label per connector between them; its
    ' context menu carries the add-in's "Diagram" menu.
    Private Sub OpenDiagram(d As EA.Diagram)
        If d Is Nothing Then Return
        ' Only one diagram tab exists at a time. The previous diagram's close event reaches the
        ' add-in before this one opens.
        CloseDiagram()
        diagram = d
        diagramPage = New TabPage("Diagram: " & d.Name) With {.Name = "Diagram: " & d.Name, .AutoScroll = True, .BackColor = Color.White}
        diagramPage.ContextMenuStrip = New ContextMenuStrip
        ' The add-in's Diagram entries are asked for afresh on every opening. DiagramItem gives
        ' each box and label this same menu.
        AddHandler diagramPage.ContextMenuStrip.Opening, Sub()
                                                             diagramPage.ContextMenuStrip.Items.Clear()
                                                             AddInMenu(diagramPage.ContextMenuStrip.Items, "Diagram")
                                                         End Sub
        ' Lines are painted on the page background, so the box and label controls lie over them.
        AddHandler diagramPage.Paint, Sub(s, e) lines.ForEach(Sub(l) e.Graphics.DrawLine(Pens.Blue, l.Item1, l.Item2))
        DrawDiagram()
        ' A click on empty space selects the diagram itself as the context item.
        AddHandler diagramPage.MouseDown, Sub() SelectItem(diagram)
        tabs.TabPages.Add(diagramPage)
        tabs.SelectedTab = diagramPage
        ' The current diagram is set before EA_OnPostOpenDiagram, so the add-in can read it from
        ' the repository.
        repo.SetCurrentDiagram(d)
        addIn.EA_OnPostOpenDiagram(repo, d.DiagramID)
    End Sub

    ' Draws the open diagram as the model holds it now.
    Private Sub DrawDiagram()
        ' Disposing a control removes it from Controls, so the controls are copied to a list
        ' before the loop.
        For Each c In diagramPage.Controls.Cast(Of Control).ToList()
            c.Dispose()
        Next
        lines.Clear()
        Dim boxes As New Dictionary(Of Integer, Label)
        ' The diagram is fetched again by ID, so the drawing follows the model as it stands now
        ' rather than the object kept in the field.
        For Each o As EA.DiagramObject In repo.GetDiagramByID(diagram.DiagramID).DiagramObjects
            Dim el = repo.GetElementByID(o.ElementID)
            ' Bounds follow the stored coordinates, with top and bottom negated into screen Y. For
            ' example, l=20, r=160, t=-40, b=-110 gives X 20, Y 40, width 140 and height 70.
            Dim box As New Label With {.Text = "«" & el.Type & "»" & vbNewLine & el.Name, .BorderStyle = BorderStyle.FixedSingle, .TextAlign = ContentAlignment.MiddleCenter,
                                       .BackColor = Color.LightYellow, .Bounds = New Rectangle(o.left, -o.top, o.right - o.left, o.top - o.bottom)}
            DiagramItem(box, el)
            ' Keyed by element ID; should an element appear twice, lines attach to its last box.
            boxes(el.ElementID) = box
        Next
        For Each id In boxes.Keys
            For Each c As EA.Connector In repo.GetElementByID(id).Connectors
                ' A line is drawn only for a connector this element starts whose supplier is also
                ' on the diagram, so each appears once.
                If c.ClientID = id AndAlso boxes.ContainsKey(c.SupplierID) Then
                    Dim a = boxes(id).Bounds, b = boxes(c.SupplierID).Bounds
                    ' Centres of the two boxes: the sample's boxes at x 20 and 280 give (90,75)
                    ' and (350,75).
                    Dim from As New Point(a.X + a.Width \ 2, a.Y + a.Height \ 2), [to] As New Point(b.X + b.Width \ 2, b.Y + b.Height \ 2)
                    lines.Add(Tuple.Create(from, [to]))
                    ' The type label is 100 by 16 pixels, centred across the midpoint and 18
                    ' pixels above it. For example, midpoint (220,75) gives bounds
                    ' (170,57,100,16).
                    DiagramItem(New Label With {.Text = c.Type, .ForeColor = Color.Blue, .TextAlign = ContentAlignment.MiddleCenter,
                                                .Bounds = New Rectangle((from.X + [to].X) \ 2 - 50, (from.Y + [to].Y) \ 2 - 18, 100, 16)}, c)
                End If
            Next
        Next
        ' Invalidate makes the Paint handler draw the refreshed lines.
        diagramPage.Invalidate()
    End Sub

    Private Sub DiagramItem(ctl As Label, item As Object)
        ' Boxes and connector labels select and double-click their model item through the same
        ' paths as the tree.
        AddHandler ctl.MouseDown, Sub() SelectItem(item)
        AddHandler ctl.DoubleClick, Sub() DoubleClickItem(item)
        ctl.ContextMenuStrip = diagramPage.ContextMenuStrip
        diagramPage.Controls.Add(ctl)
    End Sub

    Private Sub CloseDiagram()
        If diagram Is Nothing Then Return
        ' The ID is kept because the add-in is told only after the field is cleared. The
        ' repository's current diagram is also cleared before that notice.
        Dim id = diagram.DiagramID
        tabs.TabPages.Remove(diagramPage)
        diagramPage.Dispose()
        diagram = Nothing
        repo.SetCurrentDiagram(Nothing)
        addIn.EA_OnPostCloseDiagram(repo, id)
    End Sub

    ' AddTab: the stand-in creates the add-in's control; the host shows it as a tab.
    Private Sub ShowTab(name As String, ctl As Control)
        ' Name equals the tab name, so TabRemoved's RemoveByKey finds the page.
        Dim page As New TabPage(name) With {.Name = name}
        ctl.Dock = DockStyle.Fill
        page.Controls.Add(ctl)
        tabs.TabPages.Add(page)
        tabs.SelectedTab = page
    End Sub

    Private Sub TabChanged(sender As Object, e As EventArgs)
        Dim page = tabs.SelectedTab
        ' The diagram ID is passed only when the diagram tab is the selected one, otherwise 0.
        ' Adding or removing a tab can also change the selection and raise this.
        If page IsNot Nothing Then addIn.EA_OnTabChanged(repo, page.Text, If(page Is diagramPage, diagram.DiagramID, 0))
    End Sub

    ' A new model file gets a small sample: packages, elements with attributes and operations,
    ' connectors and a diagram.
    Private Sub MakeSample()
        ' The sample holds one root model and these packages: Requirements, Design, and Domain
        ' inside Design. It has three requirement-side elements, three domain classes, four
        ' connectors and one diagram.
        Dim model As EA.Package = repo.Models.AddNew("Sample model", "")
        model.Update()
        Dim reqs = NewPackage(model, "Requirements")
        Dim design = NewPackage(model, "Design")
        Dim domain = NewPackage(design, "Domain")
        Dim req = NewElement(reqs, "Requirement", "Customers can place orders")
        Dim actor = NewElement(reqs, "Actor", "Customer")
        Dim useCase = NewElement(reqs, "UseCase", "Place order")
        Dim order = NewElement(domain, "Class", "Order", {"number : Integer", "date : Date", "total : Decimal"}, {"calculateTotal : Decimal", "addLine : void"})
        Dim line = NewElement(domain, "Class", "OrderLine", {"quantity : Integer", "price : Decimal"}, {"lineTotal : Decimal"})
        Dim customer = NewElement(domain, "Class", "Customer", {"name : String", "email : String"}, {"placeOrder : Order"})
        NewConnector(actor, useCase, "Association")
        NewConnector(useCase, req, "Realisation")
        NewConnector(customer, order, "Association")
        NewConnector(order, line, "Aggregation")
        Dim d As EA.Diagram = domain.Diagrams.AddNew("Domain model", "Logical")
        d.Update()
        Dim x = 20
        For Each el In {customer, order, line}
            ' The position travels in the name as an EA-style position string. That gives boxes
            ' 140 wide at x 20, 280 and 540, all with t=-40 and b=-110.
            Dim o As EA.DiagramObject = d.DiagramObjects.AddNew($"l={x};r={x + 140};t=-40;b=-110", "")
            o.ElementID = el.ElementID
            o.Update()
            x += 260
        Next
    End Sub

    Private Function NewPackage(parent As EA.Package, name As String) As EA.Package
        Dim p As EA.Package = parent.Packages.AddNew(name, "Package")
        p.Update()
        Return p
    End Function

    Private Function NewElement(p As EA.Package, type As String, name As String, Optional attributes As String() = Nothing, Optional methods As String() = Nothing) As EA.Element
        Dim el As EA.Element = p.Elements.AddNew(name, type)
        el.Notes = "Sample " & type.ToLower() & " " & name
        el.Update()
        For Each a In If(attributes, {})
            ' Each entry must hold a colon. The text before the first colon is the name and the
            ' next part the type, both trimmed; "calculateTotal : Decimal" gives calculateTotal
            ' and Decimal.
            Dim parts = a.Split(":"c)
            Dim at As EA.Attribute = el.Attributes.AddNew(parts(0).Trim(), parts(1).Trim())
            at.Update()
        Next
        For Each m In If(methods, {})
            Dim parts = m.Split(":"c)
            Dim op As EA.Method = el.Methods.AddNew(parts(0).Trim(), parts(1).Trim())
            op.Update()
        Next
        Return el
    End Function

    Private Sub NewConnector(client As EA.Element, supplier As EA.Element, type As String)
        ' Unlike AddConnector, this raises no add-in event; these connectors are created while the
        ' sample is built.
        Dim c As EA.Connector = client.Connectors.AddNew("", type)
        c.SupplierID = supplier.ElementID
        c.Update()
    End Sub
End Class
