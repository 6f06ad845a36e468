Imports System.IO
Imports Xunit
Imports CAP.Model.Domain
Imports CAP.PresentationModel.StyleSheet

Public Class StyleSheetTests
    Public Sub New()
        TestEnvironment.Ready()
    End Sub

    <Fact>
    Public Sub ShippedSheetGivesLabelsCurrencyAndButtonImages()
        ' The sheet is read from the StyleSheet.xml copied into DataPath, and image paths come
        ' back as full paths under DataPath.
        Dim sheet = StyleSheet.getInstance()
        Assert.Equal("Subtotal", sheet.PrinterOutput.SubTotal)
        Assert.Equal("en-US", sheet.Main.currencyCode)
        Assert.Equal(TestEnvironment.DataPath & "\pictures\button\hotkeys-next.png", sheet.Mainview.HotKeyButtons.NextB.Image)
        Assert.Equal("Delete", sheet.Suspend.Dele.Caption)
        Assert.Equal("Print grid", sheet.Suspend.PrintGrid.Caption)
    End Sub

    <Fact>
    Public Sub ChangedButtonIsSavedAndReloadedFromTheFile()
        Dim xml As New XMLStyleSheet()
        xml.MainView.HotKeyButtons.First.Caption = "Home"
        xml.MainView.HotKeyButtons.First.Image = TestEnvironment.DataPath & "\pictures\button\home.png"
        ' UpdateXML copies the changed button properties into the XML before the shared Save
        ' writes the file. Without it the file would keep the old caption.
        xml.MainView.HotKeyButtons.UpdateXML()
        XMLStyleSheet.Save()
        ' ReLoad swaps the singleton's source for a sheet read back from disk. The last assert
        ' checks that other sections survived the save.
        StyleSheet.ReLoad(New XMLStyleSheet(Path.Combine(TestEnvironment.DataPath, "StyleSheet.xml")))
        Dim button = StyleSheet.getInstance().Mainview.HotKeyButtons.First
        Assert.Equal("Home", button.Caption)
        Assert.Equal(TestEnvironment.DataPath & "\pictures\button\home.png", button.Image)
        Assert.Equal("Subtotal", StyleSheet.getInstance().PrinterOutput.SubTotal)
    End Sub
End Class
