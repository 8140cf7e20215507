' A TextBox whose constructor enables SupportsTransparentBackColor, so it accepts a transparent
' back colour.
Namespace FDCDEditing
Friend Class myEditTextbox
    Inherits System.Windows.Forms.TextBox
    Public Sub New()
        MyBase.New()
        MyBase.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
    End Sub

End Class
End Namespace
