' Lists, in a list view on a generated form panel, the elements at the far end of the panel
' element's connectors, optionally limited to connectors whose stereotype appears in a configured
' CSV list, and opens a form for one of them on double-click. The constructor stores that list,
' sets up the columns and fills the rows, and RefreshControl repeats the fill, which clears all
' rows first. Each row's item text is the far element's ID, which the double-click handler checks
' and resolves through the repository. No data is written back, so the update and mandatory
' members of I_FG_Control do no work.
Imports EA
Imports eaFormsGenerator.FGPanel
Imports eaFormslibrary
Imports eaFormslibrary.EFCP
Imports VelriNex
Imports VelriNex.eafMsgBox
Imports VelriNex.util
Imports VelriNex.util.CSVArrayListConversion
Imports VelriNex.xeaObject
Imports PririLia
Imports PririLia.xeaLogger

Namespace FGControls
    '-----------------------------------------------------------------------------------------------------------------
    'FG_lvLinks : variant of ListView for displaying elements which have a link relationship to the parent
    '-----------------------------------------------------------------------------------------------------------------
    Friend Class FG_lvLinks
        Inherits FG_ListView
        Implements I_FG_Control

        Private ColumnName() As String
        Private ColumnWidths() As Integer

        Friend Sub New(ByRef pPanel As Panel, ByVal pCD As eaFormslibrary.ControlProperties.ListViewProperties, pToolTip As ToolTip)
            MyBase.New(pPanel, pCD, pToolTip)
            Name = pCD.name
            ' CSV of the connector stereotypes to list ("" or "<All>" for all).
            myComboListSource = pCD.ComboListSource
            ' Three headings are declared here, while each row added in populatelv carries seven
            ' values: ID, the literal "Links", element name, element type, element stereotype,
            ' connector type and connector stereotype.
            ColumnName = {"Name", "Type", "Stereotype"}
            ColumnWidths = {40, 30, 30}
            ColumnSettings = New ColumnSettings(ColumnName, ColumnWidths)
            initListView(0, 0)
            populatelv()
            AddHandler DoubleClick, AddressOf ListViewDoubleClickEvents
        End Sub
        Private _MandatoryNotEntered As Boolean
        'MandatoryNotEntered not required for lvLinks 

        'name property is defined at the level of FG_ListView

        Private Property myName As String Implements I_FG_Control.Name

        'These two procedures are not required for this control and dispose will already have been called
        Friend Overloads Sub dispose() Implements I_FG_Control.dispose
            Call MyBase.dispose()
        End Sub


        ''' <summary>
        ''' Nothing is edited in this list, so it always reports success.
        ''' </summary>
        Friend Overloads Function UpdateElement() As Boolean Implements I_FG_Control.UpdateElement
            Try
                Return True
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
            Return False
        End Function


        ''' <summary>
        ''' The setter ignores its value and the field is never assigned, so this reads False.
        ''' </summary>
        Public Property MandatoryNotEntered As Boolean Implements I_FG_Control.MandatoryNotEntered
            Get
                Return _MandatoryNotEntered
            End Get
            Set(value As Boolean)
                'nothing
            End Set
        End Property

        Friend Sub refreshControl() Implements I_FG_Control.RefreshControl
            Try
                populatelv()
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try


        End Sub


        '--------------------------------------------------------------------------------------------------------
        'refresh list of elements connected to this book via connectors
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        Private Sub populatelv()
            Dim thisConnectorElement As EA.Element = Nothing
            Dim thisConnector As EA.Connector
            Dim lvitem As ListViewItem
            Dim SplitNum As Integer = 1
            Dim SourceStringList As String

            Dim NmConnectors As Integer

            Dim SourceListArrayList As ArrayList

            Dim thisSourcelistElement As Object


            Try

                Dim thisConnectorID As Integer

                '
                ' Array list used to compare connector stereotype with required stereotype(s) held in SourceListArrayList 
                ' If the source list is empty or the literal "<All>" then any connector stereotype suffices

                Items.Clear()
                thisConnectorElement = Nothing
                thisConnectorID = 0
                SourceStringList = myComboListSource
                SourceListArrayList = New ArrayList()
                ' The CSV filter is split once per fill rather than once per connector, and its
                ' items are copied into an ArrayList so that Contains can be used inside the loop.
                For Each thisSourcelistElement In convertCSV2Array(SourceStringList)
                    SourceListArrayList.Add(thisSourcelistElement)
                Next thisSourcelistElement


                NmConnectors = myPanel.Element.Connectors.Count

                ' With no connectors the method returns right after the Clear above, leaving the
                ' list empty.
                If (NmConnectors < 1) Then
                    Exit Sub
                End If

                For j = 0 To NmConnectors - 1
                    thisConnector = myPanel.Element.Connectors.GetAt(j)

                    ' Contains matches an entry by String equality, so the stereotype must equal a
                    ' list entry exactly, case included; Or evaluates all three tests without
                    ' short-circuiting.
                    If SourceListArrayList.Contains(thisConnector.Stereotype) Or SourceStringList = "" Or SourceStringList = "<All>" Then
                        ' A connector may point either way, so the far end is the client unless
                        ' the client is this element; for element 10, client 10 and supplier 25
                        ' gives 25, client 30 and supplier 10 gives 30, and a connector from 10 to
                        ' 10 lists element 10 itself.
                        thisConnectorID = thisConnector.ClientID
                        If (thisConnectorID = myPanel.Element.ElementID) Then
                            thisConnectorID = thisConnector.SupplierID
                        End If
                        ' Connectors whose far end does not resolve to an element are skipped
                        ' without adding a row.
                        thisConnectorElement = eaf_Repository.GetElementByID(thisConnectorID)
                        If thisConnectorElement IsNot Nothing Then
                            lvitem = Me.Items.Add(thisConnectorID.ToString)
                            lvitem.SubItems.Add("Links")
                            lvitem.SubItems.Add(thisConnectorElement.Name)
                            lvitem.SubItems.Add(thisConnectorElement.Type.ToString)
                            lvitem.SubItems.Add(thisConnectorElement.Stereotype)
                            lvitem.SubItems.Add(thisConnector.Type)
                            lvitem.SubItems.Add(thisConnector.Stereotype)
                            SplitNum = SplitNum + 1
                        End If

                    End If


                Next


            Catch ex As Exception
                ' Any failure is only logged, and rows added before it stay in the list.
                xeaLogger.reportException(" Update links List View ", ex.ToString)
            End Try

        End Sub

        Public Sub ListViewDoubleClickEvents(ByVal sender As Object, ByVal e As EventArgs)
            Dim thisElementID_txt As String
            Dim wfObject As Object
            Dim nextEAelement As EA.Element

            Try
                ' The sender is late-bound; with no row selected, item(0) throws and the error is
                ' only logged.
                wfObject = sender.Items.Item(sender.selectedindices.item(0)).subitems
                thisElementID_txt = wfObject.item(0).text
                ' Unlike the elements list, the ID text is validated against the model before CInt
                ' and the lookup, and the form opens with the panel's parent type rather than
                ' PanelType.notrequired.
                If xeaElement.isValidElementinModel(eaf_Repository, thisElementID_txt) Then
                    nextEAelement = eaf_Repository.GetElementByID(CInt(thisElementID_txt))
                    myPanel.openNextElementFormByEAItem(New xeaElement(nextEAelement), myPanel.FG_Panel_ParentType, False)
                End If


            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try

        End Sub

    End Class
End Namespace
