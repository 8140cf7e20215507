Namespace FGGadgets
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConstraint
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConstraint))
        Me.lbName = New System.Windows.Forms.Label()
        Me.lbType = New System.Windows.Forms.Label()
        Me.lbNotes = New System.Windows.Forms.Label()
        Me.tbName = New System.Windows.Forms.TextBox()
        Me.btUpdate = New System.Windows.Forms.Button()
        Me.lbClose = New System.Windows.Forms.Button()
        Me.tbType = New System.Windows.Forms.TextBox()
        Me.RtbEditor = New eaFormsGenerator.FGControls.FG_RichTextBox()
        Me.SuspendLayout()
        '
        'lbName
        '
        Me.lbName.AutoSize = True
        Me.lbName.Location = New System.Drawing.Point(8, 14)
        Me.lbName.Name = "lbName"
        Me.lbName.Size = New System.Drawing.Size(35, 13)
        Me.lbName.TabIndex = 0
        Me.lbName.Text = "Name"
        '
        'lbType
        '
        Me.lbType.AutoSize = True
        Me.lbType.Location = New System.Drawing.Point(8, 43)
        Me.lbType.Name = "lbType"
        Me.lbType.Size = New System.Drawing.Size(31, 13)
        Me.lbType.TabIndex = 1
        Me.lbType.Text = "Type"
        '
        'lbNotes
        '
        Me.lbNotes.AutoSize = True
        Me.lbNotes.Location = New System.Drawing.Point(8, 92)
        Me.lbNotes.Name = "lbNotes"
        Me.lbNotes.Size = New System.Drawing.Size(39, 13)
        Me.lbNotes.TabIndex = 2
        Me.lbNotes.Text = "Details"
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(58, 12)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(300, 20)
        Me.tbName.TabIndex = 4
        '
        'btUpdate
        '
        Me.btUpdate.Location = New System.Drawing.Point(283, 313)
        Me.btUpdate.Name = "btUpdate"
        Me.btUpdate.Size = New System.Drawing.Size(75, 23)
        Me.btUpdate.TabIndex = 5
        Me.btUpdate.Text = "Save"
        Me.btUpdate.UseVisualStyleBackColor = True
        '
        'lbClose
        '
        Me.lbClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.lbClose.Location = New System.Drawing.Point(202, 313)
        Me.lbClose.Name = "lbClose"
        Me.lbClose.Size = New System.Drawing.Size(75, 23)
        Me.lbClose.TabIndex = 6
        Me.lbClose.Text = "Cancel"
        Me.lbClose.UseVisualStyleBackColor = True
        '
        'tbType
        '
        Me.tbType.Location = New System.Drawing.Point(58, 38)
        Me.tbType.Name = "tbType"
        Me.tbType.ReadOnly = True
        Me.tbType.Size = New System.Drawing.Size(300, 20)
        Me.tbType.TabIndex = 7
        '
        'RtbEditor
        '
        Me.RtbEditor.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.RtbEditor.Location = New System.Drawing.Point(58, 61)
        Me.RtbEditor.ManFlag = False
        Me.RtbEditor.Margin = New System.Windows.Forms.Padding(0)
        Me.RtbEditor.myCD = Nothing
        Me.RtbEditor.myFont = Nothing
        Me.RtbEditor.Name = "FG_RichTextBox"
        Me.RtbEditor.myText = ""
        Me.RtbEditor.myToolTip = ""
        CType(Me.RtbEditor, System.Windows.Forms.Control).Name = "RtbEditor"
        Me.RtbEditor.Selected = False
        Me.RtbEditor.Size = New System.Drawing.Size(300, 249)
        Me.RtbEditor.TabIndex = 8
        '
        'frmConstraint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.lbClose
        Me.ClientSize = New System.Drawing.Size(370, 356)
        Me.Controls.Add(Me.RtbEditor)
        Me.Controls.Add(Me.tbType)
        Me.Controls.Add(Me.lbClose)
        Me.Controls.Add(Me.btUpdate)
        Me.Controls.Add(Me.tbName)
        Me.Controls.Add(Me.lbNotes)
        Me.Controls.Add(Me.lbType)
        Me.Controls.Add(Me.lbName)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmConstraint"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "eaForms Add Constraint"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbName As System.Windows.Forms.Label
    Friend WithEvents lbType As System.Windows.Forms.Label
    Friend WithEvents lbNotes As System.Windows.Forms.Label
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents btUpdate As System.Windows.Forms.Button
    Friend WithEvents lbClose As System.Windows.Forms.Button
    Friend WithEvents tbType As System.Windows.Forms.TextBox
    Friend WithEvents RtbEditor As eaFormsGenerator.FGControls.FG_RichTextBox
End Class
End Namespace
