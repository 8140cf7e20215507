Imports VelriNex
Imports VelriNex.util
Imports Xunit

' Jobs C3/C12/C14: the CSV lists of stereotypes and combo values; form colours; every part's prompts.
Public Class ConversionAndPromptTests

    <Fact>
    Public Sub CsvWrittenByTheDesignerIsReadBackByTheGenerator_QuotedCommasKept()
        ' The items cover a plain word, an embedded comma, embedded double quotes and leading and
        ' trailing spaces, and the round trip must keep all of them exactly.
        Dim items As New ArrayList From {"plain", "with, comma", "say ""hi""", " padded "}
        Dim csv = CSVArrayListConversion.convertArrayListIntoCSV(items)
        ' Comparing arrays checks the order and the count of the items as well as their text.
        Assert.Equal(items.ToArray, CSVArrayListConversion.convertComplexCSVtoArrayList(csv).ToArray)
        ' Typed by hand: spaces around items go, quoted commas stay, empty text is an empty list.
        Assert.Equal(New Object() {"a", "b, c", "d"}, CSVArrayListConversion.convertComplexCSVtoArrayList("a, ""b, c"" ,d").ToArray)
        Assert.Empty(CSVArrayListConversion.convertComplexCSVtoArrayList(""))
        ' convertCSV2Array also drops the space after the comma and returns a plain String array.
        Assert.Equal({"x", "y"}, CSVArrayListConversion.convertCSV2Array("x, y"))
    End Sub

    <Fact>
    Public Sub ColourPickedInTheDesignerIsStoredAsItsHexName()
        ' Alpha 128 with RGB 16, 32, 48 gives a Color whose Name is its ARGB hex, "80102030".
        Dim picked = Color.FromArgb(128, 16, 32, 48)
        Assert.True(ColourConversions.doesStringLookLikeColor(picked.Name))
        ' ToArgb compares the packed values, because Color equality also compares how the colour
        ' was created.
        Assert.Equal(picked.ToArgb, ColourConversions.convertHexRGBtoSDColor(picked.Name).ToArgb)
        ' Any alpha below 255, here 128, counts as transparent.
        Assert.True(ColourConversions.isColourTransparent(picked))
        ' The six-digit "#RRGGBB" form is read with a full alpha of 255.
        Assert.Equal(Color.FromArgb(255, 16, 32, 48).ToArgb, ColourConversions.convertHexRGBtoSDColor("#102030").ToArgb)
        ' Color.Red.ToString gives "Color [Red]", which must not be taken for a colour.
        Assert.False(ColourConversions.doesStringLookLikeColor(Color.Red.ToString))
    End Sub

    <Fact>
    Public Sub MessageBoxOpensAndReturnsTheButtonClicked()
        ' The timer ticks on the UI message loop while say waits, polling every 200 ms until the
        ' box has opened.
        Dim answer As New Timer With {.Interval = 200}
        AddHandler answer.Tick,
            Sub()
                Dim box = Application.OpenForms.OfType(Of eafMsgBox)().FirstOrDefault()
                ' If the box has not appeared yet, the handler does nothing and the next tick
                ' tries again.
                If box Is Nothing Then Return
                ' The timer is stopped before the click so that a later tick cannot click again.
                answer.Stop()
                ' The button is found by its caption inside the box's button panel, which holds a
                ' "No" button for YesNoCancel.
                CType(box.Controls.Find("buttonPanel", True)(0), TableLayoutPanel).Controls.OfType(Of Button)().First(Function(b) b.Text = "No").PerformClick()
            End Sub
        answer.Start()
        ' The first style gives the buttons and the second gives the icon, and the expected No is
        ' the button the timer clicks.
        Assert.Equal(MsgBoxResult.No, eafMsgBox.say("Delete?", MsgBoxStyle.YesNoCancel, MsgBoxStyle.Question, "Confirm"))
    End Sub

End Class
