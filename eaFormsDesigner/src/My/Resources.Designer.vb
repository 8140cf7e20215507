' My.Resources for the designer: EX is the window icon (a blank placeholder in Resources.resx).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("eaFormsDesigner.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property EX() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("EX"), Global.System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
