' Turns sections of an XML stylesheet document into typed settings objects for shared text, the
' customer account details screen and the customer details screen. Each constructor takes the
' whole document and the path of its parent node, appends its own element name, and reads each
' child through a fresh XMLPharser. Plain text comes from getString, and buttons come from
' ButtonTemplate, which also receives the section's directory string. The directory must therefore
' be read before any button in the same section. cCustomerSelect here only declares a private
' directory and two button properties.
#Region "Imports"

Imports System.IO
Imports System.Xml
Imports System.Data.SqlClient

#End Region

Namespace PresentationModel.StyleSheet
Partial Public Class XMLStyleSheet


#Region "Partial Class"

    Partial Public Class cCommon

        ''' <summary>
        ''' Reads the common section. XMLLevel gets "/common" appended, so every later value is a
        ''' child of that node. Because XMLLevel is passed ByVal, the longer path stays local and
        ''' the caller's string is unchanged. Example: called with "Style", the currency code is
        ''' read from "Style/common/currencyCode".
        ''' </summary>
        Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)

            Dim location As String
            ' One parser instance serves every read in this constructor, and no state is kept
            ' between calls here.
            Dim pharser As New XMLPharser


            XMLLevel = XMLLevel + "/common"

            ' Background and Font get the already-extended path, so they resolve their own
            ' elements below common rather than below the parent node.
            Background = New BackgroundTemplate(FullXML, XMLLevel)

            Font = New FontTemplate(FullXML, XMLLevel)

            ' location is rebuilt from XMLLevel for each value instead of being appended to, so
            ' each path stays exactly one level below common.
            location = XMLLevel + "/currencyCode"
            Me.currencyCode = pharser.getString(FullXML, location)

            location = XMLLevel + "/OfflineEDCWarning"
            Me.OfflineEDCWarning = pharser.getString(FullXML, location)

            location = XMLLevel + "/FrequentBuyerAward"
            Me.FrequentBuyerAward = pharser.getString(FullXML, location)

            location = XMLLevel + "/CashDropQ"
            Me.CashDropQ = pharser.getString(FullXML, location)

            location = XMLLevel + "/Rate"
            Me.Rate = pharser.getString(FullXML, location)

            location = XMLLevel + "/frmLayawayPullupTitle"
            Me.frmLayawayPullupTitle = pharser.getString(FullXML, location)


            location = XMLLevel + "/frmChangeDueTitle"
            Me.frmChangeDueTitle = pharser.getString(FullXML, location)

            location = XMLLevel + "/frmPullUpList"
            Me.frmPullUpList = pharser.getString(FullXML, location)

            location = XMLLevel + "/Name"
            Me.Name = pharser.getString(FullXML, location)

            location = XMLLevel + "/Reference"
            Me.Reference = pharser.getString(FullXML, location)

            location = XMLLevel + "/Date"
            ' The Date element is stored in oDate, so the property name differs from the element
            ' name.
            Me.oDate = pharser.getString(FullXML, location)

            location = XMLLevel + "/SalesCode"
            Me.SalesCode = pharser.getString(FullXML, location)

            location = XMLLevel + "/Total"
            Me.Total = pharser.getString(FullXML, location)

            location = XMLLevel + "/Qty"
            Me.Qty = pharser.getString(FullXML, location)

            location = XMLLevel + "/SL"
            Me.SL = pharser.getString(FullXML, location)

            location = XMLLevel + "/Description"
            Me.Description = pharser.getString(FullXML, location)

            location = XMLLevel + "/Price"
            Me.Price = pharser.getString(FullXML, location)

            location = XMLLevel + "/Invoice "
            Me.Invoice = pharser.getString(FullXML, location)

            location = XMLLevel + "/Station "
            Me.Station = pharser.getString(FullXML, location)

            location = XMLLevel + "/Store "
            Me.Store = pharser.getString(FullXML, location)

            location = XMLLevel + "/Subtotal "
            Me.Subtotal = pharser.getString(FullXML, location)

            location = XMLLevel + "/Amount"
            Me.Amount = pharser.getString(FullXML, location)

            location = XMLLevel + "/Balance"
            Me.Balance = pharser.getString(FullXML, location)

            location = XMLLevel + "/Currency"
            Me.Currency = pharser.getString(FullXML, location)

            location = XMLLevel + "/StateTaxMsg"
            Me.StateTaxMsg = pharser.getString(FullXML, location)

            location = XMLLevel + "/CityTaxMsg"
            Me.CityTaxMsg = pharser.getString(FullXML, location)

            location = XMLLevel + "/CountyTaxMsg"
            Me.CountyTaxMsg = pharser.getString(FullXML, location)

            location = XMLLevel + "/Void"
            ' The remaining values follow the same pattern; each string holds whatever getString
            ' returns for its path.
            Me.Void = pharser.getString(FullXML, location)

            location = XMLLevel + "/Charges"
            Me.Charges = pharser.getString(FullXML, location)

            location = XMLLevel + "/Payment"
            Me.Payment = pharser.getString(FullXML, location)

            location = XMLLevel + "/PaymentType"
            Me.PaymentType = pharser.getString(FullXML, location)

            location = XMLLevel + "/Save"
            Me.Save = pharser.getString(FullXML, location)

        End Sub

