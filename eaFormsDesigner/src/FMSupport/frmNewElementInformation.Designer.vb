Namespace FMSupport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewElementInformation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewElementInformation))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbFormType = New System.Windows.Forms.Label()
        Me.lbStereotypes = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbName = New System.Windows.Forms.TextBox()
        Me.cbElementType = New System.Windows.Forms.ComboBox()
        Me.tbStereotypes = New System.Windows.Forms.TextBox()
        Me.lstbStereotypes = New System.Windows.Forms.ListBox()
        Me.rtbNotes = New System.Windows.Forms.RichTextBox()
        Me.btSave = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.lbMDG = New System.Windows.Forms.Label()
        Me.cbListofMDGs = New System.Windows.Forms.ComboBox()
        Me.lbMDGElement = New System.Windows.Forms.Label()
        Me.tbMDGElement = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name"
        Me.ToolTip1.SetToolTip(Me.Label1, "Enter a unique name for your form - this will appear on the target form")
        '
        'lbFormType
        '
        Me.lbFormType.AutoSize = True
        Me.lbFormType.Location = New System.Drawing.Point(12, 59)
        Me.lbFormType.Name = "lbFormType"
        Me.lbFormType.Size = New System.Drawing.Size(72, 13)
        Me.lbFormType.TabIndex = 1
        Me.lbFormType.Text = "Element Type"
        Me.ToolTip1.SetToolTip(Me.lbFormType, "Select the required Element Type")
        '
        'lbStereotypes
        '
        Me.lbStereotypes.AutoSize = True
        Me.lbStereotypes.Location = New System.Drawing.Point(12, 112)
        Me.lbStereotypes.Name = "lbStereotypes"
        Me.lbStereotypes.Size = New System.Drawing.Size(63, 13)
        Me.lbStereotypes.TabIndex = 2
        Me.lbStereotypes.Text = "Stereotypes"
        Me.ToolTip1.SetToolTip(Me.lbStereotypes, "List of stereotypes that will apply to the execution of the form")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 242)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Notes"
        Me.ToolTip1.SetToolTip(Me.Label4, "Enter a description for the form that will be useful to user - this description w" & _
        "ill be included in the tooltip for the generated form")
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(102, 6)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(185, 20)
        Me.tbName.TabIndex = 4
        Me.tbName.Text = "Enter name for form"
        Me.ToolTip1.SetToolTip(Me.tbName, "Enter a unique name for your form - this will appear on the target form")
        '
        'cbElementType
        '
        Me.cbElementType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbElementType.FormattingEnabled = True
        Me.cbElementType.Location = New System.Drawing.Point(101, 59)
        Me.cbElementType.Name = "cbElementType"
        Me.cbElementType.Size = New System.Drawing.Size(186, 21)
        Me.cbElementType.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.cbElementType, "Select the required Element Type ")
        '
        'tbStereotypes
        '
        Me.tbStereotypes.Location = New System.Drawing.Point(101, 112)
        Me.tbStereotypes.Name = "tbStereotypes"
        Me.tbStereotypes.Size = New System.Drawing.Size(186, 20)
        Me.tbStereotypes.TabIndex = 6
        Me.tbStereotypes.Text = "<All>"
        Me.ToolTip1.SetToolTip(Me.tbStereotypes, "List of stereotypes that will apply to the execution of the form")
        '
        'lstbStereotypes
        '
        Me.lstbStereotypes.FormattingEnabled = True
        Me.lstbStereotypes.Location = New System.Drawing.Point(100, 138)
        Me.lstbStereotypes.Name = "lstbStereotypes"
        Me.lstbStereotypes.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lstbStereotypes.Size = New System.Drawing.Size(187, 95)
        Me.lstbStereotypes.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.lstbStereotypes, "List of available stereotypes for the target element type - select none if the for" & _
        "m is for all stereotypes or 1 or more if you want the form to only apply to spec" & _
        "ific element stereotypes")
        '
        'rtbNotes
        '
        Me.rtbNotes.Location = New System.Drawing.Point(68, 239)
        Me.rtbNotes.Name = "rtbNotes"
        Me.rtbNotes.Size = New System.Drawing.Size(219, 96)
        Me.rtbNotes.TabIndex = 8
        Me.rtbNotes.Text = "Enter a description for your form"
        Me.ToolTip1.SetToolTip(Me.rtbNotes, "Enter a description for the form that will be useful to user - this description w" & _
        "ill be included in the tooltip for the generated form")
        '
        'btSave
        '
        Me.btSave.Location = New System.Drawing.Point(212, 342)
        Me.btSave.Name = "btSave"
        Me.btSave.Size = New System.Drawing.Size(75, 23)
        Me.btSave.TabIndex = 9
        Me.btSave.Text = "Save"
        Me.ToolTip1.SetToolTip(Me.btSave, "Save form and add to design library")
        Me.btSave.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.Location = New System.Drawing.Point(131, 342)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(75, 23)
        Me.btCancel.TabIndex = 10
        Me.btCancel.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.btCancel, "Discard form - this will also delete the associated eaForm element")
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(12, 368)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(201, 13)
        Me.LinkLabel1.TabIndex = 11
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "more on New Form Element Information..."
        '
        'lbMDG
        '
        Me.lbMDG.AutoSize = True
        Me.lbMDG.Location = New System.Drawing.Point(12, 32)
        Me.lbMDG.Name = "lbMDG"
        Me.lbMDG.Size = New System.Drawing.Size(32, 13)
        Me.lbMDG.TabIndex = 12
        Me.lbMDG.Text = "MDG"
        Me.ToolTip1.SetToolTip(Me.lbMDG, "Select any MDG that may be required from dropdown list else leave as the default" & _
        " for EA core elements")
        '
        'cbListofMDGs
        '
        Me.cbListofMDGs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbListofMDGs.FormattingEnabled = True
        Me.cbListofMDGs.Location = New System.Drawing.Point(102, 32)
        Me.cbListofMDGs.Name = "cbListofMDGs"
        Me.cbListofMDGs.Size = New System.Drawing.Size(185, 21)
        Me.cbListofMDGs.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.cbListofMDGs, "Select any MDG that may be required from dropdown list else leave as the default" & _
        " for EA core elements")
        '
        'lbMDGElement
        '
        Me.lbMDGElement.AutoSize = True
        Me.lbMDGElement.Location = New System.Drawing.Point(12, 86)
        Me.lbMDGElement.Name = "lbMDGElement"
        Me.lbMDGElement.Size = New System.Drawing.Size(73, 13)
        Me.lbMDGElement.TabIndex = 14
        Me.lbMDGElement.Text = "MDG Element"
        Me.lbMDGElement.Visible = False
        '
        'tbMDGElement
        '
        Me.tbMDGElement.Location = New System.Drawing.Point(101, 86)
        Me.tbMDGElement.Name = "tbMDGElement"
        Me.tbMDGElement.Size = New System.Drawing.Size(186, 20)
        Me.tbMDGElement.TabIndex = 15
        '
        'frmNewElementInformation
        '
        Me.AcceptButton = Me.btSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(296, 390)
        Me.Controls.Add(Me.tbMDGElement)
        Me.Controls.Add(Me.lbMDGElement)
        Me.Controls.Add(Me.cbListofMDGs)
        Me.Controls.Add(Me.lbMDG)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btSave)
        Me.Controls.Add(Me.rtbNotes)
        Me.Controls.Add(Me.lstbStereotypes)
        Me.Controls.Add(Me.tbStereotypes)
        Me.Controls.Add(Me.cbElementType)
        Me.Controls.Add(Me.tbName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lbStereotypes)
        Me.Controls.Add(Me.lbFormType)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmNewElementInformation"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "New Form Element Information"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbFormType As System.Windows.Forms.Label
    Friend WithEvents lbStereotypes As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents cbElementType As System.Windows.Forms.ComboBox
    Friend WithEvents tbStereotypes As System.Windows.Forms.TextBox
    Friend WithEvents lstbStereotypes As System.Windows.Forms.ListBox
    Friend WithEvents rtbNotes As System.Windows.Forms.RichTextBox
    Friend WithEvents btSave As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lbMDG As System.Windows.Forms.Label
    Friend WithEvents cbListofMDGs As System.Windows.Forms.ComboBox
    Friend WithEvents lbMDGElement As System.Windows.Forms.Label
    Friend WithEvents tbMDGElement As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
End Namespace
