' Shows the pre-condition constraints of the panel's current element as a list and lets the user
' edit one by double-clicking it. The constructor sets the columns, fills the list through
' populatelv and hooks the double-click handler, and refreshControl refills the list on demand.
' The double-click handler finds the constraint behind the clicked row again by its name and opens
' the constraint dialog. After a confirmed edit it refills the list and asks a parent FG_Panel to
' rebuild its content.
Imports System.Windows.Forms
Imports DialogResult = System.Windows.Forms.DialogResult
Imports eaFormslibrary
Imports PririLia

Namespace FGControls
    Friend Class FG_lvPreConditions : Inherits FG_ListView : Implements I_FG_Control
        Private Property myName As String Implements I_FG_Control.Name

        Friend Overloads Sub dispose() Implements I_FG_Control.dispose
            MyBase.dispose()
        End Sub

        Private ColumnName As String()
        Private ColumnWidths As Integer()

        ''' <summary>
        ''' Column widths pair with column names by position. The list is filled at once, so
        ''' myPanel.Element must already be usable when the control is built; if it is not,
        ''' populatelv logs the exception and the list stays empty.
        ''' </summary>
        Friend Sub New(ByRef pPanel As Panel, ByVal pCD As eaFormslibrary.ControlProperties.ListViewProperties, pToolTip As ToolTip)
            MyBase.New(pPanel, pCD, pToolTip)
            Name = pCD.name
            ColumnName = {"Name", "Notes"}
            ColumnWidths = {40, 60}
            ColumnSettings = New ColumnSettings(ColumnName, ColumnWidths)
            initListView(0, 0)
            populatelv()
            AddHandler DoubleClick, AddressOf ListViewDoubleClickEvents
        End Sub

        ''' <summary>
        ''' The Try body cannot throw, so callers always get True and nothing is written to the
        ''' element here.
        ''' </summary>
        Friend Overloads Function UpdateElement() As Boolean Implements I_FG_Control.UpdateElement
            Try
                Return True
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try

            Return False
        End Function

        Private _MandatoryNotEntered As Boolean = False
        Public Property MandatoryNotEntered As Boolean Implements I_FG_Control.MandatoryNotEntered
            Get
                Return _MandatoryNotEntered
            End Get
            Set(value As Boolean)
            End Set
        End Property

        Friend Overloads Sub refreshControl() Implements I_FG_Control.RefreshControl
            Try
                populatelv()
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub

        ''' <summary>
        ''' Rebuilds the rows from scratch; clearing first means a repeat call never duplicates
        ''' rows. Each row is keyed by the element ID, not a constraint ID, so the double-click
        ''' handler has to find the constraint again by its name. For example, an element with three
        ''' constraints, two of type Pre-condition, gives two rows, both starting with that
        ''' element's ID.
        ''' </summary>
        Private Sub populatelv()
            Try
                Dim i As Integer = 1
                Items.Clear()

                ' Updating the element and refreshing its Constraints collection before counting
                ' lets the loop see constraints changed since the collection was first read, such
                ' as one just edited in the dialog.
                myPanel.Element.Update()
                myPanel.Element.Constraints.Refresh()
                Dim ConstraintCount As Integer = myPanel.Element.Constraints.Count

                If ConstraintCount < 1 Then
                    Exit Sub
                End If
                For j As Integer = 0 To ConstraintCount - 1
                    ' Only constraints whose type text is exactly Pre-condition are listed. The
                    ' sub-items land at indexes 1 to 3, which puts the name at index 2, where the
                    ' double-click handler reads it.
                    Dim cst As EA.Constraint = myPanel.Element.Constraints.GetAt(j)
                    If cst.Type = "Pre-condition" Then
                        With Items.Add(myPanel.Element.ElementID.ToString)
                            .SubItems.Add("PreCondition")
                            .SubItems.Add(cst.Name)
                            .SubItems.Add(VelriNex.util.TextConversion.convertEA2TXT(EFCP.eaf_Repository, cst.Notes))
                        End With
                        i += 1
                    End If
                Next
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub

        ''' <summary>
        ''' The handler is late-bound through sender, so sender must be this list view; with no row
        ''' selected, item(0) throws and the catch logs it. The edit dialog only opens when the
        ''' row's ID names a UseCase element in the model.
        ''' </summary>
        Public Overloads Sub ListViewDoubleClickEvents(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Try
                Dim RowSubItems As Object = sender.Items(sender.selectedindices.item(0)).subitems
                Dim RowItem As String = RowSubItems.item(0).text
                If velriNex.xeaObject.xeaElement.isValidElementAndTypeinModel(EFCP.eaf_Repository, RowItem, "UseCase") Then

                    Dim constr As EA.Constraint
                    Dim nextelement As EA.Element = EFCP.eaf_Repository.GetElementByID(RowItem)

                    ' Constraints are matched by type and by the name in sub-item 2. If two
                    ' pre-conditions share a name, Exit For means only the first one is opened.
                    For Each constr In myPanel.Element.Constraints
                        If constr.Type = "Pre-condition" Then
                            If constr.Name = RowSubItems.item(2).text Then
                                Dim frmC As New FGGadgets.frmConstraint("Pre-condition", nextelement, constr)

                                frmC.btUpdate.Text = "Update"
                                frmC.Text = " Edit Pre-condition"

                                frmC.RtbEditor.rtb.Rtf = VelriNex.util.TextConversion.convertEA2RTF(EFCP.eaf_Repository, constr.Notes)
                                frmC.tbName.Text = constr.Name
                                frmC.tbName.ReadOnly = False
                                Dim r = frmC.ShowDialog
                                ' On OK the list is rebuilt so the edited name or notes appear,
                                ' and a parent FG_Panel regenerates its content; a cancelled
                                ' dialog leaves both untouched.
                                If r = DialogResult.OK Then
                                    populatelv()
                                    If TypeOf sender.Parent Is FGPanel.FG_Panel Then
                                        Dim parentPanel As FGPanel.FG_Panel = sender.parent
                                        If Not (parentPanel Is Nothing) Then
                                            parentPanel.RegeneratePanelContent()
                                        End If
                                    End If
                                End If
                                Exit For
                            End If
                        End If
                    Next
                End If

            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub


    End Class
End Namespace
