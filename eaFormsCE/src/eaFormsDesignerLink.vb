Imports eaFormsCE.FGController

Partial Public Class eaForms
    ''' <summary>
    ''' Opens the form designer for the current repository. Its "View" request previews the form
    ''' definition for the element selected last.
    ''' </summary>
    Private Sub OpenFormDesigner()
        fdesigner = eaFormsDesigner.FormDesigner.OpenFormDesigner(eaFormslibrary.EFCP.eaf_Repository)
        RemoveHandler eaFormsDesigner.FormDesigner.ViewExampleForm, AddressOf ViewExampleForm
        AddHandler eaFormsDesigner.FormDesigner.ViewExampleForm, AddressOf ViewExampleForm
        fdesigner.Show()
        fdesigner.BringToFront()
    End Sub

    Private Shared Sub ViewExampleForm(ByVal pFD As eaFormslibrary.FormDefinitions.FormDefinition)
        If eaFormslibrary.EFCP.lastElement Is Nothing Then
            PririLia.xeaLogger.write("View example form - no element selected")
            Exit Sub
        End If
        If ExampleFormController Is Nothing Then ExampleFormController = New FG_Controller()
        ExampleFormController.HandleRequest(New VelriNex.xeaObject.xeaElement(eaFormslibrary.EFCP.lastElement), False, pFD)
    End Sub
End Class
