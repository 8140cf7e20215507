' Shows the operations of the panel's model element as list rows and opens the chosen operation in
' an edit dialog on double-click. The constructor sets the columns, fills the list through
' populatelv and then hooks the handler, and refreshControl calls populatelv again. Each row keeps
' the operation's method ID as its item text, and the handler reads that text back to look the
' operation up, so both methods must agree on the row layout. After a confirmed edit the list is
' rebuilt and the enclosing FG_Panel, if there is one, is regenerated.
Imports EA
Imports VelriNex.xeaObject
Imports eaFormslibrary

Namespace FGControls

    Friend Class FG_lvOperations
        Inherits FG_ListView
        Implements I_FG_Control

        Private Property myName As String Implements I_FG_Control.Name
        Private ColumnName() As String
        Private ColumnWidths() As Integer

        Friend Sub New(ByRef pPanel As Panel, ByVal pCD As eaFormslibrary.ControlProperties.ListViewProperties, pToolTip As ToolTip)
            ' populatelv runs inside this constructor, so the base constructor must already have
            ' set the panel and its element; the double-click handler is attached only after this
            ' first fill.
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
        ''' Writes nothing back to the element and returns True when nothing throws; operation
        ''' changes are saved through the dialog opened on double-click.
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
        ''' Rebuilds every row from scratch: method ID, the fixed text "Operation", the name, then
        ''' the notes converted to plain text, so item text 0 is the key the double-click handler
        ''' reads.
        ''' </summary>
        Private Sub populatelv()
            Try
                Dim newItem As ListViewItem
                Dim nextlistitem As Integer
                nextlistitem = 1

                Me.Items.Clear()
                myPanel.Element.Methods.Refresh()
                Dim OpCount As Integer

                OpCount = myPanel.Element.Methods.Count
                myPanel.Element.Update()
                myPanel.Element.Methods.Refresh()

                ' With no operations the list stays empty, because Items.Clear has already run.
                If OpCount < 1 Then Exit Sub
                For SpecialisationCounter = 0 To OpCount - 1
                    Dim OPERATION As EA.Method = myPanel.Element.Methods.GetAt(SpecialisationCounter)
                    newItem = Me.Items.Add(OPERATION.MethodID.ToString)
                    newItem.SubItems.Add("Operation")
                    newItem.SubItems.Add(OPERATION.Name)
                    newItem.SubItems.Add(VelriNex.util.TextConversion.convertEA2TXT(EFCP.eaf_Repository, OPERATION.Notes))
                    nextlistitem += 1
                Next
            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub

        Public Sub ListViewDoubleClickEvents(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                Dim ElementID As String = ""
                Dim LinkedElement As Method

                ' sender is typed Object, so these member calls are late-bound; with no selected
                ' row the index lookup throws and the exception is logged below.
                Dim ListLine = sender.Items(sender.selectedindices.item(0)).subitems
                ElementID = ListLine.item(0).text

                ' The ID from the row is checked in the model as an operation before GetMethodByID
                ' is called with it.
                If xeaElement.isValidSubElementInModel(EFCP.eaf_Repository, ElementID, "Operation") Then
                    LinkedElement = EFCP.eaf_Repository.GetMethodByID(ElementID)
                    Dim OperationForm As New eaFormsGenerator.FGGadgets.frmMethod(LinkedElement, EFCP.eaf_Repository, myPanel.Element, "eaForms edit operation")
                    Dim fRes As DialogResult = OperationForm.ShowDialog
                    ' Only an OK result reloads the list and panel; cancelling leaves both as they
                    ' were.
                    If fRes = Windows.Forms.DialogResult.OK Then
                        Dim AfterEAElement As EA.Element = EFCP.eaf_Repository.GetElementByID(LinkedElement.ParentID)
                        myPanel.Element.Methods.Refresh()
                        Call populatelv()

                        If TypeOf sender.Parent Is eaFormsGenerator.FGPanel.FG_Panel Then
                            Dim parentPanel As eaFormsGenerator.FGPanel.FG_Panel = sender.parent
                            If Not (parentPanel Is Nothing) Then
                                parentPanel.RegeneratePanelContent()
                            End If
                        End If
                    End If

                End If

            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub
    End Class
End Namespace
