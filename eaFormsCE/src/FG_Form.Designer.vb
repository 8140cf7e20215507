Partial Class FG_Form
    Inherits System.Windows.Forms.Form

    Friend FG_FormPanel As eaFormsGenerator.FGPanel.FG_Panel
End Class
