Imports EA
Imports eaFormslibrary
Imports eaFormslibrary.FormDefinitions

''' <summary>
''' Plays the modelling tool's part for the tests: one add-in over one stand-in model, with a
''' package, two classes joined by an association, and an attribute.
''' </summary>
Friend Module Host
    Friend ReadOnly Repo As StandInRepository = MakeModel()
    Friend ReadOnly AddIn As New eaFormsCE.eaForms
    Friend Pkg As Package, Order As Element, Customer As Element, Link As Connector, Qty As EA.Attribute
    Friend ReadOnly Tabs As New List(Of Control)

    Friend ReadOnly Property S As eaFormsCE.My.MySettings
        Get
            Return eaFormsCE.My.MySettings.Default
        End Get
    End Property

    Private Function MakeModel() As StandInRepository
        Dim r As New StandInRepository()
        Dim root As Package = r.Models.AddNew("Model", "")
        root.Update()
        Pkg = root.Packages.AddNew("Sales", "")
        Pkg.Update()
        Order = Pkg.Elements.AddNew("Order", "Class")
        Order.Update()
        Customer = Pkg.Elements.AddNew("Customer", "Class")
        Customer.Update()
        Link = Order.Connectors.AddNew("places", "Association")
        Link.SupplierID = Customer.ElementID
        Link.Update()
        Qty = Order.Attributes.AddNew("qty", "int")
        Qty.Update()
        AddHandler r.TabAdded, Sub(n, c)
                                   Dim h = c.Handle ' as the host window holding the tab does
                                   Tabs.Add(c)
                               End Sub
        Return r
    End Function

    ''' <summary>Connects as the host does; the licence prompt, if shown, is accepted.</summary>
    Friend Function Connect() As Dialogs
        Using d As New Dialogs(AddressOf Yes)
            AddIn.EA_Connect(Repo)
            Return d
        End Using
    End Function

    ''' <summary>Connects with only this active form definition, for elements of type Class.</summary>
    Friend Sub ConnectWithClassForm()
        S.AcceptLicence = False
        S.FirstRun = False
        S.ConfigurationFile = ""
        Connect()
        EFCP.RTFS.AddNewFD(ClassForm())
    End Sub

    Friend Function ClassForm() As FormDefinition
        Dim fd As New FormDefinition With {.Name = "Class form", .FormEAItemType = "Class"}
        fd.createBasicElementForm()
        fd.isActive = True
        Return fd
    End Function

    ''' <summary>Selects the item as the user does, then clicks the eaForms menu item.</summary>
    Friend Function Click(item As Object, location As String, menuItem As String, answer As Action(Of Form)) As Dialogs
        If item IsNot Nothing Then
            Repo.SetContext(item)
            AddIn.EA_OnContextItemChanged(Repo, CallByName(item, GuidOf(item), CallType.Get), Repo.GetContextItemType())
        End If
        Dim root = If(location = "TreeView", "-&eaforms", "-&eaForms")
        AddIn.EA_GetMenuState(Repo, location, root, menuItem, False, False)
        Using d As New Dialogs(answer)
            AddIn.EA_MenuClick(Repo, root, menuItem)
            Return d
        End Using
    End Function

    Friend Function GuidOf(item As Object) As String
        If TypeOf item Is Element Then Return "ElementGUID"
        If TypeOf item Is Connector Then Return "ConnectorGUID"
        If TypeOf item Is Package Then Return "PackageGUID"
        Return "AttributeGUID"
    End Function

    Friend Function Menu(location As String, item As String, Optional ByRef isChecked As Boolean = False) As Boolean
        Dim enabled As Boolean
        AddIn.EA_GetMenuState(Repo, location, If(location = "TreeView", "-&eaforms", "-&eaForms"), item, enabled, isChecked)
        Return enabled
    End Function

    Friend Sub Yes(f As Form)
        f.DialogResult = DialogResult.Yes
    End Sub

    Friend Sub No(f As Form)
        f.DialogResult = DialogResult.No
    End Sub

    Friend Sub CloseIt(f As Form)
        f.Close()
    End Sub

    Friend Function Find(Of T As Control)(f As Control, name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Clicks a button once the dialog's own message loop runs, so nested dialogs can open.</summary>
    Friend Sub Press(f As Form, button As String)
        f.BeginInvoke(New Action(Sub() Find(Of Button)(f, button).PerformClick()))
    End Sub

    Friend Sub CloseTabs()
        For Each name In Repo.Tabs.Keys.ToList()
            Repo.RemoveTab(name)
        Next
        Tabs.Clear()
    End Sub

    Friend Function TraceLines() As List(Of String)
        Dim w = Application.OpenForms.Cast(Of Form)().First(Function(f) TypeOf f Is PririLia.xeaLogger)
        Return Find(Of ListBox)(w, "LBTrace").Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToList()
    End Function
End Module

''' <summary>
''' Answers the modal dialogs that open while it lives, as the user would: each new one is handed
''' to the answer once. One left open for 10 s is closed, so a test fails instead of hanging.
''' </summary>
Friend Class Dialogs
    Implements IDisposable
    Friend ReadOnly Seen As New List(Of Form)
    Friend ReadOnly Texts As New List(Of String)
    Private ReadOnly _answer As Action(Of Form)
    Private ReadOnly _since As New Dictionary(Of Form, Date)
    Private WithEvents _timer As New Timer With {.Interval = 50}
    Private _busy As Boolean

    Friend Sub New(answer As Action(Of Form))
        _answer = answer
        _timer.Start()
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs) Handles _timer.Tick
        If _busy Then Return
        _busy = True
        Try
            For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.Visible).ToList()
                If Not Seen.Contains(f) Then
                    Seen.Add(f)
                    _since(f) = Date.Now
                    Dim msg = f.Controls.Find("lblMessage", True)
                    Texts.Add(f.Text & If(msg.Length > 0, "|" & msg(0).Text, ""))
                    _answer(f)
                ElseIf (Date.Now - _since(f)).TotalSeconds > 10 Then
                    f.Close()
                End If
            Next
        Finally
            _busy = False
        End Try
    End Sub

    Friend Function Has(text As String) As Boolean
        Return Texts.Any(Function(t) t.Contains(text))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Stop()
        _timer.Dispose()
    End Sub
End Class
