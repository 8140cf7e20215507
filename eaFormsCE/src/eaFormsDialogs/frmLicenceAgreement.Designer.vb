Namespace eaFormsDialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicenceAgreement
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLicenceAgreement))
        Me.rtbLicence = New System.Windows.Forms.RichTextBox
        Me.btClose = New System.Windows.Forms.Button
        Me.llLicenceInformation = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'rtbLicence
        '
        Me.rtbLicence.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbLicence.Location = New System.Drawing.Point(12, 12)
        Me.rtbLicence.Name = "rtbLicence"
        Me.rtbLicence.ReadOnly = True
        Me.rtbLicence.Size = New System.Drawing.Size(585, 391)
        Me.rtbLicence.TabIndex = 0
        Me.rtbLicence.Text = ""
        '
        'btClose
        '
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btClose.Location = New System.Drawing.Point(522, 418)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(75, 23)
        Me.btClose.TabIndex = 1
        Me.btClose.Text = "close"
        Me.btClose.UseVisualStyleBackColor = True
        '
        'llLicenceInformation
        '
        Me.llLicenceInformation.AutoSize = True
        Me.llLicenceInformation.Location = New System.Drawing.Point(12, 423)
        Me.llLicenceInformation.Name = "llLicenceInformation"
        Me.llLicenceInformation.Size = New System.Drawing.Size(134, 13)
        Me.llLicenceInformation.TabIndex = 2
        Me.llLicenceInformation.TabStop = True
        Me.llLicenceInformation.Text = "more on eaForms licence..."
        Me.llLicenceInformation.Visible = False
        '
        'frmLicenceAgreement
        '
        Me.AcceptButton = Me.btClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btClose
        Me.ClientSize = New System.Drawing.Size(609, 461)
        Me.Controls.Add(Me.llLicenceInformation)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.rtbLicence)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(625, 500)
        Me.MinimumSize = New System.Drawing.Size(625, 500)
        Me.Name = "frmLicenceAgreement"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "eaForms Licence Agreement"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rtbLicence As System.Windows.Forms.RichTextBox
    Friend WithEvents btClose As System.Windows.Forms.Button
    Friend WithEvents llLicenceInformation As System.Windows.Forms.LinkLabel
End Class
End Namespace
