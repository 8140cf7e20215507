' Holds the record kept for each generated panel: its numeric panel ID, the ID of the repository
' item it shows, and whether a form or a tab hosts it. The constructor leaves the Panel field
' unset.
Imports eaFormslibrary
Imports VelriNex.xeaObject
Imports eaFormsGenerator
Imports PririLia


Namespace FGController
Friend Class FG_PanelInfo
    Friend PanelID As UInt32 = Nothing
    Friend Panel As Windows.Forms.Panel = Nothing
    Friend ItemID As Int32
    Friend ContainerType As PanelContainer

    Friend Sub New(ByVal pPid As UInt32, ByVal pEAItemID As Int32, ByVal pContainerType As PanelContainer)

        Me.PanelID = pPid
        Me.ItemID = pEAItemID
        Me.ContainerType = pContainerType
    End Sub

    Private Sub New()
        ' doing nothing
    End Sub

    Public Enum PanelContainer
        NotSet = 0
        Form = 1
        Tab = 2
    End Enum
End Class
End Namespace
