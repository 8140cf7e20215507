Namespace eaFormsDialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigurePrograms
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigurePrograms))
        Me.btCancelConfigurePrograms = New System.Windows.Forms.Button
        Me.btSaveConfigurePrograms = New System.Windows.Forms.Button
        Me.llConfigurePrograms = New System.Windows.Forms.LinkLabel
        Me.lvConfiguredPrograms = New System.Windows.Forms.ListView
        Me.SuspendLayout()
        '
        'btCancelConfigurePrograms
        '
        Me.btCancelConfigurePrograms.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btCancelConfigurePrograms.Location = New System.Drawing.Point(353, 408)
        Me.btCancelConfigurePrograms.Name = "btCancelConfigurePrograms"
        Me.btCancelConfigurePrograms.Size = New System.Drawing.Size(75, 23)
        Me.btCancelConfigurePrograms.TabIndex = 0
        Me.btCancelConfigurePrograms.Text = "Cancel"
        Me.btCancelConfigurePrograms.UseVisualStyleBackColor = True
        '
        'btSaveConfigurePrograms
        '
        Me.btSaveConfigurePrograms.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btSaveConfigurePrograms.Location = New System.Drawing.Point(434, 408)
        Me.btSaveConfigurePrograms.Name = "btSaveConfigurePrograms"
        Me.btSaveConfigurePrograms.Size = New System.Drawing.Size(75, 23)
        Me.btSaveConfigurePrograms.TabIndex = 1
        Me.btSaveConfigurePrograms.Text = "Save"
        Me.btSaveConfigurePrograms.UseVisualStyleBackColor = True
        '
        'llConfigurePrograms
        '
        Me.llConfigurePrograms.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.llConfigurePrograms.AutoSize = True
        Me.llConfigurePrograms.Location = New System.Drawing.Point(12, 413)
        Me.llConfigurePrograms.Name = "llConfigurePrograms"
        Me.llConfigurePrograms.Size = New System.Drawing.Size(212, 13)
        Me.llConfigurePrograms.TabIndex = 2
        Me.llConfigurePrograms.TabStop = True
        Me.llConfigurePrograms.Text = "more information on configuring programs ..."
        '
        'lvConfiguredPrograms
        '
        Me.lvConfiguredPrograms.FullRowSelect = True
        Me.lvConfiguredPrograms.Location = New System.Drawing.Point(30, 13)
        Me.lvConfiguredPrograms.MultiSelect = False
        Me.lvConfiguredPrograms.Name = "lvConfiguredPrograms"
        Me.lvConfiguredPrograms.Size = New System.Drawing.Size(479, 389)
        Me.lvConfiguredPrograms.TabIndex = 3
        Me.lvConfiguredPrograms.UseCompatibleStateImageBehavior = False
        '
        'frmConfigurePrograms
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(521, 457)
        Me.Controls.Add(Me.lvConfiguredPrograms)
        Me.Controls.Add(Me.llConfigurePrograms)
        Me.Controls.Add(Me.btSaveConfigurePrograms)
        Me.Controls.Add(Me.btCancelConfigurePrograms)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmConfigurePrograms"
        Me.Text = "Configure programs"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btCancelConfigurePrograms As System.Windows.Forms.Button
    Friend WithEvents btSaveConfigurePrograms As System.Windows.Forms.Button
    Friend WithEvents llConfigurePrograms As System.Windows.Forms.LinkLabel
    Friend WithEvents lvConfiguredPrograms As System.Windows.Forms.ListView
End Class
End Namespace
