' Shows the licence agreement, loaded as RTF from the resources, in a dialog without maximize or
' minimize, and offers a link to help.
Imports eaFormslibrary
Imports System.Windows.Forms

Namespace eaFormsDialogs
Friend Class frmLicenceAgreement

    Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClose.Click
        Me.Close()
    End Sub
    Private Sub frmLicenceAgreement_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.rtbLicence.Rtf = My.Resources.eaFormsCommunityEditionLicenceAgreement
    End Sub

    Private Sub llLicenceInformation_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llLicenceInformation.LinkClicked
        Try
            ' Help opens only when the installed path is non-empty; any exception from the help
            ' call is swallowed without logging.
            If support.HelpHelper.geteaFormsInstalledPath <> "" Then
                support.HelpHelper.helpFor(Me, "eaFormsHelp.chm", 1668)
            End If
        Catch oEx As Exception
        End Try
    End Sub
End Class
End Namespace
