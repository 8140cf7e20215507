' Dialog where Save closes with DialogResult OK and Cancel just closes, so the caller can tell the
' two apart from the result.
Imports System.Windows.Forms
Imports System

Namespace FMSupport
Friend Class frmScript

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


    Private Sub btCancel_Click(sender As Object, e As EventArgs) Handles btCancel.Click
        Me.Close()
    End Sub

    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
End Namespace
