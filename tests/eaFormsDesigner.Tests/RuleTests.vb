Imports System.IO
Imports eaFormslibrary
Imports eaFormsDesigner
Imports Xunit

''' <summary>The rules, branches and error paths the designer's jobs rest on.</summary>
Public Class RuleTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit disposes the class after each test, so CloseAll runs after every test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    ''' <summary>
    ''' NewFD already holds two controls, so the labels with IDs 3 and 4 sit at index 2 and 3 both
    ''' on the panel and in the definition. Label 4 is at x 50.
    ''' </summary>
    Private Shared Function TwoLabels() As Control()
        Dim alpha = NewFD("Alpha")
        alpha.Controls.AddRange({Lbl(3, 10, 10), Lbl(4, 50, 60)})
        Dim p = Builder(OpenDesigner(alpha), "Alpha")
        Return {p.Controls(2), p.Controls(3)}
    End Function

    ''' <summary>
    ''' A press and release at the same point is a click with no drag.
    ''' </summary>
    Private Shared Sub LeftClick(pControl As Control)
        Mouse(pControl, "OnMouseDown", MouseButtons.Left, 20, 10)
        Mouse(pControl, "OnMouseUp", MouseButtons.Left, 20, 10)
    End Sub

    <Fact>
    Public Sub CtrlClickAddsToSelection_AlignActsOnLastSelected_UndoRestoresScreenOnly()
        Dim lb = TwoLabels()
        LeftClick(lb(1))
        ' Holding Ctrl while clicking the second label adds it to the selection. Both labels show
        ' red.
        Ctrl(lb(0).FindForm, True)
        LeftClick(lb(0))
        Ctrl(lb(0).FindForm, False)
        Assert.Equal({Color.Red, Color.Red}, lb.Select(Function(c) c.BackColor))
        AnswerMenu(lb(0), "&Align controls...", "&Align Left")
        ' Align Left lines up on the last selected label, lb(0) at x 10. lb(1) moves from 50 to 10
        ' on screen and in definition control 3.
        Mouse(lb(0), "OnMouseDown", MouseButtons.Right, 20, 10)
        Assert.Equal({10, 10}, {lb(1).Left, Def("Alpha").Controls(3).x})
        ' Shift+U undoes the move on screen only. lb(1) goes back to 50, but the definition keeps
        ' x 10.
        Raise(lb(0), "OnKeyDown", New KeyEventArgs(Keys.Shift Or Keys.U))
        Assert.Equal({50, 10}, {lb(1).Left, Def("Alpha").Controls(3).x})
    End Sub

    <Fact>
    Public Sub PlainClickSelectsAlone_CtrlClickOnSelectedDeselects()
        Dim lb = TwoLabels()
        LeftClick(lb(0))
        ' A plain click on another label selects it alone and clears the first.
        LeftClick(lb(1))
        Assert.NotEqual(Color.Red, lb(0).BackColor)
        Ctrl(lb(0).FindForm, True)
        ' A Ctrl+click on an already selected label deselects it, both in colour and in the Tag's
        ' isSelected flag.
        LeftClick(lb(1))
        Ctrl(lb(0).FindForm, False)
        Assert.NotEqual(Color.Red, lb(1).BackColor)
        Assert.False(lb(1).Tag.isSelected)
    End Sub

    <Fact>
    Public Sub DragFromRightEdgeResizes_KeyNudgesChangeTheScreenOnly()
        Dim lb = TwoLabels()(0)
        ' The press at x 58 lands on the label's right edge. The drag of +10 changes the width to
        ' 70 while x stays at 10.
        Mouse(lb, "OnMouseDown", MouseButtons.Left, 58, 10)
        Mouse(lb, "OnMouseMove", MouseButtons.Left, 68, 10)
        Mouse(lb, "OnMouseUp", MouseButtons.Left, 68, 10)
        Dim cd = Def("Alpha").Controls(2)
        Assert.Equal({10, 70}, {cd.x, cd.width})
        ' Shift+Right moves the label one pixel, Left 10 becomes 11. Ctrl+Left narrows it one
        ' pixel, Width 70 becomes 69. The definition still holds 10 and 70.
        Raise(lb, "OnKeyDown", New KeyEventArgs(Keys.Shift Or Keys.Right))
        Raise(lb, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.Left))
        Assert.Equal({11, 69}, {lb.Left, lb.Width})
        Assert.Equal({10, 70}, {cd.x, cd.width})
    End Sub

    <Fact>
    Public Sub DefinitionEditorCopiesDeletesAndMovesSelectedControls()
        Dim alpha = NewFD("Alpha")
        alpha.Controls.Add(Lbl(3, 10, 10))
        Dim beta = NewFD("Beta")
        ' Beta is given ControlID 5 twice.
        beta.Controls.AddRange({Lbl(5, 10, 10), Lbl(6, 10, 40), Lbl(5, 10, 70)})
        Dim d = OpenDesigner(alpha, beta)
        SelectRow(d, "Alpha")
        Answer("afrmFormDefinition", Sub(f)
                                         Dim lv = Find(Of ListView)(f, "lvControls")
                                         ' Item 2 in Alpha's list is lb3. It is copied into Beta,
                                         ' then moved up one place so it sits at row 1.
                                         lv.Items(2).Selected = True
                                         Answer("frmTargetForm", Sub(t)
                                                                     t.Controls.OfType(Of ListBox).First.SelectedItem = "Beta"
                                                                     ButtonText(t, "Copy").PerformClick()
                                                                 End Sub)
                                         Click(f, "btCopyControls")
                                         Click(f, "btlvUp")
                                         ' Selection moves from lb3 to row 0, so the delete
                                         ' removes the first default control and leaves lb3 and
                                         ' btCancel.
                                         lv.Items(1).Selected = False
                                         lv.Items(0).Selected = True
                                         Click(f, "btDeleteControls")
                                         Click(f, "btClose")
                                     End Sub)
        ListMenu(d, "&Edit Form Definition")
        Dim copied = Def("Beta").Controls.Last
        ' The copy is a separate object named lb3 with ControlID 6. Its FormID is Beta's
        ' sessionID.
        Assert.Equal({"lb3", "6", Def("Beta").sessionID.ToString}, {copied.name, copied.ControlID.ToString, copied.FormID.ToString})
        Assert.NotSame(copied, Def("Alpha").Controls.Find(Function(c) c.name = "lb3"))
        Assert.Equal({"lb3", "btCancel"}, Def("Alpha").Controls.Select(Function(c) c.name))
        ' The designer list selection is cleared so that Edit opens Beta and not Alpha as well.
        List(d).SelectedItems.Clear()
        SelectRow(d, "Beta")
        Answer("afrmFormDefinition", Sub(f)
                                         Dim lv = Find(Of ListView)(f, "lvControls")
                                         lv.Items(2).Selected = True
                                         lv.Items(3).Selected = True
                                         ' Two rows are selected, yet the expected result keeps
                                         ' only the two default controls and the copied lb3. Both
                                         ' ControlID 5 entries and the ControlID 6 entry are gone.
                                         Click(f, "btDeleteControls")
                                         Click(f, "btClose")
                                     End Sub)
        ListMenu(d, "&Edit Form Definition")
        Assert.Equal({"btSave", "btCancel", "lb3"}, Def("Beta").Controls.Select(Function(c) c.name))
    End Sub

    <Fact>
    Public Sub PreloadScriptIsKeptOnCancelAndWrittenOnSave()
        Dim alpha = NewFD("Alpha")
        alpha.PreLoadScript = "old"
        Dim d = OpenDesigner(alpha)
        SelectRow(d, "Alpha")
        Dim seen As String = Nothing, afterCancel As String = Nothing
        Answer("afrmFormDefinition", Sub(f)
                                         ' Both script dialogs open from inside the definition
                                         ' editor, so their answers are set up in the editor's
                                         ' handler.
                                         Answer("frmScript", Sub(s)
                                                                 seen = Find(Of TextBox)(s, "tbScript").Text
                                                                 Find(Of TextBox)(s, "tbScript").Text = "ignored"
                                                                 Click(s, "btCancel")
                                                             End Sub)
                                         Click(f, "btPreLoadScript")
                                         ' Cancel leaves the stored script at "old", even though
                                         ' the dialog's text was changed.
                                         afterCancel = Def("Alpha").PreLoadScript
                                         Answer("frmScript", Sub(s)
                                                                 Find(Of TextBox)(s, "tbScript").Text = "new"
                                                                 Click(s, "btSave")
                                                             End Sub)
                                         Click(f, "btPreLoadScript")
                                         Click(f, "btClose")
                                     End Sub)
        ListMenu(d, "&Edit Form Definition")
        Assert.Equal({"old", "old", "new"}, {seen, afterCancel, Def("Alpha").PreLoadScript})
    End Sub

    <Fact>
    Public Sub NewElementFormRejectsThePlaceholderName_AndCancelAddsNothing()
        Dim d = OpenDesigner(NewFD("Alpha"))
        Dim stayed = False
        Answer("frmNewElementInformation", Sub(f)
                                               AnswerMsg("OK")
                                               ' Saving with the name left as given is refused with
                                               ' a message. The form stays visible, and its Cancel
                                               ' adds no definition.
                                               Click(f, "btSave")
                                               stayed = f.Visible
                                               Click(f, "btCancel")
                                           End Sub)
        Click(d, "btNewElementForm")
        Assert.True(stayed)
        Assert.Equal("Please enter a name for your form", Said.Last)
        Assert.Single(EFCP.FBFS.FDs)
    End Sub

    <Fact>
    Public Sub NewConnectorFormIsANewDefinitionListedAsConnector_AndItsBuilderOffersNoElementOnlyControls()
        Dim d = OpenDesigner(NewFD("Alpha"))
        Answer("frmNewConnectorInformation", Sub(f)
                                                 Find(Of TextBox)(f, "tbName").Text = "Link"
                                                 Find(Of RichTextBox)(f, "rtbNotes").Text = "A form"
                                                 Find(Of ComboBox)(f, "cbElementType").SelectedItem = "Dependency"
                                                 Click(f, "btSave")
                                             End Sub)
        ' Alpha is selected before the connector form is created, so the test can check that
        ' Alpha's own type is left as it was.
        SelectRow(d, "Alpha")
        Click(d, "btNewConnectorForm")
        Assert.Equal(VelriNex.xeaObject.xeaObjectType.eaFormElement, Def("Alpha").EAFormType)
        ' The new connector definition is listed as row 1 with kind Connector.
        Assert.Equal({"Connector", "Dependency"}, {List(d).Items(1).SubItems(1).Text, Def("Link").FormEAItemType})
        Dim p = Find(Of Panel)(OpenForm("FB_Form"), "FB_Panel")
        AnswerMenu(p, "&Redraw Form")
        ' The right-click builds the builder's context menu. Its Add Control sub-menu is then read
        ' without choosing a control.
        Mouse(p, "OnMouseDown", MouseButtons.Right, 30, 40)
        Dim offered = MenuItem(p.ContextMenu, "&Add Control...").MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text)
        Assert.Contains("&Label", offered)
        ' A connector builder offers Label but not Related Element.
        Assert.DoesNotContain("&Related Element", offered)
    End Sub

    <Fact>
    Public Sub DeleteAsksOnlyWhenWarnBeforeDeleteIsOn()
        Dim d = OpenDesigner(NewFD("Alpha"), NewFD("Beta"))
        SelectRow(d, "Alpha")
        ' Answering No keeps Alpha. The count of messages is taken to show the second delete asks
        ' nothing.
        AnswerMsg("No")
        ListMenu(d, "&Delete Form Definition")
        Assert.NotNull(Def("Alpha"))
        Dim n = Said.Count
        ' WarnBeforeDelete is shared across tests, so Finally resets it even if the delete throws.
        FormDesigner.WarnBeforeDelete = False
        Try
            ListMenu(d, "&Delete Form Definition")
        Finally
            FormDesigner.WarnBeforeDelete = True
        End Try
        Assert.Null(Def("Alpha"))
        Assert.Equal(n, Said.Count)
    End Sub

    <Fact>
    Public Sub PreviewOfAConnectorFormIsRefused()
        Dim d = OpenDesigner(NewFD("Link", pType:="Association", pConnector:=True))
        Dim raised = False
        ' The handler only records whether the event was raised at all.
        Dim h As FormDesigner.ViewExampleFormEventHandler = Sub(fd) raised = True
        AddHandler FormDesigner.ViewExampleForm, h
        SelectRow(d, "Link")
        AnswerMsg("OK")
        ' A connector definition is refused with a message, and ViewExampleForm is never raised.
        Click(d, "btViewForm")
        RemoveHandler FormDesigner.ViewExampleForm, h
        Assert.False(raised)
        Assert.Equal("Only able to preview element forms", Said.Last)
    End Sub

    <Fact>
    Public Sub FailedSaveAndFailedExportAreReported()
        Dim d = OpenDesigner(NewFD("Alpha", True))
        ' The existing designer file is used as a directory, so writing to the path beneath it
        ' fails.
        Dim blocked = Path.Combine(EFCP.DesignerFSFilename, "x.xml")
        EFCP.DesignerFSFilename = blocked
        EFCP.RTFSFilename = blocked
        AnswerMsg("OK")
        AnswerMsg("OK")
        ' Export reports two failures in order: first the designer-file save, then the export
        ' itself.
        Click(d, "btExport")
        Assert.Equal({"Unable to save all Form Definitions", "Failed to complete export of Form Definitions"}, Said.Skip(Said.Count - 2))
    End Sub

    <Fact>
    Public Sub BuilderKeepsTheDefinitionSizeAcrossOpenAndClose()
        Dim d = OpenDesigner(NewFD("Alpha"))
        ' Closing the builder twice, each time through a fresh Builder call, must leave the
        ' definition at 400 by 300.
        For i = 1 To 2
            Builder(d, "Alpha").FindForm.Close()
            Pump()
        Next
        Assert.Equal({400, 300}, {Def("Alpha").width, Def("Alpha").Height})
    End Sub
End Class
