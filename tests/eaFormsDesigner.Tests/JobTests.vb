Imports System.IO
Imports eaFormslibrary
Imports eaFormslibrary.ControlProperties
Imports eaFormsDesigner
Imports Xunit

''' <summary>One test a job E1–E10, through the designer's windows as FormDesigner joins them.</summary>
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit disposes the class after each test, so CloseAll runs after every test and closes any
    ''' designer windows it left open.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    <Fact>
    Public Sub E1_OpenDesignerLoadsDesignerFileIntoFormManager_AndSavesItOnClose()
        ' Only Alpha is created active. Its row shows True and is painted LightPink, while Beta's
        ' row shows False.
        Dim d = OpenDesigner(NewFD("Alpha", True), NewFD("Beta"))
        Dim rows = List(d).Items.Cast(Of ListViewItem).ToList
        ' The first five columns are the active flag, the item kind, the EA type, the stereotype
        ' and the name. Name is column 4, which other tests match on.
        Assert.Equal({"True", "Element", "Class", "<All>", "Alpha"}, rows(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Take(5).Select(Function(s) s.Text))
        Assert.Equal(Color.LightPink, rows(0).BackColor)
        Assert.Equal("False", rows(1).Text)
        Assert.Equal("Number of Form Definitions = 2", Find(Of StatusStrip)(d, "StatusStrip1").Items(1).Text)
        ' The designer file is deleted first, so its reappearance with Beta in it proves that
        ' closing the designer wrote it.
        File.Delete(EFCP.DesignerFSFilename)
        d.Close()
        Pump()
        Assert.Contains("Beta", File.ReadAllText(EFCP.DesignerFSFilename))
    End Sub

    <Fact>
    Public Sub E2_ImportAddsLoadReplacesAndSaveAsWritesTheChosenFile()
        Dim d = OpenDesigner(NewFD("Alpha"))
        Dim first = EFCP.DesignerFSFilename
        Dim other = StoreFile("other.xml", NewFD("Beta"))
        AnswerFile(other)
        ' Import appends the other file's definitions after Alpha and keeps the current file name.
        ' Load Forms replaces the list and switches the file name to the loaded file.
        Click(d, "btImport")
        Assert.Equal({"Alpha", "Beta"}, EFCP.FBFS.FDs.Select(Function(f) f.Name))
        Assert.Equal(first, EFCP.DesignerFSFilename)
        AnswerFile(other)
        Click(d, "btLoadForms")
        Assert.Equal({"Beta"}, EFCP.FBFS.FDs.Select(Function(f) f.Name))
        Assert.Equal(other, EFCP.DesignerFSFilename)
        Dim saved = Path.Combine(Dir, "saved.xml")
        AnswerFile(saved)
        ' Save As switches the current file name to the chosen file.
        Click(d, "btSaveAs")
        Assert.Equal(saved, EFCP.DesignerFSFilename)
        Assert.Contains("Beta", File.ReadAllText(saved))
        ' After the file is deleted, plain Save recreates it. This shows Save writes to the name
        ' Save As set.
        File.Delete(saved)
        Click(d, "btSave")
        Assert.True(File.Exists(saved))
    End Sub

    <Fact>
    Public Sub E3_NewElementFormIsAddedSelectedAndOpenedInTheBuilder()
        Dim d = OpenDesigner(NewFD("Alpha"))
        Answer("frmNewElementInformation", Sub(f)
                                               Find(Of TextBox)(f, "tbName").Text = "Gamma"
                                               Find(Of RichTextBox)(f, "rtbNotes").Text = "A form"
                                               Find(Of ComboBox)(f, "cbElementType").SelectedItem = "Requirement"
                                               Click(f, "btSave")
                                           End Sub)
        Click(d, "btNewElementForm")
        ' The new form is both created and made current in EFCP.eaf_FD. The builder opens on it
        ' titled with its name.
        Dim fd = Def("Gamma")
        Assert.Equal({"Requirement", "A form"}, {fd.FormEAItemType, fd.Notes})
        Assert.Equal(VelriNex.xeaObject.xeaObjectType.eaFormElement, fd.EAFormType)
        Assert.Same(fd, EFCP.eaf_FD)
        Assert.Equal("eaFormsBuilder - Formname: Gamma", OpenForm("FB_Form").Text)
        ' Its row in the list is also selected. The View button below therefore raises
        ' ViewExampleForm with this same definition object.
        Assert.True(List(d).Items.Cast(Of ListViewItem).Single(Function(i) i.SubItems(4).Text = "Gamma").Selected)
        Dim shown As FormDefinitions.FormDefinition = Nothing
        Dim h As FormDesigner.ViewExampleFormEventHandler = Sub(f) shown = f
        AddHandler FormDesigner.ViewExampleForm, h
        Click(d, "btViewForm")
        RemoveHandler FormDesigner.ViewExampleForm, h
        Assert.Same(fd, shown)
    End Sub

    <Fact>
    Public Sub E4_CopyToggleClearAndDeleteChangeTheDefinitionList()
        Dim alpha = NewFD("Alpha")
        alpha.Controls.AddRange({Lbl(5, 10, 10), Lbl(9, 10, 40)})
        Dim d = OpenDesigner(alpha, NewFD("Beta", True))
        SelectRow(d, "Alpha")
        Click(d, "btCopyForm")
        Dim copy = EFCP.FBFS.FDs(2)
        ' The copy's controls are renumbered 1 to 4 in order, while Alpha keeps 1, 2, 5, 9. Gaps
        ' in the source IDs do not carry over.
        Assert.Equal({1, 2, 3, 4}, copy.Controls.Select(Function(c) c.ControlID))
        Assert.Equal({1, 2, 5, 9}, Def("Alpha").Controls.Select(Function(c) c.ControlID))
        SelectRow(d, "Beta")
        ' Toggle flips the selected definition's active flag each time. Clear turns off every
        ' definition's flag, not just the selected one.
        Click(d, "btToggleActiveStatus")
        Assert.False(Def("Beta").isActive)
        Click(d, "btToggleActiveStatus")
        Assert.True(Def("Beta").isActive)
        Click(d, "btClearActiveStatus")
        Assert.False(EFCP.FBFS.FDs.Any(Function(f) f.isActive))
        AnswerMsg("Yes")
        ' With the answer Yes the selected definition (Beta, after the toggles) is removed from
        ' the store. Two rows remain: Alpha and its copy.
        ListMenu(d, "&Delete Form Definition")
        Assert.Contains("delete the selected Form Definition - permanently", Said.Last)
        Assert.Null(Def("Beta"))
        Assert.Equal(2, List(d).Items.Count)
        ' The deleted definition is no longer current, so Copy has nothing to copy.
        AnswerMsg("OK")
        ' With no current definition, Copy shows a message, answered OK, and adds nothing.
        Click(d, "btCopyForm")
        Assert.Equal(2, EFCP.FBFS.FDs.Count)
    End Sub

    <Fact>
    Public Sub E5_ExportWritesActiveDefinitionsAndDefaultScriptToRunTimeFile_AndReloadsRunTimeStore()
        ' Only Alpha is active. The export must therefore leave Beta out of the run-time file but
        ' keep it in the designer file.
        Dim d = OpenDesigner(NewFD("Alpha", True), NewFD("Beta"))
        Answer("frmScript", Sub(f)
                                Find(Of TextBox)(f, "tbScript").Text = "Sub main : End Sub"
                                Click(f, "btSave")
                            End Sub)
        ' The default script set here is written into the run-time file along with the active
        ' definitions.
        Click(d, "btDefaultVBScript")
        Click(d, "btExport")
        Dim rt = File.ReadAllText(EFCP.RTFSFilename)
        Assert.Contains("Sub main : End Sub", rt)
        Assert.Contains("Alpha", rt)
        Assert.DoesNotContain("Beta", rt)
        ' After the export the run-time store is reloaded and holds only Alpha.
        Assert.Equal({"Alpha"}, EFCP.RTFS.FDs.Select(Function(f) f.Name))
        Assert.Contains("Beta", File.ReadAllText(EFCP.DesignerFSFilename))
    End Sub

    <Fact>
    Public Sub E6_ViewRaisesViewExampleFormWithTheSelectedDefinition()
        Dim d = OpenDesigner(NewFD("Alpha"))
        Dim shown As FormDefinitions.FormDefinition = Nothing
        Dim h As FormDesigner.ViewExampleFormEventHandler = Sub(fd) shown = fd
        AddHandler FormDesigner.ViewExampleForm, h
        SelectRow(d, "Alpha")
        Click(d, "btViewForm")
        RemoveHandler FormDesigner.ViewExampleForm, h
        Assert.Same(Def("Alpha"), shown)
        ' NewFD without True gives an inactive definition (E1's second row shows False). So
        ' viewing is what leaves Alpha active.
        Assert.True(shown.isActive)
    End Sub

    <Fact>
    Public Sub E7_EditFormDefinitionWritesTheFieldsAndSavesTheStore()
        Dim d = OpenDesigner(NewFD("Alpha"))
        ' The builder form is fetched before editing, so the check of b.Width shows the open
        ' builder follows the new width.
        Dim b = Builder(d, "Alpha").FindForm
        Answer("afrmFormDefinition", Sub(f)
                                         Find(Of TextBox)(f, "tbName").Text = "Renamed"
                                         Find(Of TextBox)(f, "tbFormWidth").Text = "321"
                                         Find(Of TextBox)(f, "tbFormText").Text = "tip"
                                         Find(Of TextBox)(f, "tbBackColor").Text = "#FF0000"
                                         Click(f, "btUpdate")
                                     End Sub)
        ListMenu(d, "&Edit Form Definition")
        Dim fd = EFCP.eaf_FD
        Assert.Equal({"Renamed", "321", "tip"}, {fd.Name, fd.width.ToString, fd.Tooltip})
        ' The colours are compared as ARGB values, because Color equality also compares names and
        ' "#FF0000" parses to an unnamed red.
        Assert.Equal(Color.Red.ToArgb, fd.BackColor.ToArgb)
        Assert.NotNull(fd.Modified)
        Assert.Contains("Renamed", File.ReadAllText(EFCP.DesignerFSFilename))
        Assert.Equal(321, b.Width)
    End Sub

    <Fact>
    Public Sub E8_BuilderShowsDefinition_AndAddControlPlacesItAtClick()
        Dim d = OpenDesigner(NewFD("Alpha"))
        Dim p = Builder(d, "Alpha")
        Assert.Equal("eaFormsBuilder - Formname: Alpha", p.FindForm.Text)
        ' A new definition starts with two controls on the panel, so the added label gets
        ' ControlID 3.
        Assert.Equal(2, p.Controls.Count)
        AnswerMenu(p, "&Add Control...", "&Label")
        ' The menu answer is set up beforehand, and the right-click at 30,40 places the label
        ' there. It becomes the object shown in the property grid.
        Mouse(p, "OnMouseDown", MouseButtons.Right, 30, 40)
        Dim cd = Def("Alpha").Controls.Last
        Assert.Equal({3, 30, 40}, {cd.ControlID, cd.x, cd.y})
        Assert.IsType(Of Label)(p.Controls.Cast(Of Control).Last)
        Assert.Same(cd, Find(Of PropertyGrid)(OpenForm("frmPropertyGrid"), "PropertyGrid1").SelectedObject)
        Dim f = p.FindForm
        f.Height = 60
        Pump()
        File.Delete(EFCP.DesignerFSFilename)
        ' Only the end of a resize saves the definition, which the deleted and recreated designer
        ' file shows.
        Raise(f, "OnResizeEnd", EventArgs.Empty)
        Assert.True(File.Exists(EFCP.DesignerFSFilename))
        f.Height = 400
        Pump()
        Raise(f, "OnResizeEnd", EventArgs.Empty)
        ' After the resize to 400 the lower pane of the split container is 22 pixels high.
        Assert.Equal(22, Find(Of SplitContainer)(f, "SC").Panel2.Height)
    End Sub

    <Fact>
    Public Sub E9_DraggingAControlMovesItAndWritesItsDefinition()
        Dim alpha = NewFD("Alpha")
        alpha.Controls.Add(Lbl(3, 10, 10))
        Dim d = OpenDesigner(alpha)
        Dim lb = Builder(d, "Alpha").Controls.Cast(Of Control).Last
        ' Pressing the label selects it, shown by the red background. The drag is measured from
        ' the press point 20,10.
        Mouse(lb, "OnMouseDown", MouseButtons.Left, 20, 10)
        Assert.Equal(Color.Red, lb.BackColor)
        Mouse(lb, "OnMouseMove", MouseButtons.Left, 25, 14)
        Mouse(lb, "OnMouseMove", MouseButtons.Left, 25, 14)
        ' The pointer moved by 5,4, so the label at 10,10 ends at 15,14. Both the definition and
        ' the control location change.
        Mouse(lb, "OnMouseUp", MouseButtons.Left, 25, 14)
        Dim cd = Def("Alpha").Controls.Last
        Assert.Equal({15, 14}, {cd.x, cd.y})
        Assert.Equal(New Point(15, 14), lb.Location)
    End Sub

    <Fact>
    Public Sub E10_PropertyGridEditsTheControlDefinitionAndTheSurfaceRedraws()
        Dim alpha = NewFD("Alpha")
        alpha.Controls.Add(Lbl(3, 10, 10))
        Dim d = OpenDesigner(alpha)
        Dim lb = Builder(d, "Alpha").Controls.Cast(Of Control).Last
        AnswerMenu(lb, "&View properties")
        Mouse(lb, "OnMouseDown", MouseButtons.Right, 20, 10)
        Dim grid = Find(Of PropertyGrid)(OpenForm("frmPropertyGrid"), "PropertyGrid1")
        Assert.Same(Def("Alpha").Controls.Last, grid.SelectedObject)
        ' x is set through the property descriptor, as the grid would set it, rather than assigned
        ' directly. The label on the surface moves to Left 77.
        ComponentModel.TypeDescriptor.GetProperties(grid.SelectedObject)("x").SetValue(grid.SelectedObject, 77)
        Assert.Equal(77, lb.Left)
    End Sub
End Class
