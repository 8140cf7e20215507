''' <summary>
''' Settings of the generator that the add-in sets (for example from a configuration file);
''' My.Settings is Friend to this part, so they are handed on here and saved at once.
''' </summary>
Public Class FG_Support
    ''' <summary>
    ''' True: rich-text fields bound to tagged values keep their text as RTF.
    ''' </summary>
    Public Shared Property TaggedValueAsRTF As Boolean
        Get
            Return My.Settings.TaggedValueAsRTF
        End Get
        Set(value As Boolean)
            My.Settings.TaggedValueAsRTF = value
            My.Settings.Save()
        End Set
    End Property
End Class
