Imports eaFormslibrary.ControlProperties
Imports Xunit

''' <summary>
''' The rules the jobs rest on: mandatory fields block a save, the script result values, and the
''' grid's new-row and delete paths.
''' </summary>
Public Class RuleTests

    ''' <summary>
    ''' With two of the three mandatory fields empty, clicking Save lists them and leaves the form
    ''' open. The message holds exactly two dash-led entries, so the mandatory combo box is not
    ''' among them. The alias field is listed by its tooltip text and the rich text box by its name.
    ''' </summary>
    <Fact>
    Public Sub EmptyMandatoryFieldsAreListedAndBlockTheSaveUntilFilled()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            Dim alias1 = JobTests.TB("element.Alias", True)
            alias1.tooltip = "Alias of the pump"
            h.Show(e, alias1,
                   New ComboBoxProperties With {.name = "cb", .Datasource = "element.Status", .ComboListValues = "Proposed,Approved", .Mandatory = True},
                   New RichTextBoxProperties With {.name = "rtNotes", .Datasource = "element.Notes", .Mandatory = True},
                   JobTests.Btn("Save"))
            ' AnswerMessage comes before each click that is expected to raise a message box.
            h.AnswerMessage()
            h.Click("Save")
            Dim msg = h.Messages.Single()
            Assert.StartsWith("The following fields need completing", msg)
            Assert.Contains("-Alias of the pump", msg)
            Assert.Contains("-rtNotes", msg)
            ' Splitting on '-' gives the text before the first dash plus one piece per listed
            ' field: 1 + 2 = 3.
            Assert.Equal(3, msg.Split("-"c).Length)
            Assert.False(h.Form.IsDisposed)

            h.Ctl("element.Alias").Text = "P1"
            h.Panel.Controls.OfType(Of ComboBox).Single().SelectedItem = "Approved"
            ' The rich text box is filled through Controls(0), the control it hosts, rather than
            ' through its own Text.
            h.Ctl("rtNotes").Controls(0).Text = "Pumps"
            h.Click("Save")
            Assert.True(h.Form.IsDisposed)
            Dim saved = h.Repo.GetElementByID(e.ElementID)
            ' Trim lets surrounding whitespace in the saved notes pass, while the three values are
            ' still checked in one joined string.
            Assert.Equal("P1|Approved|Pumps", saved.Alias & "|" & saved.Status & "|" & saved.Notes.Trim())
        End Using
    End Sub

    ''' <summary>
    ''' Each script text starts with the tag JScript, joined directly to the code. A main result of
    ''' 0 and a script that throws both add a "Script result not OK or refresh" message, and only
    ''' the throwing one adds a Description. A result of 2 rebuilds the panel from the repository
    ''' and adds no message.
    ''' </summary>
    <Fact>
    Public Sub ScriptResultsZeroAndErrorsAreReportedAndTwoRebuildsThePanel()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            h.Show(e, JobTests.TB("element.Alias"), JobTests.TB("element.Notes"),
                   New ButtonProperties With {.name = "zero", .DisplayText = "zero", .Action = "Run script", .Script = "JScriptfunction main() { return 0; }"},
                   New ButtonProperties With {.name = "fails", .DisplayText = "fails", .Action = "Run script", .Script = "JScriptfunction main() { return nothing.here; }"},
                   New ButtonProperties With {.name = "two", .DisplayText = "two", .Action = "Run script", .Script = "JScriptfunction main() { Element.Notes = 'by script'; Element.Update(); return 2; }"})
            h.AnswerMessage()
            h.Click("zero")
            h.AnswerMessage()
            h.Click("fails")
            Assert.Equal(2, h.Messages.Count)
            Assert.All(h.Messages, Sub(m) Assert.StartsWith("Script result not OK or refresh", m))
            Assert.Contains("Description:", h.Messages(1))
            h.Ctl("element.Alias").Text = "edited"
            h.Click("two")
            ' The alias edit was never saved, so the rebuilt panel shows the repository's empty
            ' alias while Notes shows the value the script wrote and updated.
            Assert.Equal("", h.Ctl("element.Alias").Text)
            Assert.Equal("by script", h.Ctl("element.Notes").Text)
            Assert.Equal(2, h.Messages.Count)
        End Using
    End Sub

    ''' <summary>
    ''' The first script returns 0, so nothing is saved and the form stays open. The second has no
    ''' return statement, so its result is not 0, and the typed alias is saved and the form closed.
    ''' </summary>
    <Fact>
    Public Sub ConditionalSaveSavesOnlyWhenMainDoesNotReturnZero()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            h.Show(e, JobTests.TB("element.Alias"), JobTests.Btn("Run script and conditionally Save", "JScriptfunction main() { return 0; }"))
            h.Ctl("element.Alias").Text = "kept"
            h.Click("Run script and conditionally Save")
            Assert.False(h.Form.IsDisposed)
            Assert.Equal("", h.Repo.GetElementByID(e.ElementID).Alias)

            h.Show(e, JobTests.TB("element.Alias"), JobTests.Btn("Run script and conditionally Save", "JScriptfunction main() { var done = 1; }"))
            h.Ctl("element.Alias").Text = "saved"
            h.Click("Run script and conditionally Save")
            Assert.True(h.Form.IsDisposed)
            Assert.Equal("saved", h.Repo.GetElementByID(e.ElementID).Alias)
        End Using
    End Sub

    <Fact>
    Public Sub GridNewRowWithoutNameIsCreatedUnnamedAndDeleteRowRemovesTheElementOrAttribute()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            Dim motor = h.Add("Motor", "Class", e)
            h.Show(e, JobTests.Grid("Class"), JobTests.Btn("Update"))
            Dim g = CType(h.Ctl("grid"), DataGridView)
            ' The new row carries an empty second cell, and after Update the owning element gains
            ' a child named UN-NAMED rather than the row being dropped.
            g.Rows.Add(0, "", "X1")
            h.Click("Update")
            Assert.Contains("UN-NAMED", h.Repo.GetElementByID(e.ElementID).Elements.Cast(Of EA.Element).Select(Function(x) x.Name))

            ' The private fields myDG and myDGSelectedRow are filled by reflection, and the delete
            ' handler is invoked directly so it runs on row 0 (Motor) without a mouse event. Motor
            ' must vanish from both the model and the grid.
            Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
            g.GetType().GetField("myDG", flags).SetValue(g, g)
            g.GetType().GetField("myDGSelectedRow", flags).SetValue(g, g.Rows(0))
            g.GetType().GetMethod("menuDeleteRow_Click", flags).Invoke(g, {New MenuItem("Delete row"), EventArgs.Empty})
            Assert.DoesNotContain("Motor", h.Repo.GetElementByID(e.ElementID).Elements.Cast(Of EA.Element).Select(Function(x) x.Name))
            Assert.DoesNotContain("Motor", g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("element.Name").Value)))

            ' A row of an attribute grid is the attribute, whatever element shares its ID.
            e.Attributes.AddNew("speed", "int").Update()
            e.Attributes.AddNew("email", "String").Update()
            ' These ea_guid rows are captured before the attribute delete, so the closing check
            ' proves that no element row was touched.
            Dim elements = h.Repo.SQLQuery("SELECT ea_guid FROM t_object")
            Dim attributes = JobTests.Grid("Attribute")
            ' The first column is pointed at attribute.Name so the grid lists the attributes speed
            ' and email.
            attributes.DGDefinition.columns(0).DataField = "attribute.Name"
            h.Show(e, attributes)
            g = CType(h.Ctl("grid"), DataGridView)
            g.GetType().GetField("myDG", flags).SetValue(g, g)
            ' Row 1 is email; afterwards only speed remains on the element.
            g.GetType().GetField("myDGSelectedRow", flags).SetValue(g, g.Rows(1))
            g.GetType().GetMethod("menuDeleteRow_Click", flags).Invoke(g, {New MenuItem("Delete row"), EventArgs.Empty})
            Assert.Equal({"speed"}, h.Repo.GetElementByID(e.ElementID).Attributes.Cast(Of EA.Attribute).Select(Function(a) a.Name))
            Assert.Equal(elements, h.Repo.SQLQuery("SELECT ea_guid FROM t_object"))
        End Using
    End Sub

    ''' <summary>
    ''' A grid filled from a saved search takes no new rows. Update reports the extra row in a
    ''' message with a "* " prefix and creates nothing.
    ''' </summary>
    <Fact>
    Public Sub GridFilledBySearchRefusesNewRows()
        Using h As New Host
            Dim e = h.Add("Pump", "Class")
            h.Add("Valve", "Class")
            Dim valves As EA.Package = h.Pkg.Packages.AddNew("Valve", "")
            valves.Update()
            ' <Search Term> is the placeholder that the term set in MainStereotype fills in.
            h.Repo.Searches("ByName") = "SELECT ea_guid FROM t_object WHERE Name = '<Search Term>'"
            Dim grid = JobTests.Grid("EA Search")
            ' Stereotype holds the search name and MainStereotype the term, so the grid shows the
            ' two items named Valve, the class and the package.
            grid.DGDefinition.triplets.Stereotype = "ByName"
            grid.DGDefinition.triplets.MainStereotype = "Valve"
            h.Show(e, grid, JobTests.Btn("Update"))
            Dim g = CType(h.Ctl("grid"), DataGridView)
            Assert.Equal({"Valve", "Valve"}, {g.Rows(0).Cells("element.Name").Value, g.Rows(1).Cells("element.Name").Value})
            g.Rows.Add(0, "Extra", "")
            h.AnswerMessage()
            h.Click("Update")
            Assert.Contains("* Extra", h.Messages.Single())
            h.AnswerMessage()
            ' SQLQuery returns one <Row> per hit, so the split length minus 1 counts the hits. For
            ' example, one hit gives 2 pieces, so 1; zero means no element named Extra was made.
            Assert.Equal(0, h.Repo.SQLQuery("SELECT ea_guid FROM t_object WHERE Name = 'Extra'").Split({"<Row>"}, StringSplitOptions.None).Length - 1)
        End Using
    End Sub

End Class
