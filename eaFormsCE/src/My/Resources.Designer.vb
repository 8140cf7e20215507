' My.Resources for the add-in: EX is the form icon (a blank placeholder in Resources.resx); the
' licence agreement is a plain RTF text saying that the agreement text is not part of these sources.
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("eaFormsCE.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property EX() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("EX"), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property eaFormsCommunityEditionLicenceAgreement() As String
            Get
                Return ResourceManager.GetString("eaFormsCommunityEditionLicenceAgreement")
            End Get
        End Property
    End Module
End Namespace
