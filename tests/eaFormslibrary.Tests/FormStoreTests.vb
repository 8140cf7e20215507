Imports System.IO
Imports Xunit
Imports VelriNex.xeaObject
Imports eaFormslibrary
Imports eaFormslibrary.ControlProperties
Imports eaFormslibrary.FormDefinitions
Imports eaFormslibrary.FormStore
Imports CT = eaFormslibrary.ControlProperties.ControlProperties.ControlTypes

''' <summary>The form store as the designer (FBFS) and the add-in (RTFS) use it.</summary>
Public Class FormStoreTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh GUID folder is made in the constructor and deleted with its contents in Dispose.
    ''' xUnit builds a new instance per test, so each test writes to its own folder.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "eaFormslibraryTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_folder, True)
    End Sub

    Private Function fileIn(pName As String) As String
        Return Path.Combine(_folder, pName)
    End Function

    Private Shared Function newFD(pName As String, pType As String, pActive As Boolean, ParamArray pStereotypes As String()) As FormDefinition
        Dim fd As New FormDefinition With {.Name = pName, .FormEAItemType = pType, .isActive = pActive,
                                           .EAFormType = xeaObjectType.eaFormElement}
        fd.Stereotypes.AddRange(pStereotypes)
        Return fd
    End Function

    ''' <summary>
    ''' Definitions are added in argument order, and the assertions on FDs rely on that order.
    ''' </summary>
    Private Shared Function designerStore(ParamArray pFDs As FormDefinition()) As FS_FormStore
        Dim store As New FS_FormStore(eaFormsOperatingModes.Modes.Designer)
        For Each fd As FormDefinition In pFDs
            store.AddNewFD(fd)
        Next
        Return store
    End Function

    ''' <summary>
    ''' A designer save and load keeps definition order, the default script, stereotypes, colours,
    ''' font, images and each control's type, order and settings. It gives each definition its own
    ''' sessionID and marks it Saved until a control changes.
    ''' </summary>
    <Fact>
    Public Sub DesignerSetSavedAndLoadedKeepsDefinitionsAndControls()
        Dim fd As FormDefinition = newFD("Requirement form", "Requirement", False, "functional", "non-functional")
        ' Alpha 128 checks that partial transparency survives. Colours are compared with ToArgb
        ' because Color equality also weighs how the colour was made.
        fd.BackColor = Color.FromArgb(128, 10, 20, 30)
        fd.Font = New Font(FontFamily.GenericSansSerif, 12, FontStyle.Bold)
        fd.BackImage = New Bitmap(3, 2)
        Dim label As New LabelProperties With {.DisplayText = "Name", .BackColor = Color.FromArgb(0, Color.Red), .BackImage = New Bitmap(4, 4)}
        Dim grid As New DataGridViewProperties With {.isReadOnly = True}
        grid.DGDefinition.triplets.ElementType = "Requirement"
        grid.DGDefinition.columns.Add(New DGColumn With {.ColumnName = "Status", .DataField = "element.Status", .columnType = "DGCB"})
        fd.AddControlToFD(label)
        fd.AddControlToFD(grid)
        fd.AddControlToFD(New TextBoxProperties With {.Datasource = "element.Name", .x = 7, .y = 9})
        Dim store As FS_FormStore = designerStore(fd, newFD("Class form", "Class", True))
        store.DefaultVBScript = "Function main : End Function"

        ' SaveFormStore returns the written path, records it as the designer file name and marks
        ' the saved definitions Saved.
        Dim file As String = store.SaveFormStore(fileIn("designer.xml"), "Save", True, False)
        Assert.Equal(file, EFCP.AccessDesignerFilename)
        Assert.True(fd.Saved)

        Dim loaded As New FS_FormStore(eaFormsOperatingModes.Modes.Designer)
        Assert.Equal(file, loaded.LoadFDs(file, False, "Load", True))
        Assert.Equal(file, EFCP.AccessDesignerFilename)
        Assert.Equal({"Requirement form", "Class form"}, loaded.FDs.Select(Function(f) f.Name))
        Assert.Equal("Function main : End Function", loaded.DefaultVBScript)
        Dim back As FormDefinition = loaded.FDs(0)
        Assert.Equal({"functional", "non-functional"}, back.Stereotypes.Cast(Of String))
        Assert.Equal(xeaObjectType.eaFormElement, back.EAFormType)
        Assert.Equal(fd.BackColor.ToArgb, back.BackColor.ToArgb)
        Assert.Equal(fd.Font, back.Font)
        Assert.Equal(New Size(3, 2), back.BackImage.Size)
        Assert.Equal(New CT() {CT.Label, CT.DataGrid, CT.TextBox}, back.Controls.Select(Function(c) c.controltype).ToArray)
        Dim backLabel = DirectCast(back.Controls(0), LabelProperties)
        Assert.Equal("Name", backLabel.DisplayText)
        ' Alpha 0 is kept, so a fully transparent label stays transparent after loading.
        Assert.Equal(0, backLabel.BackColor.A)
        Assert.Equal(New Size(4, 4), backLabel.BackImage.Size)
        Dim backGrid = DirectCast(back.Controls(1), DataGridViewProperties)
        Assert.True(backGrid.isReadOnly)
        Assert.Equal("Requirement", backGrid.DGDefinition.triplets.ElementType)
        Assert.Equal("element.Status", backGrid.DGDefinition.columns.Single.DataField)
        Assert.Equal("element.Name", DirectCast(back.Controls(2), TextBoxProperties).Datasource)
        Assert.Equal(New Point(7, 9), New Point(back.Controls(2).x, back.Controls(2).y))
        Assert.Equal(2, loaded.FDs.Select(Function(f) f.sessionID).Distinct.Count)
        Assert.True(back.Saved)
        ' Moving a control clears Saved on its definition.
        back.Controls(2).x = 8
        Assert.False(back.Saved)
    End Sub

    <Fact>
    Public Sub RunTimeExportKeepsOnlyActiveDefinitions()
        Dim active As FormDefinition = newFD("active", "Class", True)
        active.IncludeDefaultScript = True
        active.PreLoadScript = "JScript function main() { helper(); }"
        Dim store As FS_FormStore = designerStore(active, newFD("inactive", "Class", False))
        store.DefaultJScript = "function helper() { }"
        Dim file As String = store.SaveFormStore(fileIn("rt.xml"), "Export", False, False)
        Assert.Equal("JScript function main() { helper(); }", active.PreLoadScript)
        Assert.Equal(file, EFCP.AccessRTFilename)

        Dim rt As New FS_FormStore(eaFormsOperatingModes.Modes.RunTime)
        Assert.Equal(file, rt.LoadFDs(file, False, "Load Run Time Form Definitions", True))
        Assert.Equal(file, EFCP.AccessRTFilename)
        Assert.Equal({"active"}, rt.FDs.Select(Function(f) f.Name))
        ' The loaded preload script is the JScript tag, a CRLF, the default JScript, another CRLF,
        ' and then the original text after its tag, " function main() { helper(); }", leading
        ' space included.
        Assert.Equal("JScript" & vbCrLf & "function helper() { }" & vbCrLf & " function main() { helper(); }", rt.FDs(0).PreLoadScript)
    End Sub

    ''' <summary>
    ''' When the last LoadFDs argument is False, the loaded definitions are appended with distinct
    ''' sessionIDs. When it is True, the store's definitions are replaced.
    ''' </summary>
    <Fact>
    Public Sub ImportAddsWithoutReplacingAndLoadReplaces()
        Dim file As String = designerStore(newFD("imported", "Class", False)).SaveFormStore(fileIn("import.xml"), "Save", True, False)
        Dim store As FS_FormStore = designerStore(newFD("own", "Class", False))

        store.LoadFDs(file, False, "Import Form Definitions", False)
        Assert.Equal({"own", "imported"}, store.FDs.Select(Function(f) f.Name))
        Assert.Equal(2, store.FDs.Select(Function(f) f.sessionID).Distinct.Count)

        store.LoadFDs(file, False, "Load Designer Form Definitions", True)
        Assert.Equal({"imported"}, store.FDs.Select(Function(f) f.Name))
    End Sub

    ''' <summary>
    ''' On a failed load, LoadFDs still returns the path it was given, but the access file name is
    ''' set to "" and the definitions already held stay. Saving below bad.xml cannot succeed because
    ''' bad.xml is a file, so the designer name stays "" there too.
    ''' </summary>
    <Fact>
    Public Sub FailedLoadOrSaveLeavesAccessFilenameEmpty()
        Dim bad As String = fileIn("bad.xml")
        File.WriteAllText(bad, "not a form store")
        Dim rt As New FS_FormStore(eaFormsOperatingModes.Modes.RunTime)
        rt.AddNewFD(newFD("kept", "Class", True))

        Assert.Equal(bad, rt.LoadFDs(bad, False, "Load Run Time Form Definitions", True))
        Assert.Equal("", EFCP.AccessRTFilename)
        Assert.Equal({"kept"}, rt.FDs.Select(Function(f) f.Name))

        Dim designer As FS_FormStore = designerStore()
        designer.LoadFDs(fileIn("missing.xml"), False, "Specify Designer Form Definitions File", True)
        Assert.Equal("", EFCP.AccessDesignerFilename)
        designer.SaveFormStore(Path.Combine(bad, "x.xml"), "Save designer form definitions", True, False)
        Assert.Equal("", EFCP.AccessDesignerFilename)
    End Sub

    <Fact>
    Public Sub CopiedDefinitionHasItsOwnControls()
        Dim fd As FormDefinition = newFD("original", "Class", True, "block")
        fd.AddControlToFD(New ButtonProperties With {.Action = "Save", .ControlID = 1})
        Dim copy As New FormDefinition(fd)
        copy.Controls(0).ControlID = 5
        Assert.Equal("Save", DirectCast(copy.Controls(0), ButtonProperties).Action)
        Assert.Equal(1, fd.Controls(0).ControlID)
        Assert.Equal({"block"}, copy.Stereotypes.Cast(Of String))
        Assert.False(copy.Saved)
    End Sub

End Class
