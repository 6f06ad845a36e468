-- The rows every test starts from: store 1, station 1, the three basic tenders, one salesperson
-- and one taxable department.
INSERT INTO Common (StoreNumber, CountryID, OrderOfLookup, TaxRate1) VALUES (1, 0, 'I', 8);
INSERT INTO Stations (Station) VALUES (1);
INSERT INTO TenderTypes (TenderID, Description, TenderType, EDC, Drawer, PrintReceipt) VALUES (0, 'On Account', 0, 'N', 'N', 'Y');
INSERT INTO TenderTypes (TenderID, Description, TenderType, EDC, Drawer, PrintReceipt) VALUES (1, 'Cash', 1, 'N', 'Y', 'Y');
INSERT INTO TenderTypes (TenderID, Description, TenderType, EDC, Drawer, PrintReceipt) VALUES (2, 'Check', 2, 'N', 'Y', 'Y');
INSERT INTO SalesCode (SalesCode, StoreNumber, ShortCut, FullName, Password, Permissions, ResetPwdDate) VALUES ('01', 1, 'AB', 'Ann Baker', '1234', 'YYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYY', '2099-12-31');
INSERT INTO Departments (DeptCode, Department, TaxCode) VALUES ('01', 'General', 'A');
