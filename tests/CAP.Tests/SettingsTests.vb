Imports Xunit
Imports CAP.Configuration

Public Class SettingsTests
    Public Sub New()
        TestEnvironment.Ready()
    End Sub

    <Fact>
    Public Sub SettingsCarryTheShippedFilesAndTheDatabaseRows()
        ' getInstance reads these values from the copied data folder and the seeded rows that
        ' TestEnvironment.Ready set up.
        Dim store = StoreSettings.getInstance()
        Assert.Equal("I"c, store.SellByOrder)
        Assert.True(store.PromptPriceOnHKIs0)
        Assert.Equal(New Date(2026, 11, 30), store.MonthlyInv)
        Assert.Equal(0, store.Country.ID)
        Assert.False(store.Country.TaxInPrice)
        Assert.False(store.AllowChangeDiscount)
        Dim commonRow = Common.Instance()
        Dim allowed = commonRow.AllowChangeDiscount
        ' A StoreSettings built after the Common row changes is expected to pick up the new value.
        ' The Finally puts the old value back because every test shares this one database and
        ' settings.
        commonRow.AllowChangeDiscount = "Y"c
        Try
            Assert.True(New StoreSettings().AllowChangeDiscount)
        Finally
            commonRow.AllowChangeDiscount = allowed
        End Try

        ' These printer and detail values come from the shipped station file copied into DataPath.
        Dim station = StationSettings.getInstance()
        Assert.Equal("No", station.Printer.Ping)
        Assert.Equal("Limited", station.POSDetail.NameDetailLevel)
        Assert.False(station.Printer.PrintStoreNum)
        Assert.True(station.Printer.PrintStationNum)
        Assert.False(station.Printer.ShipToPhone)
        Assert.True(station.Printer.ShipToARCode)
        Assert.False(station.Printer.ShipToBusiness)
        Assert.False(station.Printer.ShipToAddress)

        Assert.Equal("Test Store", Registration.Instance.Company)
        Assert.Equal("Springfield", Registration.Instance.City)

        Dim layaway = LayawayConfiguration.Instance
        Assert.Equal(5D, layaway.StartupFee)
        Assert.Equal(25D, layaway.MinDollar)
        Assert.True(layaway.PullLayaway)

        ' A city given twice keeps its first rate, and the cities after it still load.
        TestEnvironment.Execute("INSERT INTO Notes (FILECODE, REFCODE, LINENUM, NoteWIDTH, NoteTEXT) VALUES ('a', '1', '0001', 80, 'Dayton 2 Dayton 3 Akron 1')")
        ' The note row with file code 'a' and reference '1' holds city names followed by their
        ' rates, separated by spaces, and LoadCityTaxes turns them into a dictionary.
        Assert.Equal(New Dictionary(Of String, Decimal) From {{"Dayton", 2D}, {"Akron", 1D}}, CAP.Model.Domain.Notes.LoadCityTaxes())
    End Sub

    <Fact>
    Public Sub IniValuesAreWrittenListedRenamedAndDeleted()
        Dim settingsIni = INI.getInstance()
        ' The TESTS section is written into the shared INI file, and it is deleted again at the
        ' end so later runs start without the key.
        settingsIni.WriteData("TESTS", "Color", "Blue")
        Assert.Equal("Blue", settingsIni.getvalue("TESTS", "Color"))
        Assert.Contains("TESTS", CType(settingsIni.GetAllSections(), Object()))
        Assert.True(settingsIni.RenameKey("TESTS", "Color", "Colour"))
        Assert.Equal("Blue", settingsIni.getvalue("TESTS", "Colour"))
        ' After the rename, the old key reads back as an empty string. With a default given, as
        ' two lines below, a missing key returns that default instead.
        Assert.Equal("", settingsIni.getvalue("TESTS", "Color"))
        settingsIni.DeleteData("TESTS", "Colour", Nothing)
        Assert.Equal("gone", settingsIni.getvalue("TESTS", "Colour", "gone"))
        Dim missing As New INI With {.File_Name = "no-such.ini"}
        ' For a file that does not exist, FindValueInFile still returns a two-dimensional array
        ' whose first cell is empty, so callers can index it without a check.
        Assert.Equal("", CType(missing.FindValueInFile("Blue"), Object(,))(0, 0))
    End Sub

    <Fact>
    Public Sub DatabaseSettingsSavedAreReadAfresh()
        Dim settings = DatabaseSettings.GetDatabaseSetting()
        settings.Station = 4
        settings.Save()
        settings.Station = 1
        ' The private constructor is reached through Activator so that a second instance reads the
        ' saved values afresh instead of reusing the shared one.
        Dim fresh = CType(Activator.CreateInstance(GetType(DatabaseSettings), True), DatabaseSettings)
        ' The second Save runs after the fresh read, so the fresh instance still sees station 4,
        ' while the stored station goes back to 1 for the other tests.
        settings.Save()
        Assert.Equal(settings.Server, fresh.Server)
        Assert.Equal(settings.DataPath, fresh.DataPath)
        Assert.Equal(settings.DBName, fresh.DBName)
        Assert.Equal(4, fresh.Station)
    End Sub

    <Fact>
    Public Sub APermissionIsGrantedByItsCharacterOnly()
        Dim line As String = New String("N"c, 200)
        ' Remove then Insert swaps in ChrW(2) at the position of SellCashDrop. Every other
        ' position stays 'N', so a neighbouring permission stays refused.
        Dim granted As String = line.Remove(Permissions.PermissionFor.SellCashDrop, 1).Insert(Permissions.PermissionFor.SellCashDrop, ChrW(2))
        Assert.True(Permissions.CheckPermission(granted, Permissions.PermissionFor.SellCashDrop))
        Assert.False(Permissions.CheckPermission(granted, Permissions.PermissionFor.Sell_AddItemsInvt))
        ' A Nothing permission string is refused rather than raising an error.
        Assert.False(Permissions.CheckPermission(Nothing, Permissions.PermissionFor.SellCashDrop))
    End Sub
End Class
