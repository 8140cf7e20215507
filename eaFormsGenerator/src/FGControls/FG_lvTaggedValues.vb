' A list view that shows the tagged values of the panel's element, one row per value, and lets the
' user edit a value by double-clicking its row. The constructor sets the two columns, sets up the
' list, fills it and wires the double-click handler. populatelv rebuilds the rows from the
' element's tagged value collection, and refreshControl calls it. A double-click finds the tagged
' value by the name stored in the row and opens an edit dialog. On OK it repopulates the list and
' asks a parent FG_Panel to regenerate its content.
Imports System.Windows.Forms
Imports EA
Imports eaFormsGenerator.FGGadgets
Imports eaFormsGenerator.FGPanel
Imports eaFormslibrary.EFCP
Imports PririLia.xeaLogger
Imports eaFormslibrary.ControlProperties
Imports VelriNex.xeaObject

Namespace FGControls
    Friend Class FG_lvTaggedValues
        Inherits FG_ListView
        Implements I_FG_Control
        ''' <summary>
        ''' Column headers and widths are paired by index, so both arrays must keep the same length
        ''' and order.
        ''' </summary>
        Dim ColumnName() As String = {"Name", "Tagged Value"}
        Dim ColumnWidths() As Integer = {40, 60}

        ''' <summary>
        ''' Nothing assigns this field, so MandatoryNotEntered always reports False.
        ''' </summary>
        Private _MandatoryNotEntered As Boolean = False
#Region "Interface"
        Private Property myName As String Implements I_FG_Control.Name

        Friend Overloads Sub dispose() Implements I_FG_Control.dispose
            MyBase.Dispose()
        End Sub

        Public Sub New(ByRef pPanel As Panel, ByVal pCD As ListViewProperties, pToolTip As ToolTip)
            MyBase.New(pPanel, pCD, pToolTip)
            Name = pCD.name
            ColumnSettings = New ColumnSettings(ColumnName, ColumnWidths)
            initListView(0, 0)
            populatelv()
            AddHandler DoubleClick, AddressOf ListViewDoubleClickEvents
        End Sub

        Private Sub populatelv()
            Dim ts As ListViewItem
            Dim _tv As EA.TaggedValue
            Dim rowCount As Integer
            Dim index As Integer
            Dim n As Integer

            Try
                n = 1
                Me.Items.Clear()

                myPanel.Element.TaggedValues.Refresh()
                ' The count is taken after Refresh. An empty collection returns here with the
                ' list already cleared.
                rowCount = myPanel.Element.TaggedValues.Count
                If rowCount < 1 Then Return

                For index = 0 To rowCount - 1
                    _tv = myPanel.Element.TaggedValues.GetAt(index)
                    ' The item text is the element ID, so sub-item 0 holds the ID, 1 holds
                    ' "TaggedValue", 2 holds the name and 3 holds the value; the double-click
                    ' handler reads indexes 0 and 2.
                    ts = Me.Items.Add(myPanel.Element.ElementID)
                    ts.SubItems.Add("TaggedValue")
                    ts.SubItems.Add(_tv.Name)
                    ts.SubItems.Add(_tv.Value)
                    n += 1
                Next index
            Catch ex As Exception
                reportException(ex.ToString, "")
            End Try
        End Sub

        ''' <summary>
        ''' Returns True unless something throws, because edits are already saved through the dialog
        ''' when they happen.
        ''' </summary>
        Friend Function UpdateElement() As Boolean Implements I_FG_Control.UpdateElement
            Try
                ' Tagged values are handled interactively, not through controls
                Return True
            Catch ex As Exception
                reportException(ex.ToString, "")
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

        Friend Sub refreshControl() Implements I_FG_Control.RefreshControl
            Try
                populatelv()
            Catch ex As Exception
                reportException(ex.ToString, "")
            End Try
        End Sub


#End Region

        Public Sub ListViewDoubleClickEvents(sender As Object, e As EventArgs)
            Dim _subelementid As String
            Dim _ID As Integer
            Dim _sye As Object
            Dim tvtag As EA.TaggedValue
            Dim tagname As String

            Dim _dr As DialogResult

            Try
                ' sender is late-bound and only the first selected row is used; with no selection,
                ' item(0) throws and the Catch below reports it.
                With sender.Items(sender.selectedindices.item(0))
                    _sye = .subitems
                    _subelementid = _sye.item(0).text

                    _ID = getSubElementID1(_subelementid)
                    ' The row's ID text is converted to a number for the comparison; for example
                    ' "57" passes, while non-numeric text throws into the Catch.
                    If _subelementid > 0 Then
                        If Not _subelementid = myPanel.Element.ElementID Then write("Mismatch of Element in Tagged values")
                        tagname = _sye.item(2).text
                        tvtag = xeaElementTaggedValues.getElementTaggedValue(eaf_Repository, myPanel.Element, tagname)
                        If Not tvtag Is Nothing Then
                            With New frmTaggedValue(eaf_Repository, myPanel.Element, tvtag)
                                .BringToFront()
                                ' The result is captured before Dispose so it can still be checked
                                ' after the form is released.
                                _dr = .ShowDialog
                                .Dispose()
                                If _dr = System.Windows.Forms.DialogResult.OK Then
                                    ' The list is rebuilt first, then the whole panel is
                                    ' regenerated so other controls reflect the edited value.
                                    populatelv()
                                    If TypeOf (sender.Parent) Is FG_Panel Then
                                        Dim _panel As FG_Panel = CType(sender.parent, FG_Panel)
                                        If Not _panel Is Nothing Then _panel.RegeneratePanelContent()
                                    End If
                                End If
                            End With
                        End If

                    Else
                        write("Tagged value list item selection - invalid element ID")
                    End If
                End With
            Catch ex As Exception
                reportException("Tagged Value list view item handling exception", ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' For "E:42" the first two characters match, so the remaining "42" is converted to 42; any
        ''' other input returns Nothing, which becomes 0.
        ''' </summary>
        Private Shared Function getSubElementID1(pSubElementID As String) As Integer
            Try
                If Strings.Left(pSubElementID, 2) = "E:" Then
                    Return (Strings.Right(pSubElementID, Len(pSubElementID) - 2))
                End If
            Catch ex As Exception
                reportException("Form Generator getSubElementID exception ", ex.ToString)
            End Try
            Return Nothing
        End Function

    End Class
End Namespace
