' Holds store-wide settings copied from the DBCommon record, plus a county definition ID and a
' city tax table, and shares them through one cached instance. Instance builds the object through
' the private constructor on the first call. It replaces the object whenever the lookup order is a
' single space or the main record failed to load. The constructor runs three separate Try blocks,
' so an error in one shows a message box and the later loads still run. Only the first block sets
' the failure flag, so county or city tax errors never cause a rebuild.
Namespace Configuration
Public Class Common
    ''' <summary>
    ''' Shared cache returned by Instance; it is Nothing until the first call.
    ''' </summary>
    Private Shared mCommon As Common
    ''' <summary>
    ''' Set only when copying the main DBCommon record throws. Instance then builds a fresh object
    ''' on its next call, so a lasting database error shows its message box on every call.
    ''' </summary>
    Private mLoadFailed As Boolean
    Public Property Phone As String
    Public Property OrderOfLookup As Char
    Public Property TaxRate As List(Of Double)
    Public Property CreditService As Char
    Public Property Company As String
    Public Property WebSite As String
    Public Property StoreNumber As String
    Public Property StartupFee As Decimal
    Public Property CancelFee As Decimal
    Public Property MinPercent As Decimal
    Public Property MinDollar As Decimal
    Public Property PullLayaway As Boolean
    Public Property EDCProvider As String
    Public Property USEurope As Char
    Public Property MandatoryName As Char
    Public Property CRLimmitActive As Char
    Public Property AllowChangeDiscount As Char
    Public Property MinPriceWarn As Boolean
    Public Property Country As Integer
    Public Property Permissions As String
    Public Property Email As String
    Public Property Fax As String
    Public Property ReprintMessage As String
    Public Property TaxRateAbove As Double
    Public Property TaxRate2nd As Double
    Public Property TaxCity As Char
    Public Property TaxRound As Char
    Public Property TaxLineTot As Char
    Public Property NoTaxOnFirst As Double
    Public Property TaxAdjust As Double
    Public Property PrTagTax As Char
    Public Property BreakPoint As Decimal
    Public Property TaxSearch2nd As Char
    Public Property TaxLabel2nd As String
    Public Property CountyID As Integer
    Public Property CityTaxes As Dictionary(Of String, Decimal)

    ''' <summary>
    ''' Private so that callers go through Instance. Fields assigned before an exception keep their
    ''' values, and the rest stay at their defaults.
    ''' </summary>
    Private Sub New()
        Try
            Dim com As DBCommon = DBCommon.GetCommon
            Country = com.CountryID
            OrderOfLookup = com.OrderOfLookup
            TaxRate = com.TaxRate
            CreditService = com.CreditService
            Phone = com.CPhone
            WebSite = com.Caddress
            StoreNumber = com.StoreNumber
            StartupFee = com.StartupFee
            CancelFee = com.CancelFee
            MinPercent = com.MinPercent
            MinDollar = com.MinDollar
            USEurope = com.USEurope
            MandatoryName = com.MandatoryName
            CRLimmitActive = com.CRLimmitActive
            AllowChangeDiscount = com.AllowChangeDiscount
            Email = com.Email
            Fax = com.CFax
            ReprintMessage = com.ReprintMessage
            TaxRateAbove = com.TaxRateAbove
            TaxRate2nd = com.TaxRate2nd
            TaxCity = com.TaxCity
            TaxRound = com.TaxRound
            TaxLineTot = com.TaxLineTot
            NoTaxOnFirst = com.NoTaxOnFirst
            TaxAdjust = com.TaxAdjust
            PrTagTax = com.PrTagTax
            BreakPoint = com.BreakPoint
            ' Only an exact "Y" gives True; any other value, lowercase included, gives False.
            ' PullLayaway below follows the same rule.
            If com.MinPriceWarn = "Y" Then
                MinPriceWarn = True
            Else
                MinPriceWarn = False
            End If
            If com.PullLayaway = "Y" Then
                PullLayaway = True
            Else
                PullLayaway = False
            End If
            ' Maps the one- or three-letter security code to a provider name. A code not listed
            ' here leaves EDCProvider as Nothing.
            Select Case com.Security
                Case "M"
                    EDCProvider = "Mercury"
                Case "X"
                    EDCProvider = "Pax"
                Case "A"
                    EDCProvider = "Sage"
                Case "O"
                    EDCProvider = "PC-EFTPOS"
                Case "E"
                    EDCProvider = "NetEPay"
                Case "HRT"
                    EDCProvider = "HeartLand"
                Case Else
            End Select
        Catch ex As Exception
            ' MsgBox blocks the calling thread until the user dismisses it.
            mLoadFailed = True
            MsgBox("Error in Common New: " & ex.Message)
        End Try
        Try
            ' Runs even when the main load failed; on error CountyID stays 0.
            CountyID = DBAdditionalInfo.LoadDefinitionID("County")
        Catch ex As Exception
            MsgBox("Error in DBAdditionalInfo.LoadDefinitionID: " & ex.Message)
        End Try
        Try
            ' On error CityTaxes stays Nothing, so code reading it has to allow for that.
            CityTaxes = Model.Domain.Notes.LoadCityTaxes()
        Catch ex As Exception
            MsgBox("Error in LoadCityTaxes: " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' One point of entrance to the Common.
    ''' </summary>
    ''' <returns>The instance of the Common being used this session.</returns>
    ''' <remarks>The instance is regenerated when the order of lookup is blank.</remarks>
    Public Shared Function Instance() As Common
        If mCommon Is Nothing Then
            mCommon = New Common
        Else
            ' A single-space lookup order, or a failed load of the main record, triggers a rebuild.
            ' While the database holds a space, every call reads the database again.
            If mCommon.OrderOfLookup = " " OrElse mCommon.mLoadFailed Then
                mCommon = New Common
            End If
        End If


        Return mCommon
    End Function
End Class
End Namespace
