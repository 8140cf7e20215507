Imports System.IO
Imports EA
Imports eaFormslibrary
Imports eaFormsCE.FGController
Imports Xunit

''' <summary>The rules the jobs rest on: licence, menus, selection, interception switches, the configuration file's date, the controller.</summary>
Public Class RuleTests

    ''' <summary>
    ''' With the licence refused, EA_Connect answers an empty string, and neither S.AcceptLicence
    ''' nor EFCP.RTFS is set afterwards.
    ''' </summary>
    <Fact>
    Public Sub RefusedLicenceLeavesTheAddInWithoutModeOrStore()
        ' An empty S.ConfigurationFile and S.FirstRun off keep the connect path to the licence
        ' question alone. Clearing EFCP.RTFS first lets the final Assert.Null show that no store
        ' was created.
        S.AcceptLicence = False : S.FirstRun = False : S.ConfigurationFile = ""
        EFCP.RTFS = Nothing
        ' Every dialog raised inside this block is answered No, which refuses the licence.
        Using d As New Dialogs(AddressOf No)
            Assert.Equal("", AddIn.EA_Connect(Repo))
            Assert.True(d.Has("Do you want to continue?"))
        End Using
        Assert.False(S.AcceptLicence)
        Assert.Null(EFCP.RTFS)
    End Sub

    <Fact>
    Public Sub MenuListsDependOnLocationAndMode()
        S.RunTimeMode = False
        ' The full list is the main menu in design mode. It is compared as an ordered array, so
        ' reordering the items also fails this test.
        Dim main As String() = AddIn.EA_GetMenuItems(Repo, "MainMenu", "-&eaForms")
        Assert.Equal({"Edit Element Properties", "Edit Connector Properties", "Edit element properties in tab", "Edit connector properties in tab",
                      "List Form Definitions", "Settings", "Open Form Designer", "Tracing On", "_________________", "View licence agreement", "Help", "About eaForms"}, main)
        ' In run-time mode the only change is that "Open Form Designer" drops out. The rest keep
        ' their order.
        S.RunTimeMode = True
        Assert.Equal(main.Where(Function(i) i <> "Open Form Designer"), CType(AddIn.EA_GetMenuItems(Repo, "MainMenu", "-&eaForms"), String()))
        S.RunTimeMode = False
        ' The Diagram location drops the designer item even in design mode, so location matters as
        ' well as mode.
        Assert.Equal(main.Where(Function(i) i <> "Open Form Designer"), CType(AddIn.EA_GetMenuItems(Repo, "Diagram", "-&eaForms"), String()))
        ' With an empty menu name the tree view gets just the top-level entry, a single lower-case
        ' string rather than an array. Its sub-menu is the short four-item list checked next.
        Assert.Equal("-&eaforms", AddIn.EA_GetMenuItems(Repo, "TreeView", ""))
        Assert.Equal({"Edit Element Properties", "Edit element properties in tab", "Help", "About eaForms"}, CType(AddIn.EA_GetMenuItems(Repo, "TreeView", "-&eaforms"), String()))
        ' A menu name the add-in does not own gets Nothing, so the host shows no items for it.
        Assert.Null(AddIn.EA_GetMenuItems(Repo, "MainMenu", "Other"))
    End Sub

    <Fact>
    Public Sub MenuStateFollowsTheSelection()
        ' With nothing selected, element editing is greyed but Settings stays usable.
        AddIn.EA_OnContextItemChanged(Repo, "", ObjectType.otNone)
        Assert.False(Menu("MainMenu", "Edit Element Properties"))
        Assert.True(Menu("MainMenu", "Settings"))
        ' A selected connector enables only the connector entries. The element tab entry is greyed
        ' on the diagram menu.
        AddIn.EA_OnContextItemChanged(Repo, Link.ConnectorGUID, ObjectType.otConnector)
        Assert.True(Menu("Diagram", "Edit connector properties in tab"))
        Assert.False(Menu("Diagram", "Edit element properties in tab"))
        ' In the tree view a selected element enables element editing. Settings is disabled there,
        ' even though the main menu enables it with nothing selected.
        AddIn.EA_OnContextItemChanged(Repo, Order.ElementGUID, ObjectType.otElement)
        Assert.True(Menu("TreeView", "Edit Element Properties"))
        Assert.False(Menu("TreeView", "Settings"))
    End Sub

    <Fact>
    Public Sub OpeningADiagramOrTabForgetsTheSelectedItems()
        ' Update gives the diagram the DiagramID that the open, tab and close events below are
        ' keyed on.
        Dim diagram As Diagram = Pkg.Diagrams.AddNew("Orders", "Logical")
        diagram.Update()
        AddIn.EA_OnContextItemChanged(Repo, Order.ElementGUID, ObjectType.otElement)
        AddIn.EA_OnContextItemChanged(Repo, Link.ConnectorGUID, ObjectType.otConnector)
        ' Opening a diagram clears the remembered element but keeps the connector. Only the later
        ' tab change clears EFCP.lastConnector, and closing clears EFCP.lastDiagram.
        AddIn.EA_OnPostOpenDiagram(Repo, diagram.DiagramID)
        Assert.Null(EFCP.lastElement)
        Assert.NotNull(EFCP.lastConnector)
        AddIn.EA_OnTabChanged(Repo, "Orders", diagram.DiagramID)
        Assert.Null(EFCP.lastConnector)
        AddIn.EA_OnPostCloseDiagram(Repo, diagram.DiagramID)
        Assert.Null(EFCP.lastDiagram)
    End Sub

    <Fact>
    Public Sub DoubleClickInterceptionFollowsItsSwitches()
        ' Connecting with a Class form gives Order a definition, so the double-click outcomes here
        ' depend only on the switches.
        ConnectWithClassForm()
        Dim composite As Element = Pkg.Elements.AddNew("Parts", "Class")
        ' The composite flag can be set only through the StandInElement type, hence the cast.
        CType(composite, StandInElement).IsComposite = True
        composite.Update()
        Using d As New Dialogs(AddressOf No)
            ' Asked once; a No keeps it off and is not asked again.
            S.InterceptElements = False : S.FirstTimeElement = True
            ' With S.FirstTimeElement set, the first double-click asks whether to intercept. The
            ' second call must raise no dialog, which the single recorded text proves. Both calls
            ' return False, so the host handles the click.
            Assert.False(AddIn.EA_OnContextItemDoubleClicked(Repo, Order.ElementGUID, ObjectType.otElement))
            Assert.False(AddIn.EA_OnContextItemDoubleClicked(Repo, Order.ElementGUID, ObjectType.otElement))
            Assert.Single(d.Texts)
            Assert.False(S.InterceptElements)
            ' A composite is left to the host unless composites are intercepted.
            S.InterceptElements = True : S.InterceptComposites = False
            ' The composite is refused while S.InterceptComposites is off, even with element
            ' interception on. No further dialog is added.
            Assert.False(AddIn.EA_OnContextItemDoubleClicked(Repo, composite.ElementGUID, ObjectType.otElement))
            Assert.Single(d.Texts)
        End Using
        ' A connector opens in a tab when tabs are the default presentation.
        CloseTabs()
        ' S.EnableGeneric is on so the connector gets a form without its own definition.
        ' S.TabAsDefaultPresentation sends it to a tab rather than a window.
        S.InterceptConnectors = True : S.TabAsDefaultPresentation = True : S.EnableGeneric = True
        Assert.True(AddIn.EA_OnContextItemDoubleClicked(Repo, Link.ConnectorGUID, ObjectType.otConnector))
        ' Exactly one tab is opened, and its key starts with "places_".
        Assert.StartsWith("places_", Repo.Tabs.Keys.Single())
        CloseTabs()
        ' Tabs are closed and the tab default is reset here because S's values carry over into
        ' later tests.
        S.TabAsDefaultPresentation = False
    End Sub

    <Fact>
    Public Sub NewItemInterceptionFollowsItsSwitches()
        ConnectWithClassForm()
        Dim invoice As Element = Pkg.Elements.AddNew("Invoice2", "Class")
        invoice.Update()
        ' The connector joins Customer to the new element, so EA_OnPostNewConnector below gets a
        ' real ConnectorID.
        Dim c As Connector = Customer.Connectors.AddNew("pays", "Association")
        c.SupplierID = invoice.ElementID
        c.Update()
        Using d As New Dialogs(AddressOf No)
            S.InterceptElements = False
            Repo.SuppressEADialogs = False
            ' With element interception off, a new element is left to the host.
            ' Repo.SuppressEADialogs stays False, so the host's own dialog still appears.
            Assert.False(AddIn.EA_OnPostNewElement(Repo, New StandInEventProperties("ElementID", invoice.ElementID)))
            Assert.False(Repo.SuppressEADialogs)
            S.InterceptElements = True
            ' A new package is accepted and remembered in EFCP.lastPackage without asking
            ' anything, as the empty dialog list shows.
            Assert.True(AddIn.EA_OnPostNewPackage(Repo, New StandInEventProperties("PackageID", Pkg.PackageID)))
            Assert.Equal(Pkg.PackageID, EFCP.lastPackage.PackageID)
            Assert.Empty(d.Texts)
            S.InterceptConnectors = False : S.FirstTimeConnector = True
            ' The first new connector with interception off asks "Enabled eaForms?". The No answer
            ' clears S.FirstTimeConnector and returns False, and host dialogs stay unsuppressed.
            Assert.False(AddIn.EA_OnPostNewConnector(Repo, New StandInEventProperties("ConnectorID", c.ConnectorID)))
            Assert.True(d.Has("Enabled eaForms?"))
            Assert.False(S.FirstTimeConnector)
            Assert.False(Repo.SuppressEADialogs)
        End Using
    End Sub

    <Fact>
    Public Sub ConfigurationFileIsAppliedOnlyWhenNotOlderThanTheLastOneApplied()
        ' Both connects below read the same temp file, rewritten in between with a different DATE
        ' line.
        Dim cfg = Path.Combine(Path.GetTempPath(), "eaFormsCE.Tests.config.txt")
        S.AcceptLicence = False : S.FirstRun = False : S.ConfigurationFile = cfg : S.LastConfigurationFileDate = 2000010100UI
        S.InterceptComposites = False
        ' 1999123123 is older than the stored 2000010100, so the file is skipped.
        ' InterceptComposites and the stored date stay unchanged.
        File.WriteAllLines(cfg, {"DATE{1999123123}", "US{composite:true}"})
        Connect()
        Assert.False(S.InterceptComposites)
        Assert.Equal(2000010100UI, S.LastConfigurationFileDate)
        ' An equal date counts as not older. The file is applied, and the stored date becomes the
        ' current hour rather than the file's date.
        File.WriteAllLines(cfg, {"DATE{2000010100}", "US{composite:true}"})
        Connect()
        ' The path is cleared so later connects in other tests do not read this file.
        S.ConfigurationFile = ""
        Assert.True(S.InterceptComposites)
        Assert.Equal(CUInt(Date.Now.ToString("yyyyMMddHH")), S.LastConfigurationFileDate)
        S.InterceptComposites = False
    End Sub

    <Fact>
    Public Sub MissingRunTimeFileIsReportedAndForgotten()
        ConnectWithClassForm()
        S.Autoload = True
        ' With S.Autoload on, EA_FileOpen tries this path. The file name is chosen so that it does
        ' not exist.
        EFCP.RTFSFilename = Path.Combine(Path.GetTempPath(), "no-such-eaForms-file.xml")
        Using d As New Dialogs(AddressOf CloseIt)
            AddIn.EA_FileOpen(Repo)
            Assert.True(d.Has("Failed to load run time form definitions from file"))
        End Using
        ' After the failure is shown, the file name is reset to empty.
        Assert.Equal("", EFCP.RTFSFilename)
    End Sub

    <Fact>
    Public Sub WithoutGenericFormsAnItemWithoutDefinitionIsNotShown()
        ConnectWithClassForm()
        S.EnableGeneric = False
        ' A Requirement has no definition, since ConnectWithClassForm only gives Class a form, and
        ' generic forms are off.
        Dim login As Element = Pkg.Elements.AddNew("Audit", "Requirement")
        login.Update()
        Using d As New Dialogs(AddressOf CloseIt)
            ' HandleRequest refuses it both with False and with True as the second argument. No
            ' dialog of any kind is shown, not even an error.
            Assert.False(New FG_Controller().HandleRequest(New VelriNex.xeaObject.xeaElement(login), False, Nothing))
            Assert.False(New FG_Controller().HandleRequest(New VelriNex.xeaObject.xeaElement(login), True, Nothing))
            Assert.Empty(d.Seen)
        End Using
        S.EnableGeneric = True
    End Sub

    <Fact>
    Public Sub ProgramsDialogEditsTheChosenRowAndCancelKeepsADeletedEntry()
        ConnectWithClassForm()
        Dim g = eaFormsCE.eaFormsDialogs.configuredProgramsDictionary.g
        ' Two entries give the list two rows. Row 1 is ".t", the one edited below.
        g.Clear() : g(".txt") = "a.exe" : g(".t") = "b.exe"
        Dim rows As New List(Of String)
        ' OnMouseDown is protected, so the right-click is raised through reflection on Control.
        ' This makes the ListView show its context menu.
        Dim rightClick = Sub(lv As ListView) GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lv, {New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
        Click(Nothing, "MainMenu", "Settings",
              Sub(f)
                  Select Case f.Name
                      Case "frmConfigurePrograms"
                          ' The work is queued with BeginInvoke so it runs once the modal form is
                          ' up and pumping messages.
                          f.BeginInvoke(New Action(Sub()
                                                       Dim lv = Find(Of ListView)(f, "lvConfiguredPrograms")
                                                       lv.Items(1).Selected = True
                                                       rightClick(lv)
                                                       ' Menu item 0 on the selected row 1 opens
                                                       ' frmModifyProgramEntry. That form sets c.exe and
                                                       ' saves before the rows are read.
                                                       lv.ContextMenu.MenuItems(0).PerformClick()
                                                       rows.AddRange(lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "=" & i.SubItems(1).Text))
                                                       lv.Items(1).Selected = False
                                                       lv.Items(0).Selected = True
                                                       rightClick(lv)
                                                       lv.ContextMenu.MenuItems(1).PerformClick()
                                                       Find(Of Button)(f, "btCancelConfigurePrograms").PerformClick()
                                                   End Sub))
                      Case "frmModifyProgramEntry"
                          Find(Of TextBox)(f, "tbProgramName").Text = "c.exe"
                          Press(f, "btSave")
                      ' Any other form is the Settings window, which opens the programs dialog and
                      ' is cancelled once that dialog returns.
                      Case Else
                          f.BeginInvoke(New Action(Sub()
                                                       Find(Of Button)(f, "btConfigurePrograms").PerformClick()
                                                       Find(Of Button)(f, "btCancel").PerformClick()
                                                   End Sub))
                  End Select
              End Sub)
        Assert.Equal({".txt=a.exe", ".t=c.exe"}, rows)
        Assert.Equal("a.exe", g(".txt"))
    End Sub

End Class
