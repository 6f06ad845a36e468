-- The rows every test starts from: store 1 (layaways configured), station 1 (store number, ship-to
-- phone, business and address left off invoices), the three basic tenders, one salesperson and one
-- taxable department. CAP stores a salesperson's password encrypted (DBSalesCode.EncryptPassword,
-- keyed by code, store and short cut): '01' / 'AB' in store 1 logs in with '1234'.
INSERT INTO Common (StoreNumber, CountryID, OrderOfLookup, TaxRate1, StartupFee, CancelFee, MinPercent, MinDollar, PullLayaway) VALUES (1, 0, 'I', 8, 5, 10, 10, 25, 'Y');
INSERT INTO Stations (Station, InvOptStore, InvOptCPhone, InvOptBus, InvOptAddr) VALUES (1, 'N', 'N', 'N', 'N');
INSERT INTO TenderTypes (TenderID, Description, TenderType, EDC, Drawer, PrintReceipt) VALUES (0, 'On Account', 0, 'N', 'N', 'Y');
INSERT INTO TenderTypes (TenderID, Description, TenderType, EDC, Drawer, PrintReceipt) VALUES (1, 'Cash', 1, 'N', 'Y', 'Y');
INSERT INTO TenderTypes (TenderID, Description, TenderType, EDC, Drawer, PrintReceipt) VALUES (2, 'Check', 2, 'N', 'Y', 'Y');
INSERT INTO SalesCode (SalesCode, StoreNumber, ShortCut, FullName, Password, Permissions, ResetPwdDate) VALUES ('01', 1, 'AB', 'Ann Baker', 'BD20832811ABAB53974C38D2CE88BAD2', 'YYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYY', '2099-12-31');
INSERT INTO Departments (DeptCode, Department, TaxCode) VALUES ('001.000.001', 'General', 'A');