#Region "GetterSetter"

        ''' <summary>
        ''' Auto-implemented string properties filled once by the constructor; nothing in this class
        ''' changes them afterwards.
        ''' </summary>
        Public Property Rate As String

        Public Property OfflineEDCWarning As String

        Public Property CashDropQ As String

        Public Property Void As String

        Public Property Charges As String

        Public Property Payment As String

        Public Property PaymentType As String

        Public Property Save As String

#End Region

    End Class

    ''' <summary>
    ''' Reads the CustomerAccountDetails section: a hint string and three buttons that share the
    ''' section's directory value.
    ''' </summary>
    Public Class cCustomerAccountDetails

        ''' <summary>
        ''' XMLLevel is extended with "/CustomerAccountDetails" locally. Example: called with
        ''' "Style", the hint is read from "Style/CustomerAccountDetails/Hint".
        ''' </summary>
        Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)

            Dim location As String
            Dim pharser As New XMLPharser

            XMLLevel = XMLLevel + "/CustomerAccountDetails"

            ' Directory has to be read first because each ButtonTemplate below receives it. If
            ' this moved after the buttons, they would get Nothing, the default value of an unset
            ' String property.
            location = XMLLevel + "/directory"
            Me.Directory = pharser.getString(FullXML, location)

            location = XMLLevel + "/Hint"
            Me.Hint = pharser.getString(FullXML, location)

            ' Each button gets its own element path and the shared directory, so all three buttons
            ' resolve against the same directory value.
            location = XMLLevel + "/Search"
            Me.Search = New ButtonTemplate(FullXML, location, Me.Directory)

            location = XMLLevel + "/PrintGrid"
            Me.PrintGrid = New ButtonTemplate(FullXML, location, Me.Directory)

            location = XMLLevel + "/PrintStatement"
            Me.PrintStatement = New ButtonTemplate(FullXML, location, Me.Directory)

        End Sub

#Region "GetterSetter"

        ''' <summary>
        ''' Private: it is only used to pass the directory to the button templates while the
        ''' constructor runs.
        ''' </summary>
        Private Property Directory As String

        Public Property Search As ButtonTemplate
        Public Property PrintGrid As ButtonTemplate
        Public Property PrintStatement As ButtonTemplate

        Public Property Hint As String
        
