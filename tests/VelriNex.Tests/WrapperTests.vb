Imports System.IO
Imports VelriNex.xeaObject
Imports Xunit

' Jobs C3/C9/C14: fields and tagged values read and written through the wrappers by field name,
' as the generator's controls do (I_xeaObject.getValue/setValue), on a model in the stand-in.
Public Class WrapperTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test gets its own
    ''' repository and a fresh model from the constructor.
    ''' </summary>
    Private ReadOnly repo As New EA.StandInRepository()
    Private ReadOnly pkg As EA.Package
    Private ReadOnly el As EA.Element

    ''' <summary>
    ''' Builds a root model, one package and one Requirement element named Req. Each item is updated
    ''' before anything is added beneath it, because the wrappers later find the element again by
    ''' its ID.
    ''' </summary>
    Public Sub New()
        Dim root As EA.Package = repo.Models.AddNew("Model", "")
        root.Update()
        pkg = root.Packages.AddNew("Pkg", "")
        pkg.Update()
        el = pkg.Elements.AddNew("Req", "Requirement")
        el.Update()
    End Sub

    ''' <summary>A fresh wrapper over the item read back from the model.</summary>
    Private Function Reloaded() As I_xeaObject
        ' Fetching by ElementID, instead of reusing el, makes each read-back check what the
        ' repository holds rather than what one wrapper kept in memory.
        Return New xeaElement(repo.GetElementByID(el.ElementID))
    End Function

    <Fact>
    Public Sub ElementFieldsAndTaggedValuesAreWrittenAndReadByFieldName()
        Dim item As I_xeaObject = New xeaElement(el)
        Assert.Equal(xeaObjectType.Element, item.xeaType)
        Assert.Equal("Req", item.EAName)
        ' Fields are named "element.<property>" and tagged values "TV.<name>". Each accepted write
        ' returns True, and every call here passes False as the last argument.
        Assert.True(item.setValue(repo, "element.Name", "Renamed", False))
        Assert.True(item.setValue(repo, "element.Complexity", "Medium", False))
        Assert.True(item.setValue(repo, "TV.Owner", "Ann", False))
        ' A 300-character value checks that a long tagged value comes back whole rather than cut
        ' short.
        Dim longText = New String("x"c, 300)
        Assert.True(item.setValue(repo, "TV.Rationale", longText, False))
        ' Owner is written a second time, so the later count must find exactly one tag named Owner
        ' holding the second value.
        Assert.True(item.setValue(repo, "TV.Owner", "Bob", False))

        Dim back = Reloaded()
        Assert.Equal("Renamed", back.getValue(repo, "element.Name"))
        Assert.Equal("Medium", back.getValue(repo, "element.Complexity"))
        Assert.Equal("Bob", back.getValue(repo, "TV.Owner"))
        Assert.Equal(longText, back.getValue(repo, "TV.Rationale"))
        ' The count runs on the original el object, so tags written through the wrapper are
        ' visible there too.
        Assert.Equal(1, el.TaggedValues.Cast(Of EA.TaggedValue).Count(Function(t) t.Name = "Owner"))
    End Sub

    <Fact>
    Public Sub LockedElementRefusesWritesButCanBeUnlocked()
        Dim item As I_xeaObject = New xeaElement(el)
        ' Locking goes through the same field-name path. While the element is locked, both the
        ' field write and the tagged-value write return False.
        Assert.True(item.setValue(repo, "element.Locked", "True", False))
        Assert.False(item.setValue(repo, "element.Name", "Changed", False))
        Assert.False(item.setValue(repo, "TV.Owner", "Ann", False))
        ' The Locked field still accepts a write while locked, which makes it the way back to an
        ' editable element.
        Assert.True(item.setValue(repo, "element.Locked", "False", False))
        Assert.True(item.setValue(repo, "element.Name", "Changed", False))
        Assert.Equal("Changed", Reloaded().getValue(repo, "element.Name"))
        ' The refused tagged-value write left no tag behind, and a missing tag reads as an empty
        ' string.
        Assert.Equal("", Reloaded().getValue(repo, "TV.Owner"))
    End Sub

    <Fact>
    Public Sub ConnectorFieldsAndTaggedValuesAreWrittenAndReadByFieldName()
        Dim other As EA.Element = pkg.Elements.AddNew("Other", "Requirement")
        other.Update()
        ' The connector is added from el and given other as its supplier before Update, so it
        ' joins two stored elements.
        Dim con As EA.Connector = el.Connectors.AddNew("", "Dependency")
        con.SupplierID = other.ElementID
        con.Update()
        Dim item As I_xeaObject = New xeaConnector(con)
        Assert.Equal(xeaObjectType.Connector, item.xeaType)
        Assert.True(item.setValue(repo, "connector.Name", "needs", False))
        ' setValue accepts an unknown type name and returns True, yet the read-back below still
        ' shows Dependency.
        Assert.True(item.setValue(repo, "connector.Type", "NoSuchType", False))
        Assert.True(item.setValue(repo, "TV.Risk", "High", False))

        Dim back As I_xeaObject = New xeaConnector(repo.GetConnectorByID(con.ConnectorID))
        Assert.Equal("needs", back.getValue(repo, "connector.Name"))
        Assert.Equal("Dependency", back.getValue(repo, "connector.Type"))
        Assert.Equal("High", back.getValue(repo, "TV.Risk"))
    End Sub

    <Fact>
    Public Sub AttributeFieldsAndTaggedValuesAreWrittenAndReadByFieldName()
        Dim attr As EA.Attribute = el.Attributes.AddNew("size", "int")
        attr.Update()
        Dim item As I_xeaObject = New xeaAttribute(attr)
        Assert.Equal(xeaObjectType.Attribute, item.xeaType)
        Assert.True(item.setValue(repo, "attribute.Name", "width", False))
        ' Boolean fields are written and read back as the text "True".
        Assert.True(item.setValue(repo, "attribute.IsStatic", "True", False))
        Assert.True(item.setValue(repo, "TV.Unit", "mm", False))

        Dim back As I_xeaObject = New xeaAttribute(repo.GetAttributeByID(attr.AttributeID))
        Assert.Equal("width", back.getValue(repo, "attribute.Name"))
        Assert.Equal("True", back.getValue(repo, "attribute.IsStatic"))
        Assert.Equal("mm", back.getValue(repo, "TV.Unit"))
    End Sub

    <Fact>
    Public Sub SelfLinkIsAddedAndDeletedBesideALinkFromAnotherElement()
        Dim other As EA.Element = pkg.Elements.AddNew("Other", "Requirement")
        other.Update()
        ' This link belongs to other and points at el, so after the refresh el's Connectors also
        ' holds a Dependency it does not start.
        Dim incoming As EA.Connector = other.Connectors.AddNew("", "Dependency")
        incoming.SupplierID = el.ElementID
        incoming.Update()
        el.Connectors.Refresh()
        ' Passing el's own ID as the target asks for a self-link. Exactly one connector must then
        ' have el at both ends.
        Assert.True(xeaConnector.addConnectionBetweenElements(repo, el, el.ElementID, "Dependency", ""))
        Assert.Equal(1, el.Connectors.Cast(Of EA.Connector).Count(Function(c) c.ClientID = el.ElementID And c.SupplierID = el.ElementID))
        ' Deleting the Dependency self-link must leave the incoming Dependency from other in the
        ' repository.
        Assert.True(xeaConnector.deleteConnectionBetweenElements(repo, el, el.ElementID, "Dependency", ""))
        Assert.NotNull(repo.GetConnectorByID(incoming.ConnectorID))
    End Sub

End Class
