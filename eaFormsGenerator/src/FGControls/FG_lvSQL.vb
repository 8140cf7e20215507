' Fills a list view from a user-defined SQL query against the model repository and opens an
' element form when an element row is double-clicked. populatelv runs the query from the control's
' properties and collects the ea_guid of each returned row. It then uses getObjectType to find
' which repository table each GUID belongs to, loads that object and adds a row. The type labels
' written into the second column are what the double-click handler later reads to tell element
' rows from attribute, operation and connector rows. refreshControl and every double-click re-run
' the whole query.
Imports System.Windows.Forms
Imports eaFormslibrary
Imports PririLia

Namespace FGControls
    Friend Class FG_lvSQL : Inherits FG_ListView : Implements I_FG_Control
        ''' <summary>
        ''' Result of getObjectType: the repository table a GUID was found in, or None when no table
        ''' matches or the lookup failed.
        ''' </summary>
        Public Enum eaObjectType As Integer
            None
            Element
            Package
            Connector
            Attribute
            Method
        End Enum

        Private Property myName As String Implements I_FG_Control.Name

        Friend Overloads Sub dispose() Implements I_FG_Control.dispose
            MyBase.dispose()
        End Sub

        Private ColumnName As String()
        Private ColumnWidths As Integer()
        ''' <summary>
        ''' The setup runs inside a Try, so a failing query or repository call is logged instead of
        ''' being thrown to the code building the control.
        ''' </summary>
        Public Sub New(ByRef pPanel As Panel, pCD As eaFormslibrary.ControlProperties.ListViewProperties, pToolTip As ToolTip)
            MyBase.New(pPanel, pCD, pToolTip)

            ColumnName = {"Name", "Description"}
            ColumnWidths = {30, 70}

            Try
                Me.Name = pCD.name
                Me.ColumnSettings = New ColumnSettings(ColumnName, ColumnWidths)
                initListView(0, 10)
                populatelv()
                AddHandler Me.DoubleClick, AddressOf ListViewDoubleClickEvents

            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub

        ''' <summary>
        ''' The Try body cannot throw, so callers always get True; nothing is written back to the
        ''' repository here.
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
        ''' SQLQuery returns the result set as XML text. Each Row block gives the text of its
        ''' ea_guid field, so the user query must select a column named ea_guid for anything to be
        ''' listed. A GUID found in no table adds no row, because getObjectType returns None and no
        ''' Case handles it.
        ''' </summary>
        Private Sub populatelv()
            Try
                Dim pLGUID As String = myCD.SQLQuery

                Dim xresults As String = EFCP.eaf_Repository.SQLQuery(pLGUID)
                Dim i As Integer = 1
                Dim myGUIDList As ArrayList = New ArrayList
                For Each xrow In VelriNex.EAUtil.EADatabaseResults.findTextBetween(xresults, "<Row>", "</Row>")
                    myGUIDList.Add(VelriNex.EAUtil.EADatabaseResults.findFirstTextBetween(xrow, "<ea_guid>", "</ea_guid>"))
                Next
                If myGUIDList.Count < 1 Then
                    Exit Sub
                End If
                Dim EaElement As EA.Element = Nothing
                Dim EaElementID As Integer = 0
                ' Clearing happens only after at least one GUID was collected. From here each GUID
                ' costs up to four type queries plus one object fetch.
                Items.Clear()

                For j As Integer = 0 To myGUIDList.Count - 1

                    Dim myguid As String = CStr(myGUIDList(j))
                    ' Each case adds the object's own ID from its table, a type label, the name,
                    ' and the notes converted to text. For example, a GUID found in t_connector
                    ' for a connector of type Association gives a row whose second column reads
                    ' Connector: Association.
                    Select Case getObjectType(EFCP.eaf_Repository, myguid)
                        Case Is = eaObjectType.Element
                            EaElement = EFCP.eaf_Repository.GetElementByGuid(myguid)
                            If IsNothing(EaElement) Then
                                Exit Select
                            End If
                            With Items.Add(CStr(EaElement.ElementID))
                                .SubItems.Add(EaElement.Type)
                                .SubItems.Add(EaElement.Name)
                                .SubItems.Add(VelriNex.util.TextConversion.convertEA2TXT(EFCP.eaf_Repository, EaElement.Notes))
                            End With
                            i += 1
                        ' Packages are stored in t_object too, so their element record is fetched
                        ' by the same GUID and shown like an element, with its element ID and
                        ' type.
                        Case Is = eaObjectType.Package
                            Dim eaPackageElement As EA.Element = EFCP.eaf_Repository.GetElementByGuid(myguid)
                            If IsNothing(eaPackageElement) Then
                                Exit Select
                            End If
                            With Items.Add(CStr(eaPackageElement.ElementID))
                                .SubItems.Add(eaPackageElement.Type)
                                .SubItems.Add(eaPackageElement.Name)
                                .SubItems.Add(VelriNex.util.TextConversion.convertEA2TXT(EFCP.eaf_Repository, eaPackageElement.Notes))
                            End With
                            i += 1
                        Case Is = eaObjectType.Connector
                            Dim eaConnector As EA.Connector = EFCP.eaf_Repository.GetConnectorByGuid(myguid)
                            If IsNothing(eaConnector) Then
                                Exit Select
                            End If
                            With Items.Add(CStr(eaConnector.ConnectorID))
                                .SubItems.Add("Connector: " & eaConnector.Type)
                                .SubItems.Add(eaConnector.Name)
                                .SubItems.Add(VelriNex.util.TextConversion.convertEA2TXT(EFCP.eaf_Repository, eaConnector.Notes))
                            End With
                            i += 1
                        Case Is = eaObjectType.Attribute
                            Dim EaAttribute As EA.Attribute = EFCP.eaf_Repository.GetAttributeByGuid(myguid)
                            If IsNothing(EaAttribute) Then
                                Exit Select
                            End If
                            With Items.Add(CStr(EaAttribute.AttributeID))
                                .SubItems.Add("Attribute")
                                .SubItems.Add(EaAttribute.Name)
                                .SubItems.Add(VelriNex.util.TextConversion.convertEA2TXT(EFCP.eaf_Repository, EaAttribute.Notes))
                            End With
                            i += 1
                        Case Is = eaObjectType.Method
                            Dim EaMethod As EA.Method = EFCP.eaf_Repository.GetMethodByGuid(myguid)
                            If IsNothing(EaMethod) Then
                                Exit Select
                            End If
                            With Items.Add(CStr(EaMethod.MethodID))
                                .SubItems.Add("Operation")
                                .SubItems.Add(EaMethod.Name)
                                .SubItems.Add(VelriNex.util.TextConversion.convertEA2TXT(EFCP.eaf_Repository, EaMethod.Notes))
                            End With
                            i += 1
                    End Select
                Next

            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub

        ''' <summary>
        ''' Probes the object, connector, attribute and operation tables in that order and returns
        ''' at the first table holding a row with exactly the given GUID. A GUID in none of them, or
        ''' any failure, gives None. Single quotes in the GUID are doubled so it stays inside the
        ''' SQL string literal.
        ''' </summary>
        Private Function getObjectType(pRepository As EA.Repository, pGUID As String) As eaObjectType

            Try
                Dim pQuery As String

                Dim Results As String
                'check Element. If the Object_Type is "Package" then the Object is a package.
                pQuery = "select ea_guid, Object_Type, Object_ID from t_object where ea_guid='" & Replace(pGUID, "'", "''") & "'"
                Results = EFCP.eaf_Repository.SQLQuery(pQuery)

                For Each XRow In VelriNex.EAUtil.EADatabaseResults.findTextBetween(Results, "<Row>", "</Row>")

                    Dim ocGUID As String = VelriNex.EAUtil.EADatabaseResults.findFirstTextBetween(XRow, "<ea_guid>", "</ea_guid>")
                    If ocGUID = pGUID Then
                        Dim ocType As String = VelriNex.EAUtil.EADatabaseResults.findFirstTextBetween(XRow, "<Object_Type>", "</Object_Type>")

                        ' An Object_Type of Package maps to Package, and any other object type,
                        ' such as Class or UseCase, maps to Element.
                        If ocType = "Package" Then
                            Return eaObjectType.Package
                        Else
                            Return eaObjectType.Element
                        End If

                    End If

                Next


                ' The Contains check skips row parsing when the query returned no rows; the same
                ' pattern repeats for attributes and operations.
                pQuery = "select ea_guid, Connector_Type  from t_connector where ea_guid='" & Replace(pGUID, "'", "''") & "'"
                Results = EFCP.eaf_Repository.SQLQuery(pQuery)
                If Results.Contains("<Row>") Then
                    For Each XRow In VelriNex.EAUtil.EADatabaseResults.findTextBetween(Results, "<Row>", "</Row>")
                        Dim rGUID As String = VelriNex.EAUtil.EADatabaseResults.findFirstTextBetween(XRow, "<ea_guid>", "</ea_guid>")
                        If rGUID = pGUID Then
                            Return eaObjectType.Connector
                        End If
                    Next
                End If

                pQuery = "select ea_guid, Type from t_attribute where ea_guid='" & Replace(pGUID, "'", "''") & "'"
                Results = EFCP.eaf_Repository.SQLQuery(pQuery)
                If Results.Contains("<Row>") Then
                    For Each XRow In VelriNex.EAUtil.EADatabaseResults.findTextBetween(Results, "<Row>", "</Row>")
                        Dim rGUID As String = VelriNex.EAUtil.EADatabaseResults.findFirstTextBetween(XRow, "<ea_guid>", "</ea_guid>")
                        If rGUID = pGUID Then
                            Return eaObjectType.Attribute
                        End If
                    Next
                End If

                pQuery = "select ea_guid, Object_ID, Type from t_operation where ea_guid='" & Replace(pGUID, "'", "''") & "'"
                Results = EFCP.eaf_Repository.SQLQuery(pQuery)
                If Results.Contains("<Row>") Then
                    For Each XRow In VelriNex.EAUtil.EADatabaseResults.findTextBetween(Results, "<Row>", "</Row>")
                        Dim rGUID As String = VelriNex.EAUtil.EADatabaseResults.findFirstTextBetween(XRow, "<ea_guid>", "</ea_guid>")
                        If rGUID = pGUID Then
                            Return eaObjectType.Method
                        End If
                    Next
                End If


            Catch ex As Exception
                xeaLogger.reportException(ex.ToString, "")
            End Try

            Return eaObjectType.None
        End Function


        ''' <summary>
        ''' Reads the clicked row's ID and type label late-bound through sender, so sender must be
        ''' this list view; with no selection, item(0) throws and the catch logs it.
        ''' </summary>
        Public Overloads Sub ListViewDoubleClickEvents(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Try
                Dim RowSubItems As Object = sender.Items(sender.selectedindices.item(0)).subitems
                ' The first column holds the ID from the row's own table. Only element and package
                ' rows, whose type column holds an element type, are looked up as an element ID.
                Dim RowItem As String = RowSubItems.item(0).text
                Dim objType As String = RowSubItems.item(1).text


                Dim eaElement As EA.Element = EFCP.eaf_Repository.GetElementByID(RowItem)
                ' The type label decides which rows open a form. Rows labelled Attribute,
                ' Operation or Connector: are never opened, even when their ID happens to match an
                ' element ID, so only element and package rows reach the form.
                If Not (eaElement Is Nothing) And objType <> "Attribute" And objType <> "Operation" And Not objType.StartsWith("Connector: ") Then


                    myPanel.openNextElementFormByEAItem(New velriNex.xeaObject.xeaElement(eaElement), CType(-1, FGPanel.FG_Panel.PanelType), False)
                End If

                ' The query is re-run after every double-click, whether or not a form was opened,
                ' which picks up any repository changes made since the last fill.
                populatelv()
            Catch ex As Exception
                xeaLogger.reportException("Double click of SQL list item ", ex.ToString)
            End Try
        End Sub

    End Class
End Namespace
