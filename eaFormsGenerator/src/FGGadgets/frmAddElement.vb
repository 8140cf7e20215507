' Implements a dialog that creates a new element and can connect it from an existing element. A
' constructor stores the repository, target and mode flags, and the Load handler fills the type
' and stereotype combo boxes. The two TextChanged handlers refill the stereotype lists whenever a
' type changes. btAdd_Click builds the element under the package or the existing element, saves
' and refreshes it, then optionally adds a connector from the existing element to the new one. It
' reports the outcome through DialogResult: OK on success, Abort on failure.
Imports VelriNex
Imports VelriNex.util
Imports VelriNex.xeaObject

Namespace FGGadgets

Friend Class frmAddElement


    ''' <summary>
    ''' The existing element that the new element is added to or linked from; it is also the source
    ''' of the default type and stereotype selections.
    ''' </summary>
    Private _Element As EA.Element = Nothing
    ''' <summary>
    ''' Stays Nothing unless the six-argument constructor supplies it.
    ''' </summary>
    Private _Package As EA.Package = Nothing
    Private _Repository As EA.Repository = Nothing
    ''' <summary>
    ''' Chooses the window title and which connector controls are shown; the Load handler compares
    ''' it with fixed captions.
    ''' </summary>
    Private _FormType As String = ""
    Private _FormMDG As String = ""
    Private Const cDefaultConnector As String = "Dependency"


    ''' <summary>
    ''' When True, a connector type must be chosen and a connector is created after the element.
    ''' </summary>
    Private _isLinked As Boolean = True
    ''' <summary>
    ''' When True, the new element is nested under _Element, or under _Package if _Element is a
    ''' Package-type element.
    ''' </summary>
    Private _isOwned As Boolean = False

    ''' <summary>
    ''' Creates the dialog without a package or form type, so Load takes the Case Else branch. Any
    ''' exception is only logged, which leaves later fields at their defaults.
    ''' </summary>
    Public Sub New(ByVal pRepository As EA.Repository, ByRef pElement As EA.Element, ByVal pLink As Boolean, ByVal pOwned As Boolean)

        ' This call is required by the designer.
        Try
            InitializeComponent()
            _Repository = pRepository
            _Element = pElement
            _isLinked = pLink
            _isOwned = pOwned

        Catch ex As Exception
            pririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Creates the dialog with the full context. pType should match one of the captions in the Load
    ''' handler's Select Case.
    ''' </summary>
    Public Sub New(ByRef pRepository As EA.Repository, ByRef pPackage As EA.Package, ByRef pElement As EA.Element, ByVal pLink As Boolean, ByVal pOwned As Boolean, ByVal pType As String)

        ' This call is required by the designer.
        Try
            InitializeComponent()
            _Repository = pRepository
            _Package = pPackage
            _Element = pElement
            _isLinked = pLink
            _isOwned = pOwned
            _FormType = pType
        Catch ex As Exception
            pririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
        ' Add any initialization after the InitializeComponent() call.


    End Sub

    Private Sub frmAddElement_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            cbElementType.Text = "Select from list or type element type"
            cbElementType.Items.Clear()

            ' The returned type list is filtered so that a package cannot be created as an element
            ' here.
            For Each lElementType In eaFormslibrary.reference.ReferenceTypeLists.CreateElementTypesList(_Repository, "")

                If lElementType <> "Package" Then
                    cbElementType.Items.Add(lElementType)
                End If

            Next
            cbElementType.Sorted = True

            ' Changing the selection can raise cbElementType_TextChanged. The stereotype list is
            ' cleared and refilled just below, so the list built here is the one that stays. A
            ' Nothing _Element throws at this point, and the catch only logs it, so the lists that
            ' follow stay empty.
            cbElementType.SelectedItem = _Element.Type

            If Not (_FormMDG = "" Or _FormMDG = "EA Core Elements") Then
                cbElementStereotype.Text = "No stereotypes for MDG"
            End If
            cbElementStereotype.Items.Clear()

            For Each lES In xeaElement.getListOfElementStereotypes(_Repository, _Element.Type)
                Dim lStereotype As String = lES
                cbElementStereotype.Items.Add(lStereotype)
            Next

            If cbElementStereotype.Items.Count > 0 Then
                If cbElementStereotype.Items.Contains("Select from list") Then
                    ' Removes the placeholder entry that the lookup can return, so that it cannot
                    ' be chosen as a real stereotype.
                    cbElementStereotype.Items.Remove("Select from list")
                End If
            End If

            cbElementStereotype.Sorted = True
            cbElementStereotype.SelectedItem = _Element.Stereotype

            cbConnectorType.Items.Clear()

            Dim clist As ArrayList = eaFormslibrary.reference.ReferenceRelatedElement.getREConnectorTypes(_Repository, _FormMDG)

            For Each lType In clist
                cbConnectorType.Items.Add(lType)
            Next

            If cbConnectorType.Items.Count > 0 Then
                cbConnectorType.Sorted = True
            Else
                ' Offers "Dependency" only when no connector types are found. The Select Case
                ' below replaces this text with the placeholder for every form type except "Add
                ' owned element".
                cbConnectorType.Items.Add(cDefaultConnector)
                cbConnectorType.Text = cDefaultConnector
            End If

            Select Case _FormType

                Case "Add linked element"
                    cbConnectorType.Text = "Select from list"
                    Me.Text = "Add linked element"

                Case "Add Owned and linked element"
                    cbConnectorType.Text = "Select from list"
                    Me.Text = "Add owned and linked element"

                Case "Add owned element"
                    ' An owned-only element gets no connector, so the connector inputs and their
                    ' labels are hidden.
                    cbConnectorType.Visible = False
                    cbConnectorStereotype.Visible = False
                    Label4.Visible = False
                    Label6.Visible = False
                    Me.Text = "Add owned element"

                Case Else
                    cbConnectorType.Text = "Select from list"
            End Select


            cbConnectorStereotype.Items.Clear()

            ' Passes an empty type so the list holds the connector stereotypes for no particular
            ' connector type.
            For Each lcs In eaFormslibrary.reference.ReferenceRelatedElement.getREConnectorStereotypes(_Repository, "")
                cbConnectorStereotype.Items.Add(lcs)
            Next

            If cbConnectorStereotype.Items.Count > 0 Then
                If cbConnectorStereotype.Items.Contains("Select from list of type stereotype") Then
                    cbConnectorStereotype.Items.Remove("Select from list of type stereotype")
                End If
            End If

            ' Sorted stays set, so stereotypes added later by cbConnectorType_TextChanged are also
            ' put in order.
            cbConnectorStereotype.Sorted = True
        Catch ex As Exception
            pririLia.xeaLogger.reportException(ex.ToString, "")
        End Try

    End Sub

    Private Sub btAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAdd.Click
        Try

            ' The package is required only when the new element goes into it. The four-argument
            ' constructor never sets _Package, so such a form can only add under a non-package element.
            If _Element IsNot Nothing AndAlso (_Package IsNot Nothing OrElse (_isOwned AndAlso _Element.Type <> "Package")) Then
                Dim lElement As EA.Element = Nothing

                If _isLinked Then
                    ' Checked before anything is created, so a missing connector type leaves no
                    ' element behind. The dialog stays open for another try.
                    If cbConnectorType.Text = "" Or cbConnectorType.Text = "Select from list" Then
                        velriNex.eafMsgBox.say("You need to specify a valid connector type - please try again",
                        MsgBoxStyle.OkOnly, MsgBoxStyle.Information, "Select a valid connector", 0)
                        Exit Sub
                    End If
                End If

                If _isOwned Then
                    If _Element.Type = "Package" Then
                        ' A Package-type element cannot hold the child directly, so the child goes
                        ' into the package's collection. For example, with _isOwned True and
                        ' _Element.Type "Package", the new element is added through _Package.
                        lElement = _Package.Elements.AddNew(tbName.Text, cbElementType.Text)
                        ' Converts the rich text editor's RTF into the notes format before saving.
                        lElement.Notes = TextConversion.convertRTF2EA(_Repository, eRTB.myRTF)
                        ' Saves the element so that it has an ElementID before the connector's
                        ' SupplierID reads it.
                        lElement.Update()
                        _Package.Elements.Refresh()
                    Else
                        lElement = _Element.Elements.AddNew(tbName.Text, cbElementType.Text)
                        lElement.Notes = TextConversion.convertRTF2EA(_Repository, eRTB.myRTF)
                        lElement.Update()
                        _Element.Elements.Refresh()
                    End If
                Else
                    ' Not owned means it goes straight into the package. The guard above ensures
                    ' _Package is set on this path.
                    lElement = _Package.Elements.AddNew(tbName.Text, cbElementType.Text)
                    lElement.Notes = TextConversion.convertRTF2EA(_Repository, eRTB.myRTF)
                    lElement.Update()
                    _Package.Elements.Refresh()
                End If

                If _isLinked Then

                    If cbConnectorType.Text = "" Or cbConnectorType.Text = "Select from list" Then
                        velriNex.eafMsgBox.say("You need to specify a valid connector type - please try again",
                        MsgBoxStyle.OkOnly, MsgBoxStyle.Question, "Select a valid connector", 0)

                        Exit Sub
                    End If

                    ' The connector belongs to the existing element, which makes that element the
                    ' client and the new element the supplier.
                    Dim lConnector As EA.Connector = _Element.Connectors.AddNew("", cbConnectorType.Text)

                    Dim lError As String = _Element.Connectors.GetLastError()

                    ' Any text is used as typed, including an empty stereotype.
                    lConnector.Stereotype = cbConnectorStereotype.Text
                    lConnector.SupplierID = lElement.ElementID
                    lConnector.Update()
                    _Element.Connectors.Refresh()

                    lElement.Connectors.Refresh()
                    If _Package IsNot Nothing Then _Package.Elements.Refresh()
                End If

                Me.DialogResult = DialogResult.OK
                Me.Close()
                ' Leaves before the Abort assignment below, so the OK result is kept.
                Exit Sub
            Else
                velriNex.eafMsgBox.say("Unable to add to non-exisitant element/package", MsgBoxStyle.OkOnly,
                MsgBoxStyle.Exclamation, "Non existant element / package", 0)
            End If
        Catch ex As Exception
            pririLia.xeaLogger.reportException(ex.ToString, "")
        End Try

        ' Reached after an exception or a missing target. On a modal dialog, setting DialogResult
        ' closes it with Abort.
        Me.DialogResult = DialogResult.Abort

    End Sub

    ''' <summary>
    ''' Runs on every edit or selection of the element type, so typed text also re-queries the
    ''' stereotypes for the partial type name.
    ''' </summary>
    Private Sub cbElementType_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbElementType.TextChanged
        Try
            cbElementStereotype.Items.Clear()

            For Each lES In eaFormslibrary.reference.ReferenceRelatedElement.getREElementStereotypes(_Repository, cbElementType.Text)
                cbElementStereotype.Items.Add(lES)
            Next

            If cbElementStereotype.Items.Contains("Select from list of type stereotype") Then
                cbElementStereotype.Items.Remove("Select from list of type stereotype")
            End If
            cbElementStereotype.Sorted = True
        Catch ex As Exception
            pririLia.xeaLogger.reportException(ex.ToString, "")
        End Try


    End Sub

    Private Sub cbConnectorType_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbConnectorType.TextChanged
        Try
            cbConnectorStereotype.Items.Clear()

            ' The placeholder is not a real type, so it is replaced by an empty filter, giving the
            ' same list that Load shows.
            If cbConnectorType.Text = "Select from list" Then
                For Each lcs In eaFormslibrary.reference.ReferenceRelatedElement.getREConnectorStereotypes(_Repository, "")
                    cbConnectorStereotype.Items.Add(lcs)
                Next

            Else

                For Each lcs In eaFormslibrary.reference.ReferenceRelatedElement.getREConnectorStereotypes(_Repository, cbConnectorType.Text)
                    cbConnectorStereotype.Items.Add(lcs)
                Next

            End If

            If cbConnectorStereotype.Items.Count > 0 Then
                If cbConnectorStereotype.Items.Contains("Select from list of type stereotype") Then
                    cbConnectorStereotype.Items.Remove("Select from list of type stereotype")
                End If
            End If
        Catch ex As Exception
            pririLia.xeaLogger.reportException(ex.ToString, "")
        End Try

    End Sub

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        Try
            ' Cancel is returned without changing the repository.
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            pririLia.xeaLogger.reportException(ex.ToString, "")
        End Try

    End Sub

End Class

End Namespace
