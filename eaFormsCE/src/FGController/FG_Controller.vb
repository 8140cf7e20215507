Imports eaFormslibrary
Imports VelriNex.xeaObject
Imports PririLia

Namespace FGController
''' <summary>
''' Every request for a form goes through here. It keeps the register of the panels open in dialogs
''' and tabs, so that an item is shown once: a dialog already open for the item is refreshed and
''' raised, and a second tab of the item is built read-only.
''' </summary>
Friend Class FG_Controller
    ' The open panels, keyed by panel ID.
    Private Shared PanelDictionary As New Dictionary(Of UInt32, FG_PanelInfo)

    Friend Shared Sub AddPanel(ByVal pPID As UInt32, ByVal pEAID As Integer, ByVal pContainer As FG_PanelInfo.PanelContainer)
        PanelDictionary(pPID) = New FG_PanelInfo(pPID, pEAID, pContainer)
    End Sub

    ''' <summary>Handles a panel's DisposePanelID event.</summary>
    Friend Shared Sub RemovePanelID(ByVal pPID As UInt32)
        PanelDictionary.Remove(pPID)
    End Sub

    ''' <summary>True when an open panel already shows the item with this ID.</summary>
    Friend Shared Function CheckIfInPanelDictionary(ByVal pEAID As Integer) As Boolean
        Return PanelDictionary.Values.Any(Function(p) p.ItemID = pEAID)
    End Function

    ''' <summary>
    ''' Shows the item in a tab or a dialog. A user-provided form that matches the item takes
    ''' precedence. With no form definition given, FG_Form and FG_Tab choose the user definition for
    ''' the item, or the generic one when EnableGeneric is set.
    ''' </summary>
    ''' <returns>True when the request was met.</returns>
    Friend Function HandleRequest(ByVal pEAItem As I_xeaObject, ByVal pAsTab As Boolean, ByVal pFD As FormDefinitions.FormDefinition) As Boolean
        Try
            If pEAItem Is Nothing OrElse pEAItem.EAItemObject Is Nothing Then Return False
            If My.Settings.UserProvidedFormsEnabled AndAlso
               UserProvidedForms.UserProvidedForm(EFCP.eaf_Repository, pEAItem) = UserProvidedForms.UserProvidedFormStatus.RequestCompeleted Then Return True
            If pAsTab Then Return FG_Tab.createEAForm(pEAItem, pFD)
            If FG_FormInfo.getForm(pEAItem) Then Return True
            Return FG_Form.createEAForm(pEAItem, pFD)
        Catch ex As Exception
            xeaLogger.reportException("FG_Controller - HandleRequest exception", ex.ToString)
        End Try
        Return False
    End Function
End Class
End Namespace
