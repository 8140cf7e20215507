Namespace FM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormManager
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
        Me.btViewForm = New System.Windows.Forms.Button()
        Me.btSave = New System.Windows.Forms.Button()
        Me.btLoadForms = New System.Windows.Forms.Button()
        Me.btExport = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btToggleActiveStatus = New System.Windows.Forms.Button()
        Me.btNewElementForm = New System.Windows.Forms.Button()
        Me.btImport = New System.Windows.Forms.Button()
        Me.llManageForms = New System.Windows.Forms.LinkLabel()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btDefaultJScript = New System.Windows.Forms.Button()
        Me.btDefaultVBScript = New System.Windows.Forms.Button()
        Me.btNewConnectorForm = New System.Windows.Forms.Button()
        Me.btClearActiveStatus = New System.Windows.Forms.Button()
        Me.btCopyForm = New System.Windows.Forms.Button()
        Me.btExportAs = New System.Windows.Forms.Button()
        Me.btSaveAs = New System.Windows.Forms.Button()
        Me.btEdit = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tsslCurrentForm = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsslNumFDs = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lvFBLibrary = New System.Windows.Forms.ListView()
        Me.Panel1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btViewForm
        '
        Me.btViewForm.Location = New System.Drawing.Point(177, 38)
        Me.btViewForm.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btViewForm.Name = "btViewForm"
        Me.btViewForm.Size = New System.Drawing.Size(63, 28)
        Me.btViewForm.TabIndex = 1
        Me.btViewForm.Text = "View"
        Me.ToolTip1.SetToolTip(Me.btViewForm, "View and check out run time form")
        Me.btViewForm.UseVisualStyleBackColor = True
        '
        'btSave
        '
        Me.btSave.Location = New System.Drawing.Point(555, 4)
        Me.btSave.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btSave.Name = "btSave"
        Me.btSave.Size = New System.Drawing.Size(79, 28)
        Me.btSave.TabIndex = 2
        Me.btSave.Text = "Save"
        Me.ToolTip1.SetToolTip(Me.btSave, "Save design set of form definitions")
        Me.btSave.UseVisualStyleBackColor = True
        '
        'btLoadForms
        '
        Me.btLoadForms.Location = New System.Drawing.Point(340, 2)
        Me.btLoadForms.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btLoadForms.Name = "btLoadForms"
        Me.btLoadForms.Size = New System.Drawing.Size(65, 27)
        Me.btLoadForms.TabIndex = 3
        Me.btLoadForms.Text = "Load"
        Me.ToolTip1.SetToolTip(Me.btLoadForms, "Load design set of form definitions")
        Me.btLoadForms.UseVisualStyleBackColor = True
        '
        'btExport
        '
        Me.btExport.Location = New System.Drawing.Point(641, 4)
        Me.btExport.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btExport.Name = "btExport"
        Me.btExport.Size = New System.Drawing.Size(89, 28)
        Me.btExport.TabIndex = 8
        Me.btExport.Text = "Export"
        Me.ToolTip1.SetToolTip(Me.btExport, "Export active form definitions to run time file")
        Me.btExport.UseVisualStyleBackColor = True
        '
        'btToggleActiveStatus
        '
        Me.btToggleActiveStatus.Location = New System.Drawing.Point(413, 2)
        Me.btToggleActiveStatus.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btToggleActiveStatus.Name = "btToggleActiveStatus"
        Me.btToggleActiveStatus.Size = New System.Drawing.Size(123, 28)
        Me.btToggleActiveStatus.TabIndex = 9
        Me.btToggleActiveStatus.Text = "Toggle"
        Me.ToolTip1.SetToolTip(Me.btToggleActiveStatus, "Toggles the active status of the selected items")
        Me.btToggleActiveStatus.UseVisualStyleBackColor = True
        '
        'btNewElementForm
        '
        Me.btNewElementForm.Location = New System.Drawing.Point(3, 2)
        Me.btNewElementForm.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btNewElementForm.Name = "btNewElementForm"
        Me.btNewElementForm.Size = New System.Drawing.Size(165, 28)
        Me.btNewElementForm.TabIndex = 12
        Me.btNewElementForm.Text = "New Element Form"
        Me.ToolTip1.SetToolTip(Me.btNewElementForm, "Create a new eaForm")
        Me.btNewElementForm.UseVisualStyleBackColor = True
        '
        'btImport
        '
        Me.btImport.Location = New System.Drawing.Point(340, 37)
        Me.btImport.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btImport.Name = "btImport"
        Me.btImport.Size = New System.Drawing.Size(65, 28)
        Me.btImport.TabIndex = 13
        Me.btImport.Text = "Import"
        Me.ToolTip1.SetToolTip(Me.btImport, "Add Form Definitions to current set")
        Me.btImport.UseVisualStyleBackColor = True
        '
        'llManageForms
        '
        Me.llManageForms.AutoSize = True
        Me.llManageForms.Location = New System.Drawing.Point(916, 44)
        Me.llManageForms.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.llManageForms.Name = "llManageForms"
        Me.llManageForms.Size = New System.Drawing.Size(170, 17)
        Me.llManageForms.TabIndex = 10
        Me.llManageForms.TabStop = True
        Me.llManageForms.Text = "more on Manage Forms..."
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel1.Controls.Add(Me.btDefaultJScript)
        Me.Panel1.Controls.Add(Me.btDefaultVBScript)
        Me.Panel1.Controls.Add(Me.btNewConnectorForm)
        Me.Panel1.Controls.Add(Me.btClearActiveStatus)
        Me.Panel1.Controls.Add(Me.btCopyForm)
        Me.Panel1.Controls.Add(Me.btExportAs)
        Me.Panel1.Controls.Add(Me.btSaveAs)
        Me.Panel1.Controls.Add(Me.btEdit)
        Me.Panel1.Controls.Add(Me.btImport)
        Me.Panel1.Controls.Add(Me.btNewElementForm)
        Me.Panel1.Controls.Add(Me.llManageForms)
        Me.Panel1.Controls.Add(Me.btLoadForms)
        Me.Panel1.Controls.Add(Me.btSave)
        Me.Panel1.Controls.Add(Me.btToggleActiveStatus)
        Me.Panel1.Controls.Add(Me.btExport)
        Me.Panel1.Controls.Add(Me.btViewForm)
        Me.Panel1.Location = New System.Drawing.Point(0, 455)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.MinimumSize = New System.Drawing.Size(667, 62)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1099, 71)
        Me.Panel1.TabIndex = 1
        '
        'btDefaultJScript
        '
        Me.btDefaultJScript.Location = New System.Drawing.Point(743, 37)
        Me.btDefaultJScript.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btDefaultJScript.Name = "btDefaultJScript"
        Me.btDefaultJScript.Size = New System.Drawing.Size(165, 28)
        Me.btDefaultJScript.TabIndex = 21
        Me.btDefaultJScript.Text = "Default JScript"
        Me.btDefaultJScript.UseVisualStyleBackColor = True
        '
        'btDefaultVBScript
        '
        Me.btDefaultVBScript.Location = New System.Drawing.Point(743, 4)
        Me.btDefaultVBScript.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btDefaultVBScript.Name = "btDefaultVBScript"
        Me.btDefaultVBScript.Size = New System.Drawing.Size(165, 28)
        Me.btDefaultVBScript.TabIndex = 20
        Me.btDefaultVBScript.Text = "Default VBScript"
        Me.btDefaultVBScript.UseVisualStyleBackColor = True
        '
        'btNewConnectorForm
        '
        Me.btNewConnectorForm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btNewConnectorForm.Location = New System.Drawing.Point(5, 38)
        Me.btNewConnectorForm.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btNewConnectorForm.Name = "btNewConnectorForm"
        Me.btNewConnectorForm.Size = New System.Drawing.Size(163, 28)
        Me.btNewConnectorForm.TabIndex = 19
        Me.btNewConnectorForm.Text = "New Connector Form"
        Me.btNewConnectorForm.UseVisualStyleBackColor = True
        '
        'btClearActiveStatus
        '
        Me.btClearActiveStatus.Location = New System.Drawing.Point(413, 37)
        Me.btClearActiveStatus.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btClearActiveStatus.Name = "btClearActiveStatus"
        Me.btClearActiveStatus.Size = New System.Drawing.Size(123, 28)
        Me.btClearActiveStatus.TabIndex = 18
        Me.btClearActiveStatus.Text = "Clear all active"
        Me.btClearActiveStatus.UseVisualStyleBackColor = True
        '
        'btCopyForm
        '
        Me.btCopyForm.Location = New System.Drawing.Point(259, 2)
        Me.btCopyForm.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btCopyForm.Name = "btCopyForm"
        Me.btCopyForm.Size = New System.Drawing.Size(63, 28)
        Me.btCopyForm.TabIndex = 17
        Me.btCopyForm.Text = "Copy"
        Me.btCopyForm.UseVisualStyleBackColor = True
        '
        'btExportAs
        '
        Me.btExportAs.Location = New System.Drawing.Point(641, 38)
        Me.btExportAs.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btExportAs.Name = "btExportAs"
        Me.btExportAs.Size = New System.Drawing.Size(89, 28)
        Me.btExportAs.TabIndex = 16
        Me.btExportAs.Text = "Export as"
        Me.btExportAs.UseVisualStyleBackColor = True
        '
        'btSaveAs
        '
        Me.btSaveAs.Location = New System.Drawing.Point(555, 38)
        Me.btSaveAs.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btSaveAs.Name = "btSaveAs"
        Me.btSaveAs.Size = New System.Drawing.Size(79, 28)
        Me.btSaveAs.TabIndex = 15
        Me.btSaveAs.Text = "Save as"
        Me.btSaveAs.UseVisualStyleBackColor = True
        '
        'btEdit
        '
        Me.btEdit.Location = New System.Drawing.Point(177, 2)
        Me.btEdit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btEdit.Name = "btEdit"
        Me.btEdit.Size = New System.Drawing.Size(63, 28)
        Me.btEdit.TabIndex = 14
        Me.btEdit.Text = "Edit"
        Me.btEdit.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsslCurrentForm, Me.tsslNumFDs})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 529)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(1103, 25)
        Me.StatusStrip1.TabIndex = 4
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tsslCurrentForm
        '
        Me.tsslCurrentForm.Name = "tsslCurrentForm"
        Me.tsslCurrentForm.Size = New System.Drawing.Size(95, 20)
        Me.tsslCurrentForm.Text = "Current Form"
        '
        'tsslNumFDs
        '
        Me.tsslNumFDs.Name = "tsslNumFDs"
        Me.tsslNumFDs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tsslNumFDs.Size = New System.Drawing.Size(213, 20)
        Me.tsslNumFDs.Text = "Number of Form Definitions = "
        '
        'lvFBLibrary
        '
        Me.lvFBLibrary.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvFBLibrary.FullRowSelect = True
        Me.lvFBLibrary.HideSelection = False
        Me.lvFBLibrary.Location = New System.Drawing.Point(0, 0)
        Me.lvFBLibrary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lvFBLibrary.Name = "lvFBLibrary"
        Me.lvFBLibrary.Size = New System.Drawing.Size(1097, 450)
        Me.lvFBLibrary.TabIndex = 5
        Me.lvFBLibrary.UseCompatibleStateImageBehavior = False
        '
        'FormManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.lvFBLibrary)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.MinimumSize = New System.Drawing.Size(667, 0)
        Me.Name = "FormManager"
        Me.Size = New System.Drawing.Size(1103, 554)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btViewForm As System.Windows.Forms.Button
    Friend WithEvents btSave As System.Windows.Forms.Button
    Friend WithEvents btLoadForms As System.Windows.Forms.Button
    Friend WithEvents btExport As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btToggleActiveStatus As System.Windows.Forms.Button
    Friend WithEvents llManageForms As System.Windows.Forms.LinkLabel
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btNewElementForm As System.Windows.Forms.Button
    Friend WithEvents btImport As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tsslNumFDs As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btEdit As System.Windows.Forms.Button
    Friend WithEvents btExportAs As System.Windows.Forms.Button
    Friend WithEvents btSaveAs As System.Windows.Forms.Button
    Friend WithEvents btCopyForm As System.Windows.Forms.Button
    Friend WithEvents lvFBLibrary As System.Windows.Forms.ListView
    Friend WithEvents tsslCurrentForm As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btClearActiveStatus As System.Windows.Forms.Button
    Friend WithEvents btNewConnectorForm As System.Windows.Forms.Button
    Friend WithEvents btDefaultJScript As System.Windows.Forms.Button
    Friend WithEvents btDefaultVBScript As System.Windows.Forms.Button

End Class
End Namespace
