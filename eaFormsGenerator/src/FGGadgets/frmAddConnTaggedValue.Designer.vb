Namespace FGGadgets
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddConnTaggedValue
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddConnTaggedValue))
        Me.lbName = New System.Windows.Forms.Label()
        Me.tbName = New System.Windows.Forms.TextBox()
        Me.lbType = New System.Windows.Forms.Label()
        Me.cbType = New System.Windows.Forms.ComboBox()
        Me.lbValue = New System.Windows.Forms.Label()
        Me.lbDefault = New System.Windows.Forms.Label()
        Me.tbValue = New System.Windows.Forms.TextBox()
        Me.tbDefault = New System.Windows.Forms.TextBox()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btSave = New System.Windows.Forms.Button()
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
        Me.tbName.Location = New System.Drawing.Point(84, 9)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(368, 20)
        Me.tbName.TabIndex = 1
        '
        'lbType
        '
        Me.lbType.AutoSize = True
        Me.lbType.Location = New System.Drawing.Point(320, 9)
        Me.lbType.Name = "lbType"
        Me.lbType.Size = New System.Drawing.Size(31, 13)
        Me.lbType.TabIndex = 2
        Me.lbType.Text = "Type"
        Me.lbType.Visible = False
        '
        'cbType
        '
        Me.cbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbType.FormattingEnabled = True
        Me.cbType.Items.AddRange(New Object() {"String", "Boolean", "Checklist", "Color", "Const", "DateTime", "Directory", "Enum", "File", "Float", "Decimal", "Double", "Integer", "Memo", "RefGUID", "RefGUIDList", "Spin", "URL"})
        Me.cbType.Location = New System.Drawing.Point(357, 6)
        Me.cbType.Name = "cbType"
        Me.cbType.Size = New System.Drawing.Size(48, 21)
        Me.cbType.TabIndex = 3
        Me.cbType.Visible = False
        '
        'lbValue
        '
        Me.lbValue.AutoSize = True
        Me.lbValue.Location = New System.Drawing.Point(13, 75)
        Me.lbValue.Name = "lbValue"
        Me.lbValue.Size = New System.Drawing.Size(34, 13)
        Me.lbValue.TabIndex = 4
        Me.lbValue.Text = "Value"
        '
        'lbDefault
        '
        Me.lbDefault.AutoSize = True
        Me.lbDefault.Location = New System.Drawing.Point(273, 9)
        Me.lbDefault.Name = "lbDefault"
        Me.lbDefault.Size = New System.Drawing.Size(41, 13)
        Me.lbDefault.TabIndex = 5
        Me.lbDefault.Text = "Default"
        Me.lbDefault.Visible = False
        '
        'tbValue
        '
        Me.tbValue.Location = New System.Drawing.Point(84, 39)
        Me.tbValue.Multiline = True
        Me.tbValue.Name = "tbValue"
        Me.tbValue.Size = New System.Drawing.Size(368, 200)
        Me.tbValue.TabIndex = 6
        '
        'tbDefault
        '
        Me.tbDefault.Location = New System.Drawing.Point(411, 7)
        Me.tbDefault.Name = "tbDefault"
        Me.tbDefault.Size = New System.Drawing.Size(41, 20)
        Me.tbDefault.TabIndex = 7
        Me.tbDefault.Visible = False
        '
        'btCancel
        '
        Me.btCancel.Location = New System.Drawing.Point(296, 245)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(75, 23)
        Me.btCancel.TabIndex = 8
        Me.btCancel.Text = "Cancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'btSave
        '
        Me.btSave.Location = New System.Drawing.Point(377, 245)
        Me.btSave.Name = "btSave"
        Me.btSave.Size = New System.Drawing.Size(75, 23)
        Me.btSave.TabIndex = 9
        Me.btSave.Text = "Save"
        Me.btSave.UseVisualStyleBackColor = True
        '
        'frmAddTaggedValue
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(466, 291)
        Me.Controls.Add(Me.btSave)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.tbDefault)
        Me.Controls.Add(Me.tbValue)
        Me.Controls.Add(Me.lbDefault)
        Me.Controls.Add(Me.lbValue)
        Me.Controls.Add(Me.cbType)
        Me.Controls.Add(Me.lbType)
        Me.Controls.Add(Me.tbName)
        Me.Controls.Add(Me.lbName)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAddTaggedValue"
        Me.Text = "Add tagged value to element"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbName As System.Windows.Forms.Label
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents lbType As System.Windows.Forms.Label
    Friend WithEvents cbType As System.Windows.Forms.ComboBox
    Friend WithEvents lbValue As System.Windows.Forms.Label
    Friend WithEvents lbDefault As System.Windows.Forms.Label
    Friend WithEvents tbValue As System.Windows.Forms.TextBox
    Friend WithEvents tbDefault As System.Windows.Forms.TextBox
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btSave As System.Windows.Forms.Button
End Class
End Namespace
