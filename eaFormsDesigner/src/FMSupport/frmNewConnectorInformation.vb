' Collects the details of a new connector form (name, description, connector type, MDG and
' stereotypes) into a fresh eaf_FD held on eaFormslibrary.EFCP. Load replaces eaf_FD, then fills
' the MDG combo and the connector list. Picking an MDG switches the layout between core mode,
' where stereotypes can be picked or typed, and MDG mode, where a read-only core type is shown; it
' then reloads connector types for currentMDG. Picking a connector type fills either the
' stereotype list or the core-type box. Save checks the fields in order and sets DialogResult to
' OK only when all of them pass.
Namespace FMSupport
Friend Class frmNewConnectorInformation
    ''' <summary>
    ''' Holds "EA Core Elements" in core mode, the chosen MDG name, or "" when MDGInformation.update
    ''' fails. It feeds CreateConnectorTypesList and is copied into eaf_FD.MDG on save.
    ''' </summary>
    Dim currentMDG As String = ""

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Form"
    Private Sub frmNewConnectorInformation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' As for element forms, btSave fills in a new definition, not the one selected.
            eaFormslibrary.EFCP.eaf_FD = New eaFormslibrary.FormDefinitions.FormDefinition
            ' btSave compares against this same literal to detect an unedited name, so both must
            ' change together.
            tbName.Text = "Enter a unique name for form"
            ' Setting the MDG selection raises cbMDG_SelectedIndexChanged, which sets currentMDG
            ' and already reloads the connector list; the next call fills it again for that same
            ' currentMDG.
            setConnectorMDGList()
            setConnectorList()
            ' "<All>" means no stereotype filter; btSave turns it into an empty CSV string.
            tbStereotypes.Text = "<All>"
            rtbNotes.Text = "Enter a description for the form"
        Catch ex As Exception
            PririLia.xeaLogger.reportApplicationError("Create new form - Load exception", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Set MDG List for form elements
    ''' </summary>
    Private Sub setConnectorMDGList()
        Dim MDGList As ArrayList    'arraylist of string
        Dim MDGItem As String
        Try
            MDGList = VelriNex.MDG.MDGInformation.getArrayListOfMDGs(eaFormslibrary.EFCP.eaf_Repository)
            cbListofMDGs.Items.Clear()
            ' Sorting before the insert keeps the core entry first whatever the MDG names sort to.
            MDGList.Sort()
            MDGList.Insert(0, "EA Core Elements")
            For Each MDGItem In MDGList
                cbListofMDGs.Items.Add(MDGItem)
            Next
            ' Selecting the item raises cbMDG_SelectedIndexChanged, which puts the form into core
            ' mode.
            cbListofMDGs.SelectedItem = "EA Core Elements"
        Catch ex As Exception
            PririLia.xeaLogger.reportApplicationError("Create new form -  setMDGList exception", ex.ToString)
        End Try
    End Sub
    Private Sub btCancel_Click(sender As Object, e As EventArgs) Handles btCancel.Click
        'no elements created yet so simply close window
        Close()
    End Sub
    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        Try
            'collect data - form name
            If tbName.Text <> "Enter a unique name for form" AndAlso tbName.Text <> "" Then
                eaFormslibrary.EFCP.eaf_FD.Name = tbName.Text
            Else
                ' Exit Sub inside the Try skips the Close at the end, so a failed check leaves the
                ' dialog open for correction.
                VelriNex.eafMsgBox.say("Please enter a name for your form", MsgBoxStyle.OkOnly, MsgBoxStyle.Question, "Form name", 0)
                Exit Sub
            End If
            eaFormslibrary.EFCP.eaf_FD.Notes = rtbNotes.Text
            If rtbNotes.Text = "Enter a description for the form" OrElse rtbNotes.Text = "" Then
                VelriNex.eafMsgBox.say("Please provide a description for your form", MsgBoxStyle.OkOnly, MsgBoxStyle.Question, "Form Description", 0)
                Exit Sub
            End If
            'element properties
            If (cbListofMDGs.Text = "" Or (cbListofMDGs.Text = "EA Core Elements")) Then
                'element properties for the form creation process
                eaFormslibrary.EFCP.eaf_FD.FormEAItemType = cbElementType.Text
                eaFormslibrary.EFCP.eaf_FD.MDG = currentMDG
                Dim CSVList As String = tbStereotypes.Text
                ' For example "<All>" becomes "" and is converted to an empty stereotype list,
                ' while "a,b" is converted into its items.
                If CSVList = "<All>" Then
                    CSVList = ""
                End If
                eaFormslibrary.EFCP.eaf_FD.Stereotypes = VelriNex.util.CSVArrayListConversion.convertComplexCSVtoArrayList(CSVList)
                If cbElementType.Text = "" Then
                    VelriNex.eafMsgBox.say("Please select a connector Type", MsgBoxStyle.OkOnly, MsgBoxStyle.Question, "Element type", 0)
                    Exit Sub
                End If
            Else
                'element properties for the form creation process
                eaFormslibrary.EFCP.eaf_FD.FormEAItemType = tbMDGElement.Text
                eaFormslibrary.EFCP.eaf_FD.MDGStereotype = cbElementType.Text
                eaFormslibrary.EFCP.eaf_FD.MDG = currentMDG
                If tbMDGElement.Text = "" Then
                    VelriNex.eafMsgBox.say("Please select an MDG Connector Type", MsgBoxStyle.OkOnly, MsgBoxStyle.Question, "MDG", 0)
                    Exit Sub
                End If
            End If
            'if get here then return form information accepted
            DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            PririLia.xeaLogger.reportApplicationError("New form information exception", ex.ToString)
        End Try
        ' Also runs after a caught exception, which closes the dialog without OK.
        Close()
    End Sub
    Private Sub cbFormType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbElementType.SelectedIndexChanged
        Try
            Dim ElementType As String = "Association"
            If cbElementType.SelectedItem IsNot Nothing AndAlso cbElementType.SelectedItem.ToString <> "" Then
                ElementType = cbElementType.SelectedItem.ToString
                ' Reads the combo directly instead of the field of the same name.
                Dim currentMDG As String = cbListofMDGs.SelectedItem.ToString
                If (currentMDG = "EA Core Elements" Or currentMDG = "") Then
                    updateStereotypes(ElementType)
                    tbStereotypes.Text = "<All>"
                Else
                    ' For example, with MDG "M" and type "T" selected, tbMDGElement gets
                    ' CoreConnectorType("M", "T") and tbStereotypes shows "T".
                    tbMDGElement.Text = VelriNex.MDG.MDGInformation.CoreConnectorType(currentMDG, ElementType)
                    tbStereotypes.Text = ElementType
                End If
            End If
        Catch ex As Exception
            PririLia.xeaLogger.reportApplicationError("Create new form - Creating stereotype list exception", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Show the selected stereotypes as a list, or All when none is selected
    ''' </summary>
    Private Sub lstbStereotypes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstbStereotypes.SelectedIndexChanged
        Dim selectedStereotypes As ArrayList
        Dim itm As String
        Try
            selectedStereotypes = New ArrayList
            ' Copies every highlighted entry so that all of them go into the CSV text.
            For Each itm In lstbStereotypes.SelectedItems
                selectedStereotypes.Add(itm)
            Next
            ' With nothing highlighted the box shows "<All>", which btSave reads as no filter; two
            ' picks "a" and "b" give their CSV form instead.
            If selectedStereotypes.Count = 0 Then
                selectedStereotypes.Add("<All>")
            End If
            tbStereotypes.Text = VelriNex.util.CSVArrayListConversion.convertArrayListIntoCSV(selectedStereotypes)
        Catch ex As Exception
            PririLia.xeaLogger.reportApplicationError("lstbStereotypes_SelectedIndexChanged exception", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Link to help on this utility
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' Opens the help file at a fixed topic number with this form as owner.
            eaFormslibrary.support.HelpHelper.helpFor(Me, "eaFormsHelp.chm", 1686)
        Catch ex As Exception
            PririLia.xeaLogger.reportApplicationError("Create new form -getting help exception", ex.ToString)
        End Try
    End Sub
#End Region

#Region "Auxillary - set lists of element types and stereotypes"
    ''' <summary>
    ''' Fills the connector combo with the types for currentMDG. Preselecting the first entry raises
    ''' cbFormType_SelectedIndexChanged, which then fills the stereotypes or the core type for that
    ''' entry.
    ''' </summary>
    Private Sub setConnectorList()
        Dim elementType
        Try
            cbElementType.Items.Clear()
            For Each elementType In eaFormslibrary.reference.ReferenceTypeLists.CreateConnectorTypesList(eaFormslibrary.EFCP.eaf_Repository, Me.currentMDG)
                cbElementType.Items.Add(elementType)
            Next
            ' With no items nothing is preselected.
            If cbElementType.Items.Count > 0 Then
                cbElementType.SelectedIndex = 0
            End If
        Catch ex As Exception
            PririLia.xeaLogger.reportApplicationError("Create new form - setElementList exception", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the stereotype list with the stereotypes known for the given type. An empty type
    ''' leaves the list exactly as it was.
    ''' </summary>
    Private Sub updateStereotypes(pElementType As String)
        Dim estr
        Try
            If pElementType <> "" Then
                lstbStereotypes.Items.Clear()
                For Each estr In VelriNex.xeaObject.xeaElement.getListOfElementStereotypes(eaFormslibrary.EFCP.eaf_Repository, pElementType)
                    lstbStereotypes.Items.Add(estr)
                Next
            End If
        Catch ex As Exception
            PririLia.xeaLogger.reportApplicationError("Create new form - updateStereotypes exception", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Set MDG List for form elements
    ''' </summary>
    Private Sub setMDGList()
        Dim MDGList As ArrayList    'arraylist of string
        Dim MDGItem As String
        Try
            MDGList = VelriNex.MDG.MDGInformation.getArrayListOfMDGs(eaFormslibrary.EFCP.eaf_Repository)
            cbListofMDGs.Items.Clear()
            MDGList.Sort()
            MDGList.Insert(0, "EA Core Elements")
            For Each MDGItem In MDGList
                cbListofMDGs.Items.Add(MDGItem)
            Next
            cbListofMDGs.SelectedItem = "EA Core Elements"
        Catch ex As Exception
            PririLia.xeaLogger.reportApplicationError("Create new form -  setMDGList exception", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' MDG Selected Index Changed (user selects which MDG wants to use) - update MDG elements and stereotypes
    ''' </summary>
    Private Sub cbMDG_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbListofMDGs.SelectedIndexChanged
        Try
            Dim elementType As String = "" 'contains reference element type for MDG definition
            ' An empty or core selection restores the core layout.
            If (cbListofMDGs.SelectedItem.ToString = "EA Core Elements" Or cbListofMDGs.SelectedItem.ToString = "") Then
                elementType = ""
                disableMDGItems()   'go back to base elements
                currentMDG = "EA Core Elements"
                Dim selectedElement As String = ""
                If cbElementType.SelectedItem IsNot Nothing Then
                    selectedElement = cbElementType.SelectedItem.ToString
                End If
                ' With no connector selected, the empty string leaves the stereotype list
                ' unchanged.
                updateStereotypes(selectedElement)
            Else
                currentMDG = cbListofMDGs.SelectedItem.ToString
                ' When update returns False, currentMDG is blanked but the layout is not switched,
                ' so setConnectorList runs with "".
                If VelriNex.MDG.MDGInformation.update(currentMDG) Then
                    currentMDG = cbListofMDGs.SelectedItem.ToString
                    enableMDGItems()
                    ' Clears the previous connector choice, because setConnectorList refills the
                    ' combo for the new MDG.
                    tbMDGElement.Text = ""
                    cbElementType.Text = ""
                Else
                    currentMDG = ""
                End If
            End If
            ' Runs in both branches, so the connector types always match the currentMDG set above.
            setConnectorList()
        Catch ex As Exception
            PririLia.xeaLogger.reportApplicationError("Create new form -  MDG selected index changed exception", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Core layout: hides the core-type box and makes the stereotype list and editable text box
    ''' visible again.
    ''' </summary>
    Private Sub disableMDGItems()
        Try
            lbMDGElement.Visible = False
            tbMDGElement.Visible = False
            lstbStereotypes.Visible = True
            tbStereotypes.ReadOnly = False
            lbStereotypes.Visible = True
            tbStereotypes.Visible = True
            lbFormType.Text = "Element Type"
        Catch ex As Exception
            PririLia.xeaLogger.reportApplicationError("disableMDGItems exception", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' MDG layout: the MDG type acts as the stereotype, so the list is hidden and the derived core
    ''' type is shown read-only.
    ''' </summary>
    Private Sub enableMDGItems()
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
            PririLia.xeaLogger.reportApplicationError("enableMDGItems exception", ex.ToString)
        End Try
    End Sub


#End Region


End Class
End Namespace
