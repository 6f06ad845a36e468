Imports System.IO
Imports Xunit
Imports CAP.Configuration

Public Class HotKeyTests
    ''' <summary>
    ''' Each test reloads this file, so the container reflects what is on disk, including edits
    ''' another test has saved.
    ''' </summary>
    Private ReadOnly HotKeysFile As String = Path.Combine(TestEnvironment.DataPath, "HotKeys.xml")

    Public Sub New()
        TestEnvironment.Ready()
    End Sub

    <Fact>
    Public Sub PagesRunOverSetsOneToLastAndSetZeroIsReachedDirectly()
        KeyContainer.LoadSpecificHKXMLFile(HotKeysFile)
        Dim pages = KeyContainer.Instance().HKSet
        ' Paging stays within sets 1 to 3: Previous on the first set and NextSet on the last leave
        ' the set unchanged.
        Assert.Equal(1, pages.CurrentHotKeySet)
        pages.ChangeHotKeySet(HotKeyDirection.Previous)
        Assert.Equal(1, pages.CurrentHotKeySet)
        pages.ChangeHotKeySet(HotKeyDirection.NextSet)
        Assert.Equal(2, pages.CurrentHotKeySet)
        pages.ChangeHotKeySet(HotKeyDirection.Last)
        Assert.Equal(3, pages.CurrentHotKeySet)
        pages.ChangeHotKeySet(HotKeyDirection.NextSet)
        Assert.Equal(3, pages.CurrentHotKeySet)
        pages.ChangeHotKeySet(HotKeyDirection.Previous)
        Assert.Equal(2, pages.CurrentHotKeySet)
        pages.ChangeHotKeySet(HotKeyDirection.First)
        Assert.Equal(1, pages.CurrentHotKeySet)
        ' Set 0 lies outside the paged range and is reached only by its number.
        pages.SetHotKeySet(0)
        Assert.Equal(0, pages.CurrentHotKeySet)
        Assert.Equal("Item 1", pages.ZeroHotKeySet.lstHotKeyGroup.HotKeySet(0).Group(0).HotKeyButton(0).Caption)
    End Sub

    <Fact>
    Public Sub EditedButtonIsSavedAndReadBack()
        KeyContainer.LoadSpecificHKXMLFile(HotKeysFile)
        Dim sets = KeyContainer.Instance().HotKeys.HotKeySet
        ' sets(1) is the first paged set, with four groups and eight buttons in the first group.
        Assert.Equal(4, sets(1).Group.Count)
        Assert.Equal(8, sets(1).Group(0).HotKeyButton.Count)
        Assert.Equal("Item 3", sets(1).Group(0).HotKeyButton(1).Caption)
        Dim edited As New HKB With {.Type = 1, .TypeString = "7", .Caption = "Item 7", .Color = ""}
        ' The arguments are set, group and button, matching HotKeySet(2).Group(1).HotKeyButton(5)
        ' as read back below; the background call adds only the image to that same button.
        KeyContainer.SaveHKButton(edited, 2, 1, 5)
        KeyContainer.SaveBGHKButton(New HKB With {.Image = TestEnvironment.DataPath & "\pictures\seven.png"}, 2, 1, 5)
        ' Saving and then reloading shows the edit reached the XML file and was not kept only in
        ' memory.
        KeyContainer.SaveToXML()
        KeyContainer.LoadSpecificHKXMLFile(HotKeysFile)
        Dim back = KeyContainer.Instance().HotKeys.HotKeySet(2)
        Assert.Equal(4, back.Group.Count)
        ' The other groups of the edited set are unchanged.
        Assert.Equal("Item 4", back.Group(0).HotKeyButton(0).Caption)
        Dim button = back.Group(1).HotKeyButton(5)
        Assert.Equal(5, button.ButtonNumber)
        Assert.Equal(1, button.Type)
        Assert.Equal("7", button.TypeString)
        Assert.Equal("Item 7", button.Caption)
        Assert.Equal(TestEnvironment.DataPath & "\pictures\seven.png", button.Image)
    End Sub

    <Fact>
    Public Sub CreateHotKeyReadsCaptionItemIconAndLinks()
        ' Each field starts with "[" and holds NAME=value, and the icon name is resolved under the
        ' data folder's PICTURES directory.
        Dim key = HotKeyFactory.CreateHotKey("[0[CAPTION=Item 1[SLNO=1[ICON=one.bmp[IDSELECT=2[LINKSET=3")
        Assert.Equal("Item 1", key.Caption)
        Assert.Equal("1", key.ItemSL)
        Assert.Equal(TestEnvironment.DataPath & "\PICTURES\one.bmp", key.IconPath)
        Assert.Equal("2", key.IDSelect)
        Assert.Equal("3", key.LinkSet)
    End Sub
    <Fact>
    Public Sub ATypeOneHotKeyAddsItsItemToTheSale()
        ' The SL is padded to eight characters, and the button at set 0, group 0, button 0 must
        ' sell this row.
        TestEnvironment.Execute("INSERT INTO Invt1 (SL, ItemID, Description, Price, TaxCode, DeptCode, RecordNum) VALUES ('       1', 'HK1', 'Hot key item', 2.50, 'A', '001.000.001', 9201)")
        KeyContainer.LoadSpecificHKXMLFile(HotKeysFile)
        CAP.Model.Domain.Sale.ResetSale()
        ' Constructing the helper is what adds the item to the current sale.
        Dim helper As New HotKeyAddItemHelper(0, 0, 0)
        Dim lines = CAP.Model.Domain.Sale.CurrentSale().getModelLineItems
        Assert.Equal(1, lines.Count)
        Assert.Equal("Hot key item", Trim(lines(0).Description))
        Assert.Equal(2.5D, lines(0).SalePrice)
        ' Reset so this line does not carry into another test.
        CAP.Model.Domain.Sale.ResetSale()
    End Sub
End Class
