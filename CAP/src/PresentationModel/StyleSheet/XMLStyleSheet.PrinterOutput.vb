' Reads price-check screen settings from a style sheet XML document and defines a set of string
' properties for printer output. cPriceCheck's constructor builds each lookup path by appending
' element names to a level supplied by the caller. It reads the directory first, hands it to a
' ButtonTemplate, and then reads four strings from a Labels child. cPrinterOutput has no
' constructor or logic here; its properties stay Nothing until code assigns them.
Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports CAP.Common.Services
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.Drawing.Printing


Namespace PresentationModel.StyleSheet

    Partial Public Class XMLStyleSheet

#Region "Either legacy, under-development or retired"

        ''' <summary>
        ''' Directory is private, so the value read from the XML is visible only inside this class
        ''' and to the ButtonTemplate it was passed to.
        ''' </summary>
        Public Class cPriceCheck
            Public Property Add As ButtonTemplate
            Private Property Directory As String
            Public Property Item As String
            Public Property QoH As String
            Public Property Description As String
            Public Property Price As String

            ''' <summary>
            ''' XMLLevel is passed ByVal, so appending to it here leaves the caller's string
            ''' unchanged. For example, a level of "/style/screens" makes the directory path
            ''' "/style/screens/pricecheck/directory".
            ''' </summary>
            Public Sub New(ByRef FullXML As Xml.XmlDocument, XMLLevel As String)
                Dim sXMLLevel As String
                Dim XMLPharser As New XMLPharser
                XMLLevel &= "/pricecheck"

                ' What directory to go to
                sXMLLevel = XMLLevel & "/directory"
                ' This read must stay ahead of the ButtonTemplate construction, because Directory
                ' is passed into that constructor. If the order were swapped, the button would
                ' receive Nothing.
                Directory = XMLPharser.getString(FullXML, sXMLLevel)

                ' What button
                sXMLLevel = XMLLevel & "/button"
                Add = New ButtonTemplate(FullXML, sXMLLevel, Directory)

                ' Labels
                XMLLevel &= "/Labels"

                ' From this point XMLLevel ends in "/pricecheck/Labels", so this path becomes
                ' "/style/screens/pricecheck/Labels/Item". XML element names are case-sensitive,
                ' so the mixed casing of "pricecheck" and "Labels" has to match the document
                ' exactly.
                sXMLLevel = XMLLevel & "/Item"
                Item = XMLPharser.getString(FullXML, sXMLLevel)

                sXMLLevel = XMLLevel & "/QoH"
                QoH = XMLPharser.getString(FullXML, sXMLLevel)

                sXMLLevel = XMLLevel & "/Description"
                Description = XMLPharser.getString(FullXML, sXMLLevel)

                sXMLLevel = XMLLevel & "/Price"
                Price = XMLPharser.getString(FullXML, sXMLLevel)

            End Sub
        End Class

#End Region

        ''' <summary>
        ''' cPrinterOutput only stores strings, with no parsing or validation. Each property stays
        ''' Nothing until it is set.
        ''' </summary>
        Public Class cPrinterOutput
            Public Property StoreNum As String
            Public Property StationNum As String
            Public Property DiscountPriceAt As String
            Public Property ItemsSold As String
            Public Property SoldBy As String
            Public Property SubTotal As String
            Public Property Tax As String
            Public Property Total As String
            Public Property ChangeDue As String
            Public Property YouSaved As String
            Public Property Signature As String
            Public Property PickList As String
            Public Property Payment As String
            Public Property LayawayBalance As String
            Public Property TendersTypes As String
            Public Property SalesSummary As String
            Public Property GrossSalesNonTaxed As String
            Public Property LessDollarDisc As String
            Public Property LessReturned As String
            Public Property TotalNonTaxed As String
            Public Property GrossSalesTaxed As String
            Public Property TotalTaxed As String
            Public Property TotalSales As String
            Public Property SalesTaxCollected As String
            Public Property TotalSalesTax As String
            Public Property TotalIncome As String
            Public Property SalesOnAccount As String
            Public Property BalanceOnAccount As String
            Public Property PaidOut As String
            Public Property ReceivedOnAccount As String
            Public Property ReceivedOnLayaway As String
            Public Property LayawaysRedeemedOrCancelled As String
            Public Property TotalInDrawer As String
            Public Property WorkOrder As String
            Public Property Terms As String
            Public Property Quote As String
            Public Property SuspendedAs As String
            Public Property PreparedBy As String
            Public Property Receipt As String
            Public Property Invoice As String
            'Might not be necessary, but let's keep the old code goiing
            Public Property Num As String
            ''' <summary>
            ''' Date and To are Visual Basic keywords, so without the prefix these property names
            ''' would need bracket escaping.
            ''' </summary>
            Public Property sDate As String
            Public Property Page As String
            Public Property Sold As String
            Public Property sTo As String
            Public Property Ship As String
            Public Property Qty As String
            Public Property ItemNum As String
            Public Property Description As String
            Public Property UnitPrice As String
            Public Property Line As String
            Public Property ItemID As String
            Public Property LocBack As String
            Public Property LocFront As String
            Public Property Pulled As String
            Public Property LayawaySummary As String
            Public Property Amount As String
            Public Property WhichIs As String
            Public Property Discount As String
        End Class

    End Class

End Namespace
