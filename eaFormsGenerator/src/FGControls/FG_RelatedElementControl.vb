' Lets a form user link the panel's current EA element to other elements by ticking them in a
' checked list. The list holds every element of a chosen type and stereotype found, recursively,
' under a root package; that package is picked with a button and remembered per control GUID in
' FG_GUIDElementIDHelper.GUIDElementDictionary. When the list is filled, each entry is ticked if a
' connector of the configured type and stereotype already joins it to the current element, and
' that starting state is recorded. UpdateElement later compares the ticks against the recorded
' state and adds or deletes only the connectors that changed.
Imports VelriNex
Imports eaFormslibrary
Imports eaFormslibrary.EFCP
Imports eaFormsGenerator.FGPanel
Imports eaFormsGenerator.FGControls
Imports PririLia
Imports VelriNex.util
Imports VelriNex.xeaObject
Imports eaFormslibrary.support
Imports eaFormslibrary.ControlProperties.CD
Imports EA
Imports VelriNex.EAUtil
Imports VelriNex.EAUtil.EAObjectDeletion

Namespace FGControls
Friend Class FG_RelatedElementControl
    Inherits System.Windows.Forms.UserControl
    Implements I_FG_Control

    ''' <summary>
    ''' Releases the control through the base UserControl; the interface dispose below routes here.
    ''' </summary>
    Friend Overloads Sub Dispose()
        MyBase.Dispose()
    End Sub

    Private Sub I_FG_Control_dispose() Implements I_FG_Control.dispose
        Me.Dispose()
    End Sub

    Public Sub SetclbRelatedElementsIntegralHeight(pSet As Boolean)
        clbRelatedElements.IntegralHeight = pSet
    End Sub

    Public Property ControlGUID As String = ""
    Public Property manFlag As Boolean = False
    Public Property myCD As eaFormslibrary.ControlProperties.RelatedElementProperties = Nothing
    Public Property Name As String Implements I_FG_Control.Name

    ''' <summary>
    ''' RET and REST filter which elements are listed by type and stereotype; RCT and RCST are the
    ''' connector type and stereotype that count as a relation and that UpdateElement creates or
    ''' deletes.
    ''' </summary>
    Private myToolTip As String = ""
    Dim RET As String = ""
    Dim REST As String = ""
    Dim RCT As String = ""
    Dim RCST As String = ""
    Private myPanel As FG_Panel = Nothing
    Private initialFlag As Boolean = True
    ''' <summary>
    ''' The two snapshot lists hold element IDs that were connected or not connected when the list
    ''' was last filled with initialFlag set; UpdateElement acts only on items whose tick differs
    ''' from this snapshot.
    ''' </summary>
    Private InitiallyConnectedElements As ArrayList
    Private InitiallyNOTConnectedElements As ArrayList
    Dim CurrentTargetRERootPackageElement As EA.Package = Nothing
    ''' <summary>
    ''' Maps each display name shown in the list to its element ID; names are kept unique by the
    ''' star prefixing in refreshclb.
    ''' </summary>
    Friend TargetElementsDictionary As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Shared accumulator filled by the recursive search; each top-level call clears it and returns
    ''' this same instance.
    ''' </summary>
    Private myeNameIDList As New ArrayList
    Dim myPEID As Integer = 0

    Public Sub New(ByRef pPanel As FG_Panel, ByRef pCD As eaFormslibrary.ControlProperties.RelatedElementProperties, ByRef pToolTip As ToolTip)

        Dim e As Exception
        Dim l As Exception

        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            myPanel = pPanel 'for window style object classes there is no panel
            Name = pCD.name
            MyBase.Name = pCD.name 'this should cause this.Name to be set to the name of the element - can be changed to make different anme to control
            InitCLBChecks()
            RET = pCD.RelatedElementType
            REST = pCD.RelatedElementStereotype
            RCT = pCD.RelatedConnectorType
            RCST = pCD.RelatedConnectorStereotype
            ' A control with no valid GUID gets a session GUID here, so ControlGUID can always
            ' serve as the key for the stored root package.
            If Not VelriNex.EAUtil.EAObjectChecks.ValidGUID(pCD.GUID) Then pCD.GUID = ControlProperties.RelatedElementProperties.getMeASessionGUID()
            ControlGUID = pCD.GUID
            manFlag = pCD.Mandatory
            myCD = pCD
            Me.Size = ControlSupportFunctions.CheckMinSize(New Size(pCD.width, pCD.height))
            Me.Location = New System.Drawing.Point(pCD.x, pCD.y)

            Me.AutoSize = pCD.autosize
            Me.Enabled = pCD.enabled
            Me.Anchor = support.ControlSupport.setAnchorValue(pCD.anchor)
            Me.TabIndex = pCD.taborder
            ' SetStyle must come first because WinForms rejects a transparent BackColor on a
            ' control that does not support it; the configured colour is then applied with its own
            ' alpha.
            If ColourConversions.isColourTransparent(pCD.BackColor) Then
                Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
                Me.BackColor = System.Drawing.Color.Transparent
                Me.BackColor = pCD.BackColor
            Else
                ' Non-transparent colours are forced to full alpha, e.g. a stored colour with
                ' alpha 0 that is not treated as transparent still paints opaque.
                Me.BackColor = Color.FromArgb(255, pCD.BackColor)
            End If
            Me.ForeColor = Color.FromArgb(255, pCD.ForeColor)
            Me.Font = pCD.Font
        Catch ex As Exception
            e = ex : xeaLogger.reportException("REC New Exception", e.ToString)
        End Try

        ' Runs in its own Try so the tooltip is still applied if the layout block above failed
        ' part way.
        Try
            SetclbRelatedElementsIntegralHeight(False)
            myToolTip = pCD.tooltip
            If Not pToolTip Is Nothing Then
                pToolTip.SetToolTip(Me, pCD.tooltip)
            End If
        Catch ex As Exception
            l = ex : xeaLogger.reportException("New related elemented Control exception", l.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Empties both snapshot lists and sets initialFlag so the next refreshclb records fresh
    ''' starting connection states.
    ''' </summary>
    Private Sub InitCLBChecks()
        Try
            InitiallyConnectedElements = New ArrayList
            InitiallyNOTConnectedElements = New ArrayList
            initialFlag = True
        Catch ex As Exception
            Dim e As Exception = ex : xeaLogger.reportException(e.ToString, "")
        End Try
    End Sub

    Private Sub REC_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ToolTip1.SetToolTip(lbREC, myToolTip)
            ToolTip1.SetToolTip(clbRelatedElements, myToolTip)
            ' A non-empty tooltip replaces the label text.
            If Len(myToolTip) > 0 Then lbREC.Text = myToolTip
            refreshControl()
        Catch ex As Exception
            Dim l As Exception = ex : xeaLogger.reportException("REC Load Exception", l.ToString)
        End Try
    End Sub



    ''' <summary>
    ''' Resolves the root package: a stored element ID above 1 for this control's GUID wins,
    ''' otherwise the package selected in the project browser is used; then the list is rebuilt.
    ''' </summary>
    Friend Sub refreshControl()
        Try
            Dim pElement As EA.Element = Nothing
            ' Setting the flag makes this refresh retake the connection snapshot, discarding any
            ' earlier one.
            initialFlag = True
            lbREC.Text = "select target elements from list"
            If FG_GUIDElementIDHelper.GUIDElementDictionary.ContainsKey(ControlGUID) Then
                myPEID = FG_GUIDElementIDHelper.GUIDElementDictionary(ControlGUID)
                If myPEID > 1 Then
                    pElement = eaf_Repository.GetElementByID(myPEID)
                    ' If the stored ID belongs to a package object, the package is looked up by
                    ' the element's PackageID.
                    If pElement.ObjectType = ObjectType.otPackage Then
                        pElement = eaf_Repository.GetPackageByID(pElement.PackageID)
                    End If
                Else
                    pElement = eaf_Repository.GetTreeSelectedPackage.Element
                End If
            Else
                pElement = eaf_Repository.GetTreeSelectedPackage.Element
            End If

            btLocation.BringToFront()
            If Not pElement Is Nothing Then
                ' The package is looked up by the element's GUID, and only when that GUID is valid
                ' in the repository and the object is a plain element; otherwise the previous root
                ' package stays.
                If VelriNex.EAUtil.EAObjectChecks.ValidObjectGUID(eaf_Repository, pElement.ElementGUID) And pElement.ObjectType = ObjectType.otElement Then
                    CurrentTargetRERootPackageElement = eaf_Repository.GetPackageByGuid(pElement.ElementGUID)
                Else
                    xeaLogger.reportApplicationError("Related element - does not have a valid package location on load", "")
                End If
            End If
            refreshclb(clbRelatedElements, CurrentTargetRERootPackageElement, RET, REST)
        Catch ex As Exception
            Dim e As Exception = ex : xeaLogger.reportException(e.ToString, "")
        End Try
    End Sub


    Private Sub I_FG_Control_RefreshControl() Implements I_FG_Control.RefreshControl
        refreshControl()
    End Sub

    ''' <summary>
    ''' Fills the list from CurrentTargetRERootPackageElement when set, falling back to
    ''' pTargetPackage, and ticks each entry already connected to the panel's element. The snapshot
    ''' lists are cleared here but only refilled while initialFlag is True, so callers set it first.
    ''' </summary>
    Private Sub refreshclb(clb As CheckedListBox, pTargetPackage As EA.Package, pRET As String, PREST As String)
        Try
            Dim e As ArrayList
            If Not CurrentTargetRERootPackageElement Is Nothing Then
                e = getelementNameIDs(CurrentTargetRERootPackageElement, pRET, PREST, True)
            Else
                e = getelementNameIDs(pTargetPackage, pRET, PREST, True)
            End If

            Dim keepelist As New ArrayList
            For Each e3 As eNameID In e
                keepelist.Add(e3.eID)
            Next

            TargetElementsDictionary.Clear()
            clb.Items.Clear()
            lbREC.Text = "select " & pRET & " target element(s) from " & e.Count & " element(s) below"
            ' The tooltip, when present, overrides the count message just built.
            If Len(myToolTip) > 0 Then lbREC.Text = myToolTip
    
            InitiallyConnectedElements.Clear()
            InitiallyNOTConnectedElements.Clear()
            If e.Count > 0 Then
                Dim lii As Integer
                For Each eni As eNameID In e
                    lii = 0 ' index in checklistbox of added element - needed for check state later
                    ' Repeated names get a star prefix until unique; three elements named Pump
                    ' show as Pump, *Pump and **Pump. After about a hundred prefixes it stops and
                    ' uses a fixed text instead.
                    If TargetElementsDictionary.ContainsKey(eni.eName) Then
                        'repeated name
                        Dim myname As String = eni.eName
                        Dim loopprev As Integer = 100
                        Do While TargetElementsDictionary.ContainsKey(myname)
                            myname = "*" & myname
                            loopprev = loopprev - 1
                            If loopprev < 0 Then
                                myname = "CANNOT SORT OUT NAME DUE TO DUPLICATE"
                                Exit Do
                            End If
                        Loop
                        TargetElementsDictionary.Add(myname, eni.eID)

                        Dim NCL As New NewCheckboxListItem
                        NCL.text = myname
                        NCL.tag = eni.eID
                        ' Items.Add returns the new entry's index, which SetItemChecked needs
                        ' below; the tag carries the element ID that UpdateElement compares
                        ' against the snapshots.
                        lii = clb.Items.Add(NCL)
                    Else
                        TargetElementsDictionary.Add(eni.eName, eni.eID)

                        Dim NCL As New NewCheckboxListItem
                        NCL.text = eni.eName
                        NCL.tag = eni.eID
                        lii = clb.Items.Add(NCL)
                    End If
                    ' determine if eid is initially connected to current element
                    Dim pNE As EA.Element = eaf_Repository.GetElementByID(eni.eID)
                    ' Ticks and snapshot entries are only produced when the panel item is an
                    ' element; for other item kinds every entry starts unticked and both snapshots
                    ' stay empty.
                    If myPanel.EAItem.xeaType = xeaObject.xeaObjectType.otElement Then
                        Dim pCE As EA.Element = myPanel.EAItem.EAItemObject
                        If isConnectedToRelateElement(pCE, pNE, RCT, RCST) Then
                            If initialFlag Then InitiallyConnectedElements.Add(eni.eID)
                            clb.SetItemChecked(lii, True)
                        Else
                            If initialFlag Then InitiallyNOTConnectedElements.Add(eni.eID)
                        End If
                    End If
                Next
                lbREC.Text = "Target package: " & CurrentTargetRERootPackageElement.Name
            End If
        Catch ex As Exception
            Dim e As Exception = ex : xeaLogger.reportException("REC Refresh clb Exception", e.ToString)
        End Try

        ' Cleared even after an exception, so later refreshes that do not reset it leave the
        ' recorded starting state alone.
        initialFlag = False
    End Sub

    ''' <summary>
    ''' Applies tick changes as connector edits. A locked panel changes nothing. If the panel's
    ''' element appears on the current diagram, that diagram is saved before the edits and reloaded
    ''' afterwards so the new or removed connectors appear. Always returns True, even when an edit
    ''' throws.
    ''' </summary>
    Public Function UpdateElement() As Boolean Implements I_FG_Control.UpdateElement
        Try

            If myPanel.LockedItem Then Return True
            Dim m As Boolean = False
            Dim d1 As EA.Diagram = eaf_Repository.GetCurrentDiagram
            If xeaElement.isElementInDiagram(d1, myPanel.Element) Then
                eaf_Repository.SaveDiagram(d1.DiagramID)
                m = True
            End If

            For Each c As Object In clbRelatedElements.Items
                ' Items ticked and already connected, or unticked and never connected, need no
                ' repository change and are skipped.
                If clbRelatedElements.CheckedItems.Contains(c) Then
                    If InitiallyNOTConnectedElements.Contains(c.tag) Then
                        ' should be connected but is not
                        xeaConnector.addConnectionBetweenElements(eaf_Repository, myPanel.Element, c.tag, RCT, RCST)
                    End If
                Else
                    If InitiallyConnectedElements.Contains(c.tag) Then
                        ' not checked but still connected
                        xeaConnector.deleteConnectionBetweenElements(eaf_Repository, myPanel.Element, c.tag, RCT, RCST)
                    End If
                End If
            Next

            If m Then
                eaf_Repository.ReloadDiagram(d1.DiagramID)
            End If
            eaf_Repository.RefreshOpenDiagrams(True)

        Catch ex As Exception
            Dim e As Exception = ex : xeaLogger.reportException(e.ToString, "")
        End Try
        Return True
    End Function

    Private _MandatoryNotEntered As Boolean = False
    ''' <summary>
    ''' Reads the backing field, which this class never assigns, and the setter ignores the value,
    ''' so it reads False.
    ''' </summary>
    Public Property MandatoryNotEntered As Boolean Implements eaFormslibrary.Interfaces.I_CD.MandatoryNotEntered
        Get
            Return _MandatoryNotEntered
        End Get
        Set(value As Boolean)
        End Set
    End Property


    ''' <summary>
    ''' Returns True if pCurrentElement has a connector to pTElement whose Type and Stereotype equal
    ''' pRCT and pRCST exactly; an exception gives False.
    ''' </summary>
    Private Function isConnectedToRelateElement(pCurrentElement As EA.Element, pTElement As EA.Element, pRCT As String, pRCST As String) As Boolean
        Try
            Dim tElementID As Integer = pTElement.ElementID
            ' When the two IDs match, only self-loop connectors, with client and supplier both the
            ' element, count.
            If pCurrentElement.ElementID = pTElement.ElementID Then
                ' special case where sourece and target elements are the same use the object based connectors
                For tcC As Integer = 0 To pCurrentElement.Connectors.Count - 1
                    Dim pConn1 As EA.Connector = pCurrentElement.Connectors.GetAt(tcC)
                    If pConn1.SupplierID = pCurrentElement.ElementID And pConn1.ClientID = pCurrentElement.ElementID Then
                        ' this is a connector
                        If pConn1.Type = pRCT Then
                            If pConn1.Stereotype = pRCST Then
                                Return True
                            End If
                        End If
                    End If
                Next
            Else
                For eci As Integer = 0 To pCurrentElement.Connectors.Count - 1
                    Dim pConn1 As EA.Connector = pCurrentElement.Connectors.GetAt(eci)
                    ' Self-loops are skipped here; the far end is whichever side is not the
                    ' current element, e.g. client 10 and supplier 42 seen from element 10 gives
                    ' testID 42.
                    If pConn1.SupplierID <> pConn1.ClientID Then
                        Dim testID As Integer = pConn1.SupplierID
                        If testID = pCurrentElement.ElementID Then testID = pConn1.ClientID
                        If testID = tElementID Then
                            If pConn1.Type = pRCT And pConn1.Stereotype = pRCST Then

                                Return True
                            End If
                        End If
                    End If
                Next
            End If


        Catch ex As Exception
            Dim e As Exception = ex : xeaLogger.reportException("REC Connected to Relate Element Exception", e.ToString)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Collects matching elements from pPackage, from elements nested under each of its elements,
    ''' and from all subpackages. Only the pTop call clears the shared list, so recursive calls pass
    ''' False to keep adding.
    ''' </summary>
    Private Function getelementNameIDs(pPackage As EA.Package, pRET As String, pREST As String, pTop As Boolean) As ArrayList
        Try
            If pTop Then myeNameIDList.Clear()
            ' The picker's placeholder text counts as an empty type, which then matches only
            ' elements whose Type is empty.
            If pRET = "Select from list or type element type" Then pRET = ""
            If Not pPackage Is Nothing Then
                ' "<All>" becomes empty, and an empty stereotype matches every stereotype.
                If pREST = "<All>" Then pREST = ""
                Dim C As Integer = pPackage.Elements.Count

                For ei As Integer = 0 To C - 1
                    Dim pE As EA.Element = pPackage.Elements.GetAt(ei)
                    If pE.Type = pRET And (pE.Stereotype = pREST Or pREST = "") Then
                        ' REST blank legal as 2nd pass option for elements of type ret that have no stereotype
                        If pE.ElementID > 0 Then myeNameIDList.Add(New eNameID(pE.Name, pE.ElementID))
                    End If
                    ' Nested elements are searched whether or not the parent matched, so matching
                    ' children under non-matching parents are still found.
                    getsubelementNameIDs(pE, pRET, pREST)
                Next

                Dim p As Integer = pPackage.Packages.Count
                For S As Integer = 0 To p - 1
                    Dim pPack As EA.Package = pPackage.Packages.GetAt(S)
                    getelementNameIDs(pPack, pRET, pREST, False)
                Next
            End If
        Catch ex As Exception
            Dim e As Exception = ex : xeaLogger.reportException("REC getElement Exception", e.ToString)
        End Try
        Return myeNameIDList
    End Function

    ''' <summary>
    ''' Applies the same type and stereotype filter to elements nested under pElement at any depth,
    ''' adding to the shared list.
    ''' </summary>
    Private Function getsubelementNameIDs(pElement As EA.Element, pRET As String, pREST As String) As ArrayList
        Try
            If Not pElement Is Nothing Then
                If pREST = "<All>" Then pREST = ""

                Dim C As Integer = pElement.Elements.Count

                For ei As Integer = 0 To C - 1
                    Dim pE As EA.Element = pElement.Elements.GetAt(ei)
                    If pE.Type = pRET And (pE.Stereotype = pREST Or pREST = "") Then
                        If pE.ElementID > 0 Then myeNameIDList.Add(New eNameID(pE.Name, pE.ElementID))
                    End If

                    getsubelementNameIDs(pE, pRET, pREST)
                Next

            End If
        Catch ex As Exception
            Dim e As Exception = ex : xeaLogger.reportException("REC getsubElement Exception", e.ToString)
        End Try
        Return myeNameIDList
    End Function

    ''' <summary>
    ''' Lets the user pick a new root package in EA's construct picker, limited to packages,
    ''' remembers it for this control's GUID and rebuilds the list with a fresh snapshot.
    ''' </summary>
    Private Sub btLocation_Click(sender As Object, e As EventArgs) Handles btLocation.Click
        Try
            Dim invoke As String = "IncludedTypes=Package"
            Me.BringToFront()
            Dim result1 As Integer = eaf_Repository.InvokeConstructPicker(invoke)
            If result1 > 0 Then
                Dim pE As EA.Element = eaf_Repository.GetElementByID(result1)
                CurrentTargetRERootPackageElement = eaf_Repository.GetPackageByGuid(pE.ElementGUID)
                ' Removing first keeps Add from throwing on an existing key, so a second choice
                ' replaces the first.
                If FG_GUIDElementIDHelper.GUIDElementDictionary.ContainsKey(ControlGUID) Then FG_GUIDElementIDHelper.GUIDElementDictionary.Remove(ControlGUID)
                FG_GUIDElementIDHelper.GUIDElementDictionary.Add(ControlGUID, pE.ElementID)
                My.Settings.Save()
                ' Clearing the snapshot before refilling means ticks from the previous package
                ' cannot drive connector changes in UpdateElement.
                InitCLBChecks()
                refreshclb(clbRelatedElements, CurrentTargetRERootPackageElement, RET, REST)
            Else
                ' may have canceled out since already done - check control guid and dictionary
                If ControlGUID <> "" Then
                    Exit Sub
                End If
                VelriNex.eafMsgBox.say("Cannot select a model - select a view or package", MsgBoxStyle.OkOnly, MsgBoxStyle.Exclamation, "Invalid related element package selection", 0)
            End If
        Catch ex As Exception
            Dim e1 As Exception = ex : xeaLogger.reportException("REC New Exception", e1.ToString)
        End Try
    End Sub


End Class
End Namespace
