' Lists the post-condition constraints of the panel's element and lets a double-click edit one in
' a constraint dialog. populatelv keeps only constraints whose Type is "Post-condition", writes
' the owning element's ID as each row's item text and puts the constraint name in subitem 2. The
' handler uses that ID to fetch the element, which must be a use case, then finds the constraint
' by type and name and opens it for editing. A confirmed edit refreshes the constraints, refills
' the list and regenerates the enclosing FG_Panel.
Imports eaFormslibrary
Imports VelriNex
Imports VelriNex.xeaObject

Namespace FGControls

    Friend Class FG_lvPostConditions
        Inherits FG_ListView
        Implements I_FG_Control
        Private Property myName As String Implements I_FG_Control.Name
        Private ColumnName() As String
        Private ColumnWidths() As Integer

        Friend Sub New(ByRef pPanel As Panel, ByVal pCD As eaFormslibrary.ControlProperties.ListViewProperties, pToolTip As ToolTip)
            ' As in the other list controls, the first fill happens in this constructor, before
            ' the double-click handler is attached.
            MyBase.New(pPanel, pCD, pToolTip)
            Name = pCD.name
            ColumnName = {"Name", "Notes"}
            ColumnWidths = {40, 60}
            ColumnSettings = New ColumnSettings(ColumnName, ColumnWidths)
            initListView(0, 0)
            populatelv()
            AddHandler DoubleClick, AddressOf ListViewDoubleClickEvents
        End Sub

        Private _MandatoryNotEntered As Boolean


        Friend Overloads Sub dispose() Implements I_FG_Control.dispose
            MyBase.dispose()
        End Sub

        ''' <summary>
        ''' Returns True without writing anything; post-conditions are saved through the dialog
        ''' opened from the list.
        ''' </summary>
        Friend Overloads Function UpdateElement() As Boolean Implements I_FG_Control.UpdateElement
            Try

                Return True
            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString, "")
            End Try
            Return False
        End Function

        Public Property MandatoryNotEntered As Boolean Implements I_FG_Control.MandatoryNotEntered
            Get
                Return _MandatoryNotEntered
            End Get
            Set(value As Boolean)

            End Set
        End Property

        Friend Overloads Sub refreshControl() Implements I_FG_Control.RefreshControl
            Try
                Call populatelv()
            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub

        ''' <summary>
        ''' Clears and rebuilds the rows on every call, so refreshControl and the handler can call
        ''' it repeatedly without duplicating rows.
        ''' </summary>
        Private Sub populatelv()
            Try
                Dim newitem As ListViewItem
                Dim nextlistitem As Integer
                nextlistitem = 1

                Me.Items.Clear()
                Dim UseCount As Integer

                myPanel.Element.Update()
                myPanel.Element.Constraints.Refresh()
                ' The count is taken after Refresh, so the loop reads the collection it counted.
                UseCount = myPanel.Element.Constraints.Count
                ' With no constraints the list stays empty, because Items.Clear has already run.
                If UseCount < 1 Then Exit Sub
                For e = 0 To UseCount - 1

                    Dim NextConstraint As EA.Constraint = myPanel.Element.Constraints.GetAt(e)
                    ' Only post-conditions are listed; for constraints typed Pre-condition,
                    ' Post-condition and Invariant, one row is added, for the second.
                    If NextConstraint.Type = "Post-condition" Then
                        ' The item text is the owning element's ID, not a constraint ID, so all
                        ' rows carry the same key and are told apart only by the name in subitem
                        ' 2.
                        newitem = Me.Items.Add(myPanel.Element.ElementID.ToString)
                        newitem.SubItems.Add("PostCondition")
                        newitem.SubItems.Add(NextConstraint.Name)
                        newitem.SubItems.Add(VelriNex.util.TextConversion.convertEA2TXT(EFCP.eaf_Repository, NextConstraint.Notes))
                        nextlistitem += 1
                    End If
                Next
            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub

        Public Sub ListViewDoubleClickEvents(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                Dim ElementID As String = ""
                Dim LinkedElement As EA.Element

                ' sender is late-bound; with no selected row the index lookup throws and the
                ' exception is logged below.
                Dim ListLine = sender.Items(sender.selectedindices.item(0)).subitems
                ElementID = ListLine.item(0).text

                ' If the ID in the row is not a use case in the model, nothing is opened.
                If VelriNex.xeaObject.xeaElement.isValidElementAndTypeinModel(EFCP.eaf_Repository, ElementID, "UseCase") Then
                    LinkedElement = EFCP.eaf_Repository.GetElementByID(ElementID)

                    Dim nconstraint As EA.Constraint
                    Dim ind As Integer

                    ' met à jour la liste des constraints de l' actor
                    Dim constcount As Integer = myPanel.Element.Constraints.Count
                    ' An element with no constraints ends the handler before any dialog is shown.
                    If constcount < 1 Then Exit Sub
                    For ind = 0 To constcount - 1
                        nconstraint = myPanel.Element.Constraints.GetAt(ind)
                        If nconstraint.Type = "Post-condition" Then
                            ' Matching is by name among post-conditions, so when two share a name
                            ' the first one in the collection is the one edited.
                            If nconstraint.Name = ListLine.item(2).text Then
                                ' on doit modifier ce contenu
                                Dim constraintform As New eaFormsGenerator.FGGadgets.frmConstraint("Post-condition", LinkedElement, nconstraint)
                                constraintform.btUpdate.Text = "Update"
                                constraintform.Text = " Edit post-condition"
                                constraintform.RtbEditor.rtb.Rtf = VelriNex.util.TextConversion.convertEA2RTF(eaFormslibrary.EFCP.eaf_Repository, nconstraint.Notes)
                                constraintform.tbName.Text = nconstraint.Name
                                constraintform.tbName.ReadOnly = False
                                Dim fRes As DialogResult = constraintform.ShowDialog
                                If fRes = Windows.Forms.DialogResult.OK Then
                                    ' LinkedElement's constraints are refreshed, then populatelv
                                    ' rereads the panel element's constraints to rebuild the rows.
                                    LinkedElement.Constraints.Refresh()
                                    Call populatelv()
                                    If TypeOf sender.Parent Is eaFormsGenerator.FGPanel.FG_Panel Then
                                        Dim parentPanel As eaFormsGenerator.FGPanel.FG_Panel = sender.parent
                                        If Not parentPanel Is Nothing Then
                                            parentPanel.RegeneratePanelContent()
                                        End If
                                    End If
                                End If
                                ' The loop stops after the first name match, whatever the dialog
                                ' returned.
                                Exit For
                            End If
                        End If
                    Next
                End If

            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub
    End Class
End Namespace
