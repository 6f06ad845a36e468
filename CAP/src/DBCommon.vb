''' <summary>
''' Holds the program's shared "Common" settings record: company contact details, tax rules, access
''' flags, fees, backup options and tender types. GetCommon creates an empty instance and passes it,
''' an empty condition list and the table name to the inherited DBTable.Load, whose result it
''' returns. Initalize copies named columns from an OleDb reader into the properties through the
''' inherited Read helper. It also gathers the numbered columns TaxRate1 to TaxRate5 and ShippingSL1
''' to ShippingSL3 into lists, which the constructor must have created first.
''' </summary>
Public Class DBCommon
    Inherits DBTable
    ''' <summary>
    ''' Table name handed to DBTable.Load by GetCommon.
    ''' </summary>
    Private Const DBName As String = "Common"

#Region "Properties"
    Public Property ProgramVersion As String
    Public Property DupID As Char
    Public Property Cname As String
    Public Property Caddress As String
    Public Property Ccity As String
    Public Property Cstate As String
    Public Property Czip As String
    Public Property CPhone As String
    Public Property CFax As String
    Public Property MandatoryName As Char
    Public Property RequestedTicket As Integer
    Public Property MaxStations As Integer 'Under E files
    Public Property USEurope As Char
    Public Property Cups As String
    ''' <summary>
    ''' Filled by Initalize in column order, so index 0 holds ShippingSL1, index 1 ShippingSL2 and
    ''' index 2 ShippingSL3.
    ''' </summary>
    Public Property ShippingSL As List(Of String) 'Load 3 Shipping SL's
    Public Property Backup As Char
    Public Property PackMode As String

    Public Property PONumber As Integer
    Public Property StoreNumber As Integer

    Public Property Accounting As String
    Public Property AutoPhoneFormat As Char
    Public Property AutoPhoneNames As Char
    Public Property OrderOfLookup As Char
    Public Property DefaultARCode As Char
    Public Property D2 As String
    Public Property MultiStore As Char
    Public Property D5 As String

    ''' <summary>
    ''' Filled by Initalize in column order, so TaxRate(0) is the TaxRate1 column and TaxRate(4) is
    ''' TaxRate5.
    ''' </summary>
    Public Property TaxRate As List(Of Double) 'load 5 tax rates
    Public Property TaxRateAbove As Double
    Public Property TaxRate2nd As Double
    Public Property TaxCity As Char
    Public Property TaxRound As Char
    Public Property TaxLineTot As Char
    Public Property NoTaxOnFirst As Decimal
    Public Property TaxAdjust As Decimal
    Public Property PrTagTax As Char

    Public Property CreditService As Char
    Public Property Password As String
    Public Property AccessAcount As Char
    Public Property AccessInventory As Char
    Public Property AccessConfig As Char
    Public Property AccessOrder As Char
    Public Property AccessVoid As Char
    Public Property AccessReports As Char
    Public Property AccessMargin As Char
    Public Property AccessCost As Char
    Public Property AccessQty As Char

    Public Property CRLimmitActive As Char
    Public Property SlipPrint As String
    Public Property UpperCaseItemID As Char
    Public Property UpperCaseSL As Char
    Public Property POExportType As Char 'X- Excel T- text P- PDF
    Public Property NamePreFIll As Char
    Public Property CheckStateCode As String
    Public Property CheckCompany As String
    Public Property FullBack As Char
    Public Property StaFullBack As Integer
    Public Property FullBackTime As Char
    Public Property TaxSearch2nd As Char
    Public Property TaxLabel2nd As String
    Public Property HelpPhone As String
    Public Property HelpFax As String
    Public Property ReprintMessage As String 'D117 29 - 70
    Public Property NickelAdjust As Char
    Public Property StartupFee As Decimal
    Public Property CancelFee As Decimal
    Public Property MinPercent As Decimal
    Public Property MinDollar As Decimal

    Public Property PullLayaway As Char 'Conditonal u files
    Public Property NewQty As Char 'Conditonal u files
    Public Property TaxCodeRateAbove As Char
    Public Property BackTime As Char
    Public Property WeeklyNum As Integer 'Weeks Backup 
    Public Property DailyNum As Integer 'Days Backup
    Public Property MinFreeSpace As Integer
    Public Property POPrintPM As Char 'Print Work Order Slip
    Public Property MinPriceWarn As Char
    Public Property DMargin As Double
    Public Property ICV As Char 'E file Intergraded credit cards
    Public Property WinPOFlag As Char 'E file
    Public Property AllowChangeDiscount As Char 'E file
    Public Property CCountry As String
    Public Property Incrementitems As Char
    Public Property CountryID As Integer
    Public Property Email As String
    Public Property spare As String
    ''' <summary>
    ''' Created empty by the constructor; Initalize adds nothing to it.
    ''' </summary>
    Public Property TenderType As List(Of DBCommonTender) 'Load tender types array 27 Cap Extra Field
    Public Property Security As String
    Public Property BreakPoint As Decimal