#End Region

    End Class

    ''' <summary>
    ''' Reads the CustomerDetails section in two stages: navigation and action buttons directly
    ''' under the section, then label texts from its Labels child.
    ''' </summary>
    Public Class cCustomerDetails

        Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)

            Dim location As String
            Dim pharser As New XMLPharser

            ' Example: called with "Style", the directory is read from
            ' "Style/CustomerDetails/directory".
            XMLLevel = XMLLevel + "/CustomerDetails"

            location = XMLLevel + "/directory"
            ' Read before any button for the same reason as in cCustomerAccountDetails, because
            ' every ButtonTemplate here receives it.
            Me.Directory = pharser.getString(FullXML, location)

            location = XMLLevel + "/Forward"
            ' The Forward element fills NextName and the Back element fills PrevName, so the
            ' element names and property names do not match.
            Me.NextName = New ButtonTemplate(FullXML, location, Me.Directory)

            location = XMLLevel + "/Back"
            Me.PrevName = New ButtonTemplate(FullXML, location, Me.Directory)

            location = XMLLevel + "/EditName"
            Me.EditName = New ButtonTemplate(FullXML, location, Me.Directory)

            location = XMLLevel + "/Find"
            Me.Find = New ButtonTemplate(FullXML, location, Me.Directory)

            location = XMLLevel + "/Add"
            Me.Add = New ButtonTemplate(FullXML, location, Me.Directory)

            location = XMLLevel + "/History"
            Me.History = New ButtonTemplate(FullXML, location, Me.Directory)

            location = XMLLevel + "/AccountHistory"
            Me.AccountHistory = New ButtonTemplate(FullXML, location, Me.Directory)

            ' XMLLevel now points at the Labels node, and every later path is one level deeper
            ' than the button paths. The buttons have to be built before this reassignment.
            ' Example with "Style": "Style/CustomerDetails/Forward" for a button,
            ' "Style/CustomerDetails/Labels/FirstName" for a label.
            XMLLevel = XMLLevel + "/Labels"

            ' Labels are plain strings read with getString. Unlike the buttons, they do not use
            ' the directory.
            location = XMLLevel + "/FirstName"
            Me.labelFirstName = pharser.getString(FullXML, location)

            location = XMLLevel + "/LastName"
            Me.labelLastName = pharser.getString(FullXML, location)

            location = XMLLevel + "/Company"
            Me.labelCompany = pharser.getString(FullXML, location)

            location = XMLLevel + "/ARCode"
            Me.labelARCode = pharser.getString(FullXML, location)

            location = XMLLevel + "/Email"
            Me.labelEmail = pharser.getString(FullXML, location)

            location = XMLLevel + "/Phone"
            Me.labelPhone = pharser.getString(FullXML, location)

            location = XMLLevel + "/Cell"
            Me.labelCell = pharser.getString(FullXML, location)

            location = XMLLevel + "/Fax"
            Me.labelFax = pharser.getString(FullXML, location)

            location = XMLLevel + "/Address1"
            Me.labelAddress1 = pharser.getString(FullXML, location)

            location = XMLLevel + "/Address2 "
            Me.labelAddress2 = pharser.getString(FullXML, location)

            location = XMLLevel + "/City"
            Me.labelCity = pharser.getString(FullXML, location)

            location = XMLLevel + "/State"
            Me.labelState = pharser.getString(FullXML, location)

            location = XMLLevel + "/Zip"
            Me.labelZip = pharser.getString(FullXML, location)

            location = XMLLevel + "/Country"
            Me.labelCountry = pharser.getString(FullXML, location)

            location = XMLLevel + "/Total"
            Me.labelTotal = pharser.getString(FullXML, location)

            location = XMLLevel + "/Balance"
            Me.labelBalance = pharser.getString(FullXML, location)

            location = XMLLevel + "/Credit"
            Me.labelCredit = pharser.getString(FullXML, location)

            location = XMLLevel + "/Discount"
            Me.labelDiscount = pharser.getString(FullXML, location)

            location = XMLLevel + "/MailCode"
            Me.labelMailCode = pharser.getString(FullXML, location)

            location = XMLLevel + "/TaxCode"
            Me.labelTaxCode = pharser.getString(FullXML, location)

            location = XMLLevel + "/PriceLevel"
            Me.labelPriceLevel = pharser.getString(FullXML, location)

            location = XMLLevel + "/FreqBuyer"
            Me.labelFreqBuyer = pharser.getString(FullXML, location)

            location = XMLLevel + "/Ext"
            Me.labelExt = pharser.getString(FullXML, location)

            location = XMLLevel + "/Additional"
            Me.labelAdditional = pharser.getString(FullXML, location)

            location = XMLLevel + "/Notes"
            Me.labelNotes = pharser.getString(FullXML, location)

            location = XMLLevel + "/StartDate"
            Me.labelStartDate = pharser.getString(FullXML, location)

            location = XMLLevel + "/Goal"
            Me.labelGoal = pharser.getString(FullXML, location)

            location = XMLLevel + "/Reward"
            Me.labelReward = pharser.getString(FullXML, location)

            ' These last three labels are read like the rest, from elements directly under Labels.
            location = XMLLevel + "/CurrBalance"
            Me.labelCurrBalance = pharser.getString(FullXML, location)

            location = XMLLevel + "/TotalAward"
            Me.labelTotalAward = pharser.getString(FullXML, location)

            location = XMLLevel + "/Rewards"
            Me.labelRewards = pharser.getString(FullXML, location)

        End Sub

