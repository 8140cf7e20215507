' A drop-down list bound to one text value of the panel's EA element or connector. The constructor
' fills the items from the CSV list in ComboBoxProperties and selects the stored value or the
' default. On a locked panel it shrinks the list to that one item so nothing else can be picked,
' and refreshControl repeats the selection and shrinking later. Choosing an item writes through
' UpdateElement when SaveOnChange is set and the panel is neither locked nor refreshing, and
' UpdateElement also enforces the mandatory flag. With autosize on, text changes grow the control
' to fit the longest item.
Imports EA
Imports System.Windows.Forms
Imports System.Drawing
Imports VelriNex
Imports VelriNex.xeaObject
Imports PririLia
Imports eaFormslibrary
Imports eaFormslibrary.ControlProperties
Imports eaFormsGenerator.FGPanel

Namespace FGControls
    Friend Class FG_ComboBox
        Inherits ComboBox
        Implements I_FG_Control

        ''' <summary>
        ''' Copy of the Mandatory setting, checked by UpdateElement against an empty selection.
        ''' </summary>
        Public ManFlag As Boolean = False
        Public Property myCD As ComboBoxProperties
        ''' <summary>
        ''' Copy of the autosize setting that turns on growth in the TextChanged handler.
        ''' </summary>
        Public Property myAutosize As Boolean = False

        Public Property Name As String = "myNAME" Implements I_FG_Control.Name

        Friend Sub dispose() Implements I_FG_Control.dispose
            MyBase.Dispose()
        End Sub

        Public Sub New(ByRef pPanel As FG_Panel, _
                       ByVal pCD As eaFormslibrary.ControlProperties.ComboBoxProperties, _
                       ByRef pToolTip As ToolTip)

            Try
                myCD = pCD
                myPanel = pPanel

                Me.Name = pCD.name()
                myAutosize = myCD.autosize
                ManFlag = myCD.Mandatory

                MyBase.Anchor = support.ControlSupport.setAnchorValue(myCD.anchor)
                AutoSize = myCD.autosize
                BackColor = Color.FromArgb(255, myCD.BackColor)
                ' DropDownList lets the user choose only items from the list, with no free typing.
                DropDownStyle = ComboBoxStyle.DropDownList
                Enabled = myCD.enabled
                ForeColor = Color.FromArgb(255, myCD.ForeColor)
                Font = myCD.Font
                Location = New Point(myCD.x, myCD.y)
                Size = New System.Drawing.Size(myCD.width, myCD.height)
                Size = ControlSupportFunctions.CheckMinSize(Size)
                TabIndex = myCD.taborder
                Items.Clear()
                ' Items come from ComboListValues parsed as CSV, and each parsed entry becomes one
                ' choice.
                For Each item In util.CSVArrayListConversion.convertComplexCSVtoArrayList(myCD.ComboListValues)
                    Items.Add(item)
                Next
                ' An empty stored value selects DefaultValue instead.
                SelectedItem = If(myPanel.EAItem.getValue(EFCP.eaf_Repository, myCD.Datasource) = "", myCD.DefaultValue, myPanel.EAItem.getValue(EFCP.eaf_Repository, myCD.Datasource))
                Sorted = myCD.ComboListSorted
                ' On a locked item the list is cut to the current selection alone, so the value
                ' can be seen but not changed even though the control is not disabled here.
                If myPanel.LockedItem Then
                    Dim lockedItem As Object = Me.SelectedItem
                    Items.Clear()
                    Items.Add(lockedItem)
                    SelectedItem = lockedItem
                End If

                If Not pToolTip Is Nothing Then pToolTip.SetToolTip(Me, pCD.tooltip)

            Catch ex As Exception
                xeaLogger.reportException("New Combobox Control exception", ex.ToString)
            End Try

        End Sub

        Private Sub New()
            Name = MyBase.Name
        End Sub

        Private Sub FG_ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Me.SelectedIndexChanged
            Try
                ' Never writes on a locked panel, without SaveOnChange, or while the panel is
                ' refreshing, so selections made during a refresh are not written back.
                If myPanel.LockedItem Or Not myCD.SaveOnChange Or myPanel.RefreshingPanelFlag Then Exit Sub
                UpdateElement()
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub


        Private Sub FG_ComboBox_TextChanged(sender As Object, e As EventArgs) Handles Me.TextChanged
            Try
                If myPanel.LockedItem Then Exit Sub
                ' Grows the control to the measured size of the longest item by character count;
                ' for example, with items "A" and "Longer" only "Longer" is measured in the
                ' control's font, and width and height only ever increase.
                If myAutosize Then
                    Dim sizeText As New System.Drawing.SizeF
                    Dim byFont As Font = Font
                    Dim temp_int As Integer = 0
                    Dim temp_str As String = ""
                    For Each item As String In Items
                        If Len(item) > temp_int Then
                            temp_int = Len(item)
                            temp_str = item
                        End If
                    Next
                    ' An empty list, or one holding only empty items, leaves the size unchanged.
                    If Not temp_str = "" Then
                        Using current As Graphics = CreateGraphics
                            sizeText = current.MeasureString(temp_str, byFont)
                        End Using
                        Dim temp_width As Integer = Math.Round(sizeText.Width, 0)
                        If temp_width > Width Then Width = temp_width
                        Dim temp_hight As Integer = Math.Round(sizeText.Height, 0)
                        If temp_hight > Height Then Height = temp_hight
                    End If
                End If

            Catch ex As Exception
                xeaLogger.reportException("FG FG_ComboBox_TextChanged  exception", ex.ToString)
            End Try
        End Sub

        Private myPanel As FG_Panel = Nothing

        Public Function UpdateElement() As Boolean Implements I_FG_Control.UpdateElement
            Try

                ' Locked or disabled combos report success without writing, so callers treat them
                ' as done.
                If myPanel.LockedItem Then Return True
                If Not Enabled Then Return True 'done
                ' A mandatory combo with an empty selection sets MandatoryNotEntered and returns
                ' False without touching the item.
                If ManFlag = True And SelectedItem = "" Then
                    MandatoryNotEntered = True
                    Return False
                End If
                ' The selected item is passed to setValue; if it is refused, False is returned and
                ' nothing is reloaded.
                Dim test As Boolean = myPanel.EAItem.setValue(eaFormslibrary.EFCP.eaf_Repository, myCD.Datasource, SelectedItem, False)
                If Not test Then Return test
                ' After a successful write, the element or connector is fetched again by ID and
                ' assigned to both the panel and EAItem, so later getValue calls read the updated
                ' copy.
                Select Case myPanel.EAItem.xeaType
                    Case xeaObjectType.etElement
                        myPanel.Element = EFCP.eaf_Repository.GetElementByID(myPanel.Element.ElementID)
                        myPanel.EAItem.EAItemObject = myPanel.Element
                        myPanel.Element.Refresh()
                    Case xeaObjectType.etConnector
                        myPanel.Connector = EFCP.eaf_Repository.GetConnectorByID(myPanel.Connector.ConnectorID)
                        myPanel.EAItem.EAItemObject = myPanel.Connector
                End Select
                Return True
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Set to True by UpdateElement when a mandatory selection is empty.
        ''' </summary>
        Public Property MandatoryNotEntered As Boolean = False Implements I_FG_Control.MandatoryNotEntered

        Friend Sub refreshControl() Implements I_FG_Control.RefreshControl

            Try
                Dim tstring As String = myPanel.EAItem.getValue(eaFormslibrary.EFCP.eaf_Repository, myCD.Datasource)
                ' Uses the same fallback as the constructor: an empty stored value selects
                ' DefaultValue.
                SelectedItem = If(tstring = "", myCD.DefaultValue, tstring)
                ' While locked, the list is rebuilt to hold only the current selection, as in the
                ' constructor, so after a refresh no other value can be chosen.
                If myPanel.LockedItem Then
                    tstring = SelectedItem
                    Items.Clear()
                    Items.Add(tstring)
                    SelectedItem = tstring
                End If
            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub

    End Class
End Namespace
