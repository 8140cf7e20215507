Namespace FGGadgets
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMethod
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMethod))
        Me.lbName = New System.Windows.Forms.Label()
        Me.tbName = New System.Windows.Forms.TextBox()
        Me.btClose = New System.Windows.Forms.Button()
        Me.btAddUpdate = New System.Windows.Forms.Button()
        Me.lbNotes = New System.Windows.Forms.Label()
        Me.lbReturnType = New System.Windows.Forms.Label()
        Me.cbReturnType = New System.Windows.Forms.ComboBox()
        Me.lbStereotype = New System.Windows.Forms.Label()
        Me.cbStereotype = New System.Windows.Forms.ComboBox()
        Me.cbScope = New System.Windows.Forms.ComboBox()
        Me.lbScope = New System.Windows.Forms.Label()
        Me.lbAlias = New System.Windows.Forms.Label()
        Me.tbAlias = New System.Windows.Forms.TextBox()
        Me.rtbParameters = New System.Windows.Forms.RichTextBox()
        Me.lbParameters = New System.Windows.Forms.Label()
        Me.RtbEditor = New eaFormsGenerator.FGControls.FG_RichTextBox()
        Me.SuspendLayout()
        '
        'lbName
        '
        Me.lbName.AutoSize = True
        Me.lbName.Location = New System.Drawing.Point(12, 12)
        Me.lbName.Name = "lbName"
        Me.lbName.Size = New System.Drawing.Size(35, 13)
        Me.lbName.TabIndex = 0
        Me.lbName.Text = "Name"
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(110, 12)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(383, 20)
        Me.tbName.TabIndex = 1
        '
        'btClose
        '
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btClose.Location = New System.Drawing.Point(337, 450)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(75, 23)
        Me.btClose.TabIndex = 2
        Me.btClose.Text = "Cancel"
        Me.btClose.UseVisualStyleBackColor = True
        '
        'btAddUpdate
        '
        Me.btAddUpdate.Location = New System.Drawing.Point(418, 450)
        Me.btAddUpdate.Name = "btAddUpdate"
        Me.btAddUpdate.Size = New System.Drawing.Size(75, 23)
        Me.btAddUpdate.TabIndex = 3
        Me.btAddUpdate.Text = "Save"
        Me.btAddUpdate.UseVisualStyleBackColor = True
        '
        'lbNotes
        '
        Me.lbNotes.AutoSize = True
        Me.lbNotes.Location = New System.Drawing.Point(12, 224)
        Me.lbNotes.Name = "lbNotes"
        Me.lbNotes.Size = New System.Drawing.Size(35, 13)
        Me.lbNotes.TabIndex = 4
        Me.lbNotes.Text = "Notes"
        '
        'lbReturnType
        '
        Me.lbReturnType.AutoSize = True
        Me.lbReturnType.Location = New System.Drawing.Point(12, 122)
        Me.lbReturnType.Name = "lbReturnType"
        Me.lbReturnType.Size = New System.Drawing.Size(66, 13)
        Me.lbReturnType.TabIndex = 8
        Me.lbReturnType.Text = "Return Type"
        '
        'cbReturnType
        '
        Me.cbReturnType.FormattingEnabled = True
        Me.cbReturnType.Location = New System.Drawing.Point(110, 122)
        Me.cbReturnType.Name = "cbReturnType"
        Me.cbReturnType.Size = New System.Drawing.Size(383, 21)
        Me.cbReturnType.TabIndex = 9
        '
        'lbStereotype
        '
        Me.lbStereotype.AutoSize = True
        Me.lbStereotype.Location = New System.Drawing.Point(12, 38)
        Me.lbStereotype.Name = "lbStereotype"
        Me.lbStereotype.Size = New System.Drawing.Size(58, 13)
        Me.lbStereotype.TabIndex = 10
        Me.lbStereotype.Text = "Stereotype"
        '
        'cbStereotype
        '
        Me.cbStereotype.FormattingEnabled = True
        Me.cbStereotype.Location = New System.Drawing.Point(110, 38)
        Me.cbStereotype.Name = "cbStereotype"
        Me.cbStereotype.Size = New System.Drawing.Size(383, 21)
        Me.cbStereotype.TabIndex = 11
        '
        'cbScope
        '
        Me.cbScope.FormattingEnabled = True
        Me.cbScope.Location = New System.Drawing.Point(110, 149)
        Me.cbScope.Name = "cbScope"
        Me.cbScope.Size = New System.Drawing.Size(121, 21)
        Me.cbScope.TabIndex = 12
        '
        'lbScope
        '
        Me.lbScope.AutoSize = True
        Me.lbScope.Location = New System.Drawing.Point(12, 149)
        Me.lbScope.Name = "lbScope"
        Me.lbScope.Size = New System.Drawing.Size(38, 13)
        Me.lbScope.TabIndex = 13
        Me.lbScope.Text = "Scope"
        '
        'lbAlias
        '
        Me.lbAlias.AutoSize = True
        Me.lbAlias.Location = New System.Drawing.Point(12, 176)
        Me.lbAlias.Name = "lbAlias"
        Me.lbAlias.Size = New System.Drawing.Size(29, 13)
        Me.lbAlias.TabIndex = 14
        Me.lbAlias.Text = "Alias"
        '
        'tbAlias
        '
        Me.tbAlias.Location = New System.Drawing.Point(110, 176)
        Me.tbAlias.Name = "tbAlias"
        Me.tbAlias.Size = New System.Drawing.Size(383, 20)
        Me.tbAlias.TabIndex = 15
        '
        'rtbParameters
        '
        Me.rtbParameters.Location = New System.Drawing.Point(110, 65)
        Me.rtbParameters.Name = "rtbParameters"
        Me.rtbParameters.ReadOnly = True
        Me.rtbParameters.Size = New System.Drawing.Size(383, 51)
        Me.rtbParameters.TabIndex = 16
        Me.rtbParameters.Text = ""
        '
        'lbParameters
        '
        Me.lbParameters.AutoSize = True
        Me.lbParameters.Location = New System.Drawing.Point(12, 65)
        Me.lbParameters.Name = "lbParameters"
        Me.lbParameters.Size = New System.Drawing.Size(60, 13)
        Me.lbParameters.TabIndex = 17
        Me.lbParameters.Text = "Parameters"
        '
        'RtbEditor
        '
        Me.RtbEditor.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.RtbEditor.Location = New System.Drawing.Point(110, 199)
        Me.RtbEditor.ManFlag = False
        Me.RtbEditor.Margin = New System.Windows.Forms.Padding(0)
        Me.RtbEditor.myCD = Nothing
        Me.RtbEditor.myFont = Nothing
        Me.RtbEditor.myText = ""
        Me.RtbEditor.myToolTip = ""
        Me.RtbEditor.Name = "RtbEditor"
        Me.RtbEditor.Selected = False
        Me.RtbEditor.Size = New System.Drawing.Size(383, 248)
        Me.RtbEditor.TabIndex = 18
        '
        'frmOperation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btClose
        Me.ClientSize = New System.Drawing.Size(504, 483)
        Me.Controls.Add(Me.RtbEditor)
        Me.Controls.Add(Me.lbParameters)
        Me.Controls.Add(Me.rtbParameters)
        Me.Controls.Add(Me.tbAlias)
        Me.Controls.Add(Me.lbAlias)
        Me.Controls.Add(Me.lbScope)
        Me.Controls.Add(Me.cbScope)
        Me.Controls.Add(Me.cbStereotype)
        Me.Controls.Add(Me.lbStereotype)
        Me.Controls.Add(Me.cbReturnType)
        Me.Controls.Add(Me.lbReturnType)
        Me.Controls.Add(Me.lbNotes)
        Me.Controls.Add(Me.btAddUpdate)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.tbName)
        Me.Controls.Add(Me.lbName)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmOperation"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "eaForms Edit Operation"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbName As System.Windows.Forms.Label
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents btClose As System.Windows.Forms.Button
    Friend WithEvents btAddUpdate As System.Windows.Forms.Button
    Friend WithEvents lbNotes As System.Windows.Forms.Label
    Friend WithEvents lbReturnType As System.Windows.Forms.Label
    Friend WithEvents cbReturnType As System.Windows.Forms.ComboBox
    Friend WithEvents lbStereotype As System.Windows.Forms.Label
    Friend WithEvents cbStereotype As System.Windows.Forms.ComboBox
    Friend WithEvents cbScope As System.Windows.Forms.ComboBox
    Friend WithEvents lbScope As System.Windows.Forms.Label
    Friend WithEvents lbAlias As System.Windows.Forms.Label
    Friend WithEvents tbAlias As System.Windows.Forms.TextBox
    Friend WithEvents rtbParameters As System.Windows.Forms.RichTextBox
    Friend WithEvents lbParameters As System.Windows.Forms.Label
    Friend WithEvents RtbEditor As eaFormsGenerator.FGControls.FG_RichTextBox
End Class
End Namespace
