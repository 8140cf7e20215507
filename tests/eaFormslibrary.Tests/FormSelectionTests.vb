Imports Xunit
Imports VelriNex.xeaObject
Imports eaFormslibrary
Imports eaFormslibrary.FormDefinitions
Imports eaFormslibrary.FormStore

''' <summary>How the run time store picks the user form definition for a model item.</summary>
Public Class FormSelectionTests

    Private ReadOnly _rep As New EA.StandInRepository()
    Private ReadOnly _package As EA.Package
    ''' <summary>
    ''' A run-time store is used here, which is the mode the add-in runs in.
    ''' </summary>
    Private ReadOnly _store As New FS_FormStore(eaFormsOperatingModes.Modes.RunTime)

    ''' <summary>
    ''' The five definitions cover the following cases: a Class form with no stereotype, a Class
    ''' form for block, an inactive Requirement form, a Requirement form tied to an MDG stereotype,
    ''' and a Component form of connector kind.
    ''' </summary>
    Public Sub New()
        _package = CType(_rep.Models.AddNew("Model", ""), EA.Package)
        _package.Update()
        add("class for all", xeaObjectType.eaFormElement, "Class", "", "", True)
        add("class block", xeaObjectType.eaFormElement, "Class", "", "", True, "block")
        add("inactive requirement", xeaObjectType.eaFormElement, "Requirement", "", "", False)
        add("mdg requirement", xeaObjectType.eaFormElement, "Requirement", "MyMDG", "myReq", True)
        add("component link", xeaObjectType.eaFormConnector, "Component", "", "", True)
    End Sub

    ''' <summary>
    ''' An empty stereotype list means the definition fits an element of that type whatever its
    ''' stereotype, as the "other" case shows.
    ''' </summary>
    Private Sub add(pName As String, pKind As xeaObjectType, pType As String, pMDG As String, pMDGStereotype As String,
                    pActive As Boolean, ParamArray pStereotypes As String())
        Dim fd As New FormDefinition With {.Name = pName, .EAFormType = pKind, .FormEAItemType = pType, .MDG = pMDG,
                                           .MDGStereotype = pMDGStereotype, .isActive = pActive}
        fd.Stereotypes.AddRange(pStereotypes)
        _store.AddNewFD(fd)
    End Sub

    Private Function element(pType As String, pStereotype As String) As EA.Element
        Dim el = CType(_package.Elements.AddNew("item", pType), EA.Element)
        el.Stereotype = pStereotype
        el.Update()
        Return el
    End Function

    ''' <summary>
    ''' Each call adds a fresh element, then returns the name of the chosen definition, or Nothing
    ''' when none fits.
    ''' </summary>
    Private Function chosen(pType As String, pStereotype As String) As String
        Dim fd As FormDefinition = _store.getUserFormDefinition(New xeaElement(element(pType, pStereotype)))
        Return If(fd Is Nothing, Nothing, fd.Name)
    End Function

    <Fact>
    Public Sub PicksByTypeStereotypeAndMDGStereotype()
        ' The block definition wins over the one without stereotypes, and any other stereotype
        ' falls back to that one.
        Assert.Equal("class block", chosen("Class", "block"))
        Assert.Equal("class for all", chosen("Class", "other"))
        Assert.Equal("mdg requirement", chosen("Requirement", "myReq"))
    End Sub

    <Fact>
    Public Sub NothingWhenNoActiveDefinitionOfTheKindFits()
        ' A Requirement with no stereotype meets only the inactive form and the MDG form needing
        ' myReq. Component has only a connector-kind form. So both give Nothing, and CheckForFD
        ' agrees.
        Assert.Null(chosen("Requirement", ""))
        Assert.Null(chosen("Component", ""))
        Assert.False(_store.CheckForFD(element("Requirement", "")))
    End Sub

    <Fact>
    Public Sub AncestorStereotypeNeedsAnOwnerWithIt()
        ' The shared EFCP repository is pointed at this repository before an ancestor stereotype
        ' is in play.
        EFCP.eaf_Repository = _rep
        add("class in a system", xeaObjectType.eaFormElement, "Class", "", "", True)
        _store.FDs.Last.AncestorStereoType = "system"
        Dim system = CType(_package.Packages.AddNew("system", ""), EA.Package)
        system.StereotypeEx = "system"
        system.Update()
        Dim inSystem = CType(system.Elements.AddNew("item", "Class"), EA.Element)
        inSystem.Update()

        Assert.Equal("class in a system", _store.getUserFormDefinition(New xeaElement(inSystem)).Name)
        ' An element with no owner stereotyped system skips the ancestor-bound definition and
        ' still gets the plain Class form.
        Assert.Equal("class for all", chosen("Class", ""))
    End Sub

    <Fact>
    Public Sub SetActiveMakesTheDefinitionTheOneChosen()
        add("second class for all", xeaObjectType.eaFormElement, "Class", "", "", False)
        ' Activating the later definition makes it the one chosen and clears isActive on the first
        ' Class definition.
        _store.setFDActive(_store.FDs.Last)
        Assert.Equal("second class for all", chosen("Class", "other"))
        Assert.False(_store.FDs.First.isActive)
    End Sub

End Class
