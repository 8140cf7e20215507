Namespace FGGadgets
Friend Class frmSetDateFormat

    Friend Sub New(ByVal pFormat As String)
        MyBase.New()
        ' Failures are logged, not rethrown, so the dialog still opens.
        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()
            'Add any initialization after the InitializeComponent() call
            If pFormat <> "" Then
                Me.tbDateFormat.Text = pFormat
            Else
                Me.tbDateFormat.Text = "yyyy-MM-dd"
            End If
        Catch exc As Exception
            PririLia.xeaLogger.reportException(exc.ToString, "")
        End Try
    End Sub

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        Me.Close()
    End Sub

End Class
End Namespace
