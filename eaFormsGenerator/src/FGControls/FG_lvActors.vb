' Shows, in a list view, the actors that connectors link to the panel's element, and lets the user
' edit one by double-clicking it. populatelv gets a dictionary keyed by element ID from
' GetListOfConnectedActors, stores it on the panel as myListOfActors and adds one row per actor.
' Each row's first cell holds the actor's element ID as text. The double-click handler reads that
' ID back, opens the edit dialog and, after OK, refills this list and regenerates the owning
' FG_Panel.
Imports System.Linq

Imports System.Windows.Forms
Imports eaFormslibrary
Imports EA
Imports eaFormsGenerator.FGGadgets

Namespace FGControls

    Friend Class FG_lvActors
        Inherits FG_ListView
        Implements I_FG_Control

        Dim ColumnName() As String
        Dim ColumnWidths() As Integer

        ''' <summary>
        ''' ColumnSettings is assigned before initListView runs, and the list is filled once here.
        ''' Later fills come from RefreshControl or from a confirmed edit.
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
        Dim _MandatoryNotEntered As Boolean

        Public Property Name As String Implements I_FG_Control.Name

        Public Sub RefreshControl() Implements I_FG_Control.RefreshControl
            populatelv()
        End Sub

        Public Overloads Sub dispose() Implements I_FG_Control.dispose
            MyBase.dispose()
        End Sub

        ''' <summary>
        ''' No values are written back from this list, so the update step reports success
        ''' unconditionally.
        ''' </summary>
        Public Function UpdateElement() As Boolean Implements I_FG_Control.UpdateElement
            Return True
        End Function

        Public Property MandatoryNotEntered As Boolean Implements I_FG_Control.MandatoryNotEntered
            Get
                Return _MandatoryNotEntered
            End Get
            Set(value As Boolean)

            End Set
        End Property

        ''' <summary>
        ''' Rebuilds the rows from scratch, because clearing first keeps repeated calls from
        ''' duplicating rows. Notes are re-read from the repository by ID rather than taken from
        ''' ActorItems. If an exception occurs it is logged, and the rows added before the failure
        ''' remain.
        ''' </summary>
        Public Sub populatelv()
            Try

                Dim i = 0
                Dim ItemNumber = 1
                Items.Clear()
                ' The panel keeps the same actor set that this list shows.
                myPanel.myListOfActors = GetListOfConnectedActors()
                ' GetListOfConnectedActors always returns a dictionary, empty on early failure, so
                ' this loop then simply adds no rows.
                If (Not myPanel.myListOfActors Is Nothing) Then
                    For Each aKV In myPanel.myListOfActors
                        Dim aa As ActorItems = aKV.Value
                        Dim litem = Items.Add(aa.ID)

                        litem.SubItems.Add("Actor")
                        litem.SubItems.Add(aa.name)
                        litem.SubItems.Add(VelriNex.util.TextConversion.convertEA2TXT(EFCP.eaf_Repository, EFCP.eaf_Repository.GetElementByID(aa.ID).Notes))
                        ItemNumber += 1

                    Next
                End If

            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Uses late binding on sender: the first selected index picks the row, and cell 0 gives
        ''' the element ID string. With no selection, item(0) throws and the exception is only
        ''' logged. On OK the list is refilled before the parent panel regenerates, and Cancel
        ''' changes nothing.
        ''' </summary>
        Public Sub ListViewDoubleClickEvents(sender As Object, e As EventArgs)
            Try
                Dim li As String = sender.Items(sender.selectedindices.item(0)).subitems.item(0).text
                Dim ld As EA.Element
                If VelriNex.xeaObject.xeaElement.isValidElementAndTypeinModel(EFCP.eaf_Repository, li, "Actor") Then
                    ld = EFCP.eaf_Repository.GetElementByID(li)
                    Dim xx = New frmEditActors(EFCP.eaf_Repository, ld, myCD)
                    If xx.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        populatelv()
                        If TypeOf sender.Parent Is FGPanel.FG_Panel Then
                            Dim parent = CType(sender.parent, FGPanel.FG_Panel)
                            If Not parent Is Nothing Then
                                parent.RegeneratePanelContent()
                            End If
                        End If

                    End If
                Else
                    VelriNex.eafMsgBox.say("Not a valid Actor", MsgBoxStyle.OkOnly, MsgBoxStyle.Exclamation, "Not a valid actor")
                End If
            Catch ex As Exception
                PririLia.xeaLogger.reportException("ListViewDoubleClickEvents lvactors ", ex.ToString)
            End Try
        End Sub

#Region "Connected Actors "

        ''' <summary>
        ''' Collects the valid Actor at the other end of each connector, keyed by ElementID, so an
        ''' actor linked twice appears once. If the client is not this element, the client is
        ''' tested; otherwise the supplier is tested, so a connector from the element to itself adds
        ''' nothing. For example, A→E, E→B and A→E again (E being this element) give keys A and B.
        ''' On an exception, the actors found so far are returned.
        ''' </summary>
        Private Function GetListOfConnectedActors() As Dictionary(Of Integer, ActorItems)
            Dim ActorAndTexts As New Dictionary(Of Integer, ActorItems)
            Try
                Dim ConnectorCount As Integer
                Dim ActorElement As EA.Element

                Dim ItemNumber = 1
                ActorAndTexts.Clear()
                ' Refreshing first makes Count and GetAt reflect the repository's current
                ' connectors.
                myPanel.Element.Connectors.Refresh()
                ConnectorCount = myPanel.Element.Connectors.Count
                For i As Integer = 0 To ConnectorCount - 1
                    With myPanel.Element

                        Dim myConnector As EA.Connector

                        myConnector = myPanel.Element.Connectors.GetAt(i)
                        If Not myConnector.ClientID = myPanel.Element.ElementID Then
                            If VelriNex.xeaObject.xeaElement.isValidElementAndTypeinModel(EFCP.eaf_Repository, myConnector.ClientID, "Actor") Then
                                ActorElement = EFCP.eaf_Repository.GetElementByID(myConnector.ClientID)
                                If Not ActorAndTexts.ContainsKey(ActorElement.ElementID) Then
                                    ActorAndTexts.Add(ActorElement.ElementID, New ActorItems(ActorElement.Name, ActorElement.ElementID))
                                End If

                            End If
                        ElseIf Not myConnector.SupplierID = myPanel.Element.ElementID Then
                            If VelriNex.xeaObject.xeaElement.isValidElementAndTypeinModel(EFCP.eaf_Repository, myConnector.SupplierID, "Actor") Then
                                ActorElement = EFCP.eaf_Repository.GetElementByID(myConnector.SupplierID)
                                If Not ActorAndTexts.ContainsKey(ActorElement.ElementID) Then
                                    ActorAndTexts.Add(ActorElement.ElementID, New ActorItems(ActorElement.Name, ActorElement.ElementID))
                                End If

                            End If
                        End If


                        ItemNumber += 1

                    End With
                Next

            Catch ex As Exception
                PririLia.xeaLogger.reportException(" Actor List Connected Actors", ex.ToString)
            End Try
            Return ActorAndTexts
        End Function

#End Region

    End Class

End Namespace
