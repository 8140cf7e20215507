' Dialog for editing an EA actor element's name and notes, which also lists the use cases linked
' to the actor by connectors. The constructor fills the name box and the rich-text editor from the
' element, then builds the list. The Update button writes both fields back, saves the element and
' tells the repository that it changed. The list's columns are created once, which sets the
' initialised flag. After that, every resize or mouse-up re-sizes them, with the ID column kept at
' zero width.
Imports System.Windows.Forms
Imports eaFormslibrary
Imports PririLia.xeaLogger
Imports eaFormsGenerator.Globals
Imports VelriNex
Imports VelriNex.eafMsgBox
Imports VelriNex.util
Imports System.Runtime.InteropServices

Namespace FGGadgets
Friend Class frmEditActors

    ''' <summary>
    ''' The actor being edited. Its name and notes are read in the constructor and written back in
    ''' btUpdate_Click.
    ''' </summary>
    Private myActor As EA.Element
    ''' <summary>
    ''' Holds the last use case element looked up while the list is filled.
    ''' </summary>
    Private _Element As EA.Element = Nothing
    Private myRepository As EA.Repository = Nothing
    ''' <summary>
    ''' Set once init_lvUseCases has created the columns. sizeColumns does nothing until then,
    ''' because resize events can arrive before the columns exist.
    ''' </summary>
    Private initialised As Boolean = False

    Friend Sub New(ByRef pRepository As EA.Repository, ByRef pActorElement As EA.Element, ByRef pCD As eaFormslibrary.I_ControlProperties)
        Try
            InitializeComponent()

            RtbEditor.myCD = pCD
            myActor = pActorElement
            myRepository = pRepository
            tbName.Text = myActor.Name
            ' Notes are stored in EA's own text format and converted to RTF for the editor;
            ' btUpdate_Click converts them back the other way.
            RtbEditor.rtb.Rtf = TextConversion.convertEA2RTF(pRepository, myActor.Notes)

            ListConnectedUseCases()

        Catch ex As Exception
            reportException(ex.ToString(), "")
        End Try
    End Sub

    Private Sub init_lvUseCases()
        Try
            ' Clearing both columns and items lets the list be rebuilt from scratch each time the
            ' connected use cases are listed.
            lvUseCases.Columns.Clear()
            lvUseCases.Items.Clear()
            lvUseCases.Visible = True
            lvUseCases.View = View.Details
            lvUseCases.GridLines = True
            Dim myColumnHeader As ColumnHeader
            ' column setting stuff
            Dim w As Integer = lvUseCases.Width
            ' The list width is split into tenths. For a 400-pixel list w is 40, so the Name
            ' column gets 120 pixels.
            w = w / 10
            myColumnHeader = lvUseCases.Columns.Add("Name")
            myColumnHeader.Width = w * 3
            myColumnHeader = lvUseCases.Columns.Add("Notes")
            myColumnHeader = lvUseCases.Columns.Add("ID")
            ' Multiplying by zero gives width 0, so the ID column holds the lookup key without
            ' being shown.
            myColumnHeader.Width = w * 3 * 0
            initialised = True

            sizeColumns()

        Catch ex As Exception
            reportException("Edit Actor initialise use case list error ", ex.ToString)
        End Try

    End Sub

    Private Sub ListConnectedUseCases()
        Try

            Dim counter As Integer
            Dim i As Integer
            Dim c As EA.Connector
            Dim ci As Integer
            Dim myListItem As ListViewItem

            ci = 1

            init_lvUseCases()

            ' Refresh reloads the connector collection so that Count and GetAt reflect the model's
            ' current connectors.
            myActor.Connectors.Refresh()
            counter = myActor.Connectors.Count     ' number of connectors on this class
            For i = 0 To counter - 1
                c = myActor.Connectors.GetAt(i)

                ' The end that is not the actor is the one checked. A connector with the actor at
                ' both ends is skipped, and only ends that are valid UseCase elements are listed.
                If c.ClientID <> myActor.ElementID Then
                    ' we are the supplier end of the connector
                    ' the client is the other type
                    If xeaObject.xeaElement.isValidElementAndTypeinModel(myRepository, c.ClientID, "UseCase") Then
                        _Element = myRepository.GetElementByID(c.ClientID)
                        myListItem = lvUseCases.Items.Add(_Element.Name)
                        myListItem.SubItems.Add(_Element.Notes)
                        ' The ID goes into the hidden third column, which the double-click handler
                        ' reads back.
                        myListItem.SubItems.Add(_Element.ElementID)
                    End If
                Else
                    If c.SupplierID <> myActor.ElementID Then
                        If xeaObject.xeaElement.isValidElementAndTypeinModel(myRepository, c.SupplierID, "UseCase") Then
                            ' we are the client and the supplier is the other type
                            _Element = myRepository.GetElementByID(c.SupplierID)
                            myListItem = lvUseCases.Items.Add(_Element.Name)
                            myListItem.SubItems.Add(_Element.Notes)
                            myListItem.SubItems.Add(_Element.ElementID)
                        End If
                    End If
                End If

                ci = ci + 1
            Next

        Catch ex As Exception
            reportException("List Actor connected Use Cases ", ex.ToString)
        End Try
    End Sub

    Private Sub btUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUpdate.Click
        Try
            myActor.Name = tbName.Text
            myActor.Notes = TextConversion.convertRTF2EA(myRepository, RtbEditor.rtb.Rtf)

            ' A failed Update is turned into an exception, so the catch logs the text from
            ' GetLastError and the dialog result becomes Cancel.
            If Not myActor.Update() Then
                Throw New Exception(myActor.GetLastError())
            End If

            ' now notify windows and start this form
            myRepository.AdviseElementChange(myActor.ElementID)

            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            reportException("Edit Actor Update error ", ex.ToString)
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End Try
        ' The form closes whether or not the save succeeded; the caller tells the two cases apart
        ' by DialogResult.
        Me.Close()
    End Sub

    Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClose.Click
        Me.Close()
    End Sub

    Private Sub lvUseCases_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvUseCases.DoubleClick
        Dim myID As String
        Dim myElement As EA.Element

        ' Reads the hidden ID subitem of the first selected row.
        myID = sender.Items(sender.selectedindices.item(0)).subitems.item(2).text

        ' The ID is looked up only if it still names a UseCase in the model; otherwise the user is
        ' told it is not valid.
        If xeaObject.xeaElement.isValidElementAndTypeinModel(myRepository, myID, "UseCase") Then
            myElement = myRepository.GetElementByID(myID)
        Else
            say("Not a valid Use Case in this model", vbOKOnly, vbExclamation, "Not valid", 0)
        End If

    End Sub

    Private Sub lvUseCases_MouseUp(sender As Object, e As MouseEventArgs) Handles _
    lvUseCases.MouseUp
        ' Runs after a mouse release on the list, such as the end of a column-divider drag, so the
        ' Notes column refills the remaining width.
        sizeColumns()
    End Sub

    Private Sub lvUseCases_Resize(sender As Object, e As EventArgs) Handles _
    lvUseCases.Resize
        sizeColumns()
    End Sub

    Private Sub sizeColumns()
        Try
            If Not initialised Then
                Exit Sub
            End If
            Dim numColumns As Integer = lvUseCases.Columns.Count
            Dim fw As Integer = lvUseCases.Columns.Item(0).Width

            ' The ID column is forced back to zero width each time, even if the user dragged it
            ' open.
            lvUseCases.Columns.Item(2).Width = 0
            ' Notes takes whatever width the Name column leaves. With a 400-pixel list and Name at
            ' 120, Notes becomes 280.
            lvUseCases.Columns.Item(1).Width = lvUseCases.Width - fw
        Catch ex As Exception
            reportException(ex.ToString(), "")
        End Try
    End Sub

End Class
End Namespace
