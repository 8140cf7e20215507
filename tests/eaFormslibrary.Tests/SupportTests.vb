Imports Xunit
Imports eaFormslibrary
Imports eaFormslibrary.support

Public Class SupportTests

    <Fact>
    Public Sub PreloadScriptRunsMainWithTheElementAndRepository()
        ' Builds a repository holding one model package with one class element named "before".
        Dim rep As New EA.StandInRepository()
        Dim package = CType(rep.Models.AddNew("Model", ""), EA.Package)
        package.Update()
        Dim el = CType(package.Elements.AddNew("before", "Class"), EA.Element)
        el.Update()
        ' The preload script reads the shared repository, so it must be set before the script
        ' runs.
        EFCP.eaf_Repository = rep

        ' The script's main looks the element up by its ElementID and appends " after" to its
        ' name, which changes the passed element.
        Assert.True(FormScriptFunctions.RunPreloadScript(el, "JScript function main() { Element.Name = Repository.GetElementByID(Element.ElementID).Name + ' after'; }"))
        Assert.Equal("before after", el.Name)
        ' A script with no main function makes the call return False.
        Assert.False(FormScriptFunctions.RunPreloadScript(el, "JScript //"))
    End Sub

    <Fact>
    Public Sub StoredTextsMapToControlValues()
        Assert.Equal(AnchorStyles.Bottom Or AnchorStyles.Right, ControlSupport.setAnchorValue("Bottom, Right"))
        ' Empty anchor text gives the default Top and Left.
        Assert.Equal(AnchorStyles.Top Or AnchorStyles.Left, ControlSupport.setAnchorValue(""))
        Assert.Equal(ContentAlignment.BottomCenter, ControlSupport.getContentAlign("BottomCenter"))
        ' Unrecognised alignment text falls back to MiddleLeft.
        Assert.Equal(ContentAlignment.MiddleLeft, ControlSupport.getContentAlign("nonsense"))
        ' The horizontal part of a ContentAlignment name picks the HorizontalAlignment.
        Assert.Equal(HorizontalAlignment.Right, ControlSupport.getTextAlign("MiddleRight"))
        Assert.Equal(BorderStyle.Fixed3D, ControlSupport.getBorderStyleInControl("Fixed3D"))
        ' The number 0 gives BorderStyle.None.
        Assert.Equal(BorderStyle.None, ControlSupport.getBorderStyleInControl(0))
    End Sub

End Class
