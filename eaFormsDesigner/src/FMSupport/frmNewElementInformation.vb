' Collects the name, description, element type, stereotypes and optional MDG for a new form, and
' writes them into the shared form definition EFCP.eaf_FD, which Load replaces with a fresh one.
' Choosing an MDG entry drives the rest: its handler records currentMDG, switches the controls
' between the core and MDG layouts, and refills the element type list. Selecting an element type
' then either refills the stereotype list or looks up the MDG item's core type. Save checks the
' entries, writes them into eaf_FD and only then sets DialogResult to OK, so an OK result marks a
' definition that passed every check. Each handler logs its exceptions instead of rethrowing them.
Imports eaFormslibrary
Imports VelriNex
Imports PririLia
Imports PririLia.xeaLogger

Namespace FMSupport
Friend Class frmNewElementInformation

    ''' <summary>
    ''' Holds "EA Core Elements", "" or the selected MDG name; it is passed to
    ''' CreateElementTypesList and stored as eaf_FD.MDG on save.
    ''' </summary>
    Private currentMDG As String = ""

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Order matters: setElementMDGList selects the core entry, whose handler sets currentMDG
    ''' before setElementList runs again here. The placeholder texts set afterwards override
    ''' anything the handlers wrote.
    ''' </summary>
    Private Sub frmNewElementInformation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            EFCP.eaf_FD = New FormDefinitions.FormDefinition
            tbName.Text = "Enter a unique name for form"
            setElementMDGList()
            setElementList()

            tbStereotypes.Text = "<All>"
            rtbNotes.Text = "Enter a description for the form"
        Catch ex As Exception
            ' A failure is only logged, so the dialog still opens with whatever was filled in.
            reportApplicationError("Create new form - Load exception", ex.ToString)
        End Try
    End Sub

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        Me.Close()
    End Sub

    Private Sub btSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSave.Click
        Try
            ' The exact placeholder text from Load is rejected, as is an empty name, so the two
            ' strings must stay identical. The designer's default text is overwritten in Load and
            ' plays no part here.
            If tbName.Text <> "Enter a unique name for form" AndAlso tbName.Text <> "" Then
                EFCP.eaf_FD.Name = tbName.Text
            Else
                ' ask for unique name
                eafMsgBox.say("Please enter a name for your form", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, Microsoft.VisualBasic.MsgBoxStyle.Question, "Form name", 0)
                ' Exit Sub skips the Me.Close at the end, so a rejected entry leaves the dialog
                ' open for correction; the same holds for each later check.
                Exit Sub
            End If

            ' Notes and the later fields are written before their checks, so after a rejected
            ' attempt eaf_FD can hold partial values; only an OK result marks a complete one.
            EFCP.eaf_FD.Notes = rtbNotes.Text
            If rtbNotes.Text = "Enter a description for the form" OrElse rtbNotes.Text = "" Then
                ' ask for description
                eafMsgBox.say("Please provide a description for your form", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, Microsoft.VisualBasic.MsgBoxStyle.Question, "Form Description", 0)

                Exit Sub
            End If
            ' An empty or core selection stores the chosen element type directly; any other entry
            ' is an MDG and goes to the Else branch.
            If cbListofMDGs.Text = "" Or cbListofMDGs.Text = "EA Core Elements" Then

                EFCP.eaf_FD.FormEAItemType = cbElementType.Text
                EFCP.eaf_FD.MDG = currentMDG

                Dim tWorkString As String = tbStereotypes.Text
                    ' "<All>" marks that there is no stereotype filter, so it is converted as an
                    ' empty CSV string.
                    If tWorkString = "<All>" Then tWorkString = ""
                    EFCP.eaf_FD.Stereotypes = util.CSVArrayListConversion.convertComplexCSVtoArrayList(tWorkString)

                    If cbElementType.Text = "" Then
                        ' ask for element type
                        VelriNex.eafMsgBox.say("Please select an Element Type", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, Microsoft.VisualBasic.MsgBoxStyle.Question, "Element type", 0)

                        Exit Sub
                    End If
            Else
                ' In MDG mode the element combo lists MDG types, so the selected one becomes
                ' MDGStereotype. The core type that cbFormType_SelectedIndexChanged looked up
                ' becomes FormEAItemType.
                EFCP.eaf_FD.FormEAItemType = tbMDGElement.Text
                EFCP.eaf_FD.MDGStereotype = cbElementType.Text
                EFCP.eaf_FD.MDG = currentMDG

                If tbMDGElement.Text = "" Then
                    eafMsgBox.say("Please select an MDG Element Type", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, Microsoft.VisualBasic.MsgBoxStyle.Question, "MDG", 0)
                    Exit Sub
                End If
            End If

            ' Reached only when every check passed. After an exception, Close still runs below,
            ' but DialogResult is not set to OK.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception

            xeaLogger.reportApplicationError("New form information exception", ex.ToString)
        End Try
        Me.Close()

    End Sub

    ''' <summary>
    ''' Runs on every change of element selection, including the index 0 that setElementList sets.
    ''' </summary>
    Private Sub cbFormType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbElementType.SelectedIndexChanged
        Try
            Dim currentStereotype As String = "Class"
            If cbElementType.SelectedItem IsNot Nothing AndAlso cbElementType.SelectedItem IsNot "" Then
                currentStereotype = cbElementType.SelectedItem.ToString
                ' get MDG selected if any
                Dim tWorkString As String = cbListofMDGs.SelectedItem.ToString

                ' For core elements, the list is reloaded with the stereotypes of the chosen type
                ' and the filter resets to all.
                If tWorkString = "EA Core Elements" Or tWorkString = "" Then
                    updateStereotypes(currentStereotype)
                    tbStereotypes.Text = "<All>"
                Else
                    ' mdg : get core element
                    tbMDGElement.Text = MDG.MDGInformation.CoreElementType(tWorkString, currentStereotype)
                    tbStereotypes.Text = currentStereotype
                End If
            End If
        Catch ex As Exception
            xeaLogger.reportApplicationError("Create new form - Creating stereotype list exception", ex.ToString)
        End Try

    End Sub

    Private Sub lstbStereotypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstbStereotypes.SelectedIndexChanged
        Try
            Dim selectedStereotypes As New ArrayList
            For Each tStereotypeString As String In lstbStereotypes.SelectedItems
                selectedStereotypes.Add(tStereotypeString)
            Next
            ' With nothing selected, the text falls back to "<All>", which Save turns back into no
            ' filter.
            If selectedStereotypes.Count = 0 Then selectedStereotypes.Add("<All>")
            tbStereotypes.Text = VelriNex.util.CSVArrayListConversion.convertArrayListIntoCSV(selectedStereotypes)

        Catch ex As Exception
            xeaLogger.reportApplicationError("lstbStereotypes_SelectedIndexChanged exception", ex.ToString)
        End Try

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' Opens the help file at a fixed topic; a failure is only logged.
            eaFormslibrary.support.HelpHelper.helpFor(Me, "eaFormsHelp.chm", 1686)
        Catch ex As Exception
            xeaLogger.reportApplicationError("Create new form -getting help exception", ex.ToString)
        End Try

    End Sub

    Private Sub setElementList()
        Try
            ' Clearing first keeps repeated calls from adding duplicate entries.
            cbElementType.Items.Clear()
            ' The list depends on currentMDG, so callers set that field before calling.
            For Each itemName As Object In eaFormslibrary.reference.ReferenceTypeLists.CreateElementTypesList(eaFormslibrary.EFCP.eaf_Repository, currentMDG)
                cbElementType.Items.Add(itemName)
            Next
            ' With no items nothing is preselected. Setting index 0 raises
            ' cbFormType_SelectedIndexChanged, which fills the stereotype list.
            If cbElementType.Items.Count > 0 Then
                cbElementType.SelectedIndex = 0
            End If
        Catch ex As Exception
            xeaLogger.reportApplicationError("Create new form - setElementList exception", ex.ToString)
        End Try
    End Sub

    Private Sub updateStereotypes(ByVal pElementType As String)
        Try
            ' An empty type leaves the current stereotype list as it is rather than clearing it.
            If pElementType <> "" Then
                lstbStereotypes.Items.Clear()
                Dim tListOfStereotypes As ArrayList
                Dim ts As Object
                tListOfStereotypes = xeaObject.xeaElement.getListOfElementStereotypes(eaFormslibrary.EFCP.eaf_Repository, pElementType)
                For Each ts In tListOfStereotypes
                    lstbStereotypes.Items.Add(ts)
                Next
            End If
        Catch ex As Exception
            xeaLogger.reportApplicationError("Create new form - updateStereotypes exception", ex.ToString)
        End Try
    End Sub

    Private Sub setElementMDGList()
        Try
            Dim listOfMDGs As ArrayList
            Dim mdgItem As String
            listOfMDGs = MDG.MDGInformation.getArrayListOfMDGs(eaFormslibrary.EFCP.eaf_Repository)
            cbListofMDGs.Items.Clear()
            ' Sorting before the insert keeps "EA Core Elements" first, whatever the MDG names
            ' are.
            listOfMDGs.Sort()
            listOfMDGs.Insert(0, ("EA Core Elements"))

            For Each mdgItem In listOfMDGs
                cbListofMDGs.Items.Add(mdgItem)
            Next
            ' Selecting the entry raises cbMDG_SelectedIndexChanged, which sets currentMDG and
            ' fills the element list.
            cbListofMDGs.SelectedItem = "EA Core Elements"

        Catch ex As Exception
            xeaLogger.reportApplicationError("Create new form -  setMDGList exception", ex.ToString)
        End Try
    End Sub

    Private Sub cbMDG_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbListofMDGs.SelectedIndexChanged
        Try
            Dim tWorkString As String = ""
            If cbListofMDGs.SelectedItem.ToString = "EA Core Elements" Or cbListofMDGs.SelectedItem.ToString = "" Then
                tWorkString = ""
                disableMDGItems()
                currentMDG = "EA Core Elements"
                Dim currentElementType As String = ""
                If cbElementType.SelectedItem IsNot Nothing Then
                    currentElementType = cbElementType.SelectedItem.ToString
                End If
                ' With no element selected this passes "", which leaves the stereotype list
                ' unchanged.
                updateStereotypes(currentElementType)

            Else
                currentMDG = cbListofMDGs.SelectedItem.ToString
                ' If update returns False, currentMDG is cleared, so the setElementList call below
                ' receives "".
                If MDG.MDGInformation.update(currentMDG) Then
                    currentMDG = cbListofMDGs.SelectedItem.ToString
                    enableMDGItems()
                    ' These are cleared before setElementList, whose first-item selection refills
                    ' tbMDGElement through the element handler.
                    tbMDGElement.Text = ""
                    cbElementType.Text = ""
                Else
                    currentMDG = ""
                End If
            End If
            ' Runs for both branches, so the element list always matches the new currentMDG.
            setElementList()
        Catch ex As Exception
            xeaLogger.reportApplicationError("Create new form -  MDG selected index changed exception", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the core layout by reversing each setting made in enableMDGItems.
    ''' </summary>
    Private Sub disableMDGItems()
        ' disable mdg specific items on form 
        Try
            lbMDGElement.Visible = False
            tbMDGElement.Visible = False

            lstbStereotypes.Visible = True
            tbStereotypes.ReadOnly = False
            lbStereotypes.Visible = True
            tbStereotypes.Visible = True

            lbFormType.Text = "Element Type"
        Catch ex As Exception
            xeaLogger.reportApplicationError("disableMDGItems exception", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' In the MDG layout, stereotype editing is hidden and a read-only box shows the core type of
    ''' the selected MDG type.
    ''' </summary>
    Private Sub enableMDGItems()
        ' enable mdg specific items on form 
        Try
            lbMDGElement.Visible = True
            tbMDGElement.Visible = True

            lstbStereotypes.Visible = False
            tbStereotypes.ReadOnly = True
            lbStereotypes.Visible = False
            tbStereotypes.Visible = False

            lbFormType.Text = "MDG Type"
            lbMDGElement.Text = "EA Core Type"
            tbMDGElement.ReadOnly = True
        Catch ex As Exception
            xeaLogger.reportApplicationError("enableMDGItems exception", ex.ToString)
        End Try
    End Sub

End Class
End Namespace
