Namespace FGGadgets
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddElement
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddElement))
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbName = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cbElementType = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.cbElementStereotype = New System.Windows.Forms.ComboBox
        Me.cbConnectorType = New System.Windows.Forms.ComboBox
        Me.btCancel = New System.Windows.Forms.Button
        Me.btAdd = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.cbConnectorStereotype = New System.Windows.Forms.ComboBox
        Me.eRTB = New eaFormsGenerator.FGControls.eafRichTextBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name"
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(130, 6)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(390, 20)
        Me.tbName.TabIndex = 1
        Me.tbName.Text = "Enter element name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 163)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Notes"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(31, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Type"
        '
        'cbElementType
        '
        Me.cbElementType.FormattingEnabled = True
        Me.cbElementType.Location = New System.Drawing.Point(130, 36)
        Me.cbElementType.Name = "cbElementType"
        Me.cbElementType.Size = New System.Drawing.Size(390, 21)
        Me.cbElementType.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 94)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Connector"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 67)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Stereotype"
        '
        'cbElementStereotype
        '
        Me.cbElementStereotype.FormattingEnabled = True
        Me.cbElementStereotype.Location = New System.Drawing.Point(130, 64)
        Me.cbElementStereotype.Name = "cbElementStereotype"
        Me.cbElementStereotype.Size = New System.Drawing.Size(390, 21)
        Me.cbElementStereotype.TabIndex = 8
        '
        'cbConnectorType
        '
        Me.cbConnectorType.FormattingEnabled = True
        Me.cbConnectorType.Location = New System.Drawing.Point(130, 91)
        Me.cbConnectorType.Name = "cbConnectorType"
        Me.cbConnectorType.Size = New System.Drawing.Size(390, 21)
        Me.cbConnectorType.TabIndex = 9
        '
        'btCancel
        '
        Me.btCancel.Location = New System.Drawing.Point(364, 518)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(75, 23)
        Me.btCancel.TabIndex = 10
        Me.btCancel.Text = "Cancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'btAdd
        '
        Me.btAdd.Location = New System.Drawing.Point(445, 518)
        Me.btAdd.Name = "btAdd"
        Me.btAdd.Size = New System.Drawing.Size(75, 23)
        Me.btAdd.TabIndex = 11
        Me.btAdd.Text = "Add"
        Me.btAdd.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 122)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(108, 13)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Connector stereotype"
        '
        'cbConnectorStereotype
        '
        Me.cbConnectorStereotype.FormattingEnabled = True
        Me.cbConnectorStereotype.Location = New System.Drawing.Point(130, 119)
        Me.cbConnectorStereotype.Name = "cbConnectorStereotype"
        Me.cbConnectorStereotype.Size = New System.Drawing.Size(390, 21)
        Me.cbConnectorStereotype.TabIndex = 13
        '
        'eRTB
        '
        Me.eRTB.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.eRTB.Location = New System.Drawing.Point(60, 163)
        Me.eRTB.manflag = False
        Me.eRTB.Margin = New System.Windows.Forms.Padding(0)
        Me.eRTB.myCD = Nothing
        Me.eRTB.myFont = Nothing
        Me.eRTB.myRTF = "{\rtf1\ansi\ansicpg1252\deff0\deflang2057{\fonttbl{\f0\fnil\fcharset0 Arial;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\fs17\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.eRTB.myText = ""
        Me.eRTB.myToolTip = ""
        Me.eRTB.Name = "eRTB"
        Me.eRTB.Selected = False
        Me.eRTB.Size = New System.Drawing.Size(460, 342)
        Me.eRTB.TabIndex = 14
        '
        'frmAddElement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(534, 561)
        Me.Controls.Add(Me.eRTB)
        Me.Controls.Add(Me.cbConnectorStereotype)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.btAdd)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.cbConnectorType)
        Me.Controls.Add(Me.cbElementStereotype)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cbElementType)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbName)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(550, 600)
        Me.MinimumSize = New System.Drawing.Size(550, 600)
        Me.Name = "frmAddElement"
        Me.Text = "Add linked element"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbElementType As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbElementStereotype As System.Windows.Forms.ComboBox
    Friend WithEvents cbConnectorType As System.Windows.Forms.ComboBox
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btAdd As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbConnectorStereotype As System.Windows.Forms.ComboBox
    Friend WithEvents eRTB As eaFormsGenerator.FGControls.eafRichTextBox
End Class
End Namespace
