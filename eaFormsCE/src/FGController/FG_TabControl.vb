' Hosts one generated FG_Panel in a tab: the control fills its host when loaded, resizes the panel
' to its own size on every resize, and disposes the panel on closeTab.
Namespace FGController
Public Class FG_TabControl
    Friend FGTC_Panel As eaFormsGenerator.FGPanel.FG_Panel

    Public FGTC_TabName As String = ""
    ''' <summary>
    ''' Set by FG_Tab to the panel's PID and compared with the ID carried by the panel's form
    ''' requests.
    ''' </summary>
    Friend myID As UInt32 = 0

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub TabLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Dock = DockStyle.Fill

    End Sub


    Friend Sub closeTab(ByVal pDecrement As Boolean)
        Try
            Dim myArray As New ArrayList
            If FGTC_Panel Is Nothing Then Exit Sub
            FGTC_Panel.Dispose()
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try

    End Sub

    Private Sub FG_TabControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If FGTC_Panel IsNot Nothing Then
            FGTC_Panel.Size = Me.Size
        End If
    End Sub

End Class
End Namespace
