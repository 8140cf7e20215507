<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGenericElement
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGenericElement))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbElementName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btElementSave = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbStereotype = New System.Windows.Forms.ComboBox()
        Me.rtbNotes = New eaFormsGenerator.FGControls.FG_RichTextBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Element name"
        '
        'tbElementName
        '
        Me.tbElementName.Location = New System.Drawing.Point(138, 13)
        Me.tbElementName.Name = "tbElementName"
        Me.tbElementName.Size = New System.Drawing.Size(460, 20)
        Me.tbElementName.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Element Notes"
        '
        'btCancel
        '
        Me.btCancel.Location = New System.Drawing.Point(442, 397)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(75, 23)
        Me.btCancel.TabIndex = 4
        Me.btCancel.Text = "Cancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'btElementSave
        '
        Me.btElementSave.Location = New System.Drawing.Point(523, 397)
        Me.btElementSave.Name = "btElementSave"
        Me.btElementSave.Size = New System.Drawing.Size(75, 23)
        Me.btElementSave.TabIndex = 5
        Me.btElementSave.Text = "Save"
        Me.btElementSave.UseVisualStyleBackColor = True
        '
        'rtbNotes
        '
        Me.rtbNotes.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.rtbNotes.Location = New System.Drawing.Point(138, 80)
        Me.rtbNotes.MandatoryNotEntered = False
        Me.rtbNotes.Margin = New System.Windows.Forms.Padding(0)
        Me.rtbNotes.myAutosize = False
        Me.rtbNotes.myCD = Nothing
        Me.rtbNotes.myFont = Nothing
        Me.rtbNotes.Name = "FG_RichTextBox"
        Me.rtbNotes.myText = ""
        Me.rtbNotes.myToolTip = ""
        CType(Me.rtbNotes, System.Windows.Forms.Control).Name = "rtbNotes"
        Me.rtbNotes.Selected = False
        Me.rtbNotes.Size = New System.Drawing.Size(460, 314)
        Me.rtbNotes.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Stereotype"
        '
        'cbStereotype
        '
        Me.cbStereotype.FormattingEnabled = True
        Me.cbStereotype.Location = New System.Drawing.Point(138, 46)
        Me.cbStereotype.Name = "cbStereotype"
        Me.cbStereotype.Size = New System.Drawing.Size(460, 21)
        Me.cbStereotype.TabIndex = 8
        '
        'frmGenericElement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(616, 434)
        Me.Controls.Add(Me.cbStereotype)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.rtbNotes)
        Me.Controls.Add(Me.btElementSave)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbElementName)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(632, 473)
        Me.MinimumSize = New System.Drawing.Size(632, 473)
        Me.Name = "frmGenericElement"
        Me.Text = "Generic element"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbElementName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btElementSave As System.Windows.Forms.Button
    Friend WithEvents rtbNotes As FGControls.FG_RichTextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbStereotype As System.Windows.Forms.ComboBox
End Class
