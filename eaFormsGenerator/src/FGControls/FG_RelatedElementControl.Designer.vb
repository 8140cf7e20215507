Namespace FGControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FG_RelatedElementControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.clbRelatedElements = New System.Windows.Forms.CheckedListBox()
        Me.btLocation = New System.Windows.Forms.Button()
        Me.lbREC = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'clbRelatedElements
        '
        Me.clbRelatedElements.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.clbRelatedElements.CheckOnClick = True
        Me.clbRelatedElements.Dock = System.Windows.Forms.DockStyle.Fill
        Me.clbRelatedElements.FormattingEnabled = True
        Me.clbRelatedElements.IntegralHeight = False
        Me.clbRelatedElements.Location = New System.Drawing.Point(0, 0)
        Me.clbRelatedElements.Margin = New System.Windows.Forms.Padding(0)
        Me.clbRelatedElements.MinimumSize = New System.Drawing.Size(100, 60)
        Me.clbRelatedElements.Name = "clbRelatedElements"
        Me.clbRelatedElements.Size = New System.Drawing.Size(100, 63)
        Me.clbRelatedElements.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.clbRelatedElements, "Check elements to which connection required")
        '
        'btLocation
        '
        Me.btLocation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btLocation.Location = New System.Drawing.Point(70, 3)
        Me.btLocation.Margin = New System.Windows.Forms.Padding(0)
        Me.btLocation.Name = "btLocation"
        Me.btLocation.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.btLocation.Size = New System.Drawing.Size(26, 23)
        Me.btLocation.TabIndex = 8
        Me.btLocation.Text = "..."
        Me.ToolTip1.SetToolTip(Me.btLocation, "Select package containing target elements")
        Me.btLocation.UseVisualStyleBackColor = True
        '
        'lbREC
        '
        Me.lbREC.AutoSize = True
        Me.lbREC.Location = New System.Drawing.Point(3, 8)
        Me.lbREC.Name = "lbREC"
        Me.lbREC.Size = New System.Drawing.Size(148, 13)
        Me.lbREC.TabIndex = 7
        Me.lbREC.Text = "select target elements from list"
        Me.ToolTip1.SetToolTip(Me.lbREC, "Lable tooltip")
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.btLocation)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lbREC)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.clbRelatedElements)
        Me.SplitContainer1.Panel2MinSize = 60
        Me.SplitContainer1.Size = New System.Drawing.Size(96, 95)
        Me.SplitContainer1.SplitterDistance = 31
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 9
        '
        'FG_RelatedElementControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Controls.Add(Me.SplitContainer1)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.MinimumSize = New System.Drawing.Size(100, 60)
        MyBase.Name = "FG_RelatedElementControl"
        Me.Size = New System.Drawing.Size(96, 95)
        Me.ToolTip1.SetToolTip(Me, "Related Element Selection - creates current element and selected target elements t" & _
        "hat are checked in list of elements found in selected target package")
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btLocation As System.Windows.Forms.Button
    Friend WithEvents lbREC As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents clbRelatedElements As System.Windows.Forms.CheckedListBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
End Class
End Namespace
