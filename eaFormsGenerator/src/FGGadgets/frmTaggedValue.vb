' A dialog that edits one tagged value of an element. Load shows the tag's name and value, plus
' its notes for memo values. Save writes the chosen text back by tag name through the tagged-value
' helper and returns OK, or Cancel on failure, then closes.
Imports EA
Imports PririLia

Namespace FGGadgets
Friend Class frmTaggedValue

    'control variables for the form
    Private myTV As TaggedValue
    Private myElement As Element
    Private myRepository As Repository


    Public Sub New(ByRef myLocalFormGeneratorRepository As Repository, ByRef pElement As Element, ByRef pTV As TaggedValue)

        ' This call is required by the designer.
        Try
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.

            myTV = pTV
            myElement = pElement
            myRepository = myLocalFormGeneratorRepository
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString)
        End Try
    End Sub

    Private Sub frmTaggedValue_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            tbName.Text = myTV.Name
            tbValue.Text = myTV.Value
            ' A value of "<memo>" means the text is kept in Notes, so the notes box is only filled
            ' in that case.
            If myTV.Value = "<memo>" Then
                tbNotes.Text = myTV.Notes
            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString)
        End Try
    End Sub

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click

        Me.Close()
    End Sub

    Private Sub btSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSave.Click

        Try
            Dim tvValue As String = tbValue.Text
            ' Any notes text takes priority over the value box. For example, notes "abc" with
            ' value "<memo>" saves "abc" as the value.
            If Len(tbNotes.Text) > 0 Then
                tvValue = tbNotes.Text
            End If

            ' OK is set first and is downgraded to Cancel when the setter returns False or throws.
            Me.DialogResult = DialogResult.OK
            If Not VelriNex.xeaObject.xeaElementTaggedValues.setElementTaggedValue(myRepository, myElement, myTV.Name, tvValue, True, False) Then
                xeaLogger.write("Failed to update tagged value " & myTV.Name & " for element " & myElement.Name)
                Me.DialogResult = DialogResult.Cancel
            End If
        Catch ex As Exception
            xeaLogger.reportException("frm Tagged Value Save exception", ex.ToString)
            Me.DialogResult = DialogResult.Cancel
        End Try
        Me.Close()
    End Sub
End Class
End Namespace
