' Lists the tagged values of the panel's connector, one row each. A row holds the connector ID,
' the fixed text TaggedValue, the tag's name and its value, and the row's Tag keeps the
' ConnectorTag object itself. Double clicking a row opens frmConnTaggedValue modally on that
' stored tag. When the dialog ends with OK, the handler refills the list and, if the parent is an
' FG_Panel, has it regenerate its content. refreshControl refills the rows through the same
' populatelv.
Imports eaFormslibrary
Imports eaFormsGenerator.FGGadgets

Namespace FGControls
Partial Class FG_lvConnTags
    Inherits FG_ListView
    Implements I_FG_Control

    'the column labels go here:
    Private ColumnName() As String
    Private ColumnWidths() As Integer

    Friend Sub New(ByRef pPanel As Panel, ByVal pCD As eaFormslibrary.ControlProperties.ListViewProperties, pToolTip As ToolTip)
        MyBase.New(pPanel, pCD, pToolTip)
        Name = pCD.name
        ColumnName = {"Name", "Tagged Value"}
        ColumnWidths = {40, 60}
        ColumnSettings = New ColumnSettings(ColumnName, ColumnWidths)
        initListView(0, 0)
        populatelv()
        AddHandler DoubleClick, AddressOf ListViewDoubleClickEvents
    End Sub
    Private _MandatoryNotEntered As Boolean


    Private Property myName As String Implements I_FG_Control.Name


    Friend Shadows Sub dispose() Implements I_FG_Control.dispose
        MyBase.dispose()
    End Sub

    Private Sub populatelv()
        Dim lrow As Integer
        Dim ltotrows As Integer
        Dim lvi As ListViewItem
        Dim ltv As EA.ConnectorTag

        Try
            lrow = 1

            Items.Clear()
            ' Count is read once; with no tagged values the method returns after clearing, leaving
            ' the list empty.
            ltotrows = myPanel.Connector.TaggedValues.Count()
            If ltotrows < 1 Then Return
            For i = 0 To ltotrows - 1
                ltv = myPanel.Connector.TaggedValues.GetAt(i)
                ' Every row's first column is the same connector ID, which the double click
                ' handler parses and compares with the panel's connector.
                lvi = Items.Add(myPanel.Connector.ConnectorID)
                lvi.SubItems.Add("TaggedValue")
                lvi.SubItems.Add(ltv.Name)
                lvi.SubItems.Add(ltv.Value)
                ' The handler reads this Tag back as an EA.ConnectorTag to pass to the edit
                ' dialog.
                lvi.Tag = ltv
                lrow = lrow + 1
            Next
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    ''' <summary>
    ''' Nothing is written back to the connector; the function reports success with True.
    ''' </summary>
    Friend Function UpdateElement() As Boolean Implements I_FG_Control.UpdateElement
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


    Friend Sub refreshControl() Implements I_FG_Control.RefreshControl
        Try
            populatelv()
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    Public Sub ListViewDoubleClickEvents(sender As Object, e As System.EventArgs)
        Dim lselected_subconnector As String
        Dim lselected_subconnectorid As Integer
        Dim lsubtit As Object
        Dim ltaggedvalue As EA.ConnectorTag
        Dim lftv As frmConnTaggedValue

        Try

            ' With no row selected, item(0) throws and the exception is only logged.
            lsubtit = sender.Items(sender.selectedindices.item(0)).subitems
            lselected_subconnector = lsubtit.item(0).text

            lselected_subconnectorid = getSubConnectorID(lselected_subconnector)

            ' CDbl parses the ID text from the first column. A non-numeric value throws into the
            ' catch, and zero or less is written to the debug log with no dialog opened.
            If CDbl(lselected_subconnector) > 0 Then
                ' A different connector ID is only logged as a mismatch; the edit still goes
                ' ahead.
                If CDbl(lselected_subconnector) <> myPanel.Connector.ConnectorID Then
                    PririLia.xeaLogger.DebugWrite("Mismatch of Element in Tagged values")
                End If
                ' The tag itself is taken from the selected row, so of two tags with the same
                ' name the one clicked is edited.
                ltaggedvalue = sender.Items(sender.selectedindices.item(0)).Tag

                If Not ltaggedvalue Is Nothing Then

                    lftv = New frmConnTaggedValue(EFCP.eaf_Repository, myPanel.Connector, ltaggedvalue)
                    lftv.BringToFront()
                    Dim ldr As DialogResult = lftv.ShowDialog()
                    ' A form shown with ShowDialog is not disposed when it closes, so it is
                    ' released here after its result has been read.
                    lftv.Dispose()

                    If ldr = Windows.Forms.DialogResult.OK Then
                        ' Refilling shows the changed value in the list. Regenerating the parent
                        ' FG_Panel updates the rest of the panel, and that step is skipped when
                        ' the list sits in any other container.
                        Call populatelv()
                        If TypeOf sender.Parent Is FGPanel.FG_Panel Then
                            Dim lpan As FGPanel.FG_Panel
                            lpan = sender.parent
                            If Not lpan Is Nothing Then lpan.RegeneratePanelContent()
                        End If

                    End If
                End If
            Else
                PririLia.xeaLogger.write("Tagged value list item selection - invalid element ID", PririLia.xeaLogger.XEALogLevel.DEBUG, "")
            End If
        Catch ex As Exception
            PririLia.xeaLogger.reportException("Tagged Value list view item handling exception", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Removes an E: prefix and returns the rest as an Integer, so E:42 gives 42. A string without
    ''' the prefix returns Nothing, which as an Integer is 0. A non-numeric remainder throws on
    ''' conversion, is logged, and also yields 0.
    ''' </summary>
    Private Shared Function getSubConnectorID(pSubConnectorID As String) As Integer
        Try
            If Strings.Left(pSubConnectorID, 2) = "E:" Then
                Return Strings.Right(pSubConnectorID, Len(pSubConnectorID) - 2)
            End If
        Catch ex As Exception
            PririLia.xeaLogger.reportException("Form Generator getSubConnectorID exception ", ex.ToString)
        End Try
        Return Nothing
    End Function
End Class
End Namespace
