Imports System.IO
Imports VelriNex.MDG
Imports VelriNex.xeaObject
Imports Xunit

' Jobs C9/C12: the tagged values offered for a stereotype come from the MDG technology file and
' from the stereotyped elements already in the model.
Public Class MDGTests

    ''' <summary>
    ''' Hazard applies to Requirement and has two tags, MajorHazard and MinorHazard inherit from it
    ''' through generalizes, with MinorHazard's metatype differing from its name, and Mitigates
    ''' applies to Dependency with one tag; the Documentation name "Safety" is the technology name
    ''' the asserts look up.
    ''' </summary>
    Private Const Technology As String =
        "<MDG.Technology version=""1.0""><Documentation id=""SAFE"" name=""Safety"" version=""1.0""/>" &
        "<UMLProfiles><UMLProfile><Content><Stereotypes>" &
        "<Stereotype name=""Hazard"" notes=""""><AppliesTo><Apply type=""Requirement""/></AppliesTo>" &
        "<TaggedValues><Tag name=""Severity"" type=""enumeration"" values=""Low,High"" default=""Low""/><Tag name=""Likelihood""/></TaggedValues></Stereotype>" &
        "<Stereotype name=""MajorHazard"" generalizes=""Hazard""/>" &
        "<Stereotype name=""MinorHazard"" metatype=""Minor Hazard"" generalizes=""Hazard""/>" &
        "<Stereotype name=""Mitigates""><AppliesTo><Apply type=""Dependency""/></AppliesTo><TaggedValues><Tag name=""Coverage""/></TaggedValues></Stereotype>" &
        "</Stereotypes></Content></UMLProfile></UMLProfiles></MDG.Technology>"

    <Fact>
    Public Sub TaggedValuesForAStereotypeComeFromTheMDGFileAndTheModel()
        ' The user's technology folder lies under the application data folder, which Mono takes
        ' from XDG_CONFIG_HOME.
        Dim home = Path.Combine(Path.GetTempPath(), "vn-mdg-" & Guid.NewGuid().ToString("N"))
        ' Setting the variable before GetFolderPath makes the application data folder resolve
        ' inside the fresh temporary folder named by the Guid, so runs share no files.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", home)
        Dim folder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Sparx Systems\EA\MDGTechnologies"
        Directory.CreateDirectory(folder)
        ' The technology file is written into the folder where the MDG lookup reads technologies.
        File.WriteAllText(folder & "\safety.xml", Technology)
        Try
            ' Update is called on each new package, element and tagged value so that the
            ' repository records it.
            Dim repo As New EA.StandInRepository()
            Dim root As EA.Package = repo.Models.AddNew("Model", "")
            root.Update()
            Dim el As EA.Element = root.Elements.AddNew("H1", "Requirement")
            el.Stereotype = "Hazard"
            el.Update()
            ' Reviewer is not in the technology file, so it reaches the expected list only through
            ' this element, which already carries the Hazard stereotype.
            el.TaggedValues.AddNew("Reviewer", "Ann").Update()

            Assert.Contains("Safety", MDGInformation.getArrayListOfMDGs(repo).Cast(Of String))
            ' The file's tags Severity and Likelihood are merged with the model's Reviewer, and
            ' the result comes back in alphabetical order rather than in file order.
            Assert.Equal({"Likelihood", "Reviewer", "Severity"},
                         xeaTaggedValues.getListOfTaggedValuesForEAItem(xeaObjectType.Element, repo, "Hazard", "Safety").Cast(Of String))
            ' MajorHazard has no AppliesTo of its own, so its core type Requirement is found
            ' through generalizes="Hazard".
            Assert.Equal("Requirement", MDGInformation.CoreElementType("Safety", "MajorHazard"))
            ' MinorHazard is looked up by its name even though its metatype differs, and it also
            ' reaches Requirement through Hazard.
            Assert.Equal("Requirement", MDGInformation.CoreElementType("Safety", "MinorHazard"))
            Assert.Equal("Dependency", MDGInformation.CoreConnectorType("Safety", "Mitigates"))
            ' The connector lookup returns only Coverage, without Hazard's tags or the element's
            ' Reviewer.
            Assert.Equal({"Coverage"}, xeaTaggedValues.getListOfTaggedValuesForEAItem(xeaObjectType.Connector, repo, "Mitigates", "Safety").Cast(Of String))
        Finally
            ' The cleanup runs in Finally, so the folders are removed even when an assert fails.
            Directory.Delete(folder, True)
            If Directory.Exists(home) Then Directory.Delete(home, True)
        End Try
    End Sub

End Class
