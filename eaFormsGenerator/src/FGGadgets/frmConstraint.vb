' A dialog that adds a new constraint to an element or edits an existing one. The constructor
' keeps the element, the constraint (Nothing when adding) and the shared repository, and fills the
' editor. The update button then creates or rewrites the constraint, sets DialogResult and closes
' the form.
Imports EA
Imports PririLia

Namespace FGGadgets
Friend Class frmConstraint

    'control variables for the form
    Private formType As String = ""
    Private myElement As EA.Element = Nothing
    Private myRepository As EA.Repository = Nothing
    Private myConstraint As EA.Constraint = Nothing

    Friend Sub New(ByVal pType As String, ByRef pelement As EA.Element, ByVal pConstraint As EA.Constraint)

        ' This call is required by the designer.
        Try
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
            formType = pType
            tbType.Text = pType
            myElement = pelement
            myConstraint = pConstraint
            ' The repository comes from the shared library object rather than a parameter, and is
            ' used later to convert the notes back.
            myRepository = eaFormslibrary.EFCP.eaf_Repository

            ' Notes are converted from the repository's format to RTF for the editor; saving
            ' converts back. Without a constraint (adding one) the editor starts empty.
            If myConstraint IsNot Nothing Then RtbEditor.rtb.Rtf = VelriNex.util.TextConversion.convertEA2RTF(eaFormslibrary.EFCP.eaf_Repository, myConstraint.Notes)
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString)
        End Try
    End Sub


    Private Sub lbUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUpdate.Click
        Try
            ' The branch depends on the button's caption. Save creates a constraint, while Update
            ' edits myConstraint, which must then be non-null. Any other caption changes nothing
            ' and only closes the form.
            If sender.text = "Save" Then
                ' AddNew alone does not persist the constraint. Update writes it, and Refresh
                ' reloads the element's collection so that it includes the new entry.
                Dim eaConstraint As EA.Constraint = myElement.Constraints.AddNew(tbName.Text, formType)
                eaConstraint.Notes = VelriNex.util.TextConversion.convertRTF2EA(myRepository, RtbEditor.rtb.Rtf)
                eaConstraint.Status = "Proposed"
                eaConstraint.Update()
                myElement.Constraints.Refresh()
                Me.DialogResult = DialogResult.OK
            ElseIf sender.text = "Update" Then
                myConstraint.Name = tbName.Text
                myConstraint.Notes = VelriNex.util.TextConversion.convertRTF2EA(myRepository, RtbEditor.rtb.Rtf)
                myConstraint.Update()
                myElement.Constraints.Refresh()
                Me.DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            ' Any failure reports Cancel so the caller does not treat the edit as saved.
            xeaLogger.reportException("Add Constraint Update error ", ex.ToString)
            Me.DialogResult = DialogResult.Cancel
        End Try
        Me.Close()
    End Sub

    Private Sub lbClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbClose.Click
        Me.Close()
    End Sub

End Class
End Namespace
