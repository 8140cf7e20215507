' Lists the child packages of the panel's element when that element is a package, and opens a
' child in the next form on double-click. populatelv resolves the package from the element's GUID
' and writes one row per child package, keyed by that child's GUID. The handler reads the GUID
' back, resolves it to an element and hands it to the panel to open. After every double-click the
' list is refilled and the enclosing FG_Panel regenerated.
Imports eaFormslibrary
Imports VelriNex
Imports VelriNex.xeaObject
Namespace FGControls

    Friend Class FG_lvPackage
        Inherits FG_ListView
        Implements I_FG_Control

        Private Property myName As String Implements I_FG_Control.Name
        Private ColumnName() As String
        Private ColumnWidths() As Integer

        Friend Sub New(ByRef pPanel As Panel, ByVal pCD As eaFormslibrary.ControlProperties.ListViewProperties, pToolTip As ToolTip)
            ' The first fill runs here in the constructor, before the double-click handler is
            ' attached.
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
        ''' Returns True without changing the element; this control only reads the package tree.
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

        Private Sub populatelv()
            Try

                ' For any other metatype, or a GUID with no package behind it, the existing rows
                ' are left untouched, since Items.Clear only runs inside these checks.
                If myPanel.Element.MetaType = "Package" Then
                    Dim ParentPackage As EA.Package

                    ParentPackage = EFCP.eaf_Repository.GetPackageByGuid(myPanel.Element.ElementGUID)
                    If Not ParentPackage Is Nothing Then
                        Dim newItem As ListViewItem
                        Dim nextlistitem As Integer
                        nextlistitem = 1

                        Me.Items.Clear()
                        Dim PckCount As Integer = ParentPackage.Packages.Count
                        For SpecialisationCounter = 0 To PckCount - 1
                            Dim CPACKAGE As EA.Package = ParentPackage.Packages.GetAt(SpecialisationCounter)
                            ' Each row is the child package's GUID, the fixed text "Package", its
                            ' name and its plain-text notes; the GUID is what the double-click
                            ' handler looks up.
                            newItem = Me.Items.Add(CPACKAGE.PackageGUID)
                            newItem.SubItems.Add("Package")
                            newItem.SubItems.Add(CPACKAGE.Name)
                            ' The notes come from the element fetched with the child package's
                            ' GUID, not from the package object; if that lookup returns Nothing,
                            ' reading Notes throws, the exception is logged and the rows added so
                            ' far remain.
                            Dim ChildElement As EA.Element = EFCP.eaf_Repository.GetElementByGuid(CPACKAGE.PackageGUID)
                            newItem.SubItems.Add(VelriNex.util.TextConversion.convertEA2TXT(EFCP.eaf_Repository, ChildElement.Notes))

                            nextlistitem += 1
                        Next
                    End If
                End If

            Catch ex As InvalidCastException

                PririLia.xeaLogger.reportException(ex.ToString, "")
            Catch ex As Exception
                PririLia.xeaLogger.reportException(ex.ToString, "")
            End Try
        End Sub

        Public Sub ListViewDoubleClickEvents(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                Dim newElement As EA.Element
                Dim newElementId As String = ""
                ' sender is late-bound; item text 0 of the first selected row holds the GUID
                ' written by populatelv, and with no selection the lookup throws and is logged.
                Dim ListLine = sender.Items(sender.selectedindices.item(0)).subitems
                newElementId = ListLine.item(0).text

                newElement = EFCP.eaf_Repository.GetElementByGuid(newElementId)
                ' Only a GUID that resolves to an element opens a form; otherwise nothing happens
                ' before the refresh below.
                If Not newElement Is Nothing Then
                    myPanel.openNextElementFormByEAItem(New VelriNex.xeaObject.xeaElement(newElement), eaFormsGenerator.FGPanel.FG_Panel.PanelType.NotDefined, False)
                End If
            Catch ex As Exception
                PririLia.xeaLogger.reportException("ListViewDoubleClickEvents lvelements ", ex.ToString)
            End Try
            ' The refill and panel regeneration sit outside the Try, so they run after every
            ' double-click, including one whose lookup failed and was logged.
            Me.populatelv()
            If TypeOf sender.parent Is eaFormsGenerator.FGPanel.FG_Panel Then
                Dim parentcontrol As eaFormsGenerator.FGPanel.FG_Panel
                parentcontrol = sender.parent
                If Not parentcontrol Is Nothing Then
                    parentcontrol.RegeneratePanelContent()
                End If
            End If

        End Sub

    End Class
End Namespace
