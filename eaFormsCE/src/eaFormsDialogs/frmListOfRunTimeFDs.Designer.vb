Namespace eaFormsDialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmListOfRunTimeFDs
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmListOfRunTimeFDs))
        Me.lvFDs = New System.Windows.Forms.ListView()
        Me.btClose = New System.Windows.Forms.Button()
        Me.btLoadUserRTFDFilename = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tbUserRTFilename = New System.Windows.Forms.TextBox()
        Me.btSetRTFDFilename = New System.Windows.Forms.Button()
        Me.lbDefaultRTFDFilename = New System.Windows.Forms.Label()
        Me.lbFormDesignerMode = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lvFDs
        '
        Me.lvFDs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvFDs.Location = New System.Drawing.Point(17, 15)
        Me.lvFDs.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lvFDs.Name = "lvFDs"
        Me.lvFDs.Size = New System.Drawing.Size(847, 315)
        Me.lvFDs.TabIndex = 0
        Me.lvFDs.UseCompatibleStateImageBehavior = False
        '
        'btClose
        '
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btClose.Location = New System.Drawing.Point(763, 370)
        Me.btClose.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(100, 28)
        Me.btClose.TabIndex = 1
        Me.btClose.Text = "Close"
        Me.btClose.UseVisualStyleBackColor = True
        '
        'btLoadUserRTFDFilename
        '
        Me.btLoadUserRTFDFilename.Location = New System.Drawing.Point(17, 378)
        Me.btLoadUserRTFDFilename.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btLoadUserRTFDFilename.Name = "btLoadUserRTFDFilename"
        Me.btLoadUserRTFDFilename.Size = New System.Drawing.Size(236, 28)
        Me.btLoadUserRTFDFilename.TabIndex = 2
        Me.btLoadUserRTFDFilename.Text = "Re-Load Form Definitions"
        Me.btLoadUserRTFDFilename.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'tbUserRTFilename
        '
        Me.tbUserRTFilename.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbUserRTFilename.Location = New System.Drawing.Point(261, 342)
        Me.tbUserRTFilename.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbUserRTFilename.Name = "tbUserRTFilename"
        Me.tbUserRTFilename.Size = New System.Drawing.Size(600, 22)
        Me.tbUserRTFilename.TabIndex = 4
        '
        'btSetRTFDFilename
        '
        Me.btSetRTFDFilename.Location = New System.Drawing.Point(16, 342)
        Me.btSetRTFDFilename.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btSetRTFDFilename.Name = "btSetRTFDFilename"
        Me.btSetRTFDFilename.Size = New System.Drawing.Size(237, 28)
        Me.btSetRTFDFilename.TabIndex = 5
        Me.btSetRTFDFilename.Text = "Set RT Form Definition Filename"
        Me.btSetRTFDFilename.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btSetRTFDFilename.UseVisualStyleBackColor = True
        '
        'lbDefaultRTFDFilename
        '
        Me.lbDefaultRTFDFilename.AutoSize = True
        Me.lbDefaultRTFDFilename.ForeColor = System.Drawing.Color.Red
        Me.lbDefaultRTFDFilename.Location = New System.Drawing.Point(261, 387)
        Me.lbDefaultRTFDFilename.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbDefaultRTFDFilename.Name = "lbDefaultRTFDFilename"
        Me.lbDefaultRTFDFilename.Size = New System.Drawing.Size(278, 17)
        Me.lbDefaultRTFDFilename.TabIndex = 46
        Me.lbDefaultRTFDFilename.Text = "Default Filename has been set by eaForms"
        Me.lbDefaultRTFDFilename.Visible = False
        '
        'lbFormDesignerMode
        '
        Me.lbFormDesignerMode.AutoSize = True
        Me.lbFormDesignerMode.ForeColor = System.Drawing.Color.Red
        Me.lbFormDesignerMode.Location = New System.Drawing.Point(196, 370)
        Me.lbFormDesignerMode.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbFormDesignerMode.Name = "lbFormDesignerMode"
        Me.lbFormDesignerMode.Size = New System.Drawing.Size(477, 17)
        Me.lbFormDesignerMode.TabIndex = 47
        Me.lbFormDesignerMode.Text = "To load form definitions go to the Manage eaForms - design library window"
        Me.lbFormDesignerMode.Visible = False
        '
        'frmListOfRunTimeFDs
        '
        Me.AcceptButton = Me.btLoadUserRTFDFilename
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btClose
        Me.ClientSize = New System.Drawing.Size(885, 421)
        Me.Controls.Add(Me.lbFormDesignerMode)
        Me.Controls.Add(Me.lbDefaultRTFDFilename)
        Me.Controls.Add(Me.btSetRTFDFilename)
        Me.Controls.Add(Me.tbUserRTFilename)
        Me.Controls.Add(Me.lvFDs)
        Me.Controls.Add(Me.btLoadUserRTFDFilename)
        Me.Controls.Add(Me.btClose)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "frmListOfRunTimeFDs"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "eaForms - Active Run Time Form Definitions"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvFDs As System.Windows.Forms.ListView
    Friend WithEvents btClose As System.Windows.Forms.Button
    Friend WithEvents btLoadUserRTFDFilename As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tbUserRTFilename As System.Windows.Forms.TextBox
    Friend WithEvents btSetRTFDFilename As System.Windows.Forms.Button
    Friend WithEvents lbDefaultRTFDFilename As System.Windows.Forms.Label
    Friend WithEvents lbFormDesignerMode As System.Windows.Forms.Label
End Class
End Namespace
