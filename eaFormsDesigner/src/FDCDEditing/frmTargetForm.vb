Imports eaFormslibrary
Imports eaFormslibrary.FormDefinitions

Namespace FDCDEditing
''' <summary>
''' Lists the definitions of the given store; Copy adds copies of the given controls of the current
''' definition (EFCP.eaf_FD) to the chosen one, numbered after its own controls, and closes with OK.
''' </summary>
Friend Class frmTargetForm
    Inherits Form

    Friend WithEvents lbForms As New ListBox With {.Dock = DockStyle.Fill}
    Friend WithEvents btCopy As New Button With {.Text = "Copy", .Dock = DockStyle.Bottom}
    Private ReadOnly _store As FormStore.FS_FormStore
    Private ReadOnly _controls As List(Of I_ControlProperties)

    Friend Sub New(pStore As FormStore.FS_FormStore, pControls As List(Of I_ControlProperties))
        _store = pStore
        _controls = pControls
        Text = "Copy selected controls to form definition"
        Controls.Add(lbForms)
        Controls.Add(btCopy)
        For Each FD As FormDefinition In _store.FDs
            lbForms.Items.Add(FD.Name)
        Next
    End Sub

    Private Sub btCopy_Click(sender As Object, e As EventArgs) Handles btCopy.Click
        Try
            If lbForms.SelectedIndex < 0 Then Exit Sub
            Dim target As FormDefinition = _store.FDs(lbForms.SelectedIndex)
            ' The deep copy of the current definition supplies new control objects, so the source
            ' keeps its own controls and IDs.
            Dim copy As New FormDefinition(EFCP.eaf_FD)
            For i As Integer = 0 To EFCP.eaf_FD.Controls.Count - 1
                If _controls.Contains(EFCP.eaf_FD.Controls(i)) Then
                    Dim CD As I_ControlProperties = copy.Controls(i)
                    CD.ControlID = target.Controls.Count + 1
                    CD.FormID = target.sessionID
                    target.AddControlToFD(CD)
                End If
            Next
            DialogResult = DialogResult.OK
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
End Class
End Namespace