#End Region

    ''' <summary>
    ''' The three lists must exist before Initalize calls Add on them, otherwise those calls would
    ''' fail on Nothing.
    ''' </summary>
    Public Sub New()
        Me.ShippingSL = New List(Of String)
        Me.TaxRate = New List(Of Double)
        Me.TenderType = New List(Of DBCommonTender)
    End Sub

    ''' <summary>
    ''' Reads each column by name, so the reader must expose every name used below. The lists are
    ''' appended to, never cleared, so calling this twice on one instance leaves 10 tax rates and 6
    ''' shipping entries.
    ''' </summary>
    Public Sub Initalize(pReader As OleDb.OleDbDataReader)
        ' These locals are reset before each numbered column is read. If Read leaves its target
        ' unchanged, the list entry therefore falls back to 0.0 or " " rather than the previous
        ' column's value.
        Dim rateValue As Double = 0.0
        Dim shippingValue As String = " "


        Read(Me.StoreNumber, pReader, "StoreNumber")
        Read(Me.CountryID, pReader, "CountryID")
        Read(Me.OrderOfLookup, pReader, "OrderOfLookup")
        ' Caddress is filled from the WebAddress column.
        Read(Me.Caddress, pReader, "WebAddress")
        Read(Me.CPhone, pReader, "CPhone")

        Read(Me.StoreNumber, pReader, "StoreNumber")

        ' TaxRate1 is held here while the other tax fields are read. It is only appended further
        ' down, yet still lands first in the list.
        Read(rateValue, pReader, "TaxRate1")

        Read(Me.USEurope, pReader, "USEurope")
        Read(Me.MandatoryName, pReader, "MandatoryName")
        Read(Me.CRLimmitActive, pReader, "CRLimmitActive")
        Read(Me.MinPriceWarn, pReader, "MinPriceWarn")
        Read(Me.TaxSearch2nd, pReader, "TaxSearch2nd")
        Read(Me.TaxLabel2nd, pReader, "TaxLabel2nd")

        Read(Me.TaxRateAbove, pReader, "TaxRateAbove")
        Read(Me.TaxRate2nd, pReader, "TaxRate2nd")
        Read(Me.TaxCity, pReader, "TaxCity")
        Read(Me.TaxRound, pReader, "TaxRound")
        Read(Me.TaxLineTot, pReader, "TaxLineTot")
        Read(Me.NoTaxOnFirst, pReader, "NoTaxOnFirst")
        Read(Me.TaxAdjust, pReader, "TaxAdjust")
        Read(Me.PrTagTax, pReader, "PrTagTax")
        Read(Me.BreakPoint, pReader, "BreakPoint")

        ' First Add, so this value becomes TaxRate(0). Example: if TaxRate1 holds 0.07, TaxRate(0)
        ' is 0.07.
        Me.TaxRate.Add(rateValue)

        ' Reset before each later rate so a skipped read yields 0.0 instead of repeating the
        ' earlier rate.
        rateValue = 0.0
        Read(rateValue, pReader, "TaxRate2")
        Me.TaxRate.Add(rateValue)

        rateValue = 0.0
        Read(rateValue, pReader, "TaxRate3")
        Me.TaxRate.Add(rateValue)

        rateValue = 0.0
        Read(rateValue, pReader, "TaxRate4")
        Me.TaxRate.Add(rateValue)

        rateValue = 0.0
        Read(rateValue, pReader, "TaxRate5")
        Me.TaxRate.Add(rateValue)

        ' Clears the local after the fifth rate; it is not used again.
        rateValue = 0.0

        ' The shipping entries follow the same read-then-append pattern as the tax rates, with " "
        ' as the reset value.
        Read(shippingValue, pReader, "ShippingSL1")
        Me.ShippingSL.Add(shippingValue)

        shippingValue = " "
        Read(shippingValue, pReader, "ShippingSL2")
        Me.ShippingSL.Add(shippingValue)

        shippingValue = " "
        Read(shippingValue, pReader, "ShippingSL3")
        Me.ShippingSL.Add(shippingValue)

        shippingValue = " "
        ' From here on, values go straight into properties; no more lists are built.
        Read(Me.CreditService, pReader, "CreditService")

        Read(Me.StartupFee, pReader, "StartupFee")
        Read(Me.CancelFee, pReader, "CancelFee")
        Read(Me.MinPercent, pReader, "MinPercent")
        Read(Me.MinDollar, pReader, "MinDollar")

        Read(Me.PullLayaway, pReader, "PullLayaway")
        Read(Me.Security, pReader, "Security")
        ' The column name here is spelled "Cfax".
        Read(Me.CFax, pReader, "Cfax")
        Read(Me.Email, pReader, "Email")
        Read(Me.ReprintMessage, pReader, "ReprintMessage")

    End Sub

    ''' <summary>
    ''' An empty condition list places no filter on the query, and the new empty DBCommon is the
    ''' object handed to Load. Each call builds a fresh instance.
    ''' </summary>
    Public Shared Function GetCommon() As DBCommon
        Dim common As New DBCommon
        Dim conditions As New List(Of DBCondition)
        Return DBTable.Load(conditions, common, DBCommon.DBName)
    End Function


End Class
