Imports System.IO
Imports System.Reflection
Imports EA
Imports eaFormslibrary
Imports eaFormslibrary.FormStore
Imports PririLia
Imports Xunit

''' <summary>One test a job (A1–A6, B1–B6, D1–D7), through the add-in's entry points as the host calls them.</summary>
Public Class JobTests

    ''' <summary>
    ''' Each call makes a new folder with a GUID name under the system temp path, so tests never
    ''' share files. The folders are left in place.
    ''' </summary>
    Private Shared Function TempDir() As String
        Dim d = Path.Combine(Path.GetTempPath(), "eaFormsCE.Tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>
    ''' Writes a run-time store holding only the Class form to a uniquely named XML file in dir and
    ''' returns its path. Tests use the file as a source of definitions to load.
    ''' </summary>
    Friend Shared Function SaveClassForm(dir As String) As String
        Dim store As New FS_FormStore(eaFormsOperatingModes.Modes.RunTime)
        store.AddNewFD(ClassForm())
        Dim file = Path.Combine(dir, "rt" & Guid.NewGuid().ToString("N") & ".xml")
        store.SaveFormStore(file, "", False, False)
        Return file
    End Function

    <Fact>
    Public Sub A1_ConnectAsksForTheLicenceOnceSetsTheModeAndCreatesTheStore()
        ' Settings live in the shared MySettings.Default, so each test first sets the values it
        ' depends on. RunTimeMode is on here so the resulting operating mode can be checked.
        S.AcceptLicence = False : S.FirstRun = False : S.ConfigurationFile = "" : S.RunTimeMode = True
        ' Clearing RTFS shows that Connect creates the run-time store itself.
        EFCP.RTFS = Nothing
        ' The first Connect shows the licence prompt, and Connect answers it Yes. Because the
        ' acceptance is kept in S, the second Connect opens no dialog at all.
        Assert.True(Connect().Has("Do you want to continue?"))
        Assert.True(S.AcceptLicence)
        Assert.NotNull(EFCP.RTFS)
        Assert.Same(Repo, EFCP.eaf_Repository)
        Assert.Equal(eaFormsOperatingModes.Modes.RunTime, eaFormsCE.eaForms.OperatingMode)
        Assert.Empty(Connect().Texts)
        S.RunTimeMode = False
    End Sub

    <Fact>
    Public Sub A2_FirstRunChecksTheSystemAndSetsTheDefaults()
        ' The first run starts with Autoload off and a red control colour, so the defaults it sets
        ' (Autoload on, Wheat) show up as changes.
        S.AcceptLicence = False : S.FirstRun = True : S.ConfigurationFile = "" : S.Autoload = False
        EFCP.ControlBackColor = Color.Red
        Connect()
        Assert.False(S.FirstRun)
        Assert.True(S.Autoload)
        ' The colours are compared as ARGB values because Color equality also compares the
        ' colour's name.
        Assert.Equal(Color.Wheat.ToArgb(), EFCP.ControlBackColor.ToArgb())
        ' TraceLines takes the first open xeaLogger window, so the first-run check result has to
        ' be in its trace list.
        Assert.Contains(TraceLines(), Function(l) l.Contains("First Run Check PASSED"))
        xeaLogger.TracingOn = False
    End Sub

    <Fact>
    Public Sub A3_ConfigurationFileCopiesTheDefinitionsAndAppliesTheUserSettings()
        Dim dir = TempDir()
        Dim fdFile = SaveClassForm(dir)
        Dim cfg = Path.Combine(dir, "config.txt")
        ' The configuration file holds KEY{value} lines: a DATE, a form definition file to copy,
        ' and two user settings. The asserts below show that tab:true sets
        ' TabAsDefaultPresentation and generic:false clears EnableGeneric.
        File.WriteAllLines(cfg, {"DATE{2000010100}", "FD{" & fdFile & "}", "US{tab:true}", "US{generic:false}"})
        ' LastConfigurationFileDate starts at 0. After the file is applied, it holds the current
        ' hour as a yyyyMMddHH number.
        S.AcceptLicence = False : S.FirstRun = False : S.ConfigurationFile = cfg : S.LastConfigurationFileDate = 0
        S.TabAsDefaultPresentation = False : S.EnableGeneric = True
        Connect()
        ' Cleared at once so that later Connect calls, here and in other tests, do not apply this
        ' file again.
        S.ConfigurationFile = ""
        Assert.True(S.TabAsDefaultPresentation)
        Assert.False(S.EnableGeneric)
        ' The definition file is copied, under its own name, to DorviBex\eaForms in the user's
        ' application data folder. RTFSFilename then names the copy, with separators normalised
        ' before comparing.
        Dim copy = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DorviBex", "eaForms", Path.GetFileName(fdFile))
        Assert.Equal(copy, EFCP.RTFSFilename.Replace("\"c, Path.DirectorySeparatorChar))
        Assert.True(File.Exists(copy))
        Assert.Equal(CUInt(Date.Now.ToString("yyyyMMddHH")), S.LastConfigurationFileDate)
        ' A download that fails leaves the files already installed in place.
        Dim mdg = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Sparx Systems", "EA", "MDGTechnologies", "eaFormsTest.xml")
        ' An MDG file is created in advance so there is an installed file for the failing download
        ' to leave alone.
        Directory.CreateDirectory(Path.GetDirectoryName(mdg)) : File.WriteAllText(mdg, "<MDG/>")
        ' Both entries point at port 1 on localhost, where the downloads are expected to fail.
        File.WriteAllLines(cfg, {"DATE{2000010100}", "FD{http://localhost:1/" & Path.GetFileName(fdFile) & "}", "MDG{http://localhost:1/eaFormsTest.xml}"})
        S.ConfigurationFile = cfg : S.LastConfigurationFileDate = 0
        Connect()
        S.ConfigurationFile = ""
        Assert.True(File.Exists(copy))
        Assert.True(File.Exists(mdg))
        File.Delete(copy) : File.Delete(mdg)
        S.TabAsDefaultPresentation = False : S.EnableGeneric = True
    End Sub

    <Fact>
    Public Sub A4_ModelOpenLoadsTheRunTimeDefinitionsAndCloseEmptiesTheStore()
        ' The store starts with only the Class form and is then emptied. RTFSFilename points at a
        ' saved file, so any definition present after FileOpen came from loading that file.
        ConnectWithClassForm()
        EFCP.RTFS.clear()
        EFCP.RTFSFilename = SaveClassForm(TempDir())
        S.Autoload = True
        ' With Autoload on, opening the model loads exactly one definition, and it stays active.
        ' Closing the model empties the store again.
        AddIn.EA_FileOpen(Repo)
        Assert.Equal("Class form", EFCP.RTFS.FDs.Single().Name)
        Assert.True(EFCP.RTFS.FDs.Single().isActive)
        AddIn.EA_FileClose(Repo)
        Assert.Empty(EFCP.RTFS.FDs)
    End Sub

    <Fact>
    Public Sub A5_SelectionIsTrackedAndTheMenuOffersEditingForIt()
        ConnectWithClassForm()
        S.RunTimeMode = False
        ' The selected element is found from its GUID and object type and becomes
        ' EFCP.lastElement.
        AddIn.EA_OnContextItemChanged(Repo, Order.ElementGUID, ObjectType.otElement)
        Assert.Equal(Order.ElementID, EFCP.lastElement.ElementID)
        ' With an empty parent, the root entry comes back as a single string. Asking for its
        ' children returns an array of strings.
        Assert.Equal("-&eaForms", AddIn.EA_GetMenuItems(Repo, "MainMenu", ""))
        Dim items As String() = AddIn.EA_GetMenuItems(Repo, "MainMenu", "-&eaForms")
        Assert.Contains("Edit Element Properties", items)
        ' Menu reads the enabled flag set by EA_GetMenuState. With an element selected, element
        ' editing is enabled and connector editing is not.
        Assert.True(Menu("MainMenu", "Edit Element Properties"))
        Assert.False(Menu("MainMenu", "Edit Connector Properties"))
        ' The check mark on Tracing On follows xeaLogger.TracingOn.
        xeaLogger.TracingOn = True
        Dim isChecked As Boolean
        Menu("MainMenu", "Tracing On", isChecked)
        Assert.True(isChecked)
        xeaLogger.TracingOn = False
    End Sub

    <Fact>
    Public Sub A6_UserProvidedFormIsShownForItsTypeAndStereotype()
        ' The user puts the library beside the add-in assembly; the test takes it from its build.
        Dim bin = Path.GetDirectoryName(GetType(eaFormsCE.eaForms).Assembly.Location)
        Dim dll = Path.Combine(bin, "frmDLL.dll")
        ' The library comes from the frmDLL build three levels up, in the folder with the same
        ' configuration name as the test output's parent. For example, if bin ends in Debug\net48,
        ' the source is frmDLL\bin\Debug\net48.
        File.Copy(Path.Combine(bin, "..", "..", "..", "frmDLL", "bin", Path.GetFileName(Path.GetDirectoryName(bin)), "net48", "frmDLL.dll"), dll, True)
        Try
            ConnectWithClassForm()
        Finally
            ' The library is deleted right after connecting. The user forms still work afterwards,
            ' which shows it was picked up during Connect.
            File.Delete(dll)
        End Try
        Assert.True(S.UserProvidedFormsEnabled)
        Dim special As Element = Pkg.Elements.AddNew("Special", "Class")
        special.Stereotype = "special"
        special.Update()
        ' A Class with stereotype "special" gets the user form. The plain Class Order still gets
        ' its form definition.
        Dim d = Click(special, "MainMenu", "Edit Element Properties", AddressOf CloseIt)
        Assert.Equal("User form for Special", d.Seen.Single().Text)
        Assert.Equal("Class form", Click(Order, "MainMenu", "Edit Element Properties", AddressOf CloseIt).Seen.Single().Text)
        S.UserProvidedFormsEnabled = False
    End Sub

    <Fact>
    Public Sub B1_EditElementOpensItsGeneratedFormAsADialog()
        ConnectWithClassForm()
        Dim shown As Size, caption As Integer
        Dim d = Click(Order, "MainMenu", "Edit Element Properties", Sub(f)
                                                                      shown = f.Size
                                                                      ' The border's share is the width difference, so
                                                                      ' subtracting it from the height difference leaves
                                                                      ' the caption bar. For example, if width minus
                                                                      ' client width is 16 and height minus client height
                                                                      ' is 39, caption is 23.
                                                                      caption = f.Height - f.ClientSize.Height - (f.Width - f.ClientSize.Width)
                                                                      CloseIt(f)
                                                                  End Sub)
        Assert.IsType(Of eaFormsCE.FG_Form)(d.Seen.Single())
        Assert.Equal("Class form", d.Seen(0).Text)
        ' The definition's 400 x 300 is the window's width and the height below its caption.
        Assert.Equal(New Size(400, 300 + caption), shown)
        ' A form shown as a dialog leaves no entry in the panel dictionary once it closes.
        Assert.False(eaFormsCE.FGController.FG_Controller.CheckIfInPanelDictionary(Order.ElementID))
        ' Selecting an attribute and choosing Edit Element Properties brings up a message instead
        ' of a form.
        Assert.True(Click(Qty, "MainMenu", "Edit Element Properties", AddressOf Yes).Has("not an valid eaForms item"))
    End Sub

    <Fact>
    Public Sub B2_EditInTabOpensATabAndASecondViewIsReadOnly()
        ConnectWithClassForm()
        ' Closing leftover tabs first keeps the tab indexes from earlier tests from shifting.
        CloseTabs()
        ' Opening the same element in a tab twice gives two tabs, and only the first is editable.
        ' The second tab's name starts with "ReadOnly ".
        Click(Order, "MainMenu", "Edit element properties in tab", AddressOf CloseIt)
        Click(Order, "MainMenu", "Edit element properties in tab", AddressOf CloseIt)
        Dim names = Repo.Tabs.Keys.ToList()
        Assert.Equal(2, names.Count)
        Assert.StartsWith("Order_", names(0))
        Assert.StartsWith("ReadOnly Order_", names(1))
        ' Tabs is filled by the TabAdded handler that Host registers.
        Assert.IsType(Of eaFormsCE.FGController.FG_TabControl)(Tabs(0))
        CloseTabs()
        ' Removing the tabs also removes the element from the panel dictionary.
        Assert.False(eaFormsCE.FGController.FG_Controller.CheckIfInPanelDictionary(Order.ElementID))
    End Sub

    <Fact>
    Public Sub B3_DoubleClickAsksOnceThenShowsTheFormInsteadOfTheHosts()
        ConnectWithClassForm()
        ' On the first interception, an eafMsgBox asks whether to enable eaForms and is answered
        ' Yes. Every other dialog, including the generated form, is closed.
        S.InterceptElements = False : S.FirstTimeElement = True : S.TabAsDefaultPresentation = False
        Dim handled As Boolean
        Using d As New Dialogs(Sub(f) If TypeOf f Is VelriNex.eafMsgBox Then Yes(f) Else CloseIt(f))
            ' The return value is True here, which the host takes as the add-in having handled the
            ' double-click.
            handled = AddIn.EA_OnContextItemDoubleClicked(Repo, Order.ElementGUID, ObjectType.otElement)
            Assert.True(d.Has("Intercept packages/elements|Enable eaForms?"))
            Assert.True(d.Has("Class form"))
        End Using
        Assert.True(handled)
        ' The answer is saved: interception is now on and FirstTimeElement is off, so the question
        ' does not come up again.
        Assert.True(S.InterceptElements)
        Assert.False(S.FirstTimeElement)
    End Sub

    <Fact>
    Public Sub B4_DoubleClickedAttributeIsEditedAndSaved()
        ConnectWithClassForm()
        ' With FirstTimeAttribute off, no question appears, and the first dialog is the attribute
        ' form itself.
        S.InterceptAttributes = True : S.FirstTimeAttribute = False
        Dim handled As Boolean
        Using d As New Dialogs(Sub(f)
                                   Find(Of TextBox)(f, "tbAlias").Text = "quantity"
                                   ' Press posts the click to the dialog's own message loop, so
                                   ' the save runs while the form is still shown.
                                   Press(f, "btAddUpdate")
                               End Sub)
            handled = AddIn.EA_OnContextItemDoubleClicked(Repo, Qty.AttributeGUID, ObjectType.otAttribute)
            Assert.True(d.Has("Attribute for element: Order"))
        End Using
        Assert.True(handled)
        ' Reading the attribute again by GUID shows the alias was stored. The owning element
        ' becomes lastElement.
        Assert.Equal("quantity", Repo.GetAttributeByGuid(Qty.AttributeGUID).Alias)
        Assert.Equal(Order.ElementID, EFCP.lastElement.ElementID)
    End Sub

    <Fact>
    Public Sub B5_NewElementGetsItsFormInsteadOfTheHostsDialog()
        ConnectWithClassForm()
        S.InterceptElements = True
        Dim invoice As Element = Pkg.Elements.AddNew("Invoice", "Class")
        invoice.Update()
        ' Starting with SuppressEADialogs off lets the test see the add-in turn it on.
        Repo.SuppressEADialogs = False
        Dim result As Boolean
        Using d As New Dialogs(AddressOf CloseIt)
            ' The event properties carry the new element's ID under "ElementID".
            result = AddIn.EA_OnPostNewElement(Repo, New StandInEventProperties("ElementID", invoice.ElementID))
            Assert.True(d.Has("Class form"))
        End Using
        Assert.True(result)
        Assert.True(Repo.SuppressEADialogs)
        Assert.Equal(invoice.ElementID, EFCP.lastElement.ElementID)
    End Sub

    <Fact>
    Public Sub B6_ItemWithoutDefinitionGetsTheGenericForm()
        ConnectWithClassForm()
        ' Requirement has no definition. With EnableGeneric on, the generic form opens with the
        ' element's type and name in its title.
        S.InterceptElements = True : S.EnableGeneric = True : S.TabAsDefaultPresentation = False
        Dim login As Element = Pkg.Elements.AddNew("Login", "Requirement")
        login.Update()
        Using d As New Dialogs(AddressOf CloseIt)
            Assert.True(AddIn.EA_OnContextItemDoubleClicked(Repo, login.ElementGUID, ObjectType.otElement))
            Assert.True(d.Has("EA Element type: Requirement, Name: Login"))
        End Using
    End Sub

    <Fact>
    Public Sub E1_E6_FormDesignerOpensAndItsPreviewShowsTheSelectedElement()
        ConnectWithClassForm()
        ' The designer is opened with RunTimeMode off. D2 shows that in run-time mode its menu
        ' item is not offered.
        S.RunTimeMode = False
        EFCP.DesignerFSFilename = Path.Combine(TempDir(), "designer.xml") ' else closing asks where to save
        Click(Order, "MainMenu", "Open Form Designer", AddressOf CloseIt)
        Dim designer = Application.OpenForms.OfType(Of eaFormsDesigner.FormDesigner)().Single()
        Assert.True(designer.Visible)
        Assert.Equal(eaFormsOperatingModes.Modes.Design, eaFormsCE.eaForms.OperatingMode)
        ' The private static field behind ViewExampleForm holds the preview handler. Invoking it
        ' with a definition shows a form titled with the definition's name.
        Dim preview = CType(GetType(eaFormsDesigner.FormDesigner).GetField("ViewExampleFormEvent", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), [Delegate])
        Dim fd = ClassForm()
        fd.Name = "Preview"
        Try
            Using d As New Dialogs(AddressOf CloseIt)
                preview.DynamicInvoke(fd)
                Assert.Equal("Preview", d.Seen.Single().Text)
            End Using
        Finally
            ' The handler is removed and the designer closed even if an assert fails, so later
            ' tests start without them.
            GetType(eaFormsDesigner.FormDesigner).GetEvent("ViewExampleForm").RemoveEventHandler(Nothing, preview)
            designer.Close()
        End Try
    End Sub

    <Fact>
    Public Sub E4_WithTheWarningUntickedInSettingsTheFormManagerDeletesWithoutAsking()
        ConnectWithClassForm()
        ' The Settings dialog is used first to untick the delete warning, then confirmed with OK.
        Click(Nothing, "MainMenu", "Settings", Sub(f)
                                                   Find(Of CheckBox)(f, "cbWarnBeforeFormDelete").Checked = False
                                                   Press(f, "btOK")
                                               End Sub)
        S.RunTimeMode = False
        EFCP.DesignerFSFilename = Path.Combine(TempDir(), "designer.xml")
        Click(Order, "MainMenu", "Open Form Designer", AddressOf CloseIt)
        Dim designer = Application.OpenForms.OfType(Of eaFormsDesigner.FormDesigner)().Single()
        Dim fd = ClassForm()
        ' The definition is added to FBFS and made the current eaf_FD, so DeleteForm acts on it.
        EFCP.FBFS.AddNewFD(fd)
        EFCP.eaf_FD = fd
        Try
            Using d As New Dialogs(AddressOf Yes)
                Dim manager = designer.Controls(0)
                ' DeleteForm is invoked as a click handler with no sender. No dialog opens, and
                ' the definition leaves FBFS.
                manager.GetType().GetMethod("DeleteForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(manager, {Nothing, EventArgs.Empty})
                Assert.Empty(d.Seen)
            End Using
            Assert.DoesNotContain(fd, EFCP.FBFS.FDs)
        Finally
            ' Both the saved setting and the designer's static flag are restored for other tests.
            S.WarnBeforeFormDelete = True
            eaFormsDesigner.FormDesigner.WarnBeforeDelete = True
            designer.Close()
        End Try
    End Sub

    <Fact>
    Public Sub D1_ListFormDefinitionsShowsTheActiveOnesAndReloadsTheFile()
        ConnectWithClassForm()
        ' The store is emptied after its file is set. The dialog's load button must then refill it
        ' from that file, giving one definition.
        EFCP.RTFSFilename = SaveClassForm(TempDir())
        EFCP.RTFS.clear()
        Dim rows As New List(Of String)
        Click(Nothing, "MainMenu", "List Form Definitions",
              Sub(f)
                  ' BeginInvoke runs the clicks once the dialog's message loop is running, then
                  ' closes it.
                  f.BeginInvoke(New Action(Sub()
                                               Find(Of Button)(f, "btLoadUserRTFDFilename").PerformClick()
                                               rows.AddRange(Find(Of ListView)(f, "lvFDs").Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                                               f.Close()
                                           End Sub))
              End Sub)
        Assert.Equal({"Class form"}, rows)
        Assert.Single(EFCP.RTFS.FDs)
    End Sub

    <Fact>
    Public Sub D2_SettingsDialogSavesTheSettingsAndTheModeChangesTheMenu()
        ConnectWithClassForm()
        S.RunTimeMode = False : S.EnableToolTips = True
        Click(Nothing, "MainMenu", "Settings", Sub(f)
                                                   Find(Of CheckBox)(f, "cbRunTimeMode").Checked = True
                                                   Find(Of CheckBox)(f, "cbEnableToolTips").Checked = False
                                                   Press(f, "btOK")
                                               End Sub)
        Assert.True(S.RunTimeMode)
        Assert.False(S.EnableToolTips)
        ' After the dialog sets RunTimeMode, the designer item is gone from the menu.
        Assert.DoesNotContain("Open Form Designer", CType(AddIn.EA_GetMenuItems(Repo, "MainMenu", "-&eaForms"), String()))
        S.RunTimeMode = False : S.EnableToolTips = True
    End Sub

    <Fact>
    Public Sub D3_ProgramsPerExtensionAreConfiguredFromSettingsAndSaved()
        ConnectWithClassForm()
        ' A tick-based extension cannot already be saved from an earlier run, so only this run can
        ' make the final assert pass.
        Dim ext = "x" & Date.Now.Ticks
        Click(Nothing, "MainMenu", "Settings",
              Sub(f)
                  ' Three dialogs are told apart by name. The settings form opens the program list
                  ' and is then cancelled. The list opens the entry dialog through its context
                  ' menu. The entry dialog is filled in and saved.
                  Select Case f.Name
                      Case "frmConfigurePrograms"
                          f.BeginInvoke(New Action(Sub()
                                                       Dim lv = Find(Of ListView)(f, "lvConfiguredPrograms")
                                                       lv.Items(0).Selected = True
                                                       ' OnMouseDown is invoked directly to act as a
                                                       ' right-click on the first row. The menu item at
                                                       ' index 2 then opens the entry dialog, which is
                                                       ' closed before the list is saved.
                                                       GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lv, {New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
                                                       lv.ContextMenu.MenuItems(2).PerformClick()
                                                       Find(Of Button)(f, "btSaveConfigurePrograms").PerformClick()
                                                   End Sub))
                      Case "frmModifyProgramEntry"
                          Find(Of TextBox)(f, "tbExtension").Text = ext
                          Find(Of TextBox)(f, "tbProgramName").Text = "reader.exe"
                          Press(f, "btSave")
                      Case Else
                          f.BeginInvoke(New Action(Sub()
                                                       Find(Of Button)(f, "btConfigurePrograms").PerformClick()
                                                       ' Settings is cancelled, yet the program entry is
                                                       ' still saved, because the programs dialog saves it
                                                       ' itself.
                                                       Find(Of Button)(f, "btCancel").PerformClick()
                                                   End Sub))
                  End Select
              End Sub)
        ' The dictionary is stored as JSON text of Key/Value pairs.
        Assert.Contains("""Key"":""" & ext & """,""Value"":""reader.exe""", S.configuredProgramsDictionary)
    End Sub

    <Fact>
    Public Sub D4_TracingMenuTogglesTheTraceWindow()
        ConnectWithClassForm()
        xeaLogger.TracingOn = False
        ' The first click turns tracing on and shows the trace window. The second click turns
        ' tracing off.
        Click(Nothing, "MainMenu", "Tracing On", AddressOf CloseIt)
        Dim isChecked As Boolean
        Menu("MainMenu", "Tracing On", isChecked)
        Assert.True(isChecked)
        Assert.Contains(Application.OpenForms.Cast(Of Form)(), Function(f) TypeOf f Is xeaLogger AndAlso f.Visible)
        Click(Nothing, "MainMenu", "Tracing On", AddressOf CloseIt)
        Assert.False(xeaLogger.TracingOn)
    End Sub

    <Fact>
    Public Sub D5_LicenceAgreementIsShown()
        ConnectWithClassForm()
        Dim text = ""
        Click(Nothing, "MainMenu", "View licence agreement", Sub(f)
                                                                  text = Find(Of RichTextBox)(f, "rtbLicence").Text
                                                                  CloseIt(f)
                                                              End Sub)
        Assert.Contains("not part of these sources", text)
    End Sub

    <Fact>
    Public Sub D6_HelpOpensTheHelpFileOfTheInstallation()
        ConnectWithClassForm()
        xeaLogger.TracingOn = True
        Click(Nothing, "MainMenu", "Help", AddressOf CloseIt)
        ' The help file is expected beside the eaFormslibrary assembly. The test checks only that
        ' its path appears in the trace.
        Dim helpFile = Path.Combine(Path.GetDirectoryName(GetType(EFCP).Assembly.Location), "eaFormsHelp.chm")
        Assert.Contains(TraceLines(), Function(l) l.Contains(helpFile))
        xeaLogger.TracingOn = False
    End Sub

    <Fact>
    Public Sub D7_AboutBoxShowsTheVersionAndRunsTheSystemCheck()
        ConnectWithClassForm()
        ' The values are saved so that Reset All has stored settings to change.
        S.EnableToolTips = True : S.InterceptComposites = True : S.Save()
        Dim version = "", machine = ""
        Click(Nothing, "MainMenu", "About eaForms",
              Sub(f)
                  ' A message box is answered Yes. The system check dialog reports the machine and
                  ' is reset. Any other dialog is the About box, which starts the system check.
                  If TypeOf f Is VelriNex.eafMsgBox Then
                      Yes(f)
                  ElseIf f.Name = "frmSystemCheck" Then
                      machine = Find(Of TextBox)(f, "tbMachine").Text
                      f.BeginInvoke(New Action(Sub()
                                                   Find(Of Button)(f, "btResetALL").PerformClick()
                                                   f.Close()
                                               End Sub))
                  Else
                      version = Find(Of Label)(f, "lblVersion").Text
                      f.BeginInvoke(New Action(Sub()
                                                   Find(Of Button)(f, "btSystemCheck").PerformClick()
                                                   f.Close()
                                               End Sub))
                  End If
              End Sub)
        Assert.StartsWith("eaForms Community Edition ", version)
        Assert.Equal("Machine Name = " & Environment.MachineName, machine)
        ' Reset All reaches the saved settings.
        S.Reload()
        Assert.False(S.EnableToolTips)
        Assert.False(S.InterceptComposites)
        ' FirstRun is stored as False so that later Connect calls skip the first-run check.
        S.FirstRun = False : S.Save()
    End Sub

End Class
