Imports System.Globalization
Imports System.IO
Imports CAP.Model.Domain

''' <summary>
''' CAP as a library: settings pointed at a new database made from schema.sql, a store with two
''' items, and one sale rung up, paid in cash and saved.
''' </summary>
Module Program
    Sub Main()
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        ' CAP reads queries.xml from the working directory.
        Directory.SetCurrentDirectory(here)

        ' The settings CAP reads: the database server folder and name, the data folder, the station.
        Dim root As String = Path.Combine(Path.GetTempPath(), "cap-example")
        If Directory.Exists(root) Then Directory.Delete(root, True)
        Dim data As String = Path.Combine(root, "data")
        Directory.CreateDirectory(data)
        For Each f In Directory.GetFiles(Path.Combine(here, "DataPath"))
            File.Copy(f, Path.Combine(data, Path.GetFileName(f)))
        Next
        SaveSetting("CAP Settings", "DATABASE", "Provider", "SQLOLEDB")
        SaveSetting("CAP Settings", "DATABASE", "Server", root)
        SaveSetting("CAP Settings", "DATABASE", "DBName", "CAPDATA8")
        SaveSetting("CAP Settings", "DATABASE", "DATAPATH", data)
        SaveSetting("CAP Settings", "DATABASE", "STATION", "1")

        ' A database made from the schema, with store 1 (tax A 8%), station 1, the tenders, a
        ' salesperson ('01', password 1234) and two items.
        File.WriteAllBytes(Path.Combine(root, "CAPDATA8.db"), New Byte() {})
        Execute(File.ReadAllText(Path.Combine(here, "schema.sql")))
        Execute("INSERT INTO Common (StoreNumber, CountryID, OrderOfLookup, TaxRate1) VALUES (1, 0, 'I', 8);" &
                "INSERT INTO Stations (Station) VALUES (1);" &
                "INSERT INTO TenderTypes (TenderID, Description, TenderType) VALUES (0, 'On Account', 0), (1, 'Cash', 1), (2, 'Check', 2);" &
                "INSERT INTO SalesCode (SalesCode, StoreNumber, ShortCut, FullName, Password, Permissions, ResetPwdDate) VALUES ('01', 1, 'AB', 'Ann Baker', 'BD20832811ABAB53974C38D2CE88BAD2', 'YYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYY', '2099-12-31');" &
                "INSERT INTO Departments (DeptCode, Department, TaxCode) VALUES ('100.000.001', 'Hardware', 'A');" &
                "INSERT INTO Invt1 (SL, ItemID, Description, Price, Cost, QtyOnHand, TaxCode, DeptCode, RecordNum) VALUES " &
                "('10000010', 'HAMMER', 'Claw hammer', 12.5, 6, 10, 'A', '100.000.001', 101), ('10000020', 'NAILS', 'Box of nails', 3.75, 1, 50, 'A', '100.000.001', 102);")

        ' The sale: log in, two hammers and a box of nails, 40.00 in cash, saved without a receipt.
        SalesCode.LoginUser("01", "1234")
        Sale.AddItem("HAMMER", 2)
        Dim s As Sale = Sale.AddItem("NAILS")
        s.AddCash(40)
        Dim change As Decimal = s.ChangeDue
        s.Save(False)

        Dim c = CultureInfo.InvariantCulture
        Console.WriteLine("Invoice {0}: {1} lines, subtotal {2}, tax {3}, total {4}, cash 40.00, change {5}",
                          s.Invoice, s.getModelLineItems.Count, s.SubTotal.ToString("0.00", c), s.sTax.ToString("0.00", c),
                          s.Total.ToString("0.00", c), change.ToString("0.00", c))
    End Sub

    ''' <summary>
    ''' Runs SQL on CAP's own connection. Off Windows that is the SQL Server stand-in (stubs/OleDb)
    ''' compiled into CAP.dll, whose OleDb types this program cannot name beside System.Data's.
    ''' </summary>
    Sub Execute(sql As String)
        Dim con As Object = CAP.Data.DBMgr.getDBConnection().DBConnection()
        Dim cmd As Object = Activator.CreateInstance(con.GetType().Assembly.GetType("System.Data.OleDb.OleDbCommand"), sql, con)
        cmd.ExecuteNonQuery()
    End Sub
End Module
