Imports eaFormslibrary
Imports eaFormslibrary.ControlProperties
Imports eaFormsGenerator.FGPanel
Imports Xunit

''' <summary>
''' One test a job (C1-C17, B4, B6): a generated form built from a definition over a model in the
''' host stand-in, used as a user uses it.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' Gives the text box the same name as its data source, so the tests can find it later with
    ''' h.Ctl and the same string they use as the data path, for example h.Ctl("element.Alias").
    ''' </summary>
    Friend Shared Function TB(pSource As String, Optional pMandatory As Boolean = False) As TextBoxProperties
        Return New TextBoxProperties With {.name = pSource, .Datasource = pSource, .Mandatory = pMandatory}
    End Function

    ''' <summary>
    ''' Name and Action both take pAction, so h.Click finds the button by the action text the panel
    ''' acts on. Script and NextFormName stay empty unless a test needs them, as in C7 and C8.
    ''' </summary>
    Friend Shared Function Btn(pAction As String, Optional pScript As String = "", Optional pNext As String = "") As ButtonProperties
        Return New ButtonProperties With {.name = pAction, .Action = pAction, .Script = pScript, .NextFormName = pNext}
    End Function

    ''' <summary>
    ''' Names the list view by its ListViewType, so h.Ctl("lvAttributes") finds it. The fixed width
    ''' of 300 leaves room for its columns. pSQL is used only by the SQL list in C13.
    ''' </summary>
    Friend Shared Function LV(pType As String, Optional pSQL As String = "") As ListViewProperties
        Return New ListViewProperties With {.name = pType, .ListViewType = pType, .SQLQuery = pSQL, .width = 300}
    End Function

    ''' <summary>
    ''' Fetches the element again by ID instead of reading pElement. That way it sees tagged values
    ''' the panel wrote through its own copy. It returns the first tag whose name matches, or
    ''' Nothing when there is none.
    ''' </summary>
    Private Shared Function Tag(pElement As EA.Element, pName As String) As String
        Dim e = EFCP.eaf_Repository.GetElementByID(pElement.ElementID)
        For Each t As EA.TaggedValue In e.TaggedValues
            If t.Name = pName Then Return t.Value
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A fresh copy from the repository, so the assertions check what was stored and not the test's
    ''' own in-memory object, which the panel never touches.
    ''' </summary>
    Private Shared Function Reload(pElement As EA.Element) As EA.Element
        Return EFCP.eaf_Repository.GetElementByID(pElement.ElementID)
    End Function

    <Fact>
    Public Sub C1_FormShowsTheItemsValuesFromItsDefinition()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            e.Notes = "Moves water"
            e.Update()
            ' The package has its own element, which carries its status. The "ps" box is bound to
            ' "Linked package status" and gets the package GUID as its default value, so it is
            ' expected to show "Approved" from this element.
            Dim pe = h.Pkg.Element
            pe.Status = "Approved"
            pe.Update()
            ' Host.Show stacks the controls from the top by their heights, so every control gets
            ' its own row of the form.
            h.Show(e, New LabelProperties With {.name = "lb", .DisplayText = "Hello"}, TB("element.Name"),
                   New RichTextBoxProperties With {.name = "rt", .Datasource = "element.Notes"}, LV("lvAttributes"),
                   New TextBoxProperties With {.name = "nt", .Datasource = "element.Notes", .width = 200, .height = 60, .isReadOnly = True},
                   New TextBoxProperties With {.name = "ps", .Datasource = "Linked package status", .DefaultValue = h.Pkg.PackageGUID})
            ' Six definitions give six controls, so each definition is expected to create exactly
            ' one direct child of the panel.
            Assert.Equal(6, h.Panel.Controls.Count)
            ' The box's height of 60 and its read-only flag must come through from its definition
            ' unchanged.
            Assert.Equal(60, h.Ctl("nt").Height)
            Assert.True(CType(h.Ctl("nt"), TextBox).ReadOnly)
            Assert.Equal("Approved", h.Ctl("ps").Text)
            Assert.Equal("Hello", h.Ctl("lb").Text)
            Assert.Equal("Pump", h.Ctl("element.Name").Text)
            ' The rich text definition yields a container, and the text sits in its first child.
            ' It is trimmed because the test expects the text to keep its wording, not its exact
            ' trailing characters.
            Assert.Equal("Moves water", h.Ctl("rt").Controls(0).Text.Trim())
        End Using
    End Sub

    <Fact>
    Public Sub C2_UpdateRefreshSaveAndDetailButtons()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            ' One bound box and three buttons. Each step below checks both the stored alias and
            ' whether the form is still open.
            h.Show(e, TB("element.Alias"), Btn("Update"), Btn("Refresh"), Btn("Save"))
            h.Ctl("element.Alias").Text = "A1"
            ' Update must write the alias but leave the form open (IsDisposed stays False), so the
            ' next steps can use the same panel.
            h.Click("Update")
            Assert.Equal("A1", Reload(e).Alias)
            Assert.False(h.Form.IsDisposed)
            h.Ctl("element.Alias").Text = "not saved"
            ' Refresh reloads from the repository. The unsaved "not saved" text is dropped and the
            ' stored "A1" shows again.
            h.Click("Refresh")
            Assert.Equal("A1", h.Ctl("element.Alias").Text)
            h.Ctl("element.Alias").Text = "A3"
            ' Save writes "A3" and closes the form, which the next assertion checks through
            ' IsDisposed.
            h.Click("Save")
            Assert.Equal("A3", Reload(e).Alias)
            Assert.True(h.Form.IsDisposed)

            ' Each Show replaces h.Form and h.Panel, so the assertions below apply to this new
            ' form only.
            h.Show(e, TB("element.Alias"), Btn("Cancel"))
            h.Ctl("element.Alias").Text = "not saved"
            h.Click("Cancel")
            Assert.True(h.Form.IsDisposed)
            ' Cancel closes without writing, so the alias stays "A3" from the Save above.
            Assert.Equal("A3", Reload(e).Alias)

            h.Show(e, Btn("Detail"))
            h.Click("Detail")
            ' Detail closes the form and leaves an exit action. That action is read from the panel
            ' object, which still exists after its form is disposed.
            Assert.Equal(FG_Panel.PanelExitAction.CloseUpdateAndLaunchEA, h.Panel.MyDialogExitAction)
            Assert.True(h.Form.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub C3_TextComboAndCheckBoxShowAndWriteBackTheirFields()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            e.Status = "Proposed"
            e.Update()
            ' The tag's value "true" is expected to tick the check box bound to "TV.Flag".
            e.TaggedValues.AddNew("Flag", "true").Update()
            h.Show(e, TB("element.Alias"),
                   New ComboBoxProperties With {.name = "cb", .Datasource = "element.Status", .ComboListValues = "Proposed,Approved"},
                   New CheckBoxProperties With {.name = "ck", .Datasource = "TV.Flag"}, Btn("Update"))
            ' The panel holds just one combo box, so Single finds it whatever name it gets. The
            ' check box is found by its definition name "ck".
            Dim cb = h.Panel.Controls.OfType(Of ComboBox).Single(), ck = CType(h.Ctl("ck"), CheckBox)
            Assert.Equal("Proposed", cb.Text)
            Assert.True(ck.Checked)
            h.Ctl("element.Alias").Text = "P-1"
            ' "Approved" is one of the two ComboListValues, so it is a valid item to select.
            cb.SelectedItem = "Approved"
            ck.Checked = False
            h.Click("Update")
            Assert.Equal("P-1", Reload(e).Alias)
            Assert.Equal("Approved", Reload(e).Status)
            ' Unticking the box is expected to store the text "False" in the tag.
            Assert.Equal("False", Tag(e, "Flag"))

            ' Host.Show wraps a connector in an xeaConnector instead of an xeaElement, so the
            ' "connector.Name" source can read the connector's name, "feeds".
            Dim c = h.Link(e, h.Add("Tank", "Class"))
            c.Name = "feeds"
            c.Update()
            h.Show(c, TB("connector.Name"))
            Assert.Equal("feeds", h.Ctl("connector.Name").Text)
        End Using
    End Sub

    <Fact>
    Public Sub C4_LockCheckBoxLocksAndUnlocksTheElement()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            h.Show(e, New CheckBoxProperties With {.name = "lock", .Datasource = "element.Locked"}, TB("element.Alias"))
            ' No Update is clicked. The lock is expected to be stored as soon as CheckState
            ' changes, and the other bound box becomes read-only with it.
            CType(h.Ctl("lock"), CheckBox).CheckState = CheckState.Checked
            Assert.True(Reload(e).Locked)
            Assert.True(CType(h.Ctl("element.Alias"), TextBox).ReadOnly)
            ' Unchecking reverses both effects at once: the element is unlocked and the box is
            ' editable again.
            CType(h.Ctl("lock"), CheckBox).CheckState = CheckState.Unchecked
            Assert.False(Reload(e).Locked)
            Assert.False(CType(h.Ctl("element.Alias"), TextBox).ReadOnly)
        End Using
    End Sub

    <Fact>
    Public Sub C5_DateEntryWritesThePickedDateIntoTheField()
        Using h As New Host
            ' Declares "Due" as a date property type, so a box bound to "TV.Due" is treated as a
            ' date field.
            h.Repo.PropertyTypes.AddNew("Due", "Type=Date;").Update()
            Dim e = h.Add("Pump", "Class")
            e.TaggedValues.AddNew("Due", "2031-05-01").Update()
            h.Show(e, TB("TV.Due"))
            Dim shown As Date
            ' The answer is registered before the date dialog opens. The dialog is modal and would
            ' block the call below until something answers it.
            h.Answer("frmDate", Sub(f)
                                    shown = CType(Host.Find(f, "MonthCalendar1"), MonthCalendar).SelectionStart
                                    Host.Press(f, "btOK")
                                End Sub)
            Dim box = h.Ctl("TV.Due")
            ' setDate is not public, so reflection calls it directly, in place of the user gesture
            ' that would open the dialog.
            box.GetType().GetMethod("setDate", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, Nothing)
            Assert.Equal(New Date(2031, 5, 1), shown)
            ' CStr formats with the current culture, which is the text the box is expected to show
            ' after OK.
            Assert.Equal(CStr(New Date(2031, 5, 1)), box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub C6_DoubleClickOnTheLinkedFileOpensItWithItsConfiguredProgram()
        Using h As New Host
            ' The folder name contains a space, so this opens a path that holds a space.
            Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "a " & Guid.NewGuid().ToString("N"))
            IO.Directory.CreateDirectory(dir)
            Dim file = IO.Path.Combine(dir, "run.txt"), marker = IO.Path.Combine(dir, "opened")
            ' The file is a one-line shell script that touches the marker. Host maps "txt" to
            ' /bin/sh, so opening the file with its configured program runs it.
            IO.File.WriteAllText(file, "touch '" & marker & "'" & vbLf)
            Dim e = h.Add("Pump", "Class")
            e.Genfile = file
            e.Update()
            h.Show(e, TB("element.Genfile"))
            Host.Raise(h.Ctl("element.Genfile"), "OnDoubleClick", EventArgs.Empty)
            ' The program runs in a separate process. The test waits up to 50 × 100 ms, that is 5
            ' s, for the marker to appear.
            For i = 1 To 50
                If IO.File.Exists(marker) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.True(IO.File.Exists(marker))
            Dim box = h.Ctl("element.Genfile"), rightClick = New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)
            Host.Raise(box, "OnMouseDown", rightClick)
            ' For an existing .txt file the right-click menu has two entries. For the .dat file
            ' below, whose extension has no program configured in Host, it is expected to have
            ' one.
            Assert.Equal(2, box.ContextMenu.MenuItems.Count)
            box.Text = IO.Path.Combine(dir, "notes.dat")
            IO.File.WriteAllText(box.Text, "")
            Host.Raise(box, "OnMouseDown", rightClick)
            Assert.Equal(1, box.ContextMenu.MenuItems.Count)
        End Using
    End Sub

    <Fact>
    Public Sub C7_NextFormAndUpToParentSaveCloseAndAskForTheNextForm()
        Using h As New Host
            Dim parent = h.Add("System", "Class")
            Dim child = h.Add("Part", "Class", parent)
            ' pNext names the form that Next Form asks for. Host records that request as
            ' "form:Detail form".
            h.Show(child, TB("element.Alias"), Btn("Next Form", pNext:="Detail form"))
            h.Ctl("element.Alias").Text = "N1"
            ' Next Form must first save the alias "N1" and close the form, and only then raise the
            ' request.
            h.Click("Next Form")
            Assert.Equal("N1", Reload(child).Alias)
            Assert.True(h.Form.IsDisposed)
            h.Show(child, Btn("Up to parent"))
            ' Up to parent asks for the parent element's form, which is recorded as "item:System".
            h.Click("Up to parent")

            ' Next Package (relative): up to the ancestor package of one stereotype, then down to
            ' the package of another, whose form (a Package form for it must exist) opens.
            Dim area As EA.Package = h.Pkg.Packages.AddNew("Area", "")
            area.Update()
            Dim here As EA.Package = area.Packages.AddNew("Here", ""), there As EA.Package = area.Packages.AddNew("There", "")
            here.Update()
            there.Update()
            ' Area is the ancestor marked "area" and There is its child marked "target". Here has
            ' no stereotype and is the package the search starts from.
            For Each ps In {Tuple.Create(area, "area"), Tuple.Create(there, "target")}
                Dim pe = ps.Item1.Element
                pe.Stereotype = ps.Item2
                pe.Update()
            Next
            ' The run-time store is swapped for one holding a single active Package form for
            ' "target". Finally puts the old store back even if Show or Click throws, so later
            ' tests see it unchanged.
            Dim store = EFCP.RTFS
            EFCP.RTFS = New FormStore.FS_FormStore(eaFormsOperatingModes.Modes.RunTime)
            Dim fd As New FormDefinitions.FormDefinition With {.Name = "Target", .FormEAItemType = "Package", .isActive = True}
            fd.Stereotypes.Add("target")
            EFCP.RTFS.AddNewFD(fd)
            Try
                Dim relative = Btn("Next Package (relative)")
                relative.TargetParentStereotype = "area"
                relative.TargetChildStereotype = "target"
                h.Show(here.Element, relative)
                h.Click("Next Package (relative)")
            Finally
                EFCP.RTFS = store
            End Try
            ' The requests are expected in click order: the named form, the parent, and then the
            ' package found by stereotype.
            Assert.Equal({"form:Detail form", "item:System", "item:There"}, h.Requests)
        End Using
    End Sub

    <Fact>
    Public Sub C8_ScriptButtonRunsMainAgainstTheElementAndSavesOnOK()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            ' main sets the alias, updates the element and returns 1. The test expects that result
            ' to save and close the form.
            h.Show(e, Btn("Run script and conditionally Save", "JScriptfunction main() { Element.Alias = 'by script'; Element.Update(); return 1; }"))
            h.Click("Run script and conditionally Save")
            Assert.Equal("by script", Reload(e).Alias)
            ' After the script run, the exit action is CloseAndUpdate and the form is closed.
            Assert.Equal(FG_Panel.PanelExitAction.CloseAndUpdate, h.Panel.MyDialogExitAction)
            Assert.True(h.Form.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub C9_TaggedValuesOfElementsAndConnectorsAreListedAddedAndEdited()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            e.TaggedValues.AddNew("Colour", "red").Update()
            h.Show(e, LV("lvTaggedValues"), Btn("Add Tagged Value"))
            ' Host.Rows skips the first two sub-items and joins the rest with "|". Here that gives
            ' tag name and value: "Colour|red".
            Assert.Equal({"Colour|red"}, Host.Rows(h.Ctl("lvTaggedValues")))
            ' Registered before the double-click, because that click opens the modal edit dialog
            ' and blocks until the answer presses Save.
            h.Answer("frmTaggedValue", Sub(f)
                                           Host.Find(f, "tbValue").Text = "blue"
                                           Host.Press(f, "btSave")
                                       End Sub)
            Host.DoubleClickRow(h.Ctl("lvTaggedValues"), 0)
            Assert.Equal("blue", Tag(e, "Colour"))
            h.Answer("frmAddTaggedValue", Sub(f)
                                              Host.Find(f, "tbName").Text = "Size"
                                              Host.Find(f, "tbValue").Text = "XL"
                                              Host.Press(f, "btSave")
                                          End Sub)
            h.Click("Add Tagged Value")
            Assert.Equal("XL", Tag(e, "Size"))
            Assert.Contains("Size|XL", Host.Rows(h.Ctl("lvTaggedValues")))

            Dim c = h.Link(e, h.Add("Tank", "Class"))
            h.Show(c, LV("lvConnTags"), Btn("Add connector tag"))
            h.Answer("frmAddConnTaggedValue", Sub(f)
                                                  Host.Find(f, "tbName").Text = "Flow"
                                                  Host.Find(f, "tbValue").Text = "10"
                                                  Host.Press(f, "btSave")
                                              End Sub)
            h.Click("Add connector tag")
            ' Adding through the dialog is expected to refresh the list right away, with no
            ' reload.
            Assert.Equal({"Flow|10"}, Host.Rows(h.Ctl("lvConnTags")))
            h.Answer("frmConnTaggedValue", Sub(f)
                                               Host.Find(f, "tbValue").Text = "12"
                                               Host.Press(f, "btSave")
                                           End Sub)
            Host.DoubleClickRow(h.Ctl("lvConnTags"), 0)
            Assert.Equal({"Flow|12"}, Host.Rows(h.Ctl("lvConnTags")))
            ' Of two tags with the same name, the row double-clicked is the one edited.
            c.TaggedValues.AddNew("Flow", "20").Update()
            h.Show(c, LV("lvConnTags"), Btn("Add connector tag"))
            h.Answer("frmConnTaggedValue", Sub(f)
                                               ' Appends "5" to the value the dialog shows. For the
                                               ' second tag, "20", this stores "205".
                                               Host.Find(f, "tbValue").Text = Host.Find(f, "tbValue").Text & "5"
                                               Host.Press(f, "btSave")
                                           End Sub)
            ' Row 1 is the second "Flow" tag. Only it becomes "205", while row 0 keeps "12", so
            ' the edit follows the row and not the tag name.
            Host.DoubleClickRow(h.Ctl("lvConnTags"), 1)
            Assert.Equal({"Flow|12", "Flow|205"}, Host.Rows(h.Ctl("lvConnTags")))
        End Using
    End Sub

    <Fact>
    Public Sub C10_ActorsOfAUseCaseAreAddedListedAndEdited()
        Using h As New Host
            Dim uc = h.Add("Order", "UseCase")
            Dim actor = h.Add("Clerk", "Actor")
            ' The picker returns the actor's ID only for the query "IncludedTypes=Actor" and 0
            ' otherwise. Add Actors must therefore ask for actors to get one.
            h.Repo.ConstructPicker = Function(q) If(q = "IncludedTypes=Actor", actor.ElementID, 0)
            h.Show(uc, LV("lvActors"), Btn("Add Actors"))
            h.Click("Add Actors")
            ' Picking the actor is expected to create exactly one connector on the use case.
            Assert.Equal(1, Reload(uc).Connectors.Count)
            ' The actor row has an empty second column, hence the trailing "|".
            Assert.Equal({"Clerk|"}, Host.Rows(h.Ctl("lvActors")))
            h.Answer("frmEditActors", Sub(f)
                                          Host.Find(f, "tbName").Text = "Senior clerk"
                                          Host.Press(f, "btUpdate")
                                      End Sub)
            Host.DoubleClickRow(h.Ctl("lvActors"), 0)
            Assert.Equal("Senior clerk", Reload(actor).Name)
            Assert.Equal({"Senior clerk|"}, Host.Rows(h.Ctl("lvActors")))
        End Using
    End Sub

    <Fact>
    Public Sub C11_PreAndPostConditionsAreAddedListedAndEdited()
        Using h As New Host
            Dim uc = h.Add("Order", "UseCase")
            h.Show(uc, LV("lvPreConditions"), LV("lvPostConditions"), Btn("Add PreCondition"), Btn("Add PostCondition"))
            ' Each Answer starts its own watcher. Click does not return until the modal dialog
            ' closes, so the second "frmConstraint" answer, registered after it, cannot take the
            ' first dialog.
            h.Answer("frmConstraint", Sub(f)
                                          Host.Find(f, "tbName").Text = "Logged in"
                                          Host.Press(f, "btUpdate")
                                      End Sub)
            h.Click("Add PreCondition")
            h.Answer("frmConstraint", Sub(f)
                                          Host.Find(f, "tbName").Text = "Order stored"
                                          Host.Press(f, "btUpdate")
                                      End Sub)
            h.Click("Add PostCondition")
            ' Each constraint is reduced to type:name:status. New conditions are expected to be
            ' stored with status "Proposed", in the order they were added.
            Dim cs = Reload(uc).Constraints.Cast(Of EA.Constraint).Select(Function(c) c.Type & ":" & c.Name & ":" & c.Status)
            Assert.Equal({"Pre-condition:Logged in:Proposed", "Post-condition:Order stored:Proposed"}, cs)
            Assert.Equal({"Logged in|"}, Host.Rows(h.Ctl("lvPreConditions")))
            h.Answer("frmConstraint", Sub(f)
                                          Host.Find(f, "tbName").Text = "Order saved"
                                          Host.Press(f, "btUpdate")
                                      End Sub)
            Host.DoubleClickRow(h.Ctl("lvPostConditions"), 0)
            Assert.Equal({"Order saved|"}, Host.Rows(h.Ctl("lvPostConditions")))
        End Using
    End Sub

    <Fact>
    Public Sub C12_NavigationListsShowLinksChildrenPackagesAndCollectionsAndOpenTheirForms()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            Dim motor = h.Add("Motor", "Class", e)
            h.Link(e, h.Add("Tank", "Class"), "Dependency", "feeds")
            h.Link(e, h.Add("Valve", "Class"), "Dependency", "other")
            Dim sub1 As EA.Package = h.Pkg.Packages.AddNew("Sub", "")
            sub1.Update()
            Dim links = LV("lvLinks")
            ' With ComboListSource "feeds", only the link whose stereotype is "feeds" is listed.
            ' The Tank link shows and the Valve link ("other") does not.
            links.ComboListSource = "feeds"
            ' "lvElements" and "element.Elements" are expected to list the same child, Motor.
            h.Show(e, links, LV("lvElements"), LV("element.Elements"))
            ' After the two skipped sub-items, the link row holds target name, type, an empty
            ' column, connector type and stereotype.
            Assert.Equal({"Tank|Class||Dependency|feeds"}, Host.Rows(h.Ctl("lvLinks")))
            Assert.Equal({"Motor|"}, Host.Rows(h.Ctl("lvElements")))
            Assert.Equal({"Motor|"}, Host.Rows(h.Ctl("element.Elements")))
            Host.DoubleClickRow(h.Ctl("lvLinks"), 0)
            Host.DoubleClickRow(h.Ctl("lvElements"), 0)
            ' Package lists are shown for a package, so the panel is built on the package's
            ' element.
            h.Show(h.Pkg.Element, LV("lvPackages"))
            Assert.Equal({"Sub|"}, Host.Rows(h.Ctl("lvPackages")))
            Host.DoubleClickRow(h.Ctl("lvPackages"), 0)
            ' Each double-click on a row asks for that item's form, in click order.
            Assert.Equal({"item:Tank", "item:Motor", "item:Sub"}, h.Requests)
        End Using
    End Sub

    <Fact>
    Public Sub C13_SqlListShowsEveryItemTheQueryReturnsAndOpensIt()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            h.Add("Tank", "Class")
            e.Attributes.AddNew("email", "String").Update()
            ' The query returns GUIDs from both elements and attributes. The list is expected to
            ' resolve each one to a named row.
            h.Show(e, LV("lvSQL", "SELECT ea_guid FROM t_object WHERE Name = 'Tank' UNION ALL SELECT ea_guid FROM t_attribute"))
            Assert.Equal({"Tank|", "email|"}, Host.Rows(h.Ctl("lvSQL")))
            Host.DoubleClickRow(h.Ctl("lvSQL"), 0)
            Host.DoubleClickRow(h.Ctl("lvSQL"), 1)
            ' Only the element row leads to a request. Double-clicking the attribute row adds
            ' none.
            Assert.Equal({"item:Tank"}, h.Requests)
        End Using
    End Sub

    ''' <summary>
    ''' Rows are child elements of type pType. The two columns bind to the element's Name and Alias
    ''' fields.
    ''' </summary>
    Friend Shared Function Grid(pType As String) As DataGridViewProperties
        Dim g As New DataGridViewProperties With {.name = "grid", .width = 400, .height = 150}
        g.DGDefinition.triplets.ElementType = pType
        g.DGDefinition.columns.Add(New DGColumn With {.ColumnName = "Name", .DataField = "element.Name"})
        g.DGDefinition.columns.Add(New DGColumn With {.ColumnName = "Alias", .DataField = "element.Alias"})
        Return g
    End Function

    <Fact>
    Public Sub C14_GridShowsChildElementsAndSavesEditsAndNewRows()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            Dim motor = h.Add("Motor", "Class", e)
            Dim def = Grid("Class")
            def.x = 20
            h.Show(e, def, Btn("Update"))
            Dim g = CType(h.Ctl("grid"), DataGridView)
            ' x comes from the definition. y is 0 because Host.Show places the first control at
            ' the top.
            Assert.Equal(New Point(20, 0), g.Location)
            ' Column 0 is hidden. Rows.Add below fills it with 0, then Name and Alias.
            Assert.False(g.Columns(0).Visible)
            Assert.Equal("Motor", g.Rows(0).Cells("element.Name").Value)
            g.Rows(0).Cells("element.Alias").Value = "M1"
            ' A row added in the grid is expected to become a new child element when Update is
            ' clicked.
            g.Rows.Add(0, "Seal", "S1")
            h.Click("Update")
            Assert.Equal("M1", Reload(motor).Alias)
            Dim added = Reload(e).Elements.Cast(Of EA.Element).Single(Function(x) x.Name = "Seal")
            Assert.Equal("S1", added.Alias)
            ' Double-clicking a new named row creates its element once.
            g.CurrentCell = g.Rows(g.Rows.Add(0, "Gasket", "G1")).Cells(1)
            ' The handler is non-public, so reflection calls it with the grid as sender, as a
            ' double-click would.
            g.GetType().GetMethod("DataGridMouseDoubleClickEvents", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {g, EventArgs.Empty})
            ' Single fails if the double-click created "Gasket" twice or not at all.
            Assert.Single(Reload(e).Elements.Cast(Of EA.Element).Where(Function(x) x.Name = "Gasket"))
        End Using
    End Sub

    <Fact>
    Public Sub C15_RelatedElementControlConnectsTickedAndDisconnectsUntickedTargets()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            Dim r1 = h.Add("R1", "Requirement"), r2 = h.Add("R2", "Requirement")
            h.Link(e, r2, "Realisation")
            ' Selects the package that holds R1 and R2. The test expects both of them offered in
            ' the list.
            h.Repo.SetTreeSelectedPackage(h.Pkg)
            h.Show(e, New RelatedElementProperties With {.name = "rel", .RelatedElementType = "Requirement", .RelatedConnectorType = "Realisation", .width = 300, .height = 150}, Btn("Update"))
            Dim list = CType(h.Ctl("rel").Controls.Find("clbRelatedElements", True)(0), CheckedListBox)
            ' Sorted, because the test does not depend on the order the control lists items in.
            Assert.Equal({"R1", "R2"}, list.Items.Cast(Of Object).Select(Function(i) i.ToString()).OrderBy(Function(s) s))
            Assert.Equal({"R2"}, list.CheckedItems.Cast(Of Object).Select(Function(i) i.ToString()))
            Dim names = list.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToList()
            ' Indexes are looked up by name, since the item order is not fixed.
            list.SetItemChecked(names.IndexOf("R1"), True)
            list.SetItemChecked(names.IndexOf("R2"), False)
            h.Click("Update")
            Dim targets = Reload(e).Connectors.Cast(Of EA.Connector).Select(Function(c) c.SupplierID)
            ' After Update, only R1 is connected: R2's Realisation is removed and one to R1 is
            ' added.
            Assert.Equal({r1.ElementID}, targets)
        End Using
    End Sub

    <Fact>
    Public Sub C16_AddOwnedAndLinkedElementButtons()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            h.Show(e, Btn("Add owned element"), Btn("Add linked element"))
            h.Answer("frmAddElement", Sub(f)
                                          Host.Find(f, "tbName").Text = "Impeller"
                                          Host.Press(f, "btAdd")
                                      End Sub)
            h.Click("Add owned element")
            ' The new element is owned by Pump, so it appears among its children.
            Assert.Equal({"Impeller"}, Reload(e).Elements.Cast(Of EA.Element).Select(Function(x) x.Name))
            h.Answer("frmAddElement", Sub(f)
                                          Host.Find(f, "tbName").Text = "Pipe"
                                          Host.Find(f, "cbConnectorType").Text = "Dependency"
                                          Host.Press(f, "btAdd")
                                      End Sub)
            h.Click("Add linked element")
            Dim c = Reload(e).Connectors.Cast(Of EA.Connector).Single()
            Assert.Equal("Dependency", c.Type)
            Assert.Equal("Pipe", h.Repo.GetElementByID(c.SupplierID).Name)
            ' The linked element is created in Pump's package, not under Pump.
            Assert.Equal(h.Pkg.PackageID, h.Repo.GetElementByID(c.SupplierID).PackageID)
        End Using
    End Sub

    <Fact>
    Public Sub C17_AddNotePlacesANoteNextToTheElementOnTheCurrentDiagram()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            h.Show(e, Btn("Add note to element"))
            ' With no current diagram showing the element, a message box is expected, and this
            ' answer keeps its text.
            h.AnswerMessage()
            h.Click("Add note to element")
            Assert.Contains("present on the current, opened diagram", h.Messages.Single())

            Dim d As EA.Diagram = h.Pkg.Diagrams.AddNew("D", "Logical")
            d.Update()
            ' Places the element's diagram object with its right edge at 110.
            Dim o As EA.DiagramObject = d.DiagramObjects.AddNew("l=10;r=110;t=-10;b=-60", "")
            o.ElementID = e.ElementID
            o.Update()
            ' Makes this diagram current, so this time the note dialog opens instead of the
            ' message.
            h.Repo.SetCurrentDiagram(d)
            h.Answer("frmAddNote", Sub(f) Host.Press(f, "btOK"))
            h.Click("Add note to element")
            Dim note = Reload(e).Elements.Cast(Of EA.Element).Single()
            Assert.Equal("Note for Pump", note.Name)
            Assert.Equal("NoteLink", Reload(e).Connectors.Cast(Of EA.Connector).Single().Type)
            Dim placed = h.Repo.GetDiagramByID(d.DiagramID).DiagramObjects.Cast(Of EA.DiagramObject).Single(Function(x) x.ElementID = note.ElementID)
            ' The note's left edge is expected at 120, that is 10 past the element's right edge of
            ' 110.
            Assert.Equal(120, placed.left)

            ' Creates the dialog for a package by its full type name through reflection, passing
            ' the repository and the package in place of an element.
            Dim byPackage = CType(Activator.CreateInstance(GetType(FG_Panel).Assembly.GetType("eaFormsGenerator.FGGadgets.frmAddNote"),
                                                           h.Repo, h.Pkg, 10, 10, 200, 100, Nothing, Nothing, Nothing), Form)
            byPackage.Show()
            Host.Press(byPackage, "btOK")
            Assert.Equal(DialogResult.OK, byPackage.DialogResult)
            ' A package note is named "Note for " plus the package name, just as the element note
            ' above used "Pump".
            Assert.Single(h.Repo.GetPackageByID(h.Pkg.PackageID).Elements.Cast(Of EA.Element), Function(x) x.Name = "Note for P")
        End Using
    End Sub

    <Fact>
    Public Sub B4_AttributesAndOperationsAreAddedAndEditedThroughTheirDialogs()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            h.Show(e, LV("lvAttributes"), LV("lvOperations"), Btn("Add Attribute"), Btn("Add Operation"))
            h.Answer("frmAttribute", Sub(f)
                                         Host.Find(f, "tbName").Text = "speed"
                                         Host.Find(f, "cbType").Text = "int"
                                         Host.Press(f, "btAddUpdate")
                                     End Sub)
            h.Click("Add Attribute")
            Dim a = Reload(e).Attributes.Cast(Of EA.Attribute).Single()
            Assert.Equal("speed:int", a.Name & ":" & a.Type)
            Assert.Equal({"speed|"}, Host.Rows(h.Ctl("lvAttributes")))
            h.Answer("frmMethod", Sub(f)
                                      Host.Find(f, "tbName").Text = "start"
                                      Host.Press(f, "btAddUpdate")
                                  End Sub)
            h.Click("Add Operation")
            ' A parameter is added straight in the repository, so the edit dialog below should
            ' show it as "rate:int" in its parameter box.
            Dim p As Object = Reload(e).Methods.Cast(Of EA.Method).Single().Parameters.AddNew("rate", "int")
            p.Update()
            Dim parameters As String = Nothing
            h.Answer("frmMethod", Sub(f)
                                      parameters = Host.Find(f, "rtbParameters").Text
                                      Host.Find(f, "tbAlias").Text = "go"
                                      Host.Press(f, "btAddUpdate")
                                  End Sub)
            ' Double-clicking the operation row opens the same "frmMethod" dialog for editing. The
            ' answer captures the parameters and sets the alias.
            Host.DoubleClickRow(h.Ctl("lvOperations"), 0)
            Dim m = Reload(e).Methods.Cast(Of EA.Method).Single()
            Assert.Equal("start:go", m.Name & ":" & m.Alias)
            Assert.Equal("rate:int", parameters)
        End Using
    End Sub

    <Fact>
    Public Sub B6_GenericElementFormEditsNameStereotypeAndNotes()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            ' Constructed directly, without a panel. Its title is built from the element's type
            ' and name.
            Dim f As New eaFormsGenerator.frmGenericElement(h.Repo, e)
            Assert.Equal("EA Element type: Class, Name: Pump", f.Text)
            ' Answers by the form's Name, which Host.Answer matches as well as the type name.
            h.Answer(f.Name, Sub(g)
                                 Host.Find(g, "tbElementName").Text = "Big pump"
                                 CType(Host.Find(g, "rtbNotes").Controls(0), RichTextBox).Text = "Pumps more"
                                 Host.Press(g, "btElementSave")
                             End Sub)
            ' ShowDialog blocks until the answer presses Save on the dialog's own thread, so the
            ' assertions below run only after the save.
            f.ShowDialog()
            Assert.Equal("Big pump", Reload(e).Name)
            Assert.Equal("Pumps more", Reload(e).Notes.Trim())
        End Using
    End Sub

End Class
