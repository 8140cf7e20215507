' Edits one EA element: the constructor stores the repository and element, titles the window with
' the element's type and name, and fills the name, notes and stereotype controls. Saving writes
' these three values back, calls Update, tells the repository the element changed and closes the
' form; Cancel closes without writing.
Imports VelriNex.xeaObject.xeaElement
Imports VelriNex.xeaObject
Imports PririLia.xeaLogger
Imports EA
Imports System.Windows.Forms.DialogResult

Public Class frmGenericElement

    Private myElement As Element = Nothing
    Private myRepository As Repository = Nothing

    Public Sub New(ByRef pRepository As EA.Repository, _
                   ByRef pElement As EA.Element)

        Try
            ' This call is required by the designer.
            InitializeComponent()
            ' Both fields must be set before PopulateForm, which reads them.
            myRepository = pRepository
            myElement = pElement
            Me.Text = "EA Element type: " & pElement.Type.ToString & ", Name: " & pElement.Name
            Try
                PopulateForm()
            Catch ex As Exception
                reportException("New frmAttribute exception1", ex.ToString)
            End Try
        Catch ex As Exception
            reportException("New frmGenericElement exception2", ex.ToString)
        End Try

    End Sub

    Private Sub PopulateForm()
        Try
            Me.tbElementName.ReadOnly = False
            Me.tbElementName.Text = Me.myElement.Name
            ' Notes are shown as RTF here and converted back with convertRTF2EA on save, so the
            ' two conversions must stay paired.
            Me.rtbNotes.rtb.Rtf = VelriNex.util.TextConversion.convertEA2RTF(Me.myRepository, Me.myElement.Notes)
            Me.cbStereotype.Items.Clear()
            ' The offered stereotypes depend on the element's type, so the element's current
            ' stereotype is selected only if it appears in this list.
            Dim myList As ArrayList = getListOfElementStereotypes(Me.myRepository, Me.myElement.Type)
            For Each st As String In myList
                Me.cbStereotype.Items.Add(st)
            Next
            Me.cbStereotype.SelectedItem = Me.myElement.Stereotype
        Catch ex As Exception
            reportException("Create new frmAttribute exception ", ex.ToString)
        End Try
    End Sub


    Private Sub btCancel_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles btCancel.Click
        Me.Close()
    End Sub
    Private Sub btElementSave_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles btElementSave.Click
        Try
            myElement.Name = Me.tbElementName.Text
            myElement.Notes = VelriNex.util.TextConversion.convertRTF2EA(myRepository, Me.rtbNotes.rtb.Rtf)
            myElement.Stereotype = Me.cbStereotype.SelectedItem
            ' Update persists the assigned properties; AdviseElementChange then lets EA refresh
            ' its views of this element.
            myElement.Update()
            myRepository.AdviseElementChange(Me.myElement.ElementID)
            Me.Close()
        Catch ex As Exception
            ' On a failure Close is skipped, so the form stays open with the user's edits.
            reportException(ex.ToString, "")
        End Try
    End Sub

End Class
