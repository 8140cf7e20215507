' Shows the members of one collection of the panel's current item in a list view. Each row holds
' an identifier, the collection type, the name, and the notes as plain text. The constructor sets
' the column labels and widths, fills the list once and hooks double click, and refreshControl
' fills it again on demand. populatelv picks the collection from the panel's item using the
' control definition's Value, so a different Value shows a different collection. Double clicking a
' row of type element.Elements opens a form for that element from the panel.
Imports eaFormslibrary
Imports eaFormsGenerator.FGPanel
Imports eaFormsGenerator.FGGadgets

Namespace FGControls
Partial Class FG_lvCollections
    Inherits FG_ListView
    Implements I_FG_Control

    'the column labels go here:
    Private ColumnName() As String
    Private ColumnWidths() As Integer

    Friend Sub New(ByRef pPanel As Panel, ByVal pCD As eaFormslibrary.ControlProperties.ListViewProperties, pToolTip As ToolTip)
        MyBase.New(pPanel, pCD, pToolTip)
        Name = pCD.name
        ColumnName = {"Name", "Notes"}
        ColumnWidths = {40, 60}
        ColumnSettings = New ColumnSettings(ColumnName, ColumnWidths)
        initListView(0, 10)
        populatelv()
        AddHandler DoubleClick, AddressOf ListViewDoubleClickEvents
    End Sub
    Private _MandatoryNotEntered As Boolean


    Private Property myName As String Implements I_FG_Control.Name


    Friend Shadows Sub dispose() Implements I_FG_Control.dispose
        MyBase.dispose()
    End Sub

    Friend Function UpdateElement() As Boolean Implements I_FG_Control.UpdateElement
        Try

            Return True
        Catch ex As Exception
            ' Nothing is written back to the element; the function reports success with True.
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

    Friend Sub refreshControl() Implements I_FG_Control.RefreshControl
        Try
            ' populatelv clears the items first, so calling refresh repeatedly rebuilds the rows
            ' rather than adding duplicates.
            populatelv()
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    'populate the list view


    ''' <summary>
    ''' Add records from a collection into the listview
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub populatelv()
        Dim lcollections As VelriNex.reference.CollectionInformation
        Dim lrow As Integer
        Dim ltotrows As Integer
        Dim lLinkedElement As EA.Element
        Dim lvi As ListViewItem
        Dim litem As Object
        Dim ltype As Object
        Try
            lrow = 1

            ' Clearing before the lookup means a missing or empty collection leaves the list empty
            ' instead of showing the previous item's rows.
            Items.Clear()
            lcollections = VelriNex.xeaObject.xeaElement.getCollection(myPanel.EAItem.EAItemObject, myCD.Value)
            If lcollections Is Nothing Then
                Exit Sub
            End If
            ' element.Elements is taken by this first case, so its rows carry the bare ElementID
            ' (for example 17 rather than E:17), which is the form ListViewDoubleClickEvents
            ' passes to GetElementByID.
            Select Case lcollections.CollectionType
                Case "element.Elements"
                    lLinkedElement = Nothing

                    Dim lid As Integer = 0
                    ltotrows = CType(lcollections.Collection, EA.IDualCollection).Count
                    If ltotrows < 1 Then Exit Sub
                    For i = 0 To ltotrows - 1
                        ' Items are typed Object, so ElementID, Name and Notes are resolved by
                        ' late binding at run time; an item lacking one throws, the catch logs it,
                        ' and the rows added before it stay in the list.
                        litem = CType(lcollections.Collection, EA.IDualCollection).GetAt(i)
                        lvi = Items.Add(litem.ElementID)
                        lvi.SubItems.Add(lcollections.CollectionType)
                        lvi.SubItems.Add(litem.Name)
                        ' Notes go through convertEA2TXT with the shared repository before
                        ' display, so the fourth column shows converted text, not the stored
                        ' notes.
                        lvi.SubItems.Add(VelriNex.util.TextConversion.convertEA2TXT(EFCP.eaf_Repository, litem.Notes))
                        lrow = lrow + 1
                    Next
                Case Else
                    ltotrows = CType(lcollections.Collection, EA.IDualCollection).Count
                    If ltotrows < 1 Then Exit Sub
                    For i = 0 To ltotrows - 1
                        ltype = CType(lcollections.Collection, EA.IDualCollection).GetAt(i)
                        lvi = Nothing

                        ' The first column gets a prefix by kind: an attribute with AttributeID 5
                        ' shows A:5 and a method with MethodID 9 shows M:9. For any other
                        ' collection type, the row shows the panel element's own ElementID with
                        ' E:, not an ID of the item.
                        Select Case lcollections.CollectionType
                            Case "element.Attributes", "element.AttributesEx"
                                lvi = Items.Add("A:" & ltype.AttributeID.ToString)
                                lvi.SubItems.Add(lcollections.CollectionType)
                            Case "element.Elements", "element.EmbeddedElements"
                                lvi = Items.Add("E:" & ltype.ElementID.ToString)
                                lvi.SubItems.Add(lcollections.CollectionType)
                            Case "element.Methods", "element.MethodsEx"
                                lvi = Items.Add("M:" & ltype.MethodID.ToString)
                                lvi.SubItems.Add(lcollections.CollectionType)
                            Case Else
                                lvi = Items.Add("E:" & myPanel.Element.ElementID.ToString)
                                lvi.SubItems.Add(lcollections.CollectionType)
                        End Select

                        ' Every branch of the inner Select assigns lvi, so name and notes are
                        ' added to each row created above.
                        If Not lvi Is Nothing Then
                            lvi.SubItems.Add(ltype.Name)
                            lvi.SubItems.Add(VelriNex.util.TextConversion.convertEA2TXT(EFCP.eaf_Repository, ltype.Notes))
                        End If
                        lrow = lrow + 1


                    Next 'collection item
            End Select

        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub




    Public Sub ListViewDoubleClickEvents(sender As Object, e As System.EventArgs)
        Dim itemid As String
        Dim lsubtit As Object
        Dim lcollectiontype As String
        Dim ltmpel As EA.Element
        Try
            'find out what row was clicked on ...
            lsubtit = sender.Items(sender.selectedindices.item(0)).subitems
            ' Column 0 holds the ID and column 1 the collection type, as written by populatelv.
            ' With no row selected, item(0) throws and the exception is only logged.
            itemid = lsubtit.item(0).text
            lcollectiontype = lsubtit.item(1).text
            Select Case lcollectiontype
                Case "element.Elements"
                    ' itemid is a string and is converted to the integer ID implicitly;
                    ' element.Elements rows hold the bare ElementID, so the conversion succeeds
                    ' for them.
                    ltmpel = EFCP.eaf_Repository.GetElementByID(itemid)
                    If Not ltmpel Is Nothing Then
                        ' The found element is wrapped in an xeaElement and handed to the panel,
                        ' which opens the next form with an undefined panel type.
                        myPanel.openNextElementFormByEAItem(New VelriNex.xeaObject.xeaElement(ltmpel), FG_Panel.PanelType.Undefined, False)
                    End If
                Case Else

            End Select
        Catch ex As Exception
            PririLia.xeaLogger.reportException("Double click of collection item ", ex.ToString)
        End Try
    End Sub

End Class
End Namespace
