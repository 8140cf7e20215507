' Shows repository items in an editable grid and writes the user's edits back to the repository.
' The rows can be the child elements or packages of the panel's element, the attributes of the
' panel's element, or the results of a search. The constructor builds a hidden ID column at index
' 0 and then one column per DGDefinition entry. It then calls refreshControl, which fills
' ItemCollection and turns each item into a row through the get…ColumnItems functions.
' saveDatagridData runs from UpdateElement or a double-click. It treats rows with ID 0 as new
' items for CreateNewItem and rows with a positive ID as existing items for updateExistingItem,
' routing each cell by its column name prefix ("element.", "TV.", "attribute"). Shared flags
' (refreshingControlFlag, resizing, processingColWidth) and lastDGwidth keep the event handlers
' from acting on the control's own row loading and width changes.
Option Explicit On
Imports eaFormslibrary
Imports VelriNex.xeaObject
Imports EA
Imports eaFormsGenerator.FGGadgets
Imports eaFormsGenerator.FGPanel
Imports VelriNex
Imports PririLia

Namespace FGControls

    ''' <summary>
    ''' The FG_DataGridView class is an instance of a DataGridView control
    ''' </summary>
    ''' 
    Friend Class FG_DataGridView
        Inherits DataGridView
        Implements I_FG_Control

        ''' <summary>
        ''' Owning panel. It supplies the element the grid lists from, the LockedItem state, the
        ''' form definition's useMetaTypes setting, and the save, close and open-next-form
        ''' operations used on double-click.
        ''' </summary>
        Dim myPanel As FG_Panel = Nothing
        ''' <summary>
        ''' Assigned only in refreshControl when the panel element is a package. Once it holds a
        ''' package, refreshControl reads child elements or packages from it instead of from the
        ''' panel element.
        ''' </summary>
        Dim myPackage As Package = Nothing
        Public Property Name() As String Implements I_FG_Control.Name


        ''' <summary>
        ''' Cleared and refilled by every refreshControl call. It holds raw Element, Package or
        ''' Attribute objects, which the load loop dispatches on by ObjectType.
        ''' </summary>
        Dim ItemCollection As Collections.ArrayList = New Collections.ArrayList()  ' The live collection of items to be shown in the grid
        ''' <summary>
        ''' Copied from the triplet's ElementType. During refresh, only child items whose Type
        ''' equals this string are listed.
        ''' </summary>
        Dim RequiredElementType As String = ""
        ''' <summary>
        ''' Becomes "&lt;All&gt;" when the triplet has no main stereotype. Otherwise refreshControl
        ''' parses it as a CSV list of accepted stereotypes.
        ''' </summary>
        Dim RequiredStereotype As String = ""
        Dim myCD As ControlProperties.DataGridViewProperties
        Private myDGTriplet As ControlProperties.DGTarget
        ''' <summary>
        ''' Indexed by grid column index, with slot 0 for the hidden ID column. CellEnter reads it
        ''' to decide whether a cell may be unlocked for editing.
        ''' </summary>
        Dim myReadOnlyColumns() As Boolean
        ''' <summary>
        ''' When True, an element's MetaType is also matched against the accepted stereotype list
        ''' during refresh.
        ''' </summary>
        Dim useMetaTypes As Boolean = False

        Private myDataGridDefinition As ControlProperties.DGDefinition

        ''' <summary>
        ''' Set only for a DGTB column whose ColumnName equals the definition's SortColumn. The grid
        ''' is sorted ascending on it after construction and after every double-click.
        ''' </summary>
        Private DGVSortColumn As DataGridViewColumn = Nothing
        Private LockOnSave As Boolean = False
        ''' <summary>
        ''' Captured by the right-click handler and read later by the delete and move menu handlers.
        ''' It therefore refers to the grid and current row as they were when the menu opened.
        ''' </summary>
        Private myDG As DataGridView = Nothing
        Private myDGSelectedRow As DataGridViewRow = Nothing

        ''' <summary>
        ''' The menu captions double as identity checks: each click handler compares sender.Text
        ''' against its constant before acting.
        ''' </summary>
        Private Const cMnuDeleteRow As String = "Delete row"
        Private Const cMnuRowUp As String = "Move row up"
        Private Const cMnuRowDown As String = "Move row down"
        Private Const cMnuDate As String = "Enter date"


        ''' <summary>
        ''' lastDGwidth is the grid width that the current column widths were scaled against, and
        ''' each proportional resize divides by it. It starts at 1 and is set to the real width once
        ''' construction ends. While resizing is True, sizeColumns is setting widths itself and
        ''' DG_ColumnWidthChanged ignores the events this raises.
        ''' </summary>
        Private lastDGwidth As Integer = 1, resizing As Boolean = False
        ''' <summary>
        ''' Re-entrancy guard. DG_ColumnWidthChanged changes other columns' widths, which raises
        ''' ColumnWidthChanged again, so the nested calls must return at once.
        ''' </summary>
        Private processingColWidth As Boolean = False
        ''' <summary>
        ''' True while refreshControl is loading rows, so DataGridRowsAdded does not treat the rows
        ''' it pours in as user-added rows.
        ''' </summary>
        Private refreshingControlFlag As Boolean = False


        Private _MandatoryNotEntered As Boolean = False
        ''' <summary>
        ''' The setter discards the assigned value and nothing else assigns the backing field, so
        ''' this property reports False.
        ''' </summary>
        Public Property MandatoryNotEntered() As Boolean Implements I_FG_Control.MandatoryNotEntered
            Get
                Return Me._MandatoryNotEntered

            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property
        ''' <summary>
        ''' Forwards to the base control's Dispose, which the interface exposes under a lower-case
        ''' name.
        ''' </summary>
        Friend Sub dispose() Implements I_FG_Control.dispose
            MyBase.Dispose()
        End Sub


        ''' <summary>
        ''' Builds the grid from the control properties: geometry, colours, fonts, the column
        ''' definitions and read-only state. It then loads the rows and wires the event handlers.
        ''' Exceptions are logged rather than thrown, so a failure part-way leaves a grid that is
        ''' only partly configured.
        ''' </summary>
        Public Sub New(ByRef pPanel As FG_Panel, ByVal pCD As ControlProperties.DataGridViewProperties, ByVal pFormToolTip As ToolTip)
            MyBase.New()

            Try
                myPanel = pPanel

                Me.Name = pCD.name
                MyBase.Name = pCD.name
                myCD = pCD
                ' The DGDefinition carries the target triplet (element type, stereotypes), the
                ' column list and the sort column name.
                myDataGridDefinition = CType(pCD.DGDefinition, ControlProperties.DGDefinition)
                useMetaTypes = myPanel._FD.useMetaTypes

                Try
                    ' Kept in its own Try so that a bad triplet is logged while column building
                    ' still goes ahead.
                    myDGTriplet = myDataGridDefinition.triplets
                    RequiredElementType = CStr(myDGTriplet.ElementType)
                    Me.Tag = RequiredElementType

                    RequiredStereotype = CStr(myDGTriplet.MainStereotype)
                    ' "<All>" acts as a sentinel for "no stereotype filter" in refreshControl. The
                    ' creation code turns it back into an empty stereotype.
                    If RequiredStereotype = vbNullString Then RequiredStereotype = "<All>"

                Catch ex As Exception
                    xeaLogger.reportException("New datagrid initialisation exception", ex.ToString)
                End Try


                ' Add a column for each field in the column definitions
                Try
                    ' The array gets Count+1 slots (indexes 0..Count), so that slot n lines up
                    ' with grid column n once the hidden ID column takes index 0. For example,
                    ' three defined columns give slots 0 to 3.
                    ReDim myReadOnlyColumns(myDataGridDefinition.columns.Count)
                    Dim myColCount As Integer = myDataGridDefinition.columns.Count - 1
                    ' Usable width is the control width minus the vertical scrollbar and about one
                    ' pixel per column border. For example, width 400, scrollbar 17 and three
                    ' columns (myColCount 2) give 400-17-2-1 = 380.
                    Dim OrgColWidth As Integer = (pCD.width - System.Windows.Forms.SystemInformation.VerticalScrollBarWidth - myColCount - 1)
                    Dim refColumnWidth As Integer = OrgColWidth
                    If myDataGridDefinition.columns Is Nothing Then
                        xeaLogger.write("No columns defined for Datagrid", xeaLogger.XEALogLevel.XEALogOff, "")
                        Return
                    End If
                    If myColCount < 1 Then myColCount = 1 ' To avoid a division by 0 exception in the case that only one column is defined - the 'id' column added next changes the column count

                    Dim origWidth As Integer = CInt(OrgColWidth / myColCount)
                    ' Configured widths act as relative weights. Their sum is the denominator
                    ' scaleWidth divides by, so weights 1, 1 and 2 on 380 pixels give 95, 95 and
                    ' 190.
                    Dim totalColumnWidth As Integer = 0
                    For Each col As ControlProperties.DGColumn In myDataGridDefinition.columns
                        totalColumnWidth += col.width
                    Next

                    Me.Size = New Size(pCD.width, pCD.height)     ' Initial size -don't want anchor to expand it off the panel '
                    Dim columnCount As Integer = 1
                    ' Counting specified against added columns lets the last added column absorb
                    ' the rounding remainder, so the columns exactly fill the control width.
                    Dim DGNumberofFieldReferencesSpecified As Integer = myDataGridDefinition.columns.Count
                    Dim DGNumberofFieldReferencesAdded As Integer = 0
                    Dim myColWidthSum As Integer = 0

                    ' Add an invisible column to the data grid to store the element id
                    Columns.Add("elementID", "elementID")
                    ' Matched against each DGTB column's ColumnName (the header text), not its
                    ' DataField.
                    Dim sortColumnName As String = myDataGridDefinition.SortColumn
                    For myColCounter As Integer = 0 To myDataGridDefinition.columns.Count - 1
                        Dim C As ControlProperties.DGColumn = myDataGridDefinition.columns(myColCounter)
                        Dim dataField As String = C.ColumnName
                        Dim columnType As String = C.columnType
                        Dim myNewColumn As Object
                        ' Each column's Name is set to its DataField (for example "element.Status"
                        ' or "TV.Priority"). The load, create and update methods route values by
                        ' that name, while HeaderText shows ColumnName.
                        If columnType = "DGXB" Then
                            '******************************************
                            ' Now we are dealing with a checkbox column
                            '******************************************
                            myNewColumn = New DataGridViewCheckBoxColumn
                            myNewColumn.HeaderText = C.ColumnName
                            myNewColumn.name = C.DataField
                            ' A non-positive configured width falls back to a fixed 50 pixels
                            ' instead of a proportional share.
                            myNewColumn.width = If(C.width > 0, scaleWidth(C.width, totalColumnWidth, OrgColWidth), 50)
                            DGNumberofFieldReferencesAdded += 1
                            ' The last column takes Me.Width minus the widths already assigned.
                            ' For example, with Width 400 and earlier columns of 95 and 95, the
                            ' last column gets 210.
                            If DGNumberofFieldReferencesAdded = DGNumberofFieldReferencesSpecified Then
                                myNewColumn.width = Me.Width - myColWidthSum
                            Else
                                myColWidthSum += myNewColumn.width
                            End If
                            If pCD.tooltip <> "" Then myNewColumn.ToolTipText = pCD.tooltip
                            Columns.Add(myNewColumn)

                        ElseIf columnType = "DGCB" Then
                            '******************************************
                            ' Now we are dealing with a combo box column
                            '******************************************
                            myNewColumn = New DataGridViewComboBoxColumn
                            ' Auto-size is switched off so the combo column keeps the computed
                            ' width and takes part in the remainder arithmetic.
                            myNewColumn.autoSizeMode = DataGridViewAutoSizeColumnMode.None
                            ' The combo's list entries come from the CSV string in
                            ' ComboBoxDatavalues, one item per parsed value.
                            For Each str As String In util.CSVArrayListConversion.convertComplexCSVtoArrayList(C.ComboBoxDatavalues)
                                myNewColumn.items.add(str)
                            Next
                            myNewColumn.HeaderText = C.ColumnName
                            myNewColumn.name = C.DataField
                            Dim colWidth As Integer = If(C.width > 0, scaleWidth(C.width, totalColumnWidth, OrgColWidth), 50)
                            myNewColumn.width = colWidth
                            Dim columnWidth As Integer = myNewColumn.width
                            ' The column Tag stores the combo default. DataGridRowsAdded copies it
                            ' into new rows, and the load functions use the definition's default
                            ' for empty values.
                            myNewColumn.tag = C.ComboBoxDefaultValue

                            DGNumberofFieldReferencesAdded += 1
                            If DGNumberofFieldReferencesAdded = DGNumberofFieldReferencesSpecified Then
                                myNewColumn.width = Me.Width - myColWidthSum
                            Else
                                myColWidthSum += myNewColumn.width
                            End If
                            If pCD.tooltip <> "" Then myNewColumn.ToolTipText = pCD.tooltip
                            Columns.Add(myNewColumn)

                        ElseIf columnType = "DGTB" Then
                            ''**************************************************************************************************************************
                            '' DGTB was intended to enable different types of multiline cell populated from a variety of multivalue tags:
                            '' Valid underlying documentation types:  html, simple, plain
                            '' Originally aimed at using the runtime substitution library to convert tagged strings - particularly useful for requirements albeit complex to set up
                            ''  However, it has been overtaken by the connector note mechanism which handles requirements rather more naturally within EA and so the
                            ''  functionality is not required - simply revert to text column type
                            ''**************************************************************************************************************************
                            '******************************************
                            ' Now we are dealing with a text box column
                            '******************************************
                            myNewColumn = New DataGridViewTextBoxColumn  ' Using this as a general data only column that can have a multiline if necessary
                            myNewColumn.HeaderText = C.ColumnName
                            myNewColumn.name = C.DataField
                            Dim columnWidth As Integer = If(C.width > 0, scaleWidth(C.width, totalColumnWidth, OrgColWidth), 50)
                            myNewColumn.width = columnWidth

                            Dim colwidth As Integer = CInt(myNewColumn.width)

                            DGNumberofFieldReferencesAdded += 1
                            If DGNumberofFieldReferencesAdded = DGNumberofFieldReferencesSpecified Then
                                myNewColumn.width = Me.Width - myColWidthSum
                            Else
                                myColWidthSum += myNewColumn.width
                            End If
                            If pCD.tooltip <> "" Then myNewColumn.ToolTipText = pCD.tooltip
                            Columns.Add(myNewColumn)
                            ' Only text columns can become the sort column, because this is the
                            ' only branch that checks the sort name.
                            If C.ColumnName = sortColumnName Then
                                DGVSortColumn = myNewColumn
                            End If
                        Else ' Default to a text column if column type isn't specified
                            myNewColumn = New DataGridViewTextBoxColumn
                            myNewColumn.width = If(C.width > 0, scaleWidth(C.width, totalColumnWidth, OrgColWidth), 50)
                        End If
                        ' After the add, DGNumberofFieldReferencesAdded equals the new column's
                        ' grid index. For example, the first defined column is added as grid
                        ' column 1, and its read-only flag goes in slot 1.
                        myReadOnlyColumns(DGNumberofFieldReferencesAdded) = False
                        ' Either the column definition or the whole control being read-only locks
                        ' the column. The column lock is what updateExistingElementItem and
                        ' updateExistingAttributeItem check before writing a cell back.
                        If C.isReadOnly Or pCD.isReadOnly Then
                            If Not (myNewColumn Is Nothing) Then
                                myNewColumn.readonly = True        ' Make read only if cell specified as readonly - works with rewrite of saveDataGridData to respect readonly property
                                myReadOnlyColumns(DGNumberofFieldReferencesAdded) = True
                            End If
                        End If

                    Next

                    ' Column 0 holds the item ID that every load, save, delete and double-click
                    ' path reads through Cells(0). An empty or zero value means the row has no
                    ' repository item yet.
                    Columns(0).ReadOnly = True
                    Columns(0).Visible = False ' Hide the element ID column

                    Me.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
                    Me.Location = New Point(pCD.x, pCD.y)

                    MyBase.Name = myCD.name

                    ' FromArgb with alpha 255 forces the configured colour to be fully opaque.
                    Me.BackColor = Drawing.Color.FromArgb(255, pCD.BackColor)
                    Me.BackgroundColor = Drawing.Color.FromArgb(255, pCD.BackColor)
                    Me.ForeColor = Drawing.Color.FromArgb(255, pCD.ForeColor)
                    Me.Font = pCD.Font

                    Me.Location = New Point(pCD.x, pCD.y)
                    Me.Enabled = pCD.enabled
                    Me.Anchor = support.ControlSupport.setAnchorValue(pCD.anchor)

                    Me.TabIndex = pCD.taborder
                    Me.RowHeadersVisible = False
                    Me.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
                    Me.CellBorderStyle = DataGridViewCellBorderStyle.Raised

                    Dim dgvCellStyle2 As New DataGridViewCellStyle
                    dgvCellStyle2.BackColor = myCD.BackColor
                    dgvCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
                    dgvCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
                    dgvCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
                    dgvCellStyle2.WrapMode = DataGridViewTriState.True   ' Note this affects everywhere except percolumn and row header style collections
                    dgvCellStyle2.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Me.ColumnHeadersDefaultCellStyle = dgvCellStyle2

                    ' With wrapping switched on, auto-sizing displayed rows lets long text grow a
                    ' row's height instead of being clipped.
                    Me.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
                    Me.DefaultCellStyle.WrapMode = DataGridViewTriState.True
                    ' Single-cell selection keeps CurrentCell and CurrentRow unambiguous for the
                    ' context menu, the date entry and the double-click handler.
                    Me.SelectionMode = DataGridViewSelectionMode.CellSelect
                    Me.MultiSelect = False

                Catch ex As Exception
                    xeaLogger.reportException("New datagrid exception", ex.ToString)
                End Try
                ' Rows are loaded before the tooltip loop, so only the cells that exist at this
                ' point receive the control's tooltip.
                refreshControl()
                lastDGwidth = Me.Width
                If Not (pFormToolTip Is Nothing) Then
                    Try
                        For Each row As DataGridViewRow In Rows
                            For Each cell As DataGridViewCell In row.Cells
                                cell.ToolTipText = pCD.tooltip
                            Next
                        Next
                    Catch ex As Exception
                        xeaLogger.reportException(ex.ToString, "")
                    End Try

                End If
                ' The handlers are attached after the first refreshControl, so the initial load
                ' raises no RowsAdded handling. Later reloads rely on refreshingControlFlag for
                ' the same effect.
                AddHandler MouseClick, AddressOf DataGridMouseClick
                AddHandler RowsAdded, AddressOf DataGridRowsAdded
                AddHandler CellMouseDoubleClick, AddressOf DataGridMouseDoubleClickEvents
                AddHandler DataError, AddressOf DataErrorHandler
                AddHandler Resize, AddressOf DG_Resize
                AddHandler ColumnWidthChanged, AddressOf DG_ColumnWidthChanged
                AddHandler CurrentCellDirtyStateChanged, AddressOf CheckBoxStateChanged

                ' A locked panel item or a read-only control blocks both adding and deleting rows
                ' through the grid UI.
                If myPanel.LockedItem Or pCD.isReadOnly Then
                    Me.AllowUserToAddRows = False
                    Me.AllowUserToDeleteRows = False
                Else
                    Me.AllowUserToAddRows = True
                    Me.AllowUserToDeleteRows = True

                End If

            Catch exi As InvalidCastException
                xeaLogger.reportException(exi.ToString, "")

            Catch ex As Exception
                xeaLogger.reportException("New datagrid exception", ex.ToString)

            End Try


            Try
                ' Read-only grids get a borderless, vertically scrolling layout and shrink to the
                ' height of their rows.
                If pCD.isReadOnly Then
                    Me.CellBorderStyle = DataGridViewCellBorderStyle.None
                    Me.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
                    myPanel.AutoScroll = False
                    Me.HorizontalScrollBar.Hide()
                    Me.HorizontalScrollBar.Visible = False
                    Me.ScrollBars = ScrollBars.Vertical
                    Me.AdjustHeightOfGridBasedOnRows()


                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try

            ' Initial ordering is applied once all rows are loaded.
            If Not (DGVSortColumn Is Nothing) Then Sort(DGVSortColumn, System.ComponentModel.ListSortDirection.Ascending)

        End Sub

        ''' <summary>
        ''' checks if the click is a checkbox then it handles any element locking
        ''' 
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub CheckBoxStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                If TypeOf Me.CurrentCell Is DataGridViewCheckBoxCell Then
                    ' deal with locks
                    Dim myCurrentField As Integer = CurrentCell.ColumnIndex - 1
                    Dim myColumn As ControlProperties.DGColumn = myDataGridDefinition.columns.Item(myCurrentField)
                    Dim dataField As String = myColumn.DataField
                    Dim columnType As String = myColumn.columnType
                    If columnType = "DGXB" Then
                        Dim rowIndex As Integer = CurrentCell.RowIndex
                        Dim myDGRow As DataGridViewRow = Rows.Item(rowIndex)
                        If dataField = "element.Locked" Then
                            If CurrentCell.EditedFormattedValue = False Then
                                ' we want to allow a lock to be removed
                                Dim elementID As Integer = CInt(Me.Item(0, rowIndex).Value)
                                ' Rows without a repository ID (new rows) are only tagged. No
                                ' element is looked up for them.
                                If elementID > 0 Then
                                    Dim myElement As Element = EFCP.eaf_Repository.GetElementByID(elementID)
                                    myElement.Locked = False
                                    myElement.Refresh()
                                    EFCP.eaf_Repository.AdviseElementChange(elementID)
                                    myDGRow.Tag = False
                                End If
                            Else
                                ' we want to lock the element - simply set the tag on the row, and then on exit of the row set the lock
                                myDGRow.Tag = True
                                Dim elementID As Integer = CInt(Me.Item(0, rowIndex).Value)
                                If elementID > 0 Then
                                    Dim myElement As Element = EFCP.eaf_Repository.GetElementByID(elementID)
                                    myElement.Locked = True
                                    EFCP.eaf_Repository.AdviseElementChange(elementID)
                                    myDGRow.Tag = True
                                End If
                            End If

                        End If
                    End If
                End If

            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try

        End Sub

        ''' <summary>
        ''' Handling DataError stops the grid's default error dialog. Invalid cell values are
        ''' recorded only as a debug log line.
        ''' </summary>
        Private Sub DataErrorHandler(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs)
            Try
                Dim dg As Object = sender
                xeaLogger.DebugWrite("FG_DataGrid - DataErrorHandler called")

            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub

        ''' <summary>
        ''' Sums the header height and each row's height, and shrinks the grid to that total plus
        ''' one pixel only when the total is smaller. For example, a 23-pixel header and three
        ''' 22-pixel rows give 89, so a 200-pixel grid becomes 90 and loses its scrollbars. The grid
        ''' never grows here.
        ''' </summary>
        Private Sub AdjustHeightOfGridBasedOnRows()
            Dim RowsHeight As Integer = ColumnHeadersHeight
            For Each dgvr As DataGridViewRow In Rows
                RowsHeight += dgvr.Height
            Next
            If RowsHeight < Me.Height Then
                Me.Height = RowsHeight + 1
                Me.ScrollBars = ScrollBars.None
            End If
        End Sub
        ''' <summary>
        ''' refreshControl marks every loaded row ReadOnly. Entering a cell that is not already
        ''' being edited clears that cell's ReadOnly flag, unless its column was defined read-only,
        ''' so the user can edit only the cell they have moved into.
        ''' </summary>
        Private Sub FG_DataGridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles Me.CellEnter
            Dim a As Boolean = Me.Enabled
            Dim difuf As Object = sender

            Dim dginedit As Boolean = IsCurrentCellInEditMode
            Dim dgcurcol As Integer = CurrentCell.ColumnIndex
            If Not (IsCurrentCellInEditMode) Then
                If Not (myReadOnlyColumns(dgcurcol)) Then
                    CurrentCell.ReadOnly = False
                End If
            End If
            Dim dirttyr As Boolean = IsCurrentRowDirty

        End Sub

        ''' <summary>
        ''' Event for a click on the datagrid control
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Sub DataGridMouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
            Try

                If e.Button = Windows.Forms.MouseButtons.Right Then
                    If myCD.isReadOnly Then Exit Sub
                    ' Create context menu to allow row deletion
                    myDG = CType(sender, DataGridView)
                    myDGSelectedRow = Me.CurrentRow

                    Dim cmenu As New ContextMenu()
                    If Not myPanel.LockedItem Then
                        Dim menuDeleteRow As MenuItem = New MenuItem(cMnuDeleteRow)
                        cmenu.MenuItems.Add(menuDeleteRow)
                        AddHandler menuDeleteRow.Click, AddressOf menuDeleteRow_Click
                        Dim menuRowUp As MenuItem = New MenuItem(cMnuRowUp)
                        cmenu.MenuItems.Add(menuRowUp)
                        Dim menuRowDown As MenuItem = New MenuItem(cMnuRowDown)
                        cmenu.MenuItems.Add(menuRowDown)
                        If isCurrentCellDateType(CurrentCell) = True Then
                            Dim menuDate As MenuItem = New MenuItem(cMnuDate)
                            cmenu.MenuItems.Add(menuDate)
                            AddHandler menuDate.Click, AddressOf setDate
                        End If
                        AddHandler menuRowUp.Click, AddressOf menuMoveUp_Click
                        AddHandler menuRowDown.Click, AddressOf menuMoveDown_Click
                        cmenu.Show(CType(sender, Control), New Point(e.Location.X, e.Location.Y))
                    End If
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub

        ''' <summary>
        ''' Returns true if the current cell is a date type (defined by a tag name which concludes either _opt, _req or simply contains strType=date in the detail of a property
        ''' </summary>
        ''' <param name="pCurrentCell">Current selected cell in the datagrid</param>
        ''' <returns>
        ''' True if the cell contains a tag with the string "Date" as part of its name
        ''' </returns>
        ''' <remarks></remarks>
        Private Function isCurrentCellDateType(ByVal pCurrentCell As DataGridViewCell) As Boolean
            Try
                Dim myCurrentField As Integer = pCurrentCell.ColumnIndex - 1
                Dim myColumn As ControlProperties.DGColumn = myDataGridDefinition.columns.Item(myCurrentField)
                Dim dataField As String = myColumn.DataField
                Return isDateTag(dataField)

            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
            Return False
        End Function


        ''' <summary>
        ''' Opens the date dialog seeded with the current text cell's value and writes the chosen
        ''' date back in yyyy-MM-dd form. Non-text cells are left alone.
        ''' </summary>
        Private Sub setDate()
            Try
                If TypeOf CurrentCell Is DataGridViewTextBoxCell Then
                    Dim myFrmDate As frmDate = New frmDate(CStr(CurrentCell.Value))
                    myFrmDate.ShowDialog()

                    Dim newDateString As String = myFrmDate.currentDate.ToString("yyyy-MM-dd")
                    If Not (newDateString Is Nothing) Then
                        CurrentCell.Value = newDateString
                    End If

                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub
        ''' <summary>
        ''' The data field must first be recognised as a tagged-value field. The first repository
        ''' property type whose "TV."+Tag equals the field name decides the result: True only if its
        ''' Detail contains "Type=Date". For example, a column "TV.ReviewDue" matches a property
        ''' type tagged "ReviewDue". A field with no matching property type gives False.
        ''' </summary>
        Private Function isDateTag(ByVal tagName As Object) As Boolean
            Try
                If Not xeaTaggedValues.isTaggedValue(CStr(tagName)) Then Return False
                For Each pt As PropertyType In EFCP.eaf_Repository.PropertyTypes
                    Dim myTagType As String = "TV." + pt.Tag
                    If myTagType = tagName Then
                        Dim detail As String = pt.Detail
                        If detail.Contains("Type=Date") Then Return True
                        Return False
                    End If
                Next

            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try

            ' If not a property type then its just a name of a stereotype
            Return False
        End Function

        ''' <summary>
        ''' Analyse the events happening by double clicking on the datagrid
        ''' </summary>
        ''' <param name="sender"> sender must be identified here to make sure it is a valid click on the datagrid</param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub DataGridMouseDoubleClickEvents(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                Dim myDG As DataGridView = CType(sender, DataGridView)
                Dim myRowIndex As Integer = myDG.CurrentCell.RowIndex

                Dim itemID As Integer = CInt(myDG.Item(0, myRowIndex).Value)

                ' saveDatagridData creates items for new rows and writes their IDs into column 0,
                ' so reading the cell again usually gives a non-zero ID.
                saveDatagridData()
                itemID = CInt(myDG.Item(0, myRowIndex).Value)

                ' Fallback creation runs only for editable grids and only through a column named
                ' "element.Name". An empty name becomes "UN-NAMED".
                If itemID = 0 And Not myCD.isReadOnly Then
                    ' We have no itemID so we first need to create one - provided the datagrid isn't readonly - double checking


                    For Each dgc As DataGridViewColumn In Columns
                        Dim cName As String = dgc.Name
                        If cName = "element.Name" Then
                            Dim itmText As String = CStr(CurrentRow.Cells(dgc.Index).Value)
                            If itmText = "" Then
                                itmText = "UN-NAMED"
                                CurrentRow.Cells(dgc.Index).Value = itmText
                            End If
                            Dim myParentGUID As String
                            Dim myOwner As String = ""
                            Dim itmObjectType As String = ""

                            'Create a new element
                            itmObjectType = CStr(myDGTriplet.ElementType)
                            myOwner = CStr(myDGTriplet.MainStereotype)
                            ' The "<All>" sentinel means no stereotype, so the new item is created
                            ' unstereotyped.
                            If myOwner = "<All>" Then myOwner = ""

                            myParentGUID = myPanel.Element.ElementGUID
                            If myParentGUID <> "" Then
                                ' A package panel gets either a sub-package or a package element,
                                ' depending on the triplet's element type. Any other panel element
                                ' gets a child element.
                                If myPanel.Element.Type = "Package" Then
                                    Dim myParentPackage As Package = EFCP.eaf_Repository.GetPackageByGuid(myPanel.Element.ElementGUID)
                                    If itmObjectType <> "" Then
                                        If itmObjectType = "Package" Then
                                            Dim myNewPackage As Package

                                            ' Package stereotypes live on the package's element,
                                            ' so that element is fetched by the new package's GUID
                                            ' before the stereotype is set and updated.
                                            myNewPackage = CType(myParentPackage.Packages.AddNew(itmText, itmObjectType), Package)
                                            If (myNewPackage.Update = True) Then
                                                Dim myNewElement As Element = EFCP.eaf_Repository.GetElementByGuid(myNewPackage.PackageGUID)
                                                myNewElement.Stereotype = myOwner
                                                If (myNewElement.Update = True) Then
                                                    EFCP.eaf_Repository.AdviseElementChange(myNewElement.ElementID)
                                                    CurrentRow.Cells(0).Value = myNewElement.ElementID
                                                    ' Copies the row's remaining cells onto the new
                                                    ' element. "element." columns go through
                                                    ' xeaElement.setValue, and "TV." columns become
                                                    ' tagged values with the prefix removed, so
                                                    ' "TV.Priority" writes tag "Priority". An empty
                                                    ' stereotype cell takes the triplet's stereotype.
                                                    For Each c As DataGridViewColumn In Columns
                                                        If c.Name <> "element.Name" And c.Name <> "elementID" Then
                                                            Dim value As String = CStr(CurrentRow.Cells(c.Index).Value)
                                                            If Microsoft.VisualBasic.Left(c.Name, 8) = "element." Then
                                                                If c.Name = "element.Stereotype" Then
                                                                    If value = "" Then value = myOwner
                                                                End If
                                                                Dim myxelement As New xeaElement(myNewElement)
                                                                myxelement.setValue(EFCP.eaf_Repository, c.Name, value, False)
                                                            ElseIf Microsoft.VisualBasic.Left(c.Name, 3) = "TV." Then
                                                                xeaElementTaggedValues.setElementTaggedValue(EFCP.eaf_Repository, myNewElement, Microsoft.VisualBasic.Right(c.Name, Len(c.Name) - 3), value, True, False)
                                                            End If
                                                        End If
                                                    Next

                                                Else
                                                    xeaLogger.reportApplicationError("Failed to create element within package from Datagrid " + MyBase.Name + " Element name " + itmText, "")
                                                End If
                                            End If

                                        Else

                                            Dim myNewElt = CType(myParentPackage.Elements.AddNew(itmText, itmObjectType), Element)
                                            myNewElt.Stereotype = myOwner
                                            If (myNewElt.Update = True) Then
                                                EFCP.eaf_Repository.AdviseElementChange(myNewElt.ElementID)
                                                CurrentRow.Cells(0).Value = myNewElt.ElementID
                                                For Each c As DataGridViewColumn In Columns
                                                    If c.Name <> "element.Name" And c.Name <> "elementID" Then
                                                        Dim value As String = CStr(CurrentRow.Cells(c.Index).Value)
                                                        If Microsoft.VisualBasic.Left(c.Name, 8) = "element." Then
                                                            If c.Name = "element.Stereotype" Then
                                                                If value = "" Then value = myOwner
                                                            End If
                                                            Dim myxelement As New xeaElement(myNewElt)
                                                            myxelement.setValue(EFCP.eaf_Repository, c.Name, value, False)
                                                        ElseIf Microsoft.VisualBasic.Left(c.Name, 3) = "TV." Then
                                                            xeaElementTaggedValues.setElementTaggedValue(EFCP.eaf_Repository, myNewElt, Microsoft.VisualBasic.Right(c.Name, Len(c.Name) - 3), value, True, False)
                                                        End If
                                                    End If
                                                Next
                                            Else
                                                xeaLogger.reportApplicationError("Failed to create element within package from Datagrid " + MyBase.Name + " Element name " + itmText, "")
                                            End If
                                        End If
                                    End If

                                ElseIf itmObjectType <> "" Then
                                    Dim myNewElt = CType(myPanel.Element.Elements.AddNew(itmText, itmObjectType), Element)
                                    myNewElt.Stereotype = myOwner
                                    If (myNewElt.Update = True) Then
                                        CurrentRow.Cells(0).Value = myNewElt.ElementID
                                        Dim myxElement As New xeaElement(myNewElt)
                                        For Each c As DataGridViewColumn In Columns
                                            If c.Name <> "element.Name" And c.Name <> "elementID" Then
                                                Dim value As String = CStr(CurrentRow.Cells(c.Index).Value)
                                                If Microsoft.VisualBasic.Left(c.Name, 8) = "element." Then
                                                    If c.Name = "element.Stereotype" Then
                                                        If value = "" Then value = myOwner
                                                    End If
                                                    myxElement.setValue(EFCP.eaf_Repository, c.Name, value, False)
                                                ElseIf Microsoft.VisualBasic.Left(c.Name, 3) = "TV." Then
                                                    xeaElementTaggedValues.setElementTaggedValue(EFCP.eaf_Repository, myNewElt, Microsoft.VisualBasic.Right(c.Name, Len(c.Name) - 3), value, True, False)
                                                End If
                                            End If
                                        Next
                                    Else
                                        xeaLogger.reportApplicationError("Failed to create element within element in Datagrid " + MyBase.Name + " Element name " + itmText, "")
                                    End If

                                End If

                            Else
                                xeaLogger.write("No GUID available to use to store the element so no element created for " + itmText, xeaLogger.XEALogLevel.XEALogOff, "")
                            End If
                        End If
                    Next

                End If
                itemID = CInt(CurrentRow.Cells(0).Value)
                ' An attribute grid's ID is an attribute's, so no element opens.
                If itemID > 0 And myDGTriplet.ElementType <> "Attribute" Then
                    Dim myElement As Element = Nothing
                    myElement = EFCP.eaf_Repository.GetElementByID(itemID)

                    ' Elements that have a form definition open in a new form. All others are
                    ' revealed in the project browser.
                    If EFCP.RTFS.CheckForFD(myElement) Then

                        ' we need to save the data input in case it is required on the subform or is external
                        If myCD.SaveOnChange Then
                            If Not myPanel.SavePanelContents() Then
                                xeaLogger.write("Failed to save and close current panel", xeaLogger.XEALogLevel.XEALogOff, "")
                                Exit Sub
                            End If
                            myPanel.closePanelAndContainer()

                        End If
                        myPanel.openNextElementFormByEAItem(New xeaElement(myElement), FG_Panel.PanelType.Undefined, False)

                        ' Without SaveOnChange the panel stays open, so the grid is reloaded and
                        ' the double-clicked row index is selected again with its first visible
                        ' cell current.
                        If Not myCD.SaveOnChange Then
                            refreshControl()
                            Rows(myRowIndex).Selected = True
                            CurrentCell = Rows(myRowIndex).Cells(1)
                        End If
                    Else
                        EFCP.eaf_Repository.ShowInProjectView(myElement)
                    End If
                End If
                If Not (DGVSortColumn Is Nothing) Then Sort(DGVSortColumn, System.ComponentModel.ListSortDirection.Ascending)
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try

        End Sub
        ''' <summary>
        ''' Attribute grids delete the matching attribute from the panel element by scanning its
        ''' Attributes for the row's ID. Other grids delete the element with that ID. The row is
        ''' removed from the grid in every case, including rows with ID 0 that never reached the
        ''' repository.
        ''' </summary>
        Private Sub menuDeleteRow_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                If sender.Text = cMnuDeleteRow Then
                    If Not (myDG Is Nothing) Then
                        If Not (myDG.Rows Is Nothing) Then
                            Dim rowID As Integer = CInt(myDGSelectedRow.Cells.Item("elementID").Value())
                            If rowID > 0 And myDGTriplet.ElementType = "Attribute" Then
                                ' An attribute row holds an attribute's ID, so that attribute of
                                ' the panel element is deleted.
                                For i As Short = 0 To CShort(myPanel.Element.Attributes.Count - 1)
                                    If CType(myPanel.Element.Attributes.GetAt(i), EA.Attribute).AttributeID = rowID Then
                                        myPanel.Element.Attributes.DeleteAt(i, True)
                                        Exit For
                                    End If
                                Next
                            ElseIf rowID > 0 Then
                                Dim myElement As Element = EFCP.eaf_Repository.GetElementByID(rowID)
                                If Not (myElement Is Nothing) Then
                                    If Not (xeaElement.deleteElement(EFCP.eaf_Repository, myElement)) Then xeaLogger.write("Failed to delete element in Datagrid, element name = " + myElement.Name, xeaLogger.XEALogLevel.XEALogOff, "")
                                End If
                            End If
                            myDG.Rows.Remove(myDGSelectedRow)
                            myDG.Refresh()
                        End If
                    End If
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub
        ''' <summary>
        ''' Swaps the stored row with the row above it. For index 3, row 2 is removed, which shifts
        ''' the stored row to index 2, and the removed row is reinserted at index 3. The move
        ''' changes only grid order; the save methods write cell values by ID and do not use row
        ''' position.
        ''' </summary>
        Private Sub menuMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                If sender.Text = cMnuRowUp Then
                    If Not (myDG Is Nothing) Then
                        If Not (myDG.Rows Is Nothing) Then
                            Dim index As Integer = myDGSelectedRow.Index
                            If index > 0 Then
                                Dim theRow As DataGridViewRow = myDG.Rows.Item(index - 1)
                                myDG.Rows.RemoveAt(index - 1)
                                myDG.Rows.Insert(index, theRow)
                            End If
                            myDG.Refresh()
                        End If
                    End If
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub
        ''' <summary>
        ''' Removes the stored row and reinserts it one place lower, then makes its second cell
        ''' current. For index 1, the row ends at index 2. Rows already at the last index do not
        ''' move.
        ''' </summary>
        Private Sub menuMoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                If sender.Text = cMnuRowDown Then
                    If Not (myDG Is Nothing) Then
                        If Not (myDG.Rows Is Nothing) Then
                            Dim index As Integer = myDGSelectedRow.Index
                            If index < (myDG.Rows.Count - 1) Then
                                Dim theRow As DataGridViewRow = myDG.Rows.Item(index + 1)
                                myDG.Rows.RemoveAt(index)
                                myDG.Rows.Insert(index + 1, myDGSelectedRow)
                                myDG.CurrentCell = myDG.Rows.Item(index + 1).Cells(1)
                            End If
                            myDG.Refresh()
                        End If
                    End If
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub
        Private Sub FG_DataGridView_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseHover
            Try

            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try


        End Sub
        ''' <summary>
        ''' When the user adds a row, every combobox cell in the current row is seeded with its
        ''' column's default (the column Tag). If there is no current cell, row 0 is used.
        ''' </summary>
        Private Sub DataGridRowsAdded(ByVal sender As Object, ByVal e As DataGridViewRowsAddedEventArgs)
            If refreshingControlFlag Then Exit Sub      ' populating the datagrid with data creates ROWS ADDED events - but these should not be actioned by the following code
            Try
                Dim dg As DataGridView = CType(sender, DataGridView)        ' Set current cell variable using a dg instead of 'Me' to enable reasonable handling of a single grid click event handler.
                Dim currentRowIndex As Integer = 0
                If Not (dg.CurrentCell Is Nothing) Then
                    currentRowIndex = dg.CurrentCell.RowIndex
                End If
                If currentRowIndex >= 0 Then

                    For Each dgc As DataGridViewColumn In dg.Columns               ' must set empty combobox cells in a row to avoid partially filled comboboxes populated when a row is added
                        If TypeOf dgc Is DataGridViewComboBoxColumn Then
                            dg.Item(dgc.Name, currentRowIndex).Value = dgc.Tag
                        End If
                    Next

                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub

        ''' <summary>
        ''' Runs a repository search with SearchName as the search and SearchTerm as its term.
        ''' refreshControl passes the triplet's Stereotype and MainStereotype. Package results are
        ''' re-fetched by GUID, and every other result is added as returned. On an exception, the
        ''' user is warned and the items gathered so far are returned.
        ''' </summary>
        Private Function runSearch(ByVal SearchName As String, ByVal SearchTerm As String) As Collections.ArrayList
            Dim myDerivedArrayList As New Collections.ArrayList

            Try
                Dim searchItems As EA.Collection = EFCP.eaf_Repository.GetElementsByQuery(SearchName, SearchTerm)    ' We use the stereotype as the search name
                Dim SearchItemsCount As Integer = searchItems.Count
                For ii As Integer = 0 To SearchItemsCount - 1
                    Dim myItem As Element = CType(searchItems.GetAt(CShort(ii)), Element)
                    If myItem.Type = "Package" Then
                        Dim currPackage As EA.Element = EFCP.eaf_Repository.GetElementByGuid(myItem.ElementGUID)
                        myDerivedArrayList.Add(currPackage)
                    ElseIf xeaElement.isValidElementType(myItem.Type) Then
                        myDerivedArrayList.Add(myItem)
                    Else
                        myDerivedArrayList.Add(myItem)
                    End If
                Next
            Catch ex As Exception
                Dim msg As String
                msg = "Beware - the Datagrid search failed as a result of an internal exception in EA, and it is likely that EA will now crash" + vbCrLf + vbCrLf + _
                    "In our experience this is due to a rogue element in your model - we suggest you run a project integrity check - although this may not necessarily find the rogue element"
                eafMsgBox.say(msg, MsgBoxStyle.OkOnly, MsgBoxStyle.Exclamation, "Datagrid search failed", 0)
                xeaLogger.reportException(ex.ToString, "")
            End Try

            Return myDerivedArrayList

        End Function
        ''' <summary>
        ''' Builds one row's values: index 0 holds the element ID as text, and indexes 1..Count hold
        ''' the values of the defined columns, matching the grid's column order. DGXB gives True
        ''' only for "true" or "True". DGCB falls back to the combo default when empty. DGTB is the
        ''' raw value. A non-positive ID or any exception returns Nothing, and refreshControl then
        ''' skips the row.
        ''' </summary>
        Private Function getElementColumnItems(ByVal pElement As EA.Element) As Object()
            Try
                Dim elt As New xeaElement(pElement)
                Dim newRow As New DataGridViewRow
                Dim columncounter As Integer = 0
                'Add the id to the values list
                Dim elementID As Integer = pElement.ElementID
                If elementID > 0 Then
                    Dim ControlsCollectionCount As Integer = myDataGridDefinition.columns.Count
                    Dim pValues(ControlsCollectionCount) As Object
                    pValues.SetValue(elementID.ToString, columncounter)
                    For Each myColumn As ControlProperties.DGColumn In myDataGridDefinition.columns

                        columncounter += 1
                        Dim ColumnName As String = myColumn.ColumnName
                        Dim dataField As String = myColumn.DataField
                        ''*******************************************
                        Dim value As Object = Nothing
                        ''*******************************************
                        Dim datatype As String = myColumn.columnType

                        If datatype = "DGXB" Then
                            value = False
                            Dim case1 As Boolean = (elt.getValue(EFCP.eaf_Repository, dataField) = "true")
                            Dim case2 As Boolean = (elt.getValue(EFCP.eaf_Repository, dataField) = "True")
                            If case1 Or case2 Then value = True

                        ElseIf datatype = "DGCB" Then
                            value = elt.getValue(EFCP.eaf_Repository, dataField) '  Initialise combobox with the existing value
                            If myColumn.columnType = "DGCB" And value = "" Then       ' If no data has been entered then see if we have a default defined for the combo
                                value = myColumn.ComboBoxDefaultValue
                            End If
                        ElseIf datatype = "DGTB" Then
                            ''**************************************************************************************************************************
                            '' DGTB was intended to enable different types of multiline cell populated from a variety of multivalue tags:
                            '' Valid underlying documentation types:  html, simple, plain
                            '' Originally aimed at using the runtime substitution library to convert tagged strings - particularly useful for requirements albeit complex to set up
                            ''  However, it has been overtaken by the connector note mechanism which handles requirements rather more naturally within EA and so the
                            ''  functionality is not required - simply revert to text column type
                            ''**************************************************************************************************************************
                            value = elt.getValue(EFCP.eaf_Repository, dataField)

                        End If
                        ' Grid column columncounter is the same field because of the ID column
                        ' offset, so its current width bounds the ellipsis.
                        Dim cwidth As Single = CSng(Me.Columns.Item(columncounter).Width)
                        If columncounter = 1 Then
                            Dim h As Object = "top"
                        End If

                        ' Add the code to truncate data in the cell if necessary 
                        Dim strValue As String = CStr(value)

                        ' Truncation is limited to read-only grids. In an editable grid the save
                        ' methods write cell text back to the repository, so a shortened value
                        ' would be stored.
                        If myCD.isReadOnly Then strValue = StringEllipsis(Me, myCD.Font, CStr(value), cwidth)
                        pValues.SetValue(strValue, columncounter)
                    Next
                    Return pValues
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' The package's values are read through its element, found by package GUID, so the row ID
        ''' is an element ID. That matches the ID CreateNewPackageItem writes. Every column is read
        ''' as a string with no checkbox conversion or truncation, and an empty DGCB value takes the
        ''' combo default.
        ''' </summary>
        Private Function getPackageColumnItems(ByVal pPackage As EA.Package) As String()
            Try
                Dim columncounter As Integer = 0
                'Add the id to the values list
                Dim pckE As Element = EFCP.eaf_Repository.GetElementByGuid(pPackage.PackageGUID)
                Dim pckXE As New xeaElement(pckE)
                Dim elementID As Integer = pckE.ElementID
                If elementID > 0 Then
                    Dim SearchCollectionCount As Integer = myDataGridDefinition.columns.Count
                    Dim pValues(SearchCollectionCount) As [String]
                    pValues.SetValue(elementID.ToString, columncounter)
                    For Each myColumn As ControlProperties.DGColumn In myDataGridDefinition.columns
                        columncounter += 1
                        Dim ColumnName As String = myColumn.ColumnName
                        Dim dataField As String = myColumn.DataField
                        Dim value As String = pckXE.getValue(EFCP.eaf_Repository, dataField)

                        If myColumn.columnType = "DGCB" And value = "" Then       ' If no data has been entered then see if we have a default defined for the combo
                            value = myColumn.ComboBoxDefaultValue
                        End If
                        pValues.SetValue(value, columncounter)

                    Next
                    Return pValues
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Same layout as the element version, but index 0 holds the attribute ID and values come
        ''' from the attribute wrapper. No truncation is applied.
        ''' </summary>
        Private Function getAttributeColumnItems(ByVal pAttribute As EA.Attribute) As Object()
            Try
                Dim atr As New xeaAttribute(pAttribute)
                Dim newRow As New DataGridViewRow
                Dim columncounter As Integer = 0
                'Add the id to the values list
                Dim atributeID As Integer = pAttribute.AttributeID
                If atributeID > 0 Then
                    Dim ControlsCollectionCount As Integer = myDataGridDefinition.columns.Count
                    Dim pValues(ControlsCollectionCount) As Object
                    pValues.SetValue(atributeID.ToString, columncounter)
                    For Each myColumn As ControlProperties.DGColumn In myDataGridDefinition.columns

                        columncounter += 1
                        Dim ColumnName As String = myColumn.ColumnName
                        Dim dataField As String = myColumn.DataField   ' returns the tag, element field or attribute field
                        Dim value As Object = Nothing
                        Dim datatype As String = myColumn.columnType

                        If datatype = "DGXB" Then
                            value = False
                            Dim case1 As Boolean = (atr.getValue(EFCP.eaf_Repository, dataField) = "true")
                            Dim case2 As Boolean = (atr.getValue(EFCP.eaf_Repository, dataField) = "True")
                            If case1 Or case2 Then value = True

                        ElseIf datatype = "DGCB" Then
                            value = atr.getValue(EFCP.eaf_Repository, dataField)
                            If myColumn.columnType = "DGCB" And value = "" Then       ' If no data has been entered then see if we have a default defined for the combo
                                value = myColumn.ComboBoxDefaultValue
                            End If
                        ElseIf datatype = "DGTB" Then
                            value = atr.getValue(EFCP.eaf_Repository, dataField)
                        End If
                        pValues.SetValue(value, columncounter)
                    Next
                    Return pValues
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Measures with a fixed 9-point Arial font instead of the font passed in. If the text fits
        ''' within the column width plus one pixel it is returned unchanged. Otherwise characters
        ''' are dropped from the end one at a time until the text plus "..." fits. The graphics
        ''' object and font are disposed by the Using block.
        ''' </summary>
        Private Shared Function StringEllipsis(ByVal grid As FG_DataGridView, ByVal font As Font, ByVal text As [String], ByVal columnWidth As Single) As [String]
            Dim ellipsis As [String] = "..."

            Dim ellipsisFontString As [String] = "Arial"
            Dim ellipsisFontSize As Single = 9
            Dim ellipsisAdjustment As Single = 1

            Using g As Graphics = grid.CreateGraphics(), ellipsisFont As New Font(ellipsisFontString, ellipsisFontSize)

                If g.MeasureString(text, ellipsisFont).Width <= columnWidth + ellipsisAdjustment Then
                    Return text
                Else

                    While g.MeasureString(text & ellipsis, ellipsisFont).Width > columnWidth + ellipsisAdjustment
                        text = text.Substring(0, text.Length - 1)
                    End While
                    Return text & ellipsis
                End If
            End Using
        End Function
        Private Sub DG_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
            sizeColumns()
        End Sub
        ''' <summary>
        ''' Scales columns 1 to n-2 by the ratio of the new width to lastDGwidth, and gives the last
        ''' column the rest. For example, going from 400 to 500 turns columns of 100 and 100 into
        ''' 125 and 125, and the last becomes 500-250 = 250. The hidden ID column is not counted.
        ''' The resizing flag keeps DG_ColumnWidthChanged from reacting to these assignments.
        ''' </summary>
        Private Sub sizeColumns()
            Try
                Dim topRight As Integer

                If Me.Columns.Count < 2 Then Return
                resizing = True
                Dim numColumns = Me.Columns.Count
                Dim totalWidthAllButLast As Integer = 0
                topRight = Me.Columns.GetColumnsWidth(DataGridViewElementStates.Displayed)
                For colCount = 1 To numColumns - 2      ' Don't resize the ID column so start at 1
                    Me.Columns(colCount).Width = CInt(Me.Columns(colCount).Width * Me.Width / lastDGwidth)
                    totalWidthAllButLast += Me.Columns(colCount).Width
                Next
                Me.Columns(numColumns - 1).Width = Me.Width - totalWidthAllButLast
                lastDGwidth = Me.Width
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
            resizing = False
        End Sub
        ''' <summary>
        ''' Keeps the grid filled after the user drags a column. Columns after the changed one are
        ''' scaled into the displayed width left over, and the last column takes the remainder,
        ''' never below zero. Example: lastDGwidth 400, columns 100/100/200, and column 1 dragged to
        ''' 150: previousWidth 150 and displayed width 450 give 300; column 2 becomes 100*300/400 =
        ''' 75; the last becomes 400-150-75 = 175. The rows are then reloaded so truncated text is
        ''' recomputed for the new widths.
        ''' </summary>
        Private Sub DG_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs)

            Try


                If resizing Or processingColWidth Then Exit Sub
                processingColWidth = True
                Dim changedIndex As Integer = e.Column.Index
                Dim numColumns As Integer = Me.Columns.Count
                Dim previousWidth As Integer = 0
                For ii As Integer = 1 To changedIndex
                    previousWidth += Me.Columns(ii).Width
                Next
                Dim topRight As Integer = Me.Columns.GetColumnsWidth(DataGridViewElementStates.Displayed)
                Dim width_org As Integer = topRight - previousWidth
                Dim newRemainingWidth As Integer = 0
                For colCount As Integer = changedIndex + 1 To numColumns - 2    ' Don't resize the ID column nor the one being manually sized
                    Me.Columns(colCount).Width = CInt(Me.Columns(colCount).Width * width_org / lastDGwidth)
                    newRemainingWidth += Me.Columns(colCount).Width
                Next
                Dim newWidth As Integer = Me.Width - previousWidth - newRemainingWidth
                If newWidth < 0 Then newWidth = 0
                Me.Columns(numColumns - 1).Width = newWidth
                lastDGwidth = Me.Width
                Me.refreshControl()
                processingColWidth = False
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub
        ''' <summary>
        ''' Returns the column's share of the total weight times the available width, rounded by
        ''' Convert.ToInt32. For example, weight 1 of total 4 on 380 pixels gives 95. Any exception
        ''' gives 50.
        ''' </summary>
        Private Function scaleWidth(ByVal pColwidth As Integer, ByVal pColWidthTotal As Integer, ByVal pdgWidth As Integer) As Integer
            Try
                Dim myColWidth As Single = CSng(pColwidth / pColWidthTotal)
                myColWidth = myColWidth * pdgWidth
                Dim myColWidthInt As Integer = Convert.ToInt32(myColWidth)
                Return myColWidthInt
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
            Return 50

        End Function
        ''' <summary>
        ''' Refreshes the tag control with value from the tag identified.
        ''' </summary>
        ''' <remarks></remarks>    
        Friend Sub refreshControl() Implements I_FG_Control.RefreshControl
            refreshingControlFlag = True            ' This is a flag used in another routine to ignore automatically generated add row events that occur as a result of data being poured in here
            Try
                ItemCollection.Clear()
                Rows.Clear()
                ' An empty triplet Stereotype means no search name, so a search grid stays empty.
                If myDGTriplet.ElementType = "EA Search" Then
                    Try
                        If myDGTriplet.Stereotype <> "" Then
                            For Each item As Object In runSearch(CStr(myDGTriplet.Stereotype), CStr(myDGTriplet.MainStereotype))
                                ItemCollection.Add(item)
                            Next
                        End If


                    Catch ex As EAException
                        xeaLogger.reportException("EA exception" + ex.ToString, "")
                    Catch ex As Exception
                        xeaLogger.reportException(ex.ToString, "")
                    End Try

                ElseIf myDGTriplet.ElementType = "Attribute" Then
                    If Not (myPanel.Element Is Nothing) Then
                        Dim atributeCount As Integer = myPanel.Element.Attributes.Count
                        For ii As Integer = 0 To atributeCount - 1
                            Dim myAttr As EA.Attribute = CType(myPanel.Element.Attributes.GetAt(CShort(ii)), EA.Attribute)
                            ItemCollection.Add(myAttr)
                        Next
                    End If


                Else   ' Element type will have been explicitly defined in the definition if others are ruled out
                    ' When the panel element is a package, its Elements collection is refreshed so
                    ' that items created since the last load are included.
                    If myPanel.Element.Type = "Package" Then
                        myPackage = EFCP.eaf_Repository.GetPackageByGuid(myPanel.Element.ElementGUID)
                        If Not (myPackage Is Nothing) Then
                            myPackage.Elements.Refresh()
                            If myPackage.PackageGUID = myPanel.Element.ElementGUID Then
                            Else
                                Exit Sub
                            End If
                        End If
                    End If


                    ' An element is accepted when its Type matches and either its stereotype is in
                    ' the CSV list, the filter is "<All>", or meta types are enabled and its
                    ' MetaType is in the list. For example, "Goal,Risk" accepts elements
                    ' stereotyped Goal or Risk.
                    Dim AcceptedStereotypes As ArrayList = util.CSVArrayListConversion.convertComplexCSVtoArrayList(RequiredStereotype)
                    If Not (myPackage Is Nothing) Then
                        ' A package grid lists sub-packages. Besides the list and "<All>" cases,
                        ' an empty stereotype list also accepts every sub-package.
                        If RequiredElementType = "Package" Then
                            Dim packagepackages As Integer = myPackage.Packages.Count
                            For pck As Integer = 0 To packagepackages - 1
                                Dim pckge As Package = CType(myPackage.Packages.GetAt(CShort(pck)), Package)

                                Dim currentPackage As EA.Element = EFCP.eaf_Repository.GetElementByGuid(myPackage.PackageGUID)
                                If currentPackage.Type = RequiredElementType Then
                                    If AcceptedStereotypes.Contains(pckge.StereotypeEx) Or RequiredStereotype = "<All>" Or (AcceptedStereotypes.Count = 0) Then ItemCollection.Add(pckge)
                                End If
                            Next
                        Else
                            Dim packageelementcount As Integer = myPackage.Elements.Count
                            For i As Integer = 0 To packageelementcount - 1
                                Dim pelt As Element = CType(myPackage.Elements.GetAt(CShort(i)), EA.Element)
                                If pelt.Type = RequiredElementType Then
                                    If AcceptedStereotypes.Contains(pelt.Stereotype) Or RequiredStereotype = "<All>" Or (useMetaTypes And AcceptedStereotypes.Contains(pelt.MetaType)) Then Me.ItemCollection.Add(pelt)
                                End If
                            Next

                        End If

                    Else        ' We are looking at elements below an element
                        ' Without a package, the panel element's own child elements are filtered
                        ' the same way.
                        If Not (myPanel.Element Is Nothing) Then
                            Dim myelementcount As Integer = myPanel.Element.Elements.Count
                            For i As Integer = 0 To myelementcount - 1
                                Dim pelt As Element = CType(myPanel.Element.Elements.GetAt(CShort(i)), EA.Element)
                                If pelt.Type = RequiredElementType Then
                                    If AcceptedStereotypes.Contains(pelt.Stereotype) Or RequiredStereotype = "<All>" Or (useMetaTypes And AcceptedStereotypes.Contains(pelt.MetaType)) Then Me.ItemCollection.Add(pelt)
                                End If
                            Next
                        Else
                            Exit Sub

                        End If
                    End If
                End If
            Catch ex As Exception
                xeaLogger.reportException("New datagrid getting data exception", ex.ToString)
            End Try

            ' Load values into the datagrid
            Try
                If ItemCollection.Count > 0 Then
                    Dim endLoop As Integer = ItemCollection.Count
                    For jj As Integer = 0 To endLoop - 1
                        Dim itm As Object = ItemCollection(jj)
                        Dim objectType As Object = itm.ObjectType
                        ' Each item type has its own row builder, and all of them return the same
                        ' ID-first layout. Items of any other object type produce no row.
                        If objectType = EA.ObjectType.otElement Then            ' Item is an element
                            Dim thisElement As EA.Element = CType(itm, EA.Element)
                            Dim pValues As Object() = getElementColumnItems(thisElement)
                            If Not (pValues Is Nothing) Then Rows.Add(pValues)
                        ElseIf objectType = EA.ObjectType.otPackage Then         ' Item is a package
                            Dim thisPackage As EA.Package = CType(itm, EA.Package)
                            ''*******************************************************************
                            Dim pValues As String() = getPackageColumnItems(thisPackage)
                            If Not (pValues Is Nothing) Then Rows.Add(pValues)
                            ''*******************************************************************
                        ElseIf objectType = EA.ObjectType.otAttribute Then      ' Item is an Attribute of an element
                            Dim thisAttribute As EA.Attribute = CType(itm, EA.Attribute)
                            Dim pValues As Object() = getAttributeColumnItems(thisAttribute)
                            If Not (pValues Is Nothing) Then Rows.Add(pValues)
                        ElseIf objectType = EA.ObjectType.otMethod Then

                        End If
                        ' Lock the rows that should not be editable 
                        For ii As Integer = 0 To Rows.Count - 1
                            Rows.Item(ii).ReadOnly = True
                        Next
                    Next
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
            ' Cleared only after all rows are in, so RowsAdded events raised during loading were
            ' ignored.
            refreshingControlFlag = False
        End Sub
        ''' <summary>
        ''' A locked panel item skips saving and still reports success. Otherwise the result of
        ''' saveDatagridData is returned.
        ''' </summary>
        Public Function UpdateElement() As Boolean Implements I_FG_Control.UpdateElement
            Try
                If Not (myPanel.LockedItem) Then
                    If Not Me.saveDatagridData() Then Return False
                End If
                Return True
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
            Return False


        End Function
        ''' <summary>
        ''' Two passes. The first collects rows that carry data: a row counts as soon as its ID cell
        ''' is non-empty, or when a text or combo cell with a value comes before the first checkbox
        ''' cell. Scanning stops at the first checkbox cell. The blank new-row placeholder is
        ''' skipped. The second pass creates, updates or rejects each collected row by its ID. It
        ''' returns True unless an exception escapes, because individual create or update failures
        ''' are only logged.
        ''' </summary>
        Public Function saveDatagridData() As Boolean
            Try
                Dim invalidSearchDependentItems As Collections.ArrayList = New Collections.ArrayList

                ''************************************************
                ' Carry out data validation before any changes are committed to the underlying data
                Dim cCount As Integer = Columns.Count
                Dim newItems As New Microsoft.VisualBasic.Collection
                newItems.Clear()

                For Each dgr As DataGridViewRow In Rows                    ' iterate through each row
                    ' Trigger the add new value validation code by interrogating the underlying values
                    Try
                        For Each c As Object In dgr.Cells                      ' flag null rows as instructions to add items
                            If c.ColumnIndex = 0 Then                               ' ignore the ID column as it is not linked to a control
                                If c.value Is Nothing Then
                                Else
                                    newItems.Add(dgr)
                                    Exit For
                                End If
                            ElseIf TypeOf c Is DataGridViewTextBoxCell Then         ' Now analyse text cells and trigger addition for text cells with values in
                                If c.value <> "" Then
                                    newItems.Add(dgr)
                                    Exit For
                                End If
                            ElseIf TypeOf c Is DataGridViewCheckBoxCell Then
                                Exit For
                            ElseIf TypeOf c Is DataGridViewComboBoxCell Then        ' IF the combo has a value then we will add it to the element in case mandatory fields have been added in this way
                                If c.value <> "" Then
                                    newItems.Add(dgr)
                                    Exit For
                                End If
                            End If

                        Next
                    Catch ex As Exception
                        xeaLogger.reportException("Test empty or invalid row in datagrid - exception type: " + ex.ToString, "")
                    End Try
                Next

                ''************************************************


                ' Iterate through each row in turn for all kinds of updates
                For Each r As DataGridViewRow In newItems                     ' Walk through the row in the collection of rows with new data entry
                    ' CInt of an empty ID cell gives 0. Zero means a new item, a positive value an
                    ' existing one, and a negative value is logged and skipped.
                    Dim itemID As Integer = CInt(r.Cells.Item(0).Value)
                    If itemID < 0 Then
                        xeaLogger.write("Invalid Element ID = " + itemID.ToString, xeaLogger.XEALogLevel.XEALogOff, "")
                    ElseIf itemID = 0 And myDGTriplet.ElementType = "EA Search" Then     ' This is a search driven table - list to be used if we are in search mode and an itemID has not been provided
                        For Each dgMeth As DataGridViewColumn In Columns
                            Dim cName As String = dgMeth.Name
                            If cName = "element.Name" Or cName = "attribute.Name" Then
                                Dim itmText As String = CStr(r.Cells(dgMeth.Index).Value)
                                If itmText <> "" Then
                                    invalidSearchDependentItems.Add(itmText)   ' Create a list of the items name we are trying to include using the datagrid search code
                                End If
                            End If
                        Next
                    Else     ' its an existing item - we are using the elementID 
                        If itemID = 0 Then
                            CreateNewItem(itemID, r.Index)        '  Create the new item  - details populated here based on the values in the table
                        Else
                            Call updateExistingItem(itemID, r.Index)      ' Update the values in the existing item from the new values in the table
                        End If
                        ' Rows ticked as locked in CheckBoxStateChanged carry Tag True, and their
                        ' elements get Locked set again after the update.
                        If CBool(r.Tag) Then
                            ' and now deal with locking
                            If itemID > 0 Then
                                Dim myE As Element = EFCP.eaf_Repository.GetElementByID(itemID)
                                myE.Locked = True
                            End If


                        End If
                    End If
                Next
                If invalidSearchDependentItems.Count > 0 Then            ' If we have items from a search dependent table then report the items we haven't been able to add
                    Dim msgstr As String = "Not possible to add new elements to datagrid produced by search results" + vbCrLf + "The following items have not been added:" + vbCrLf
                    For Each itm As String In invalidSearchDependentItems
                        msgstr += "* " + itm + vbCrLf
                    Next
                    eafMsgBox.say(msgstr, MsgBoxStyle.OkOnly, MsgBoxStyle.Exclamation, "Datagrid - unable to add new elements when search used to populate table", 0)
                End If
                Return True
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")

            End Try
            Return False
        End Function

        ''' <summary>
        ''' Creates the repository item for one new row through its name column ("element.Name" or
        ''' "attribute.Name"), defaulting an empty name to "UN-NAMED". The row is skipped when the
        ''' panel element's GUID does not resolve. The type comes from the triplet: Package and
        ''' Attribute have dedicated creators, and other types are created only when listed in
        ''' SupportedElementFormTypes.
        ''' </summary>
        Private Sub CreateNewItem(ByVal pItemID As Integer, ByRef pCurrentRowIndex As Integer)
            Try
                For Each dgc As DataGridViewColumn In Columns
                    Dim cName As String = dgc.Name
                    If cName = "element.Name" Or cName = "attribute.Name" Then
                        Dim itmText As String = CStr(Rows.Item(pCurrentRowIndex).Cells(dgc.Index).Value)
                        If itmText = "" Then
                            itmText = "UN-NAMED"
                            Rows.Item(pCurrentRowIndex).Cells(dgc.Index).Value = itmText
                        End If
                        Dim myITTriplet As ControlProperties.DGTarget = Nothing
                        Dim itmStereotype As String = ""
                        Dim itmObjectType As String = ""
                        'Add a new element to an empty row

                        itmObjectType = CStr(myDGTriplet.ElementType)
                        itmStereotype = CStr(myDGTriplet.MainStereotype)
                        If itmStereotype = "<All>" Then itmStereotype = ""
                        Dim myParentGUID As String = myPanel.Element.ElementGUID

                        If Not EAUtil.EAObjectChecks.ValidObjectGUID(EFCP.eaf_Repository, myParentGUID) Then
                            xeaLogger.write("No GUID available to use to store the element so no element created for " + itmText, xeaLogger.XEALogLevel.XEALogOff, "")
                            Exit Sub
                        Else

                            Select Case myDGTriplet.ElementType

                                Case "Package"
                                    If CreateNewPackageItem(itmText, itmObjectType, itmStereotype, Rows.Item(pCurrentRowIndex)) = False Then
                                        xeaLogger.reportApplicationError("Failed to create element within package from Datagrid " + MyBase.Name + " package name " + itmText, "")
                                    End If

                                Case "Attribute"
                                    If CreateNewAttributeItem(itmText, itmObjectType, itmStereotype, Rows.Item(pCurrentRowIndex)) = False Then
                                        xeaLogger.reportApplicationError("Failed to create attribute within the element in Datagrid " + MyBase.Name + " attribute name " + itmText, "")
                                    End If

                                Case Else
                                    If xeaElementDefinitions.SupportedElementFormTypes.Contains(CStr(myDGTriplet.ElementType)) Then
                                        If CreateNewElementItem(itmText, itmObjectType, itmStereotype, Rows.Item(pCurrentRowIndex)) = False Then
                                            xeaLogger.reportApplicationError("Failed to create element within element in Datagrid " + MyBase.Name + " Element name " + itmText, "")
                                        End If
                                    End If

                            End Select

                        End If  ' Valid GUID populated
                    End If


                Next
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub

        ''' <summary>
        ''' Adds the attribute to the panel element, logging a note when that element is not a Class
        ''' or Enumeration. Once the attribute's Update succeeds, its ID goes into column 0. The
        ''' remaining cells are written as attribute tagged values ("TV." prefix removed) or as
        ''' attribute fields.
        ''' </summary>
        Private Function CreateNewAttributeItem(ByVal pItemName As String, ByVal pElementType As String, ByVal pStereotype As String, ByRef pCurrentRow As DataGridViewRow) As Boolean
            Try
                If Not (myPanel.Element.Type = "Class" Or myPanel.Element.Type = "Enumeration") Then
                    xeaLogger.write("Attempting to create an attribute for element of type " + myPanel.Element.Type.ToString, xeaLogger.XEALogLevel.XEALogOff, "")
                End If
                Dim newAttr As EA.Attribute = CType(myPanel.Element.Attributes.AddNew(pItemName, pElementType), EA.Attribute)
                If Not (newAttr.Update) Then
                    Return False
                Else
                    pCurrentRow.Cells(0).Value = newAttr.AttributeID
                    For Each c As DataGridViewColumn In Columns
                        If c.Name <> "element.Name" And c.Name <> "elementID" Then
                            Dim value As String = CStr(pCurrentRow.Cells(c.Index).Value)
                            If Microsoft.VisualBasic.Left(c.Name, 3) = "TV." Then
                                xeaAttributeTaggedValues.setValue(EFCP.eaf_Repository, newAttr, Microsoft.VisualBasic.Right(c.Name, Len(c.Name) - 3), value, True, False)
                            Else
                                Dim myxAttribute As New xeaAttribute(newAttr)
                                myxAttribute.setValue(EFCP.eaf_Repository, c.Name, value, False)
                            End If
                        End If
                    Next
                    Return True
                End If

            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Creates the element under the panel's package or under the panel element. It fails early
        ''' if the first Update fails, so column 0 only receives a persisted ID. After the cell
        ''' values are copied, the element and its parent collection are refreshed so the next
        ''' refreshControl sees the new element.
        ''' </summary>
        Private Function CreateNewElementItem(ByVal pItemName As String, ByVal pElementType As String, ByVal pStereotype As String, ByRef pCurrentRow As DataGridViewRow) As Boolean
            Try
                Dim myPackage As EA.Package = Nothing
                Dim myElement As EA.Element = Nothing

                If myPanel.Element.Type = "Package" Then
                    myPackage = EFCP.eaf_Repository.GetPackageByGuid(myPanel.Element.ElementGUID)
                    myElement = CType(myPackage.Elements.AddNew(pItemName, pElementType), Element)

                    myElement.Stereotype = pStereotype
                    If Not (myElement.Update) Then
                        Return False
                    Else
                        myPackage.Update()
                    End If
                Else
                    myElement = CType(myPanel.Element.Elements.AddNew(pItemName, pElementType), Element)
                    myElement.Stereotype = pStereotype
                    If Not (myElement.Update) Then
                        Return False
                    End If
                End If
                Dim myxElement As New xeaElement(myElement)
                pCurrentRow.Cells(0).Value = myElement.ElementID
                For Each c As DataGridViewColumn In Columns                     ' iterate through each cell
                    If c.Name <> "element.Name" And c.Name <> "elementID" Then             ' entered by the parent code
                        Dim value As String = CStr(pCurrentRow.Cells(c.Index).Value)

                        If Microsoft.VisualBasic.Left(c.Name, 8) = "element." Then
                            If c.Name = "element.Stereotype" Then
                                If value = "" Then value = pStereotype
                            End If
                            myxElement.setValue(EFCP.eaf_Repository, c.Name, value, False)
                        ElseIf Microsoft.VisualBasic.Left(c.Name, 3) = "TV." Then
                            xeaElementTaggedValues.setElementTaggedValue(EFCP.eaf_Repository, myElement, Microsoft.VisualBasic.Right(c.Name, Len(c.Name) - 3), value, True, False)
                        End If
                    End If
                Next
                If myPanel.Element.Type = "Package" Then
                    If Not (myElement Is Nothing) Then myElement.Refresh()
                    If Not (myPackage Is Nothing) Then myPackage.Elements.Refresh()
                Else
                    If Not (myElement Is Nothing) Then
                        myElement.Refresh()
                        myPanel.Element.Elements.Refresh()
                    End If
                End If

                Return True

            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
            Return False
        End Function
        ''' <summary>
        ''' Creates a sub-package under the panel's package and sets the stereotype on the package's
        ''' element. Column 0 receives that element's ID, matching getPackageColumnItems.
        ''' </summary>
        Private Function CreateNewPackageItem(ByVal pItemName As String, ByVal pElementType As String, ByVal pStereotype As String, ByRef pCurrentRow As DataGridViewRow) As Boolean
            Try
                Dim myPackageElt As Element
                Dim myParentPckE As Package = EFCP.eaf_Repository.GetPackageByGuid(myPanel.Element.ElementGUID)
                Dim myNewPackage As Package = CType(myParentPckE.Packages.AddNew(pItemName, pElementType), Package)
                If Not (myNewPackage.Update) Then
                    Return False
                Else
                    myPackageElt = myNewPackage.Element
                    myPackageElt.Stereotype = pStereotype
                    If Not (myPackageElt.Update) Then
                        Return False
                    Else
                        EFCP.eaf_Repository.AdviseElementChange(myPackageElt.ElementID)
                    End If
                End If

                pCurrentRow.Cells(0).Value = myPackageElt.ElementID
                Dim myXE As New xeaElement(myPackageElt)
                For Each c As DataGridViewColumn In Columns                     ' iterate through each cell
                    If c.Name <> "element.Name" And c.Name <> "elementID" Then             ' entered by the parent code
                        Dim value As String = CStr(pCurrentRow.Cells(c.Index).Value)
                        If Microsoft.VisualBasic.Left(c.Name, 8) = "element." Then
                            If c.Name = "element.Stereotype" Then
                                If value = "" Then value = pStereotype
                            End If
                            myXE.setValue(EFCP.eaf_Repository, c.Name, value, False)
                        ElseIf Microsoft.VisualBasic.Left(c.Name, 3) = "TV." Then
                            xeaElementTaggedValues.setElementTaggedValue(EFCP.eaf_Repository, myPackageElt, Microsoft.VisualBasic.Right(c.Name, Len(c.Name) - 3), value, True, False)

                        End If
                    End If
                Next
                Return True

            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
            Return False
        End Function


        ''' <summary>
        ''' Locked elements are left untouched. Attribute rows resolve by attribute ID. Other
        ''' element types are updated only when listed in SupportedElementFormTypes.
        ''' </summary>
        Private Sub updateExistingItem(ByVal pItemID As Integer, ByVal pCurrentRowIndex As Integer)
            Try
                Select Case myDGTriplet.ElementType

                    Case "Package"
                        Dim myPackageElement As EA.Element
                        myPackageElement = EFCP.eaf_Repository.GetElementByID(pItemID)
                        If myPackageElement.Locked Then Exit Sub
                        If Not updateExistingElementItem(myPackageElement, Rows.Item(pCurrentRowIndex)) Then
                            xeaLogger.reportApplicationError("Failed to create element within package from Datagrid " + MyBase.Name + " package name " + myPackageElement.Name, "")
                        End If

                    Case "Attribute"
                        Dim myAttribute As EA.Attribute
                        myAttribute = EFCP.eaf_Repository.GetAttributeByID(pItemID)
                        If Not updateExistingAttributeItem(myAttribute, Rows.Item(pCurrentRowIndex)) Then
                            xeaLogger.reportApplicationError("Failed to create attribute within the element in Datagrid " + MyBase.Name + " attribute name " + myAttribute.Name, "")
                        End If

                    Case Else
                        If xeaElementDefinitions.SupportedElementFormTypes.Contains(CStr(myDGTriplet.ElementType)) Then
                            Dim myElement As EA.Element    ' Get the element that matches the Item ID
                            myElement = EFCP.eaf_Repository.GetElementByID(pItemID)
                            If myElement.Locked Then Exit Sub
                            If Not updateExistingElementItem(myElement, Rows.Item(pCurrentRowIndex)) Then
                                xeaLogger.reportApplicationError("Failed to create element within element in Datagrid " + MyBase.Name + " Element name " + myElement.Name, "")
                            End If
                        End If

                End Select
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub
        ''' <summary>
        ''' Writes each editable column of the row back to the element, starting after the ID
        ''' column. Columns defined read-only are skipped. "element." columns use
        ''' xeaElement.setValue, "TV." columns set the tagged value with the prefix removed, and
        ''' other names are ignored. Checkbox cells arrive as text through CStr, so a ticked box
        ''' writes "True". The function returns True unless an exception occurs.
        ''' </summary>
        Private Function updateExistingElementItem(ByVal pElement As EA.Element, ByVal pCurrentRow As DataGridViewRow)
            Try
                Dim myXE As New xeaElement(pElement)
                For ci As Integer = 1 To Columns.Count - 1            ' Don't write anything into the element id column as its an identifier - forcing a 0 = new element mechanism to be used to force creation of a new element when the absence of a pValue
                    Dim readonlyFlag As Boolean = Columns.Item(ci).ReadOnly
                    If readonlyFlag Then
                        ' Do nothing - the underlying will throw an error if we try to update a readonly cell
                    Else
                        Dim cValue As String = CStr(pCurrentRow.Cells(ci).Value)
                        Dim colHeadder As String = Columns.Item(ci).Name
                        Dim checkBox As Boolean = False
                        Dim cellTypeName As String = Columns.Item(ci).CellType.Name
                        If cellTypeName = "DataGridViewCheckBoxCell" Then checkBox = True

                        If Microsoft.VisualBasic.Left(colHeadder, 8) = "element." Then


                            myXE.setValue(EFCP.eaf_Repository, colHeadder, cValue, False)


                        ElseIf Microsoft.VisualBasic.Left(colHeadder, 3) = "TV." Then

                            colHeadder = Microsoft.VisualBasic.Right(colHeadder, colHeadder.Length - 3)

                            xeaElementTaggedValues.setElementTaggedValue(EFCP.eaf_Repository, pElement, colHeadder, cValue, True, False)
                        End If
                    End If
                Next
                Return True
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
            Return False
        End Function
        ''' <summary>
        ''' Same write-back for attribute rows. Columns whose names start with "attribute" go
        ''' through the attribute wrapper, "TV." columns become attribute tagged values, and other
        ''' names are ignored.
        ''' </summary>
        Private Function updateExistingAttributeItem(ByVal pAttribute As EA.Attribute, ByVal pCurrentRow As DataGridViewRow)
            Try
                For ci As Integer = 1 To Columns.Count - 1            ' Don't write anything into the element id column as its an identifier - forcing a 0 = new element mechanism to be used to force creation of a new element when the absence of a pValue
                    Dim readonlyFlag As Boolean = Columns.Item(ci).ReadOnly
                    If readonlyFlag Then
                        ' Do nothing - the underlying will throw an error if we try to update a readonly cell
                    Else
                        Dim cValue As String = CStr(pCurrentRow.Cells(ci).Value)
                        Dim colHeadder As String = Columns.Item(ci).Name
                        Dim checkBox As Boolean = False
                        Dim cellTypeName As String = Columns.Item(ci).CellType.Name
                        If cellTypeName = "DataGridViewCheckBoxCell" Then checkBox = True
                        If Microsoft.VisualBasic.Left(colHeadder, 9) = "attribute" Then
                            Dim myXA As New xeaAttribute(pAttribute)
                            myXA.setValue(EFCP.eaf_Repository, colHeadder, cValue, False)

                        ElseIf Microsoft.VisualBasic.Left(colHeadder, 3) = "TV." Then
                            colHeadder = Microsoft.VisualBasic.Right(colHeadder, colHeadder.Length - 3)
                            xeaAttributeTaggedValues.setValue(EFCP.eaf_Repository, pAttribute, colHeadder, cValue, True, False)
                        End If
                    End If
                Next
                Return True
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
            Return False
        End Function
    End Class
End Namespace
