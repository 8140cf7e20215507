' Edits the single form definition held in EFCP.eaf_FD. The Load handler copies its name, size,
' colours, font, stereotypes, MDG settings and control list into the dialog, and the list and
' combo handlers then keep the type, stereotype and MDG fields consistent with one another. Some
' actions write into eaf_FD at once: deleting or reordering controls, the preload script and the
' back image. btUpdate_Click writes the remaining fields back, through updateNonMDG or updateMDG,
' and closes with DialogResult.Yes. currentMDG is shared by the MDG combo handler, the type-list
' builders and both update routines. The form store is saved whenever the form closes.
Imports System.Windows.Forms.Form
Imports System.Drawing.Color
Imports eaFormslibrary
Imports eaFormslibrary.support
Imports VelriNex
Imports PririLia

Namespace FDCDEditing
Class afrmFormDefinition
    ''' <summary>
    ''' Set by cbMDG_SelectedIndexChanged: "EA Core Elements" for core types, the MDG name after a
    ''' successful MDGInformation.update, and "" when that update fails. It filters the type lists
    ''' built by setElementList and setConnectorList, and the update routines store it in
    ''' eaf_FD.MDG. It is "" until the MDG combo first changes selection.
    ''' </summary>
    Private currentMDG As String = ""
    ' create a local sort column pointer, no column sorted by default
    Private sortColumn As Integer = -1
    ' and an indicator for the last sort order
    Private lastSortOrder As Integer = 0
    'and a flag to stop one selection changing (resizing) the rest
    Private sorting As Boolean = False
    'widths of columns as fractions of 12
    Const AFWidth As Integer = 4
    ''' <summary>
    ''' The three widths that lvControls_SizeChanged applies add up to 12 twelfths, so the three
    ''' columns together span the list view's width.
    ''' </summary>
    Const ETWidth As Integer = 4
    Const SWidth As Integer = 4
    Const FNWidth As Integer = 0
    Const LMWidth As Integer = 0
    Const DIDwidth As Integer = 0

    ''' <summary>
    ''' handle the colour picker dialogue
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tbBackColor_DoubleClick(sender As Object, e As EventArgs) Handles tbBackColor.DoubleClick
        ' The dialog opens on the current back colour. On OK the colour becomes the background of
        ' both colour boxes, so each box previews the fore colour on the back colour. Cancelling
        ' leaves everything unchanged.
        Try
            Dim myColour As New ColorDialog
            myColour.Color = tbBackColor.BackColor
            If myColour.ShowDialog() = DialogResult.OK Then
                tbBackColor.BackColor = myColour.Color
                tbForeColor.BackColor = myColour.Color
                ' Setting the text raises tbBackColor_TextChanged, which recolours the boxes only
                ' if the library accepts the colour name as a colour. btUpdate_Click applies the
                ' same test to choose between parsing this text and taking the box's BackColor.
                tbBackColor.Text = myColour.Color.Name
            End If
            myColour.Dispose()
        Catch ex As Exception
            xeaLogger.reportException("afrmFormDefinition - back colour double click exception", ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' handle the colour picker dialogue
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tbForeColor_DoubleClick(sender As Object, e As EventArgs) Handles tbForeColor.DoubleClick
        Try
            Dim myColour As New ColorDialog
            ' This mirrors the back colour handler but works on ForeColor, so the dialog starts
            ' from the colour the text is drawn in, not from the box background.
            myColour.Color = tbForeColor.ForeColor
            If myColour.ShowDialog() = DialogResult.OK Then
                tbForeColor.ForeColor = myColour.Color
                tbBackColor.ForeColor = myColour.Color
                ' As with the back colour, btUpdate_Click parses this text only if it looks like a
                ' colour. Otherwise it keeps tbForeColor.ForeColor as set just above.
                tbForeColor.Text = myColour.Color.Name
            End If
            myColour.Dispose()
        Catch ex As Exception
            xeaLogger.reportException("afrmFormDefinition - fore colour double click exception", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' handle the font picker dialogue
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tbFormFont_DoubleClick(sender As Object, e As EventArgs) Handles tbFormFont.DoubleClick
        Try

            Dim myFont As New FontDialog
            ' The dialog is seeded from EFCP.Font when one is set; otherwise it opens on its own
            ' default font.
            If EFCP.Font IsNot Nothing Then
                myFont.Font = EFCP.Font
            End If
            If myFont.ShowDialog() = DialogResult.OK Then
                tbFormFont.Font = myFont.Font
                ' The display text joins name, size and style. For example, Arial at 9.75 points
                ' in regular style gives "Arial, 9.75 pts, Regular", the same format that Load
                ' builds.
                Dim namefont As String = myFont.Font.Name & ", " & myFont.Font.Size & " pts, " & myFont.Font.Style.ToString()
                tbFormFont.Text = namefont
                namefont = namefont & " - Double click to edit"
                ToolTip1.SetToolTip(tbFormFont, namefont)
                ' The chosen font goes to EFCP.Font now, but eaf_FD.Font changes only when
                ' btUpdate_Click copies tbFormFont.Font into it.
                EFCP.Font = myFont.Font
            End If
            myFont.Dispose()
        Catch ex As Exception
            xeaLogger.reportException("afrmFormDefinition - font double click exception", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' copy the selected controls
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btCopyControls_Click(sender As Object, e As EventArgs) Handles btCopyControls.Click
        Try
            Dim selected As String = ""
            Dim controlslist As New List(Of I_ControlProperties)
            Dim index As Integer
            Dim targetcontrol As I_ControlProperties
            Dim newelement As EA.Element = Nothing
            Dim frm As frmTargetForm
            ' Every selected row is matched by name against the whole control list, so the outcome
            ' does not depend on row order.
            controlslist.Clear()
            'build list of selected controls to be copied
            For Each lvi As ListViewItem In lvControls.SelectedItems
                ' Sub-item 1 is the Name column that init_lv creates and refreshlist fills.
                selected = lvi.SubItems(1).Text
                For index = 0 To EFCP.eaf_FD.Controls.Count - 1
                    targetcontrol = EFCP.eaf_FD.Controls.Item(index)
                    If targetcontrol.name = selected Then
                        ' Several controls may share a name, so each selected name can add more
                        ' than one control. The Contains check keeps each control in the list only
                        ' once, even if two selected rows carry the same name.
                        If Not controlslist.Contains(targetcontrol) Then
                            controlslist.Add(targetcontrol)
                        End If
                    End If
                Next
            Next
            'dialogue to get target form name
            frm = New frmTargetForm(EFCP.FBFS, controlslist)
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then

            Else
                ' Any result other than OK is logged as a copy failure, including a plain cancel.
                xeaLogger.write("Failed to copy controls to target form", xeaLogger.XEALogLevel.Error, "")
            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    ''' <summary>
    ''' create the form
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()
        ' This call is required by the Windows Form designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' close the form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub afrmFormDefinition_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'savehidden form as existing forms may have been changed slightly 
        EFCP.FBFS.SaveFormStore(EFCP.DesignerFSFilename, "Save designer form definitions", True, False)
    End Sub

    ''' <summary>
    ''' populate the form - ready to display
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>objects are connected so define once</remarks>
    Private Sub frmDisplayProfile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Fields are filled in a fixed order. Several later calls raise combo selection events
        ' that overwrite earlier values, so the final state comes from the last writer.
        Try
            Dim tfn As String
            tbName.Text = EFCP.eaf_FD.Name
            tbFormHeight.Text = EFCP.eaf_FD.Height
            tbFormWidth.Text = EFCP.eaf_FD.width
            tbFormText.Text = EFCP.eaf_FD.Tooltip
            tbNumberOfControls.Text = EFCP.eaf_FD.Controls.Count.ToString
            tfn = EFCP.eaf_FD.Font.Name & ", " & EFCP.eaf_FD.Font.Size & " pts" & ", " & EFCP.eaf_FD.Font.Style.ToString()
            tbFormFont.Text = tfn
            tfn = tfn & " - Double click to edit"
            ToolTip1.SetToolTip(tbFormFont, tfn)
            tbFormFont.Font = EFCP.eaf_FD.Font
            cbIsActive.Checked = EFCP.eaf_FD.isActive
            ' This CSV text is provisional. The type-list selections made further down reset it to
            ' "<All>", and InitNonMDG or InitMDG then writes the final value.
            tbStereotypes.Text = VelriNex.util.CSVArrayListConversion.convertArrayListIntoCSV(EFCP.eaf_FD.Stereotypes)
            tbBackColor.Text = EFCP.eaf_FD.BackColor.ToString()
            tbBackColor.BackColor = EFCP.eaf_FD.BackColor
            tbForeColor.BackColor = EFCP.eaf_FD.BackColor
            tbForeColor.Text = EFCP.eaf_FD.ForeColor.ToString()
            tbBackColor.ForeColor = EFCP.eaf_FD.ForeColor
            tbForeColor.ForeColor = EFCP.eaf_FD.ForeColor
            ' init_lv must run before refreshlist, because refreshlist adds two sub-items per row
            ' and those need the three columns.
            init_lv(lvControls)
            refreshlist()
            ' Selecting "EA Core Elements" here raises cbMDG_SelectedIndexChanged. That sets
            ' currentMDG and fills the type list before setEAItemList below fills it again.
            setMDGList()
            setEAItemList(EFCP.eaf_FD.EAFormType)
            cbUseMetaTypes.Checked = EFCP.eaf_FD.useMetaTypes
            ' An empty MDG and "EA Core Elements" both mean a plain, non-MDG form. btUpdate_Click
            ' uses the same pair of values to choose updateNonMDG.
            If EFCP.eaf_FD.MDG = "" Or EFCP.eaf_FD.MDG = "EA Core Elements" Then
                InitNonMDG()
            Else
                InitMDG()
            End If
            If EFCP.eaf_FD.BackImage IsNot Nothing Then
                tbBackImageFile.Text = EFCP.eaf_FD.BackImage.Tag
            End If
            ' The copy button is shown only when a form store exists to copy into.
            btCopyControls.Visible = If(EFCP.FBFS Is Nothing, False, True)
            chkDefaultScript.Checked = EFCP.eaf_FD.IncludeDefaultScript
            ' Ancestor fields are made visible and filled only for element forms. btUpdate_Click
            ' stores an empty ancestor for every other form type.
            If EFCP.eaf_FD.EAFormType = xeaObject.xeaObjectType.eaElement Then
                tbAncestor.Visible = True
                lbAncestor.Visible = True
                tbAncestor.Text = EFCP.eaf_FD.AncestorStereoType
            End If
            ' This runs after setEAItemList and the Init routines, which also set lbFormType. For
            ' element and connector forms these captions are therefore the ones left showing.
            Select Case EFCP.eaf_FD.EAFormType
                Case velriNex.xeaObject.xeaObjectType.eaConnector
                    Me.lbFormType.Text = "Form - Connector type"
                Case velriNex.xeaObject.xeaObjectType.eaElement
                    Me.lbFormType.Text = "Form - Element type"
            End Select
            Me.BringToFront()
            ' With no AcceptButton, pressing Enter in a field does not press a default button and
            ' close the dialog.
            Me.AcceptButton = Nothing

        Catch ex As Exception
            xeaLogger.reportException("afrmFormDefinition - load exception ", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' set valid item list 
    ''' </summary>
    ''' <param name="pType"></param>
    ''' <remarks></remarks>
    Private Sub setEAItemList(ByVal pType As VelriNex.xeaObject.xeaObjectType)
        Try
            ' The list is chosen from eaf_FD.EAFormType. A form type that is neither element nor
            ' connector leaves cbElementType and both labels as they were. Filling the list
            ' selects its first entry, which raises cbFormType_SelectedIndexChanged.
            If EFCP.eaf_FD.EAFormType = xeaObject.xeaObjectType.eaElement Then
                setElementList()
                lbFormType.Text = "Form element type"
                lbMDGElement.Text = "MDG Element"
            ElseIf EFCP.eaf_FD.EAFormType = xeaObject.xeaObjectType.eaConnector Then
                setConnectorList()
                lbFormType.Text = "Form connector type"
                lbMDGElement.Text = "MDG Connector"
            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
    ''' <summary>
    ''' Initialise the form if not MDG based
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitNonMDG()
        ' The stereotype list is rebuilt as the union of three sources, each name added once: the
        ' stereotypes known for the form's item type, the general types for it, and the form's own
        ' stored stereotypes after trimming. The list is sorted, and the form's stereotypes are
        ' preselected.
        Try
            lstbStereotypes.Visible = True
            Select Case EFCP.eaf_FD.EAFormType
                Case velriNex.xeaObject.xeaObjectType.eaConnector
                    lbFormType.Text = "Form - Connector type"
                Case velriNex.xeaObject.xeaObjectType.eaElement
                    lbFormType.Text = "Form - Element type"
            End Select
            lstbStereotypes.Items.Clear()
            Dim tst As String = ""
            Dim typelist As ArrayList
            Dim metatype As String
            Dim stype As String
            Dim position As Integer
            'build the list (some base types me not exactly be stereo types
            typelist = VelriNex.xeaObject.xeaElement.getListOfElementStereotypes(EFCP.eaf_Repository, EFCP.eaf_FD.FormEAItemType)
            'add in generaltypes which have changed since 12.1 so that they are not also stereotypes
            For Each metatype In VelriNex.xeaObject.xeaElement.getGeneralTypeDataForElement(EFCP.eaf_Repository, EFCP.eaf_FD.FormEAItemType)
                If Not typelist.Contains(metatype) Then typelist.Add(metatype)
            Next
            'also add any stereotypes in any metatype
            If EFCP.eaf_FD.Stereotypes.Count > 0 Then
                Dim strtrim As String
                ' Stored stereotypes are added even when the repository no longer lists them, so a
                ' saved selection can still be shown and kept.
                For Each metatype In EFCP.eaf_FD.Stereotypes
                    strtrim = Trim(metatype)
                    If Not typelist.Contains(strtrim) Then typelist.Add(strtrim)
                Next
            End If
            ' Sorting comes after all three sources are merged, so the stored extras are placed in
            ' order rather than appended at the end.
            typelist.Sort()
            For Each stype In typelist
                position = lstbStereotypes.Items.Add(stype)
                If (EFCP.eaf_FD.Stereotypes IsNot Nothing) Then
                    If EFCP.eaf_FD.Stereotypes.Count > 0 Then
                        ' Matching is exact and case-sensitive against the stored list. Each match
                        ' is selected and appended to the comma list in sorted order.
                        If EFCP.eaf_FD.Stereotypes.Contains(stype) Then
                            lstbStereotypes.SetSelected(position, True)
                            tst = tst & stype & ","
                        End If
                    End If
                End If
                lstbStereotypes.EndUpdate()
            Next
            ' If this changes the selection, cbFormType_SelectedIndexChanged runs and sets
            ' tbStereotypes to "<All>". That is why the text box is written only afterwards.
            cbElementType.SelectedItem = EFCP.eaf_FD.FormEAItemType
            ' This drops the trailing comma, so "A,B," becomes "A,B". An empty string stays empty.
            If Len(tst) > 0 Then tst = Mid(tst, 1, Len(tst) - 1)

            tbStereotypes.Text = tst
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
    ''' <summary>
    ''' initialise form if MDG based
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitMDG()
        Try
            ' In MDG mode the stereotype list is hidden. The MDG element type is shown in
            ' tbStereotypes instead and chosen through cbElementType.
            lstbStereotypes.Visible = False
            lbStereotypes.Text = "MDG Element Type"
            lbFormType.Text = "EA Base Element"
            tbStereotypes.Text = EFCP.eaf_FD.MDGStereotype
            ' Selecting the MDG first raises cbMDG_SelectedIndexChanged. On success that sets
            ' currentMDG and refills cbElementType with the MDG's types, so the lookup on the next
            ' line searches the right list.
            cbListOfMDGs.SelectedItem = EFCP.eaf_FD.MDG
            ' Selecting the stored MDG type raises cbFormType_SelectedIndexChanged, which fills
            ' tbMDGElement with the matching core type.
            cbElementType.SelectedItem = EFCP.eaf_FD.MDGStereotype
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
    ''' <summary>
    ''' set the list of element types - non-MDG
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setElementList()
        Try
            Dim stype As String
            cbElementType.Items.Clear()
            ' currentMDG filters the list. "EA Core Elements" and "" are passed on as they are, so
            ' the library decides what each returns.
            For Each stype In reference.ReferenceTypeLists.CreateElementTypesList(EFCP.eaf_Repository, currentMDG)
                cbElementType.Items.Add(stype)
            Next
            ' The first item is preselected, also when it is the only one.
            If cbElementType.Items.Count > 0 Then
                cbElementType.SelectedIndex = 0
            End If
        Catch ex As Exception
            xeaLogger.reportApplicationError("Create new form - setElementList exception", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' set the connector type list - non-MDG
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setConnectorList()
        Try
            Dim stype As String
            cbElementType.Items.Clear()
            For Each stype In reference.ReferenceTypeLists.CreateConnectorTypesList(EFCP.eaf_Repository, currentMDG)
                cbElementType.Items.Add(stype)
            Next
            ' As for elements, selecting the first entry raises cbFormType_SelectedIndexChanged,
            ' which refreshes the stereotype or MDG fields for that type.
            If cbElementType.Items.Count > 0 Then
                cbElementType.SelectedIndex = 0
            End If
        Catch ex As Exception
            xeaLogger.reportApplicationError("Create new form - setElementList exception", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' populate the mdg list
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setMDGList()
        Try
            Dim mdglist As ArrayList
            Dim mdg As String
            mdglist = VelriNex.MDG.MDGInformation.getArrayListOfMDGs(EFCP.eaf_Repository)
            cbListOfMDGs.Items.Clear()
            ' The MDG names are sorted before the core entry is inserted, so "EA Core Elements"
            ' always stays first whatever its alphabetical place.
            mdglist.Sort()
            mdglist.Insert(0, "EA Core Elements")
            For Each mdg In mdglist
                cbListOfMDGs.Items.Add(mdg)
            Next
            ' This selection raises cbMDG_SelectedIndexChanged, which puts the dialog into core
            ' (non-MDG) mode.
            cbListOfMDGs.SelectedItem = "EA Core Elements"
        Catch ex As Exception
            xeaLogger.reportApplicationError("Create new form -  setMDGList exception", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' MDG selected
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cbMDG_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbListOfMDGs.SelectedIndexChanged
        Try
            Dim t As String = ""
            ' An empty selection is treated like core elements. In that case the MDG controls are
            ' hidden and the stereotypes are reloaded for the type currently selected.
            If cbListOfMDGs.SelectedItem.ToString = "EA Core Elements" Or cbListOfMDGs.SelectedItem.ToString = "" Then
                t = ""
                disableMDGItems()
                currentMDG = "EA Core Elements"
                Dim s As String = cbElementType.SelectedItem
                updateStereotypes(s)
                lstbStereotypes.Visible = True
            Else
                currentMDG = cbListOfMDGs.SelectedItem.ToString()
                ' MDGInformation.update returns whether the MDG could be loaded. Only then are the
                ' MDG controls shown and the previous MDG type cleared.
                If VelriNex.MDG.MDGInformation.update(currentMDG) Then
                    currentMDG = cbListOfMDGs.SelectedItem.ToString
                    enableMDGItems()
                    tbMDGElement.Text = ""
                    cbElementType.Text = ""
                Else
                    ' On failure currentMDG becomes "", and that empty filter is what
                    ' setEAItemList below passes to the type-list builders.
                    currentMDG = ""
                End If
            End If
            ' This runs in every branch, so the type list always matches the new currentMDG. Its
            ' first entry is selected, which raises cbFormType_SelectedIndexChanged.
            setEAItemList(EFCP.eaf_FD.EAFormType)
        Catch ex As Exception
            xeaLogger.reportApplicationError("Create new form -  MDG selected index changed exception", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' update the stereotypes for the base element
    ''' </summary>
    ''' <param name="pElementType">element type to be used</param>
    ''' <remarks>non-MDG</remarks>
    Private Sub updateStereotypes(ByVal pElementType As String)
        Try
            ' An empty or absent type leaves the current list untouched. Otherwise the list is
            ' cleared and refilled with no items selected.
            If pElementType <> "" Then
                lstbStereotypes.Items.Clear()
                Dim stype As String
                For Each stype In VelriNex.xeaObject.xeaElement.getListOfElementStereotypes(EFCP.eaf_Repository, pElementType)
                    lstbStereotypes.Items.Add(stype)
                Next
            End If

        Catch ex As Exception
            xeaLogger.reportApplicationError("Create new form - updateStereotypes exception", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' add stereotypes to list if not MDG
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cbFormType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbElementType.SelectedIndexChanged
        Try
            Dim s As String = "Class"  'default is element of connector changes later
            ' An empty or absent selection does nothing, which covers a combo that has just been
            ' cleared.
            If cbElementType.SelectedItem <> "" Then
                s = cbElementType.SelectedItem
                ' In core mode, choosing a type reloads its stereotypes and resets the selection
                ' text to "<All>", because earlier selections belonged to the previous type.
                If cbListOfMDGs.SelectedItem = "EA Core Elements" Or cbListOfMDGs.SelectedItem = "" Then
                    updateStereotypes(s)
                    tbStereotypes.Text = "<All>"
                Else
                    ' In MDG mode the chosen name is an MDG type. The library maps it to the core
                    ' element or connector type shown in tbMDGElement, and updateMDG later stores
                    ' that core type as FormEAItemType.
                    If EFCP.eaf_FD.EAFormType = velriNex.xeaObject.xeaObjectType.eaElement Then
                        tbMDGElement.Text = VelriNex.MDG.MDGInformation.CoreElementType(cbListOfMDGs.SelectedItem, s)
                        tbStereotypes.Text = s
                    End If
                    If EFCP.eaf_FD.EAFormType = velriNex.xeaObject.xeaObjectType.eaConnector Then
                        tbMDGElement.Text = VelriNex.MDG.MDGInformation.CoreConnectorType(cbListOfMDGs.SelectedItem, s)
                        tbStereotypes.Text = s
                    End If
                End If

            End If
        Catch ex As Exception
            xeaLogger.reportApplicationError("Create new form - Creating stereotype list exception", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' make MDG items invisible
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub disableMDGItems()
        Try
            ' This state is the counterpart of enableMDGItems: the stereotype list and text box
            ' are shown and editable, and the MDG core-type box is hidden.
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
    ''' set MDG items visible
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub enableMDGItems()
        Try

            ' tbMDGElement is read-only because its value is always derived from the selected MDG
            ' type.
            lbMDGElement.Visible = True
            tbMDGElement.Visible = True
            lstbStereotypes.Visible = False
            tbStereotypes.ReadOnly = True
            lbStereotypes.Visible = False
            tbStereotypes.Visible = False
            lbFormType.Text = "MDG Type"
            lbMDGElement.Text = "EA Core Type"
            tbMDGElement.ReadOnly = True
            lbMDG.Visible = True
            cbListOfMDGs.Visible = True
        Catch ex As Exception
            xeaLogger.reportApplicationError("enableMDGItems exception", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' provide a help dialogue
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub llEditFormDefinitions_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llEditFormDefinitions.LinkClicked
        Try

            ' The help file is opened at a fixed topic, with this form as owner.
            eaFormslibrary.support.HelpHelper.helpFor(Me, "eaFormsHelp.chm", 1470)
        Catch ex As Exception
            xeaLogger.reportException("afrmFormDefinition - get help exception", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Removes every control whose name matches a selected row, then rebuilds the list view from
    ''' the definition.
    ''' </summary>
    Private Sub btDeleteControls_Click(sender As Object, e As EventArgs) Handles btDeleteControls.Click
        Try
            Dim selected As String = ""
            Dim controlslist As ArrayList
            Dim target As eaFormslibrary.I_ControlProperties
            Dim i As Integer
            Dim l As Integer

            selected = ""
            controlslist = New ArrayList
            controlslist.Clear()
            'build list of selected controls to be removed (note do in reverse order as indices change
            For Each lvi As ListViewItem In lvControls.SelectedItems
                selected = lvi.SubItems(1).Text
                ' The indices collected here refer to eaf_FD.Controls. For example, matches at 1
                ' and 3 become [3, 1] after the sort and reverse, so removing 3 leaves index 1
                ' pointing at the same control.
                For i = 0 To EFCP.eaf_FD.Controls.Count - 1
                    target = EFCP.eaf_FD.Controls.Item(i)
                    If target.name = selected Then
                        ' Each index is listed once, however many selected rows share its name.
                        If Not controlslist.Contains(i) Then controlslist.Add(i)
                    End If
                Next
            Next
            ' Highest index first, so removing one leaves the lower indices still to remove
            ' unchanged.
            controlslist.Sort()
            controlslist.Reverse()
            If controlslist.Count > 0 Then
                For Each l In controlslist
                    EFCP.eaf_FD.Controls.RemoveAt(l)
                Next
            End If
            ' The rows are rebuilt from the definition rather than removed one by one, so the list
            ' view and the control count match the new list.
            refreshlist()
        Catch ex As Exception
            xeaLogger.reportException("afrmFormDefinition - btDeleteControls_Click exception", ex.ToString)
        End Try

    End Sub

    Private Sub btPreLoadScript_Click(sender As Object, e As EventArgs) Handles btPreLoadScript.Click
        Try
            Dim script As New FMSupport.frmScript With {.Text = "Preload script"}
            script.tbScript.Text = EFCP.eaf_FD.PreLoadScript
            ' Any result other than OK leaves the stored script unchanged and marks the button
            ' red. OK stores the edited text and marks it green.
            If script.ShowDialog <> Windows.Forms.DialogResult.OK Then
                btPreLoadScript.BackColor = Drawing.Color.Red
            Else
                EFCP.eaf_FD.PreLoadScript = script.tbScript.Text
                btPreLoadScript.BackColor = Drawing.Color.Green
            End If
            script.Dispose()
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try

    End Sub

    ''' <summary>
    ''' Every field is written back inside one Try. If any assignment throws, the handler logs it
    ''' and stops: fields already written keep their new values and the dialog stays open.
    ''' </summary>
    Private Sub btUpdate_Click(sender As Object, e As EventArgs) Handles btUpdate.Click
        Try
            'save state in the form definition
            EFCP.eaf_FD.Tooltip = tbFormText.Text
            EFCP.eaf_FD.width = tbFormWidth.Text
            EFCP.eaf_FD.Height = tbFormHeight.Text
            ' Text accepted as a colour is parsed. Otherwise the box's current BackColor is kept,
            ' for example a colour chosen in the dialog whose name the library does not accept.
            If VelriNex.util.ColourConversions.doesStringLookLikeColor(tbBackColor.Text) Then
                EFCP.eaf_FD.BackColor = VelriNex.util.ColourConversions.convertHexRGBtoSDColor(tbBackColor.Text)
            Else
                EFCP.eaf_FD.BackColor = tbBackColor.BackColor

            End If

            If VelriNex.util.ColourConversions.doesStringLookLikeColor(tbForeColor.Text) Then
                EFCP.eaf_FD.ForeColor = VelriNex.util.ColourConversions.convertHexRGBtoSDColor(tbForeColor.Text)
            Else
                EFCP.eaf_FD.ForeColor = tbForeColor.ForeColor
            End If

            EFCP.eaf_FD.Font = tbFormFont.Font
            EFCP.eaf_FD.useMetaTypes = cbUseMetaTypes.Checked
            ' The MDG combo's Text is tested here, not its SelectedItem, using the same two core
            ' values that Load tests.
            If cbListOfMDGs.Text = "" Or cbListOfMDGs.Text = "EA Core Elements" Then
                updateNonMDG()
            Else
                updateMDG()
            End If
            EFCP.eaf_FD.isActive = cbIsActive.Checked

            ' Each successful update stamps the definition with the current time as a string.
            EFCP.eaf_FD.Modified = VelriNex.util.TimeConversion.convertDateToString(Date.Now)

            'rename form if name changed
            If tbName.Text <> EFCP.eaf_FD.Name Then EFCP.eaf_FD.Name = tbName.Text
            EFCP.eaf_FD.IncludeDefaultScript = chkDefaultScript.Checked
            ' Only element forms keep an ancestor stereotype. Any other form type has it cleared
            ' to "".
            EFCP.eaf_FD.AncestorStereoType = If(EFCP.eaf_FD.EAFormType = VelriNex.xeaObject.xeaObjectType.eaElement, tbAncestor.Text, "")
            ' Callers can tell a saved update by DialogResult.Yes. Closing then raises FormClosed,
            ' which saves the form store.
            Me.DialogResult = Windows.Forms.DialogResult.Yes
            Me.Close()
        Catch ex As Exception
            xeaLogger.reportException("afrmFormDefinition - Exception with form update", ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' updates the form if not MDG based
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub updateNonMDG()
        Try

            ' For core forms the item type comes straight from the combo, and MDGStereotype is
            ' cleared so no MDG type is left over.
            EFCP.eaf_FD.FormEAItemType = cbElementType.Text
            EFCP.eaf_FD.MDG = currentMDG
            EFCP.eaf_FD.MDGStereotype = ""
            'get stereotypes set from multi selectable list and save in formdefinition
            Dim st As String = tbStereotypes.Text
            ' "<All>" is converted from an empty string, so the definition ends up with no stored
            ' stereotype entries.
            If st = "<All>" Then st = ""
            EFCP.eaf_FD.Stereotypes = VelriNex.util.CSVArrayListConversion.convertComplexCSVtoArrayList(st)
            ' The prompt only reports a missing type; the values above have already been written.
            If cbElementType.Text = "" Then
                VelriNex.eafMsgBox.say("Please select an Element Type", vbOKOnly, vbQuestion, "Element type", 0)

            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
    ''' <summary>
    ''' update form if MDG based
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub updateMDG()
        Try
            ' For MDG forms FormEAItemType receives the derived core type, while the MDG type name
            ' chosen in cbElementType goes to MDGStereotype.
            EFCP.eaf_FD.FormEAItemType = tbMDGElement.Text
            EFCP.eaf_FD.MDGStereotype = cbElementType.Text
            EFCP.eaf_FD.MDG = currentMDG
            If tbMDGElement.Text = "" Then
                VelriNex.eafMsgBox.say("Please select an MDG Element Type", vbOKOnly, vbQuestion, "MDG", 0)
            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
    ''' <summary>
    ''' just close the form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btClose_Click(sender As Object, e As EventArgs) Handles btClose.Click
        ' Nothing is written to the definition, but FormEAClosed still runs and saves the form
        ' store.
        Me.Close()
    End Sub

    ''' <summary>
    ''' update the list of currently selected stereotypes and reflect in stereotype text item
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lstbStereotypes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstbStereotypes.SelectedIndexChanged
        Try
            Dim selected As New ArrayList
            Dim s As String
            ' Each selection change rebuilds the text from all currently selected items, not just
            ' the one that changed.
            For Each s In lstbStereotypes.SelectedItems
                selected.Add(s)
            Next
            ' No selection means "<All>". Selecting an item named "<All>" together with others
            ' also yields "<All>".
            If selected.Count = 0 Then selected.Add("<All>")
            If selected.Contains("<All>") Then
                tbStereotypes.Text = "<All>"
            Else
                tbStereotypes.Text = VelriNex.util.CSVArrayListConversion.convertArrayListIntoCSV(selected)
            End If

        Catch ex As Exception
            xeaLogger.reportException("afrmFormDefinition -lstbStereotypes_SelectedIndexChanged exception", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' initialise listview
    ''' </summary>
    ''' <param name="plv"></param>
    ''' <remarks>taken from dlg with sort set globally</remarks>
    Private Sub init_lv(ByVal plv As ListView)
        'initial size determined in designer
        ' For easy calculations and to avoid problem with changing widths check the value of the width and set column fraction at 
        ' 1/12
        Try
            ' Columns and rows are cleared first, so calling this again does not duplicate
            ' columns.
            plv.Columns.Clear()
            plv.Items.Clear()
            plv.Visible = True
            plv.View = View.Details
            plv.GridLines = True
            Dim sc As ColumnHeader
            Dim cw As Integer = plv.Width
            ' Assigning the quotient to an Integer rounds it to the nearest whole number, with
            ' halves rounded to even. A width of 400 gives 33, so each column is 132 pixels wide.
            cw = cw / 12
            ' The column order matters: column 1 holds the name that the copy and delete handlers
            ' read back.
            sc = plv.Columns.Add("Control Type")
            sc.Width = cw * 4
            sc = plv.Columns.Add("Name")
            sc.Width = cw * 4
            sc = plv.Columns.Add("Value")
            sc.Width = cw * 4
        Catch ex As Exception
            xeaLogger.reportException("afrmFormDefinition - initialise list exception ", ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' update list of controls
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub refreshlist()
        ' just (re) load the listbox 
        Dim item As ListViewItem

        Try
            lvControls.Items.Clear()
            ' Rows are added in list order, so row index i always shows eaf_FD.Controls item i.
            ' The up and down buttons rely on this.
            For Each props As eaFormslibrary.I_ControlProperties In EFCP.eaf_FD.Controls
                item = lvControls.Items.Add(props.controltype)
                item.SubItems.Add(props.name)
                item.SubItems.Add(props.controltype.ToString)
            Next
            tbNumberOfControls.Text = EFCP.eaf_FD.Controls.Count()
        Catch ex As Exception
            xeaLogger.reportException("afrmFormDefinition - refresh list exception", ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' handle the sorting of the columns
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lvControls_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvControls.ColumnClick
        Try
        Catch ex As Exception
            xeaLogger.reportException("Edit form - list of controls Listview sort exception", ex.ToString)
        End Try

        sorting = False
    End Sub

    Private Sub lvControls_SizeChanged(sender As Object, e As EventArgs) Handles lvControls.SizeChanged
        Try
            ' Only ListView senders are resized. The width is read late-bound from sender and
            ' rounded the same way as in init_lv.
            If sender.GetType.Name = "ListView" Then
                Dim ts As ListView = sender
                Dim temp As Object = sender.width
                Dim cw As Integer = sender.Width
                cw = cw / 12
                ' The event can fire before init_lv has added the three columns. Returning early
                ' then avoids indexing columns that do not exist.
                If ts.Columns.Count < 3 Then Return
                ts.Columns(0).Width = cw * AFWidth
                ts.Columns(1).Width = cw * ETWidth
                ts.Columns(2).Width = cw * SWidth
            End If
        Catch ex As Exception
            xeaLogger.reportException("Edit form - list of controls Listview SizeChanged", ex.ToString)


        End Try

    End Sub

    Private Sub btlvUp_Click(sender As Object, e As EventArgs) Handles btlvUp.Click
        Try
            ' Only the first selected row moves. With no selection, SelectedItems(0) throws and
            ' the handler only logs it.
            Dim lvi As ListViewItem = lvControls.SelectedItems(0)
            Dim position As Integer = lvi.Index
            Dim target As eaFormslibrary.I_ControlProperties
            ' Row and control are moved at the same index, so row i still matches Controls item i.
            ' For example, position 2 is removed and reinserted at 1 in both lists.
            If position > 0 Then
                lvControls.Items.RemoveAt(position)
                lvControls.Items.Insert(position - 1, lvi)
                target = EFCP.eaf_FD.Controls.Item(position)
                EFCP.eaf_FD.Controls.RemoveAt(position)
                EFCP.eaf_FD.Controls.Insert(position - 1, target)
            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try

    End Sub

    Private Sub btlvDown_Click(sender As Object, e As EventArgs) Handles btlvDown.Click
        Try
            Dim lvi As ListViewItem = lvControls.SelectedItems(0)
            Dim position As Integer = lvi.Index
            Dim target As eaFormslibrary.I_ControlProperties
            ' The last row cannot move further down. The move otherwise mirrors btlvUp_Click,
            ' shifting both lists from position to position + 1.
            If position < (lvControls.Items.Count - 1) Then
                lvControls.Items.RemoveAt(position)
                lvControls.Items.Insert(position + 1, lvi)
                target = EFCP.eaf_FD.Controls.Item(position)
                EFCP.eaf_FD.Controls.RemoveAt(position)
                EFCP.eaf_FD.Controls.Insert(position + 1, target)
            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    Private Sub tbBackColor_TextChanged(sender As Object, e As EventArgs) Handles tbBackColor.TextChanged
        Try
            Dim c As String = tbBackColor.Text
            ' Text that is not accepted as a colour leaves both boxes' colours unchanged, so
            ' typing a colour part-way does not repaint them.
            If VelriNex.util.ColourConversions.doesStringLookLikeColor(c) Then
                tbBackColor.BackColor = VelriNex.util.ColourConversions.convertHexRGBtoSDColor(c)
                tbForeColor.BackColor = VelriNex.util.ColourConversions.convertHexRGBtoSDColor(c)
            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    Private Sub tbForeColor_TextChanged(sender As Object, e As EventArgs) Handles tbForeColor.TextChanged
        Try
            ' Only the fore colours change, so both boxes keep drawing their text in the chosen
            ' fore colour over the back colour.
            Dim c As String = tbForeColor.Text
            If VelriNex.util.ColourConversions.doesStringLookLikeColor(c) Then
                tbBackColor.ForeColor = VelriNex.util.ColourConversions.convertHexRGBtoSDColor(c)
                tbForeColor.ForeColor = VelriNex.util.ColourConversions.convertHexRGBtoSDColor(c)
            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    ''' <summary>
    ''' Picks a back image file and stores it in the definition, showing the path in the text box.
    ''' </summary>
    Private Sub tbBackImageFile_DoubleClick(sender As Object, e As EventArgs) Handles tbBackImageFile.DoubleClick
        Try
            Dim fDialog As New System.Windows.Forms.OpenFileDialog
            fDialog.Filter = "All files (*.*)|*.*"
            fDialog.FilterIndex = 1
            fDialog.FileName = "Select background image file"
            ' The image's Tag holds its file path, so the dialog opens on the previous file when
            ' there is one.
            If EFCP.eaf_FD.BackImage IsNot Nothing Then
                If EFCP.eaf_FD.BackImage.Tag <> "" Then fDialog.FileName = CStr(EFCP.eaf_FD.BackImage.Tag)
            End If
            fDialog.RestoreDirectory = True
            fDialog.CheckFileExists = True
            Dim result As DialogResult = fDialog.ShowDialog()
            If result = Windows.Forms.DialogResult.OK Then
                ' The image is loaded only when the helper also confirms the file exists.
                If FileFunctions.checkFileExist(fDialog.FileName) Then
                    EFCP.eaf_FD.BackImage = Image.FromFile(fDialog.FileName)
                    tbBackImageFile.Text = fDialog.FileName
                    ' Tag keeps the path, which Load shows in tbBackImageFile and this dialog uses
                    ' as its starting file next time.
                    EFCP.eaf_FD.BackImage.Tag = fDialog.FileName

                End If
            Else
                ' Cancelling the dialog removes any existing back image from the definition,
                ' although the text box keeps its old path.
                If EFCP.eaf_FD.BackImage IsNot Nothing Then
                    EFCP.eaf_FD.BackImage = Nothing

                End If
            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try

    End Sub

    ''' <summary>
    ''' This does the same selection as the double-click handler, including clearing the image on
    ''' cancel, but leaves tbBackImageFile's text as it was.
    ''' </summary>
    Private Sub btSelectFormBackImage_Click(sender As Object, e As EventArgs) Handles btSetFormBackImage.Click
        Try
            Dim fDialog As New System.Windows.Forms.OpenFileDialog
            fDialog.Filter = "All files (*.*)|*.*"
            fDialog.FilterIndex = 1
            fDialog.FileName = "Select background image file"
            If EFCP.eaf_FD.BackImage IsNot Nothing Then
                If EFCP.eaf_FD.BackImage.Tag <> "" Then fDialog.FileName = CStr(EFCP.eaf_FD.BackImage.Tag)
            End If
            fDialog.RestoreDirectory = True
            fDialog.CheckFileExists = True
            Dim result As DialogResult = fDialog.ShowDialog()
            If result = Windows.Forms.DialogResult.OK Then
                If FileFunctions.checkFileExist(fDialog.FileName) Then
                    EFCP.eaf_FD.BackImage = Image.FromFile(fDialog.FileName)
                    EFCP.eaf_FD.BackImage.Tag = fDialog.FileName

                End If
            Else
                If EFCP.eaf_FD.BackImage IsNot Nothing Then
                    EFCP.eaf_FD.BackImage = Nothing

                End If
            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub


    ''' <summary>
    ''' Clears the definition's back image. tbBackImageFile still shows the old path until the
    ''' dialog is reloaded.
    ''' </summary>
    Private Sub btClearFormBackImage_Click(sender As Object, e As EventArgs) Handles btClearFormBackImage.Click
        Try

            If EFCP.eaf_FD.BackImage IsNot Nothing Then
                EFCP.eaf_FD.BackImage = Nothing

            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
End Class
End Namespace