#Region "GetterSetter"

        ''' <summary>
        ''' Private, like the other sections' Directory, and only used as the argument for the
        ''' button templates.
        ''' </summary>
        Private Property Directory As String

        ''' <summary>
        ''' Button templates built in the constructor, each from its own element under
        ''' CustomerDetails.
        ''' </summary>
        Public Property NextName As ButtonTemplate
        Public Property PrevName As ButtonTemplate
        Public Property EditName As ButtonTemplate
        Public Property Find As ButtonTemplate
        Public Property Add As ButtonTemplate
        Public Property History As ButtonTemplate

        ''' <summary>
        ''' Built from the AccountHistory element, which sits beside History rather than inside it.
        ''' </summary>
        Public Property AccountHistory As ButtonTemplate

        ''' <summary>
        ''' Label texts, each filled from the element of the same suffix under
        ''' CustomerDetails/Labels.
        ''' </summary>
        Public Property labelFirstName As String
        Public Property labelLastName As String
        Public Property labelCompany As String
        Public Property labelARCode As String
        Public Property labelEmail As String
        Public Property labelPhone As String
        Public Property labelCell As String
        Public Property labelFax As String
        Public Property labelAddress1 As String
        Public Property labelAddress2 As String
        Public Property labelCity As String
        Public Property labelState As String
        Public Property labelZip As String
        Public Property labelCountry As String
        Public Property labelTotal As String
        Public Property labelBalance As String
        Public Property labelCredit As String
        Public Property labelDiscount As String
        Public Property labelMailCode As String
        Public Property labelTaxCode As String
        Public Property labelPriceLevel As String
        Public Property labelFreqBuyer As String
        Public Property labelExt As String
        Public Property labelAdditional As String
        Public Property labelNotes As String
        Public Property labelStartDate As String
        Public Property labelGoal As String
        Public Property labelReward As String

        ''' <summary>
        ''' Filled like the other labels; they are grouped apart but read from the same Labels node.
        ''' </summary>
        Public Property labelCurrBalance As String
        Public Property labelTotalAward As String
        Public Property labelRewards As String
#End Region


    End Class

    Partial Public Class cCustomerSelect

#Region "Getter/Setter"

        ''' <summary>
        ''' This part of cCustomerSelect only declares properties. Directory is private, as in the
        ''' sibling classes, and Details and Up are the button templates it exposes.
        ''' </summary>
        Private Property Directory As String
        ''buttons
        Public Property Details As ButtonTemplate
        Public Property Up As ButtonTemplate

#End Region

       
    End Class

#End Region
		
End Class

End Namespace
