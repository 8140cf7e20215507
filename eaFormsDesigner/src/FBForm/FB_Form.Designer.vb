Imports eaFormslibrary.EFCP
Imports System.Windows.Forms

Namespace FBForm
Partial Class FB_Form

    Inherits System.Windows.Forms.Form
    Friend WithEvents SC As System.Windows.Forms.SplitContainer
    Friend Shared FB_Panel As FBPanel.FB_Panel
    Friend Shared FB_StatusStrip As FBSupport.FB_StatusStrip

End Class
End Namespace
