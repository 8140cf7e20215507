' Shows, in a list view on a generated form panel, the elements owned by the panel's EA element,
' or the elements held in it when that element is a package, and lets the user open one of them by
' double-clicking. The constructor sets up the columns and fills the list at once, and
' RefreshControl re-runs the same fill, which first clears all rows. Each row's item text is the
' element ID, and the double-click handler reads that text back to fetch the element from the
' repository, so both methods rely on the ID staying in that first position. Nothing is written
' back to the model, so the update and mandatory members required by I_FG_Control do no work.
Imports System.Windows.Forms
Imports eaFormsGenerator.FGPanel
Imports eaFormslibrary
Imports eaFormslibrary.EFCP
Imports VelriNex
Imports VelriNex.eafMsgBox
Imports VelriNex.util
Imports VelriNex.util.TextConversion
Imports VelriNex.xeaObject
Imports PririLia
Imports PririLia.xeaLogger

Namespace FGControls
'-----------------------------------------------------------------------------------------------------------------
'FG_lvElements : variant of ListView for displaying  elements which have a compositional relationship to the parent
'---------------------------------------------------------------------------------------------------
    Friend Class FG_lvElements
        Inherits FG_ListView
        Implements I_FG_Control


        'Implements interface I_FG_Control  - provides standard functionality required by FG_Panel when interacting with a control

        Private ColumnName() As String
        Private ColumnWidths() As Integer

        Friend Sub New(ByRef pPanel As Panel, ByVal pCD As eaFormslibrary.ControlProperties.ListViewProperties, pToolTip As ToolTip)
            MyBase.New(pPanel, pCD, pToolTip)
            Name = pCD.name
            ' Two headings and widths are declared here, while each row added in populatelv
            ' carries four values in the order ID, type, name, notes.
            ColumnName = {"Name", "Notes"}
            ColumnWidths = {40, 60}
            ColumnSettings = New ColumnSettings(ColumnName, ColumnWidths)
            initListView(0, 10)
            ' The list is filled during construction, so the panel's Element must already be
            ' available when this control is created.
            populatelv()
            AddHandler DoubleClick, AddressOf ListViewDoubleClickEvents
        End Sub
        Private _MandatoryNotEntered As Boolean
        'MandatoryNotEntered not required for lvELements 


        'name property is defined at the level of FG_ListView

        Private Property myName As String Implements I_FG_Control.Name


        'These two procedures are not required for this control and dispose will already have been called
        Friend Overloads Sub dispose() Implements I_FG_Control.dispose
            MyBase.dispose()
        End Sub

        ''' <summary>
        ''' No edits are made in this list, so it always reports success to the panel.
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
        ''' The setter discards its value and the backing field is never assigned, so this property
        ''' always reads False.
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
        'refresh list of elements connected to this book 
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        Private Sub populatelv()
            Dim elementCount As Integer = 0
            Dim thisElementfromcollection As EA.Element
            Dim lvitem As ListViewItem
            Dim errorString As String
            Dim SplitNum As Integer = 1
            Dim i, j As Integer
            Dim ThisGUID As String = ""
            Try

                ' Rows are cleared before the model is read; because both catches below swallow
                ' the exception, a failure part-way through leaves only the rows added before it.
                Items.Clear()
                ' For a package the contents are read from the Package object's Elements
                ' collection, found by the panel element's GUID; any other element type lists its
                ' own child Elements directly.
                If myPanel.Element.Type = "Package" Then
                    Dim myPackage As EA.Package
                    myPackage = eaf_Repository.GetPackageByGuid(myPanel.Element.ElementGUID)
                    elementCount = myPackage.Elements.Count
                    For i = 0 To elementCount - 1
                        ' Cleared before each fetch so that, if GetAt fails, the error report does
                        ' not carry the GUID of the previous element.
                        ThisGUID = ""
                        thisElementfromcollection = myPackage.Elements.GetAt(i)
                        If thisElementfromcollection IsNot Nothing Then
                            ThisGUID = thisElementfromcollection.ElementGUID
                            ' The element ID goes in the item text, which the double-click handler
                            ' reads back as SubItems(0); for example, an element with ID 1234
                            ' gives a row whose first value is "1234".
                            lvitem = Me.Items.Add(thisElementfromcollection.ElementID.ToString)
                            lvitem.SubItems.Add(thisElementfromcollection.Type.ToString)
                            lvitem.SubItems.Add(thisElementfromcollection.Name)
                            ' Notes pass through convertEA2TXT with the repository before display
                            ' rather than being shown as stored.
                            lvitem.SubItems.Add(convertEA2TXT(eaf_Repository, thisElementfromcollection.Notes))
                            SplitNum = SplitNum + 1
                        End If
                    Next
                Else


                    elementCount = myPanel.Element.Elements.Count
                    For j = 0 To elementCount - 1


                        ThisGUID = ""
                        thisElementfromcollection = myPanel.Element.Elements.GetAt(j)
                        If thisElementfromcollection IsNot Nothing Then
                            ThisGUID = thisElementfromcollection.ElementGUID
                            lvitem = Me.Items.Add(thisElementfromcollection.ElementID.ToString)

                            lvitem.SubItems.Add(thisElementfromcollection.Type.ToString)
                            lvitem.SubItems.Add(thisElementfromcollection.Name)
                            lvitem.SubItems.Add(convertEA2TXT(eaf_Repository, thisElementfromcollection.Notes))

                            SplitNum = SplitNum + 1
                        End If


                    Next

                End If

            Catch seHx As System.Runtime.InteropServices.SEHException
                ' An SEHException comes from native code behind the EA interop objects; it gets a
                ' critical message box as well as log entries, while any other exception is only
                ' logged.
                errorString = "Error from EA - usually a rogue element in database, and it is likely that EA will now crash - " & vbCrLf & vbCrLf
                errorString = errorString & "Error message " & seHx.Message & " Stack trace " & seHx.StackTrace & vbCrLf
                errorString = errorString & "Method name " & If(seHx.TargetSite IsNot Nothing, seHx.TargetSite.Name, "unknown") & vbCrLf
                errorString = errorString & "Base exception " & seHx.GetBaseException().Message & vbCrLf
                ' The GUID is that of the element being read when the error occurred. If no element
                ' carries it, the message says no element was found.
                errorString = errorString & "Number of elements reported in collection = " & elementCount.ToString & vbCrLf
                errorString = errorString & "Check if this matches with that seen in the project browser" & vbCrLf
                errorString = errorString & "Object GUID {" & ThisGUID & "}" & vbCrLf & vbCrLf
                ' The GUID is resolved again so that the message can add the element's name when
                ' the repository still finds it.
                Dim objectInErrorElement As Object = eaf_Repository.GetElementByGuid(ThisGUID)
                Dim ObjInError As String = " No element found"
                If objectInErrorElement IsNot Nothing Then
                    ObjInError = "element name " & objectInErrorElement.name
                End If
                errorString = errorString & ObjInError
                eafMsgBox.say(errorString, MsgBoxStyle.OkOnly, MsgBoxStyle.Critical, "EA INTERNAL ERROR", 0)
                xeaLogger.reportException(" Update elements List View ", seHx.ToString)
                xeaLogger.DebugWrite("Extenal error " & seHx.Message & " Stack trace " & seHx.StackTrace)

            Catch ex As Exception
                xeaLogger.reportException(" Update elements List View " & ex.ToString, "")

            End Try
        End Sub
        '------------------------------------------------------------------------------------------------------------------------------------------
        'Handles user double click in lvElements - selecting an EA object, and opening a form to edit its properties
        '-
        Public Sub ListViewDoubleClickEvents(ByVal sender As Object, ByVal e As EventArgs)
            Dim thisElementID_txt As String
            Dim wfObject As Object
            Dim nextEAelement As EA.Element
            Try
                ' The sender is used late-bound and the first selected row is taken; with nothing
                ' selected the index lookup throws and the failure is only logged.
                wfObject = sender.Items.Item(sender.selectedindices.item(0)).subitems
                thisElementID_txt = wfObject.item(0).text
                ' CInt turns the ID text written by populatelv back into a number, so "1234"
                ' becomes 1234; non-numeric text throws and is logged by the catch below.
                nextEAelement = eaf_Repository.GetElementByID(CInt(thisElementID_txt))
                If nextEAelement IsNot Nothing Then
                    myPanel.openNextElementFormByEAItem(New xeaElement(nextEAelement), FG_Panel.PanelType.notrequired, False)
                End If


            Catch ex As Exception
                xeaLogger.reportException("ListViewDoubleClickEvents lvelements ", ex.ToString)

            End Try

        End Sub

    End Class


End Namespace
