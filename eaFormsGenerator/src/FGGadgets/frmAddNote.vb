' Turns the rich text typed in eRTBNote into an EA Note element when OK is pressed. Which
' constructor was used decides the path: myElement leads to the diagram path and myPackage to the
' package path. On the diagram path the element must appear on the repository's current diagram.
' The note becomes the element's child, is joined to it by a NoteLink connector, and is drawn
' beside the element using the stored offsets and size. On the package path the note is only added
' to the package.
Namespace FGGadgets

''' <summary>
''' Dialog that adds a rich-text note element linked to the given element and places it on the
''' current diagram, or adds it to the given package.
''' </summary>
Friend Class frmAddNote

    Dim myElement As EA.Element = Nothing
    Dim myPackage As EA.Package = Nothing
    Dim myRepository As EA.Repository = Nothing
    ''' <summary>
    ''' xinc and yinc offset the note from the element's right and top edges, and frmWidth and
    ''' frmHeight give its size on the diagram.
    ''' </summary>
    Dim xinc As Integer = 10
    Dim yinc As Integer = 10
    Dim frmWidth As Integer = 200
    Dim frmHeight As Integer = 100
    ''' <summary>
    ''' If InitializeComponent throws, the error is only logged and the assignments below are
    ''' skipped, so the fields keep their defaults and myElement stays Nothing.
    ''' </summary>
    Public Sub New(ByVal pRepository As EA.Repository, ByVal pElement As EA.Element, ByVal pXinc As Integer, ByVal pYinc As Integer, ByVal pWidth As Integer, ByVal pHeight As Integer)
        ' This call is required by the Windows Form Designer.
        Try
            InitializeComponent()
            myRepository = pRepository
            myElement = pElement
            xinc = pXinc
            frmWidth = pWidth
            frmHeight = pHeight
            yinc = pYinc
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    ''' <summary>
    ''' Only myPackage is stored here, so btOK_Click later takes the package path, and myElement
    ''' stays Nothing.
    ''' </summary>
    Public Sub New(ByVal pRepository As EA.Repository, ByVal pPackage As EA.Package, ByVal pXinc As Integer, ByVal pYinc As Integer, ByVal pWidth As Integer, ByVal pHeight As Integer, ByVal pLastElement As EA.Element, ByVal pLastDiagram As EA.Diagram, ByVal pLastDiagramObject As EA.DiagramObject)
        Try
            InitializeComponent()
            myRepository = pRepository
            myPackage = pPackage
            xinc = pXinc
            yinc = pYinc
            frmWidth = pWidth
            frmHeight = pHeight
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        Try
            Dim myDo As EA.DiagramObject = Nothing
            ' With neither target set, there is nothing to attach the note to, so the dialog is
            ' cancelled.
            If myElement Is Nothing And myPackage Is Nothing Then
                PririLia.xeaLogger.write("Unable to add to non-exisitant element/package")
                Me.Close()
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Exit Sub
            End If
            If Not myElement Is Nothing Then
                ' The element is saved before children and connectors are added to it, and a
                ' failed save ends the dialog with Abort.
                If Not myElement.Update Then
                    PririLia.xeaLogger.reportApplicationError("Unable to update my element")
                    Me.DialogResult = Windows.Forms.DialogResult.Abort
                    Me.Close()
                    Exit Sub
                End If
                If Not (myElement Is Nothing) Then
                    Dim Found As Boolean = False
                    ' The first diagram object whose ElementID matches becomes the anchor for
                    ' placing the note, and a null current diagram counts as not found.
                    Dim myDiagram As EA.Diagram = myRepository.GetCurrentDiagram
                    If Not (myDiagram Is Nothing) Then
                        For Each diagObj As EA.DiagramObject In myDiagram.DiagramObjects
                            If diagObj.ElementID = myElement.ElementID Then
                                myDo = diagObj
                                Found = True
                                Exit For
                            End If
                        Next
                    End If
                    '' ugh. want to add another object that links to this element 
                    '' easiest to do; add element (note), add connector (note to element), add diagram-object(note-element)
                    If Found = True Then
                        Dim notename As String = "Note for " & myElement.Name
                        Dim newEl As EA.Element = myElement.Elements.AddNew(notename, "Note")
                        ' GetFieldFromFormat converts the RTF text into the format EA stores in
                        ' Notes. The Update after it saves the note, which is what gives it the
                        ' ElementID used by the connector and the diagram object.
                        newEl.Notes = myRepository.GetFieldFromFormat("RTF", eRTBNote.myRTF)
                        newEl.Update()
                        myElement.Elements.Refresh()
                        ' The connector is added through the element's collection, and its
                        ' SupplierID points at the note.
                        Dim newCn As EA.Connector = myElement.Connectors.AddNew("notelink", "NoteLink")
                        newCn.SupplierID = newEl.ElementID
                        newCn.Update()
                        myElement.Connectors.Refresh()
                        newEl.Connectors.Refresh()

                        ' EA's vertical coordinates fall as you go down the diagram. For example,
                        ' right=300, top=-50, increments of 10, width 200 and height 100 give left
                        ' 310, right 510, top -60 and bottom -160. These values replace the ones
                        ' in the position string p.
                        Dim l As Integer = myDo.right
                        Dim t As Integer = myDo.top
                        Dim p As String = "l=200;r=300;t=-20;b=-40"
                        Dim newDo As EA.DiagramObject = CType(myDiagram.DiagramObjects.AddNew(p, ""), EA.DiagramObject)
                        newDo.ElementID = newEl.ElementID
                        newDo.left = l + xinc
                        newDo.right = l + xinc + frmWidth
                        newDo.top = t - yinc
                        newDo.bottom = t - yinc - frmHeight
                        newDo.Sequence = 1
                        Dim OK As Boolean = newDo.Update
                        ' A failed save is only logged, and the dialog still returns OK.
                        If Not OK Then PririLia.xeaLogger.write("Issue with adding note object to diagram - Error:" & newDo.GetLastError)
                        ' The diagram is reloaded so the open view shows the new object.
                        myRepository.ReloadDiagram(myDiagram.DiagramID)
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                        Me.Close()
                        Exit Sub
                    Else
                        ' The code then falls through to the package check, where myPackage is
                        ' Nothing on this path, and ends at Cancel below.
                        PririLia.xeaLogger.write("Unable to add a note to element " & myElement.Name)
                    End If
                Else
                    Me.Close()
                    PririLia.xeaLogger.write("Unable to add note")
                    Exit Sub
                End If
            End If
            If Not myPackage Is Nothing Then
                ' The package constructor keeps no diagram object to place the note beside, so the
                ' note only goes into the package.
                Dim newEl As EA.Element = myPackage.Elements.AddNew("Note for " & myPackage.Name, "Note")
                newEl.Notes = myRepository.GetFieldFromFormat("RTF", eRTBNote.myRTF)
                newEl.Update()
                myPackage.Elements.Refresh()
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
                Exit Sub
            End If
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString)
        End Try
        ' This line is reached after an exception or when the element was not on the current
        ' diagram.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString)
            ' If Close throws, the code jumps to e1 so that the result is still Cancel.
            GoTo e1
        End Try
        Exit Sub
e1:     Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

End Class
End Namespace
