Namespace FGGadgets
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAttribute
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAttribute))
        Me.lbName = New System.Windows.Forms.Label()
        Me.tbName = New System.Windows.Forms.TextBox()
        Me.lbNotes = New System.Windows.Forms.Label()
        Me.btAddUpdate = New System.Windows.Forms.Button()
        Me.btClose = New System.Windows.Forms.Button()
        Me.lbType = New System.Windows.Forms.Label()
        Me.cbType = New System.Windows.Forms.ComboBox()
        Me.lbInitialValue = New System.Windows.Forms.Label()
        Me.tbInitialValue = New System.Windows.Forms.TextBox()
        Me.cbStereotype = New System.Windows.Forms.ComboBox()
        Me.lbStereotype = New System.Windows.Forms.Label()
        Me.lbScope = New System.Windows.Forms.Label()
        Me.cbScope = New System.Windows.Forms.ComboBox()
        Me.lbAlias = New System.Windows.Forms.Label()
        Me.tbAlias = New System.Windows.Forms.TextBox()
        Me.lbContainment = New System.Windows.Forms.Label()
        Me.cbContainment = New System.Windows.Forms.ComboBox()
        Me.cbStatic = New System.Windows.Forms.CheckBox()
        Me.cbConst = New System.Windows.Forms.CheckBox()
        Me.cnIsLiteral = New System.Windows.Forms.CheckBox()
        Me.cbProperty = New System.Windows.Forms.CheckBox()
        Me.btTaggedValues = New System.Windows.Forms.Button()
        Me.RtbEditor = New eaFormsGenerator.FGControls.FG_RichTextBox()
        Me.SuspendLayout()
        '
        'lbName
        '
        Me.lbName.AutoSize = True
        Me.lbName.Location = New System.Drawing.Point(16, 12)
        Me.lbName.Name = "lbName"
        Me.lbName.Size = New System.Drawing.Size(35, 13)
        Me.lbName.TabIndex = 0
        Me.lbName.Text = "Name"
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(104, 12)
        Me.tbName.Name = "tbName"
        Me.tbName.ReadOnly = True
        Me.tbName.Size = New System.Drawing.Size(344, 20)
        Me.tbName.TabIndex = 1
        '
        'lbNotes
        '
        Me.lbNotes.AutoSize = True
        Me.lbNotes.Location = New System.Drawing.Point(19, 191)
        Me.lbNotes.Name = "lbNotes"
        Me.lbNotes.Size = New System.Drawing.Size(35, 13)
        Me.lbNotes.TabIndex = 4
        Me.lbNotes.Text = "Notes"
        '
        'btAddUpdate
        '
        Me.btAddUpdate.Location = New System.Drawing.Point(373, 459)
        Me.btAddUpdate.Name = "btAddUpdate"
        Me.btAddUpdate.Size = New System.Drawing.Size(75, 23)
        Me.btAddUpdate.TabIndex = 5
        Me.btAddUpdate.Text = "Save"
        Me.btAddUpdate.UseVisualStyleBackColor = True
        '
        'btClose
        '
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btClose.Location = New System.Drawing.Point(292, 459)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(75, 23)
        Me.btClose.TabIndex = 6
        Me.btClose.Text = "Cancel"
        Me.btClose.UseVisualStyleBackColor = True
        '
        'lbType
        '
        Me.lbType.AutoSize = True
        Me.lbType.Location = New System.Drawing.Point(16, 38)
        Me.lbType.Name = "lbType"
        Me.lbType.Size = New System.Drawing.Size(31, 13)
        Me.lbType.TabIndex = 7
        Me.lbType.Text = "Type"
        '
        'cbType
        '
        Me.cbType.FormattingEnabled = True
        Me.cbType.Location = New System.Drawing.Point(104, 38)
        Me.cbType.Name = "cbType"
        Me.cbType.Size = New System.Drawing.Size(344, 21)
        Me.cbType.TabIndex = 8
        '
        'lbInitialValue
        '
        Me.lbInitialValue.AutoSize = True
        Me.lbInitialValue.Location = New System.Drawing.Point(16, 65)
        Me.lbInitialValue.Name = "lbInitialValue"
        Me.lbInitialValue.Size = New System.Drawing.Size(61, 13)
        Me.lbInitialValue.TabIndex = 9
        Me.lbInitialValue.Text = "Initial Value"
        '
        'tbInitialValue
        '
        Me.tbInitialValue.Location = New System.Drawing.Point(104, 65)
        Me.tbInitialValue.Name = "tbInitialValue"
        Me.tbInitialValue.Size = New System.Drawing.Size(344, 20)
        Me.tbInitialValue.TabIndex = 10
        '
        'cbStereotype
        '
        Me.cbStereotype.FormattingEnabled = True
        Me.cbStereotype.Location = New System.Drawing.Point(104, 91)
        Me.cbStereotype.Name = "cbStereotype"
        Me.cbStereotype.Size = New System.Drawing.Size(344, 21)
        Me.cbStereotype.TabIndex = 11
        '
        'lbStereotype
        '
        Me.lbStereotype.AutoSize = True
        Me.lbStereotype.Location = New System.Drawing.Point(16, 91)
        Me.lbStereotype.Name = "lbStereotype"
        Me.lbStereotype.Size = New System.Drawing.Size(58, 13)
        Me.lbStereotype.TabIndex = 12
        Me.lbStereotype.Text = "Stereotype"
        '
        'lbScope
        '
        Me.lbScope.AutoSize = True
        Me.lbScope.Location = New System.Drawing.Point(16, 118)
        Me.lbScope.Name = "lbScope"
        Me.lbScope.Size = New System.Drawing.Size(38, 13)
        Me.lbScope.TabIndex = 13
        Me.lbScope.Text = "Scope"
        '
        'cbScope
        '
        Me.cbScope.FormattingEnabled = True
        Me.cbScope.Location = New System.Drawing.Point(104, 118)
        Me.cbScope.Name = "cbScope"
        Me.cbScope.Size = New System.Drawing.Size(121, 21)
        Me.cbScope.TabIndex = 14
        '
        'lbAlias
        '
        Me.lbAlias.AutoSize = True
        Me.lbAlias.Location = New System.Drawing.Point(16, 145)
        Me.lbAlias.Name = "lbAlias"
        Me.lbAlias.Size = New System.Drawing.Size(29, 13)
        Me.lbAlias.TabIndex = 15
        Me.lbAlias.Text = "Alias"
        '
        'tbAlias
        '
        Me.tbAlias.Location = New System.Drawing.Point(104, 145)
        Me.tbAlias.Name = "tbAlias"
        Me.tbAlias.Size = New System.Drawing.Size(344, 20)
        Me.tbAlias.TabIndex = 16
        '
        'lbContainment
        '
        Me.lbContainment.AutoSize = True
        Me.lbContainment.Location = New System.Drawing.Point(244, 123)
        Me.lbContainment.Name = "lbContainment"
        Me.lbContainment.Size = New System.Drawing.Size(66, 13)
        Me.lbContainment.TabIndex = 17
        Me.lbContainment.Text = "Containment"
        '
        'cbContainment
        '
        Me.cbContainment.FormattingEnabled = True
        Me.cbContainment.Location = New System.Drawing.Point(327, 118)
        Me.cbContainment.Name = "cbContainment"
        Me.cbContainment.Size = New System.Drawing.Size(121, 21)
        Me.cbContainment.TabIndex = 18
        '
        'cbStatic
        '
        Me.cbStatic.AutoSize = True
        Me.cbStatic.Location = New System.Drawing.Point(104, 171)
        Me.cbStatic.Name = "cbStatic"
        Me.cbStatic.Size = New System.Drawing.Size(53, 17)
        Me.cbStatic.TabIndex = 19
        Me.cbStatic.Text = "Static"
        Me.cbStatic.UseVisualStyleBackColor = True
        '
        'cbConst
        '
        Me.cbConst.AutoSize = True
        Me.cbConst.Location = New System.Drawing.Point(172, 171)
        Me.cbConst.Name = "cbConst"
        Me.cbConst.Size = New System.Drawing.Size(53, 17)
        Me.cbConst.TabIndex = 20
        Me.cbConst.Text = "Const"
        Me.cbConst.UseVisualStyleBackColor = True
        '
        'cnIsLiteral
        '
        Me.cnIsLiteral.AutoSize = True
        Me.cnIsLiteral.Enabled = False
        Me.cnIsLiteral.Location = New System.Drawing.Point(12, 248)
        Me.cnIsLiteral.Name = "cnIsLiteral"
        Me.cnIsLiteral.Size = New System.Drawing.Size(62, 17)
        Me.cnIsLiteral.TabIndex = 21
        Me.cnIsLiteral.Text = "IsLiteral"
        Me.cnIsLiteral.UseVisualStyleBackColor = True
        Me.cnIsLiteral.Visible = False
        '
        'cbProperty
        '
        Me.cbProperty.AutoSize = True
        Me.cbProperty.Enabled = False
        Me.cbProperty.Location = New System.Drawing.Point(12, 225)
        Me.cbProperty.Name = "cbProperty"
        Me.cbProperty.Size = New System.Drawing.Size(65, 17)
        Me.cbProperty.TabIndex = 22
        Me.cbProperty.Text = "Property"
        Me.cbProperty.UseVisualStyleBackColor = True
        Me.cbProperty.Visible = False
        '
        'btTaggedValues
        '
        Me.btTaggedValues.Enabled = False
        Me.btTaggedValues.Location = New System.Drawing.Point(12, 460)
        Me.btTaggedValues.Name = "btTaggedValues"
        Me.btTaggedValues.Size = New System.Drawing.Size(144, 23)
        Me.btTaggedValues.TabIndex = 24
        Me.btTaggedValues.Text = "View tagged values"
        Me.btTaggedValues.UseVisualStyleBackColor = True
        Me.btTaggedValues.Visible = False
        '
        'RtbEditor
        '
        Me.RtbEditor.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.RtbEditor.Location = New System.Drawing.Point(104, 191)
        Me.RtbEditor.ManFlag = False
        Me.RtbEditor.Margin = New System.Windows.Forms.Padding(0)
        Me.RtbEditor.myCD = Nothing
        Me.RtbEditor.myFont = Nothing
        Me.RtbEditor.Name = "FG_RichTextBox"
        Me.RtbEditor.myText = ""
        Me.RtbEditor.myToolTip = ""
        CType(Me.RtbEditor, System.Windows.Forms.Control).Name = "RtbEditor"
        Me.RtbEditor.Selected = False
        Me.RtbEditor.Size = New System.Drawing.Size(344, 265)
        Me.RtbEditor.TabIndex = 23
        '
        'frmAttribute
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btClose
        Me.ClientSize = New System.Drawing.Size(458, 495)
        Me.Controls.Add(Me.btTaggedValues)
        Me.Controls.Add(Me.RtbEditor)
        Me.Controls.Add(Me.cbProperty)
        Me.Controls.Add(Me.cnIsLiteral)
        Me.Controls.Add(Me.cbConst)
        Me.Controls.Add(Me.cbStatic)
        Me.Controls.Add(Me.cbContainment)
        Me.Controls.Add(Me.lbContainment)
        Me.Controls.Add(Me.tbAlias)
        Me.Controls.Add(Me.lbAlias)
        Me.Controls.Add(Me.cbScope)
        Me.Controls.Add(Me.lbScope)
        Me.Controls.Add(Me.lbStereotype)
        Me.Controls.Add(Me.cbStereotype)
        Me.Controls.Add(Me.tbInitialValue)
        Me.Controls.Add(Me.lbInitialValue)
        Me.Controls.Add(Me.cbType)
        Me.Controls.Add(Me.lbType)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.btAddUpdate)
        Me.Controls.Add(Me.lbNotes)
        Me.Controls.Add(Me.tbName)
        Me.Controls.Add(Me.lbName)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAttribute"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "eaForms Edit Attribute"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbName As System.Windows.Forms.Label
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents lbNotes As System.Windows.Forms.Label
    Friend WithEvents btAddUpdate As System.Windows.Forms.Button
    Friend WithEvents btClose As System.Windows.Forms.Button
    Friend WithEvents lbType As System.Windows.Forms.Label
    Friend WithEvents cbType As System.Windows.Forms.ComboBox
    Friend WithEvents lbInitialValue As System.Windows.Forms.Label
    Friend WithEvents tbInitialValue As System.Windows.Forms.TextBox
    Friend WithEvents cbStereotype As System.Windows.Forms.ComboBox
    Friend WithEvents lbStereotype As System.Windows.Forms.Label
    Friend WithEvents lbScope As System.Windows.Forms.Label
    Friend WithEvents cbScope As System.Windows.Forms.ComboBox
    Friend WithEvents lbAlias As System.Windows.Forms.Label
    Friend WithEvents tbAlias As System.Windows.Forms.TextBox
    Friend WithEvents lbContainment As System.Windows.Forms.Label
    Friend WithEvents cbContainment As System.Windows.Forms.ComboBox
    Friend WithEvents cbStatic As System.Windows.Forms.CheckBox
    Friend WithEvents cbConst As System.Windows.Forms.CheckBox
    Friend WithEvents cnIsLiteral As System.Windows.Forms.CheckBox
    Friend WithEvents cbProperty As System.Windows.Forms.CheckBox
    Friend WithEvents RtbEditor As eaFormsGenerator.FGControls.FG_RichTextBox
    Friend WithEvents btTaggedValues As System.Windows.Forms.Button
End Class
End Namespace
