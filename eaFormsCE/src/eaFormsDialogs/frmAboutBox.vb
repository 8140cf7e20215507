' Shows an About dialog whose load handler fills the title and labels from the application's
' assembly info, while its buttons close the form or open a system check form modally. Exceptions
' in both handlers go to xeaLogger.reportException instead of being raised.
Imports PririLia

Namespace eaFormsDialogs
Friend NotInheritable Class frmAboutBox

    Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClose.Click
        Me.Close()

    End Sub

    Private Sub frmAboutBox_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Set the title of the form.
        Try
            Dim ApplicationTitle As String
            ' An empty assembly title falls back to the assembly name without its extension.
            If My.Application.Info.Title <> "" Then
                ApplicationTitle = My.Application.Info.Title
            Else
                ApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
            End If
            Me.Text = String.Format("About {0}", ApplicationTitle)
            ' Initialize all of the text displayed on the About Box.
            Me.lblVersion.Text = "eaForms Community Edition " & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString & "." & My.Application.Info.Version.Build.ToString & "." & My.Application.Info.Version.Revision.ToString
            Me.lblCopyright.Text = My.Application.Info.Copyright
            Me.lblCompanyname.Text = My.Application.Info.CompanyName
            Me.rtbDescription.Text = "eaForms community edition"

        Catch ex As Exception
            ' Labels set before a failure keep their values, and the dialog still opens.
            xeaLogger.reportException("frmAboutBox - exception", ex.ToString)
        End Try
        
    End Sub

    Private Sub btSystemCheck_Click(sender As Object, e As EventArgs) Handles btSystemCheck.Click
        ' open a system check form
        Try
            ' Using disposes the form after ShowDialog returns, because closing a modally shown
            ' form only hides it.
            Using scf As New eaFormsCE.Systemcheck.frmSystemCheck
                scf.ShowDialog()
            End Using
        Catch ex As Exception
            xeaLogger.reportException("", ex.ToString)
        End Try

    End Sub
End Class
End Namespace
