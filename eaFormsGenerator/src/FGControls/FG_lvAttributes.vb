' Lists the attributes of the panel's element in a list view and opens an attribute editor on
' double-click. populatelv rebuilds the rows from the element's Attributes collection, with the
' attribute ID as each row's first cell. The double-click handler reads that ID back, opens
' frmAttribute and, after OK, refreshes the collection, refills the list and regenerates the
' owning FG_Panel. The interface members are private wrappers that forward to the Friend methods.
Imports System.Windows.Forms
Imports eaFormslibrary
Imports EA
Imports eaFormsGenerator.FGGadgets

Namespace FGControls

    Friend Class FG_lvAttributes
        Inherits FG_ListView
        Implements I_FG_Control

        Private Property myName As String Implements I_FG_Control.Name

        Dim ColumnName() As String
        Dim ColumnWidths() As Integer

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
        Dim _MandatoryNotEntered As Boolean

        Friend Overloads Sub dispose()
            MyBase.dispose()
        End Sub

        Private Sub I_FG_Control_dispose() Implements I_FG_Control.dispose
            Me.dispose()
        End Sub

        ''' <summary>
        ''' Nothing is edited inline here, so the Try body cannot fail, and the False return is
        ''' reached only through the handler.
        ''' </summary>
        Friend Function UpdateElement() As Boolean
            Try
                Return True
            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString)
            End Try
            Return False
        End Function

        Private Function UpdateElement1() As Boolean Implements I_FG_Control.UpdateElement
            Return UpdateElement()

        End Function

        Public Property MandatoryNotEntered As Boolean Implements I_FG_Control.MandatoryNotEntered
            Get
                Return _MandatoryNotEntered
            End Get
            Set(value As Boolean)

            End Set
        End Property

        ''' <summary>
        ''' populatelv also logs its own errors, so this handler is a second layer.
        ''' </summary>
        Friend Sub refreshControl()
            Try
                populatelv()
            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString)

            End Try

        End Sub

        Private Sub I_FG_Control_RefreshControl() Implements I_FG_Control.RefreshControl
            refreshControl()
        End Sub

        ''' <summary>
        ''' Clears the rows first, so an element without attributes ends with an empty list through
        ''' the early exit. The count is read before Update, and the collection is refreshed again
        ''' afterwards so that GetAt reads the reloaded items.
        ''' </summary>
        Private Sub populatelv()
            Try

                Dim ItemNumber = 1
                Dim AttributeCount As Integer
                Dim attr As EA.Attribute

                Items.Clear()
                With myPanel.Element
                    .Attributes.Refresh()
                    AttributeCount = .Attributes.Count
                    .Update()
                    .Attributes.Refresh()
                    If AttributeCount < 1 Then Exit Sub

                    For i = 0 To AttributeCount - 1
                        attr = .Attributes.GetAt(i)
                        With attr

                            Dim litem = Items.Add(attr.AttributeID.ToString())

                            litem.SubItems.Add("Attribute")
                            litem.SubItems.Add(.Name)
                            litem.SubItems.Add(VelriNex.util.TextConversion.convertEA2TXT(EFCP.eaf_Repository, .Notes))
                            ItemNumber += 1
                        End With
                    Next i
                End With
            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Cell 0 of the first selected row gives the attribute ID; with no selection the lookup
        ''' throws and is only logged. An ID that fails the Attribute check does nothing and shows
        ''' no message. After OK, Attributes are refreshed before populatelv so the edited values
        ''' appear.
        ''' </summary>
        Public Sub ListViewDoubleClickEvents(sender As Object, e As EventArgs)
            Try
                Dim li As String = sender.Items(sender.selectedindices.item(0)).subitems.item(0).text
                Dim la As EA.Attribute
                If VelriNex.xeaObject.xeaElement.isValidSubElementInModel(EFCP.eaf_Repository, li, "Attribute") Then
                    la = EFCP.eaf_Repository.GetAttributeByID(li)

                    Dim xx = New frmAttribute(la, EFCP.eaf_Repository, myPanel.Element, "eaForms Edit Attribute")
                    Dim q = xx.ShowDialog()
                    If q = Windows.Forms.DialogResult.OK Then
                        myPanel.Element.Attributes.Refresh()
                        populatelv()
                        Dim lp1 = EFCP.eaf_Repository.GetElementByID(la.ParentID)

                        If TypeOf sender.Parent Is FGPanel.FG_Panel Then
                            Dim parent = CType(sender.parent, FGPanel.FG_Panel)
                            If Not parent Is Nothing Then
                                parent.RegeneratePanelContent()
                            End If
                        End If

                    End If
                End If
            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString)
            End Try
        End Sub


    End Class
End Namespace
