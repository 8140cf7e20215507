<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xeaLogger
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xeaLogger))
        Me.LBTrace = New System.Windows.Forms.ListBox
        Me.RBCritical = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RBException = New System.Windows.Forms.RadioButton
        Me.RBApplication = New System.Windows.Forms.RadioButton
        Me.RBAll = New System.Windows.Forms.RadioButton
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.tbLogFilename = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.BTClear = New System.Windows.Forms.Button
        Me.BTCancelTracing = New System.Windows.Forms.Button
        Me.btMoreDetails = New System.Windows.Forms.Button
        Me.btMarker = New System.Windows.Forms.Button
        Me.BTCopyToClipboard = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LBTrace
        '
        Me.LBTrace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LBTrace.FormattingEnabled = True
        Me.LBTrace.Location = New System.Drawing.Point(0, 0)
        Me.LBTrace.Name = "LBTrace"
        Me.LBTrace.Size = New System.Drawing.Size(704, 257)
        Me.LBTrace.TabIndex = 0
        '
        'RBCritical
        '
        Me.RBCritical.AutoSize = True
        Me.RBCritical.Location = New System.Drawing.Point(16, 55)
        Me.RBCritical.Name = "RBCritical"
        Me.RBCritical.Size = New System.Drawing.Size(78, 17)
        Me.RBCritical.TabIndex = 1
        Me.RBCritical.TabStop = True
        Me.RBCritical.Text = "Critical only"
        Me.RBCritical.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.RBException)
        Me.GroupBox1.Controls.Add(Me.RBApplication)
        Me.GroupBox1.Controls.Add(Me.RBAll)
        Me.GroupBox1.Controls.Add(Me.RBCritical)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(97, 94)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Trace level"
        '
        'RBException
        '
        Me.RBException.AutoSize = True
        Me.RBException.Location = New System.Drawing.Point(16, 76)
        Me.RBException.Name = "RBException"
        Me.RBException.Size = New System.Drawing.Size(77, 17)
        Me.RBException.TabIndex = 3
        Me.RBException.TabStop = True
        Me.RBException.Text = "Exceptions"
        Me.RBException.UseVisualStyleBackColor = True
        '
        'RBApplication
        '
        Me.RBApplication.AutoSize = True
        Me.RBApplication.Location = New System.Drawing.Point(16, 34)
        Me.RBApplication.Name = "RBApplication"
        Me.RBApplication.Size = New System.Drawing.Size(77, 17)
        Me.RBApplication.TabIndex = 2
        Me.RBApplication.TabStop = True
        Me.RBApplication.Text = "Application"
        Me.RBApplication.UseVisualStyleBackColor = True
        '
        'RBAll
        '
        Me.RBAll.AutoSize = True
        Me.RBAll.Location = New System.Drawing.Point(16, 13)
        Me.RBAll.Name = "RBAll"
        Me.RBAll.Size = New System.Drawing.Size(77, 17)
        Me.RBAll.TabIndex = 2
        Me.RBAll.TabStop = True
        Me.RBAll.Text = "Information"
        Me.RBAll.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.LBTrace)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.tbLogFilename)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BTClear)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BTCancelTracing)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btMoreDetails)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btMarker)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BTCopyToClipboard)
        Me.SplitContainer1.Panel2MinSize = 100
        Me.SplitContainer1.Size = New System.Drawing.Size(704, 361)
        Me.SplitContainer1.SplitterDistance = 257
        Me.SplitContainer1.TabIndex = 10
        '
        'tbLogFilename
        '
        Me.tbLogFilename.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tbLogFilename.Location = New System.Drawing.Point(184, 27)
        Me.tbLogFilename.Name = "tbLogFilename"
        Me.tbLogFilename.Size = New System.Drawing.Size(504, 20)
        Me.tbLogFilename.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(106, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Log filename"
        '
        'BTClear
        '
        Me.BTClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BTClear.Location = New System.Drawing.Point(276, 62)
        Me.BTClear.Name = "BTClear"
        Me.BTClear.Size = New System.Drawing.Size(80, 28)
        Me.BTClear.TabIndex = 3
        Me.BTClear.Text = "Clear text"
        Me.BTClear.UseVisualStyleBackColor = True
        '
        'BTCancelTracing
        '
        Me.BTCancelTracing.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BTCancelTracing.Location = New System.Drawing.Point(184, 62)
        Me.BTCancelTracing.Name = "BTCancelTracing"
        Me.BTCancelTracing.Size = New System.Drawing.Size(85, 28)
        Me.BTCancelTracing.TabIndex = 5
        Me.BTCancelTracing.Text = "Cancel tracing"
        Me.BTCancelTracing.UseVisualStyleBackColor = True
        '
        'btMoreDetails
        '
        Me.btMoreDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btMoreDetails.Enabled = False
        Me.btMoreDetails.Location = New System.Drawing.Point(450, 62)
        Me.btMoreDetails.Name = "btMoreDetails"
        Me.btMoreDetails.Size = New System.Drawing.Size(88, 28)
        Me.btMoreDetails.TabIndex = 8
        Me.btMoreDetails.Text = "More details...."
        Me.btMoreDetails.UseVisualStyleBackColor = True
        '
        'btMarker
        '
        Me.btMarker.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btMarker.Location = New System.Drawing.Point(363, 62)
        Me.btMarker.Name = "btMarker"
        Me.btMarker.Size = New System.Drawing.Size(80, 28)
        Me.btMarker.TabIndex = 9
        Me.btMarker.Text = "Add Marker"
        Me.btMarker.UseVisualStyleBackColor = True
        '
        'BTCopyToClipboard
        '
        Me.BTCopyToClipboard.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BTCopyToClipboard.Location = New System.Drawing.Point(545, 62)
        Me.BTCopyToClipboard.Name = "BTCopyToClipboard"
        Me.BTCopyToClipboard.Size = New System.Drawing.Size(142, 28)
        Me.BTCopyToClipboard.TabIndex = 7
        Me.BTCopyToClipboard.Text = "Copy text to Clipboard"
        Me.BTCopyToClipboard.UseVisualStyleBackColor = True
        '
        'xeaLogger
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(704, 361)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(720, 400)
        Me.Name = "xeaLogger"
        Me.Text = "DorviBex Logger"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LBTrace As System.Windows.Forms.ListBox
    Friend WithEvents RBCritical As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RBAll As System.Windows.Forms.RadioButton
    Friend WithEvents RBApplication As System.Windows.Forms.RadioButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tbLogFilename As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BTClear As System.Windows.Forms.Button
    Friend WithEvents BTCancelTracing As System.Windows.Forms.Button
    Friend WithEvents btMoreDetails As System.Windows.Forms.Button
    Friend WithEvents btMarker As System.Windows.Forms.Button
    Friend WithEvents BTCopyToClipboard As System.Windows.Forms.Button
    Friend WithEvents RBException As System.Windows.Forms.RadioButton
End Class
