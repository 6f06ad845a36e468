' Customer converts between a DBNames record and an in-memory customer and back. Load and
' LoadAllActive query DBNames with DBCondition lists and pass each match through Initialize, which
' parses yyyyMMdd date strings and builds the address list. Save rewrites the stored record found
' by ARCode. SaveNew creates a record, takes back the ARCode and NameID it was given, and appends
' a line to NamesAdded.txt. PrinterContainer is a lazily built single instance that wraps each
' numbered printer configuration and sets the shared PrinterOn flag.
Imports CAP.Configuration
Imports CAP.Model.Domain

Namespace Model.Domain
    Public Class Customer
        Public Property ARCode As String
        Public Property Business As String
        Public Property FirstName As String
        Public Property LastName As String
        Public Property Phone As String
        Public Property PhoneExtn As String
        Public Property Fax As String
        Public Property Email As String
        Public Property CellPhone As String
        Public Property Zip As String
        Public Property Street As String
        Public Property Street2 As String
        Public Property City As String
        Public Property State As String
        Public Property Balance As Decimal
        Public Property BalanceFwd As Decimal
        Public Property TotalSales As Decimal
        Public Property LastSaleDate As Date
        Public Property Limit As Decimal
        Public Property PriceLevel As Char
        Public Property Country As String
        Public Property Discount As String
        Public Property MailCode As String
        Public Property TaxCode As String
        Public Property FreqBuyer As String
        Public Property Notes As Boolean
        Public Property CustomerID As Integer
        Public Property Membership As Char
        Public Property MembType As Char
        Public Property MSTartDate As Date
        Public Property MExpiryDate As Date
        Public Property FrequentBuyerO As FrequentBuyer
        Public Property LocalTaxRate As Decimal = -2
        Public Property Address As List(Of Address)

        ''' <summary>
        ''' Stays Nothing until the property is read or assigned. Save and SaveNew test this field,
        ''' so additional info is written only when it was touched.
        ''' </summary>
        Private mAdditionalInformation As List(Of CustomerAdditionalInfo)
        Public Property AdditionalInformation As List(Of CustomerAdditionalInfo)
            Get
                ' The list is loaded from the store by trimmed ARCode on the first read, unless one
                ' was assigned through the setter. Later reads return the same list.
                If mAdditionalInformation Is Nothing Then
                    mAdditionalInformation = CustomerAdditionalInfo.LoadList(Trim(ARCode))
                End If
                ' Covers LoadList returning Nothing, so callers always get a list and never
                ' Nothing.
                If mAdditionalInformation Is Nothing Then
                    mAdditionalInformation = New List(Of CustomerAdditionalInfo)
                End If
                Return mAdditionalInformation
            End Get
            Set(value As List(Of CustomerAdditionalInfo))
                mAdditionalInformation = value
            End Set
        End Property

        ''' <summary>
        ''' "Empty" is the same value Load sets when no usable record is found, so an unsaved
        ''' customer looks like a missing one until SaveNew assigns a real code.
        ''' </summary>
        Public Sub New()
            'default value
            ARCode = "Empty"
        End Sub

        ''' <summary>
        ''' Dates come in as digit strings: the first four characters are the year, characters 5 and
        ''' 6 are the month and the last two are the day. A trimmed string of five characters or
        ''' fewer leaves the Date at its default.
        ''' </summary>
        Private Shared Function Initialize(lDBNames As DBNames) As Customer
            Dim tmpCustomer As New Customer
            With tmpCustomer
                .ARCode = lDBNames.Arcode
                .Business = lDBNames.Business
                .CellPhone = lDBNames.CellPhone
                .Email = lDBNames.Email
                .Fax = lDBNames.Fax
                ' Unlike the membership dates below, this parse has no Try block, so a non-numeric
                ' or impossible value raises an exception out of Initialize.
                If Trim(lDBNames.sDate).Length > 5 Then 'Assume it is a date otherwise fixed default date will be set
                    Dim year As Integer = CInt(Microsoft.VisualBasic.Left(lDBNames.sDate, 4))
                    Dim month As Integer = CInt(Mid(lDBNames.sDate, 5, 2))
                    Dim day As Integer = CInt(Microsoft.VisualBasic.Right(lDBNames.sDate, 2))
                    .LastSaleDate = New Date(year, month, day)
                End If
                .FirstName = lDBNames.FirstName
                .LastName = lDBNames.LastName
                .Street = lDBNames.Address
                .Street2 = lDBNames.Address2
                .City = lDBNames.City
                .State = lDBNames.State
                .Zip = lDBNames.Zip
                .Phone = lDBNames.Phone
                .PhoneExtn = lDBNames.PhoneExtn
                .Country = lDBNames.Country
                .Balance = lDBNames.Balance
                .BalanceFwd = lDBNames.BalanceFwd
                .TotalSales = lDBNames.TotalSales
                .Limit = lDBNames.Limit
                ' Street, City and the other fields are assigned above, before the customer is
                ' passed to the Address constructor. The resulting address goes to index 0, ahead
                ' of the loaded list, only when its Line1 is not blank.
                .Address = CAP.Model.Domain.Address.LoadList(tmpCustomer.ARCode)

                Dim tmpAddress As New Address(tmpCustomer)
                If Trim(tmpAddress.Line1) <> "" Then
                    .Address.Insert(0, tmpAddress)
                End If

                .PriceLevel = lDBNames.PriceLevel
                .Discount = lDBNames.Discount
                .MailCode = lDBNames.Mail
                .TaxCode = lDBNames.TaxCode
                .FreqBuyer = lDBNames.FreqBuyer
                .CustomerID = lDBNames.NameID
                ' Only "Y" gives True; any other value, including blank, gives False.
                If lDBNames.Notes = "Y" Then .Notes = True Else .Notes = False
                .Membership = lDBNames.Membership
                .MembType = lDBNames.MembType
                ' A failed parse is swallowed and leaves MExpiryDate at its default value. The
                ' same holds for MSTartDate below.
                Try
                    If Trim(lDBNames.MDateExpiry).Length > 5 Then 'Assume it is a date otherwise fixed default date will be set
                        Dim year As Integer = CInt(Microsoft.VisualBasic.Left(lDBNames.MDateExpiry, 4))
                        Dim month As Integer = CInt(Mid(lDBNames.MDateExpiry, 5, 2))
                        Dim day As Integer = CInt(Microsoft.VisualBasic.Right(lDBNames.MDateExpiry, 2))
                        .MExpiryDate = New Date(year, month, day)
                    End If
                Catch ex As Exception

                End Try
                Try
                    If Trim(lDBNames.MDateStart).Length > 5 Then 'Assume it is a date otherwise fixed default date will be set
                        Dim year As Integer = CInt(Microsoft.VisualBasic.Left(lDBNames.MDateStart, 4))
                        Dim month As Integer = CInt(Mid(lDBNames.MDateStart, 5, 2))
                        Dim day As Integer = CInt(Microsoft.VisualBasic.Right(lDBNames.MDateStart, 2))
                        .MSTartDate = New Date(year, month, day)
                    End If
                Catch ex As Exception

                End Try
                'Load Frequent buyer information if customer is a Frequent Buyer.
                If .FreqBuyer = "Y" Then .FrequentBuyerO = New FrequentBuyer(.ARCode)
            End With
            Return tmpCustomer
        End Function

        ''' <summary>
        ''' A record with Business "Empty" or DeleteFlag "D" produces a fresh Customer with ARCode
        ''' "Empty". Callers should test ARCode rather than Nothing.
        ''' </summary>
        Public Shared Function Load(ARcode As String) As Customer
            Dim custom As New Customer
            Dim cust As New DBNames
            Dim lstDBConditions As New List(Of DBCondition)
            Dim myCondition As DBCondition
            myCondition = New DBCondition("ARCode", "=", ARcode, "Where")
            lstDBConditions.Add(myCondition)
            cust = DBNames.Load(lstDBConditions)
            If (cust.Business = "Empty" Or cust.DeleteFlag = "D") Then
                custom.ARCode = "Empty"
            Else
                custom = Initialize(cust)
            End If
            Return custom
        End Function

        ''' <summary>
        ''' Same as the ARCode overload, but the condition is on NameID, with the integer passed as
        ''' a string.
        ''' </summary>
        Public Shared Function Load(CustomerID As Integer) As Customer
            Dim custom As New Customer
            Dim cust As New DBNames
            Dim lstDBConditions As New List(Of DBCondition)
            Dim myCondition As DBCondition
            myCondition = New DBCondition("NameID", "=", CStr(CustomerID), "Where")
            lstDBConditions.Add(myCondition)
            cust = DBNames.Load(lstDBConditions)
            If (cust.Business = "Empty" Or cust.DeleteFlag = "D") Then
                custom.ARCode = "Empty"
            Else
                custom = Initialize(cust)
            End If
            Return custom
        End Function

        ''' <summary>
        ''' The DeleteFlag condition is inserted at index 0 of the caller's own list, so that list
        ''' changes. Passing the same list twice adds the condition twice. The loop checks the flag
        ''' again before it calls Initialize.
        ''' </summary>
        Public Shared Function LoadAllActive(Optional lstDBConditions As List(Of DBCondition) = Nothing) As List(Of Customer)
            Dim i As List(Of Customer) = New List(Of Customer)
            Dim lstCustNames As List(Of DBNames) = New List(Of DBNames)
            If lstDBConditions Is Nothing Then
                lstDBConditions = New List(Of DBCondition)
                lstDBConditions.Add(New DBCondition("DeleteFlag", "<>", "D", "Where"))
            Else
                lstDBConditions.Insert(0, New DBCondition("DeleteFlag", "<>", "D", "Where"))
            End If
            lstCustNames = DBNames.LoadList(lstDBConditions)


            For Each Custom As DBNames In lstCustNames
                If (Custom.DeleteFlag <> "D") Then
                    i.Add(Initialize(Custom))
                End If
            Next

            Return i
        End Function

        ''' <summary>
        ''' Add to balance when customer pays on account. Returns true if successful.
        ''' </summary>
        Public Function PayOnAccount(Amount As Decimal) As Boolean
            ' Changes the in-memory Balance only; nothing is stored until Save. Always returns
            ' True. Example: Balance 100 and PayOnAccount(25) gives 125.
            Balance += Amount
            Return True
        End Function

        ''' <summary>
        ''' Repays amount on account.
        ''' </summary>
        Public Sub ReceiveOnAccount(Amount As Decimal)
            ' Subtracts from the in-memory Balance; from 125, ReceiveOnAccount(25) returns it to
            ' 100.
            Balance -= Amount
        End Sub

        ''' <summary>
        ''' Loads the existing record by ARCode and overwrites its fields. Country, PriceLevel,
        ''' Discount, TaxCode and Limit are not written here, so those keep their stored values.
        ''' </summary>
        Public Sub Save()
            Dim tDBNames As DBNames
            Dim lstDBConditions As New List(Of DBCondition)
            Dim myCondition As DBCondition

            myCondition = New DBCondition("ARCode", "=", ARCode, "Where")
            lstDBConditions.Add(myCondition)

            tDBNames = DBNames.Load(lstDBConditions)
            With tDBNames
                .Arcode = ARCode
                .Business = Business
                .CellPhone = CellPhone
                .Email = Email
                .Fax = Fax
                .FirstName = FirstName
                .LastName = LastName
                .Address = Street
                .Address2 = Street2
                .City = City
                .State = State
                .Zip = Zip
                .Phone = Phone
                .PhoneExtn = PhoneExtn
                .Balance = Balance
                .BalanceFwd = BalanceFwd
                .TotalSales = TotalSales
                ' An unset Date formats as "00010101". That is longer than five characters, so
                ' Initialize reads it back as year 1, month 1, day 1 on the next load.
                .sDate = LastSaleDate.ToString("yyyyMMdd")
                .FreqBuyer = FreqBuyer
                .NameID = CustomerID
                If Notes = True Then .Notes = "Y" Else .Notes = "N"
                .Membership = Membership
                .MembType = MembType
                .MDateExpiry = MExpiryDate.ToString("yyyyMMdd")
                .MDateStart = MSTartDate.ToString("yyyyMMdd")
            End With
            tDBNames.Save()

            ' Each entry is saved under the current ARCode. A Failed result does not stop the loop
            ' or Save.
            If Not mAdditionalInformation Is Nothing Then
                For Each aInfo As CustomerAdditionalInfo In mAdditionalInformation
                    If aInfo.Save(ARCode) = SaveResult.Failed Then
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Starts from a new DBNames with no ARCode or NameID set. Remarks goes only into the log
        ''' line, not into the record.
        ''' </summary>
        Public Sub SaveNew(Optional Remarks As String = "")
            'save record in DBname file
            Dim tDBNames As New DBNames

            With tDBNames
                .Business = Business
                .Country = Country
                .PriceLevel = PriceLevel
                .Discount = Discount
                .TaxCode = TaxCode
                .Limit = Limit
                .CellPhone = CellPhone
                .Email = Email
                .Fax = Fax
                .FirstName = FirstName
                .LastName = LastName
                .Address = Street
                .Address2 = Street2
                .City = City
                .State = State
                .Zip = Zip
                .Phone = Phone
                .PhoneExtn = PhoneExtn
                .Balance = Balance
                .BalanceFwd = BalanceFwd
                .TotalSales = TotalSales
                .sDate = LastSaleDate.ToString("yyyyMMdd")
                .FreqBuyer = FreqBuyer
                If Notes = True Then .Notes = "Y" Else .Notes = "N"
                .Membership = Membership
                .MembType = MembType
                .MDateExpiry = MExpiryDate.ToString("yyyyMMdd")
                .MDateStart = MSTartDate.ToString("yyyyMMdd")
            End With
            tDBNames.Save()

            ' The code and ID are read back from tDBNames after its Save. The log line and the
            ' additional info below depend on these values.
            ARCode = tDBNames.Arcode
            CustomerID = tDBNames.NameID
            ' Tab-separated fields: the run date, ARCode, last and first name, street, city,
            ' state, zip, country, phone and Remarks.
            Dim logEntry As String = Now.ToString("yyyyMMdd") & vbTab & ARCode & vbTab & LastName & vbTab & FirstName & vbTab & _
                                     Street & vbTab & City & vbTab & State & vbTab & Zip & vbTab _
                                     & Country & vbTab & Phone & vbTab & Remarks
            Dim FilePath As String = DatabaseSettings.GetDatabaseSetting.DataPath & "\NamesAdded.txt"
            ' The True argument opens the file in append mode, so each new customer adds one line;
            ' the file is created if it is missing.
            Dim writer As New System.IO.StreamWriter(FilePath, True)
            writer.WriteLine(logEntry)
            writer.Close()

            If Not mAdditionalInformation Is Nothing Then
                For Each aInfo As CustomerAdditionalInfo In mAdditionalInformation
                    If aInfo.Save(ARCode) = SaveResult.Failed Then
                    End If
                Next
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Built once through Instance. Its list index matches the printer configuration index, so
    ''' Printer(n) finds configuration n.
    ''' </summary>
    Public Class PrinterContainer
        Private lstPrinters As List(Of IPrinter)
        Private Shared mPrinterContainer As PrinterContainer
        ''' <summary>
        ''' Set by every Printer call: True when the list has any entry, False when it is empty.
        ''' </summary>
        Public Property exists As Boolean
        ''' <summary>
        ''' Reads configurations 0, 1, 2 and so on until the name is blank. Example: OPOS at 0, an
        ''' unknown type at 1, Win at 2 and a blank at 3 give the list [Opos, Nothing, Win].
        ''' </summary>
        Private Sub New()
            Dim lPrinter As Configuration.Printer
            lPrinter = New Configuration.Printer(0)
            ' The shared flag is cleared first, then set to True if any wrapped printer reports
            ' PrinterOn.
            Configuration.Printer.PrinterOn = False
            ' Configuration 0 is already read above, so the next index to fetch is 1.
            Dim i = 1
            lstPrinters = New List(Of IPrinter)
            Do While lPrinter.PrinterName > " "
                If lPrinter.PrinterType = "OPOS" Then
                    Dim lOposPrinter As IPrinter = New OposPrinter(lPrinter)
                    lstPrinters.Add(lOposPrinter)
                    If lOposPrinter.PrinterOn Then _
                         Configuration.Printer.PrinterOn = True
                ElseIf lPrinter.PrinterType = "Win" Then
                    Dim lWinPrinter As IPrinter = New WinPrinter(lPrinter)
                    lstPrinters.Add(lWinPrinter)
                    If lWinPrinter.PrinterOn Then _
                        Configuration.Printer.PrinterOn = True
                Else
                    ' Nothing holds the slot so that later printers keep their configuration
                    ' index.
                    lstPrinters.Add(Nothing)
                End If
                lPrinter = New Configuration.Printer(i)
                i = i + 1
            Loop
        End Sub

        ''' <summary>
        ''' The first call runs the constructor and reads the configurations; later calls return the
        ''' same object without reading them again.
        ''' </summary>
        Public Shared Function Instance() As PrinterContainer

            If mPrinterContainer Is Nothing Then
                mPrinterContainer = New PrinterContainer
            End If
            Instance = mPrinterContainer
        End Function

        ''' <summary>
        ''' An index of -1, or an index whose slot is Nothing, returns entry 0. With [Opos, Nothing,
        ''' Win], Printer(1) returns the Opos printer. An index past the end raises
        ''' ArgumentOutOfRangeException. If entry 0 is itself Nothing, the result is Nothing.
        ''' </summary>
        Public Function Printer(Optional index As Integer = 0) As IPrinter
            exists = False
            If lstPrinters.Count > 0 Then
                exists = True
                If index = -1 Then
                    Return lstPrinters(0)
                Else
                    If lstPrinters(index) Is Nothing Then
                        Return lstPrinters(0)
                    Else
                        Return lstPrinters(index)
                    End If
                End If
            Else
                Return Nothing
            End If
        End Function
    End Class

End Namespace
