' Builds strongly typed button and label settings for the main sales view, the number pad, the
' open-ROA screen and the paid-out screen from one loaded XML style sheet. Each constructor takes
' the whole XmlDocument plus a slash-separated path to its own element and appends one child
' segment per setting, so a level of "a/b" gives a child read from "a/b/Item". The nested
' exception classes pass their extended path further down, so a button's path is the chain of
' segments from the caller's level. The main-view classes receive an image directory from their
' caller and hand it unchanged to every ButtonTemplate, while cNumPad reads its own directory from
' the XML first.
Namespace PresentationModel.StyleSheet

    Partial Public Class XMLStyleSheet

        Partial Public Class cMainView

            Partial Public Class cOperations

                Partial Public Class cOperationsSet1

                    ''' <summary>
                    ''' Buttons for this operations group, each loaded from a child element named
                    ''' like the property under the level passed to the constructor.
                    ''' </summary>
                    Public Property FoodStamp As XMLStyleSheet.ButtonTemplate
                    Public Property CashDrawerReport As ButtonTemplate
                    Public Property DrawerCount As ButtonTemplate

                    ''' <summary>
                    ''' FullXML is passed ByRef but never reassigned here, so the caller's document
                    ''' reference is unchanged; it is only forwarded to each ButtonTemplate.
                    ''' </summary>
                    Public Sub New(ByRef FullXML As System.Xml.XmlDocument, ByVal XMLLevel As String, ByVal Directory As String)

                        Dim _XMLLevel As String

                        ' _XMLLevel is rebuilt from the untouched XMLLevel parameter before every
                        ' button, so segments never pile up: with a level of "ops", the next line
                        ' reads "ops/InternalUse" and the following button reads "ops/PaidOut",
                        ' not "ops/InternalUse/PaidOut".
                        _XMLLevel = XMLLevel + "/InternalUse"
                        InternalUse = New ButtonTemplate(FullXML, _XMLLevel, Directory)
                        _XMLLevel = XMLLevel + "/PaidOut"
                        PaidOut = New ButtonTemplate(FullXML, _XMLLevel, Directory)


                        _XMLLevel = XMLLevel + "/DollarAmt"
                        DollarAmt = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/GiftCert"
                        GiftCert = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/GiftCard"
                        GiftCard = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/CashCheck"
                        CashCheck = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/CashDrop"
                        CashDrop = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/FoodStamp"
                        FoodStamp = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/CashDrawerReport"
                        CashDrawerReport = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/DrawerCount"
                        DrawerCount = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                    End Sub

                End Class
            End Class

            ''' <summary>
            ''' Groups the exception buttons into item-level, sale-level and other sub-groups, each
            ''' with its own XML child element.
            ''' </summary>
            Public Class cExceptions
                Public Property Item As XMLStyleSheet.cMainView.cExceptions.cExceptionsItem
                Public Property Sale As XMLStyleSheet.cMainView.cExceptions.cExceptionsSale
                Public Property Other As XMLStyleSheet.cMainView.cExceptions.cExceptionsOther


                ''' <summary>
                ''' Builds the three sub-groups in order Item, Sale, Other, passing each its
                ''' extended path and the same Directory so their buttons share one image folder.
                ''' </summary>
                Public Sub New(ByRef FullXML As System.Xml.XmlDocument, ByVal XMLLevel As String, ByVal Directory As String)

                    Dim _XMLLevel As String


                    _XMLLevel = XMLLevel + "/Item"
                    Item = New XMLStyleSheet.cMainView.cExceptions.cExceptionsItem(FullXML, _XMLLevel, Directory)


                    ' The segments are used exactly as written here, with mixed casing: "/Item" is
                    ' capitalised but "/sale" and "/other" are not, so the style sheet elements
                    ' must be named to match these strings.
                    _XMLLevel = XMLLevel + "/sale"
                    Sale = New XMLStyleSheet.cMainView.cExceptions.cExceptionsSale(FullXML, _XMLLevel, Directory)


                    _XMLLevel = XMLLevel + "/other"
                    Other = New XMLStyleSheet.cMainView.cExceptions.cExceptionsOther(FullXML, _XMLLevel, Directory)

                End Sub

                ''' <summary>
                ''' Buttons that act on a single line item; each one is loaded from
                ''' "&lt;level&gt;/&lt;name&gt;", where level is the caller's path plus "/Item".
                ''' </summary>
                Public Class cExceptionsItem
                    Public Property Void As XMLStyleSheet.ButtonTemplate
                    Public Property Price As XMLStyleSheet.ButtonTemplate
                    Public Property ReturnI As XMLStyleSheet.ButtonTemplate
                    Public Property Quantity As XMLStyleSheet.ButtonTemplate
                    Public Property SalesCode As XMLStyleSheet.ButtonTemplate
                    Public Property DollarDisc As XMLStyleSheet.ButtonTemplate
                    Public Property DollarPerc As XMLStyleSheet.ButtonTemplate
                    Public Property VendorCoupon As XMLStyleSheet.ButtonTemplate
                    Public Property StoreCoupon As XMLStyleSheet.ButtonTemplate
                    Public Property TaxExempt As XMLStyleSheet.ButtonTemplate

                    ''' <summary>
                    ''' With the cExceptions level "x/Exceptions", this constructor receives
                    ''' "x/Exceptions/Item" and reads, for example, the Void button from
                    ''' "x/Exceptions/Item/Void".
                    ''' </summary>
                    Public Sub New(ByRef FullXML As System.Xml.XmlDocument, ByVal XMLLevel As String, ByVal Directory As String)

                        Dim _XMLLevel As String

                        _XMLLevel = XMLLevel + "/Void"
                        Void = New ButtonTemplate(FullXML, _XMLLevel, Directory)


                        _XMLLevel = XMLLevel + "/Price"
                        Price = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        ' The ReturnI property is filled from the element "Return", not "ReturnI",
                        ' so the property name and the XML name differ here.
                        _XMLLevel = XMLLevel + "/Return"
                        ReturnI = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/Quantity"
                        Quantity = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/SalesCode"
                        SalesCode = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/DollarDisc"
                        DollarDisc = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/DollarPerc"
                        DollarPerc = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/VendorCoupon"
                        VendorCoupon = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/StoreCoupon"
                        StoreCoupon = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/TaxExempt"
                        TaxExempt = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                    End Sub

                End Class

                ''' <summary>
                ''' Buttons that act on the whole sale, including four fixed-percentage discount
                ''' buttons, each read from its own child element under the "/sale" level.
                ''' </summary>
                Public Class cExceptionsSale
                    Public Property Cancel As XMLStyleSheet.ButtonTemplate
                    Public Property ReturnI As XMLStyleSheet.ButtonTemplate
                    Public Property DollarDisc As XMLStyleSheet.ButtonTemplate
                    Public Property DiscountPerc As XMLStyleSheet.ButtonTemplate
                    Public Property TaxExempt As XMLStyleSheet.ButtonTemplate
                    Public Property Discount10 As XMLStyleSheet.ButtonTemplate
                    Public Property Discount15 As XMLStyleSheet.ButtonTemplate
                    Public Property Discount20 As XMLStyleSheet.ButtonTemplate
                    Public Property Discount25 As XMLStyleSheet.ButtonTemplate

                    ''' <summary>
                    ''' Same pattern as the item group: one ButtonTemplate per property, each from
                    ''' XMLLevel plus one segment, all sharing the passed Directory.
                    ''' </summary>
                    Public Sub New(ByRef FullXML As System.Xml.XmlDocument, ByVal XMLLevel As String, ByVal Directory As String)

                        Dim _XMLLevel As String

                        _XMLLevel = XMLLevel + "/Cancel"
                        Cancel = New ButtonTemplate(FullXML, _XMLLevel, Directory)


                        ' As in cExceptionsItem, ReturnI reads the element "Return".
                        _XMLLevel = XMLLevel + "/Return"
                        ReturnI = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/DollarDisc"
                        DollarDisc = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/DiscountPerc"
                        DiscountPerc = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/TaxExempt"
                        TaxExempt = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        ' The four fixed discount buttons read Discount10 to Discount25 as
                        ' separate elements; adding another step means adding both a property and
                        ' a path segment.
                        _XMLLevel = XMLLevel + "/Discount10"
                        Discount10 = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/Discount15"
                        Discount15 = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/Discount20"
                        Discount20 = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                        _XMLLevel = XMLLevel + "/Discount25"
                        Discount25 = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                    End Sub

                End Class

                ''' <summary>
                ''' Remaining exception buttons that belong to neither the item nor the sale group.
                ''' </summary>
                Public Class cExceptionsOther
                    Public Property Reprint As XMLStyleSheet.ButtonTemplate
                    Public Property Clerk As XMLStyleSheet.ButtonTemplate

                    ''' <summary>
                    ''' Reads Reprint and Clerk from "&lt;level&gt;/Reprint" and
                    ''' "&lt;level&gt;/Clerk", where level ends in "/other".
                    ''' </summary>
                    Public Sub New(ByRef FullXML As System.Xml.XmlDocument, ByVal XMLLevel As String, ByVal Directory As String)

                        Dim _XMLLevel As String

                        _XMLLevel = XMLLevel + "/Reprint"
                        Reprint = New ButtonTemplate(FullXML, _XMLLevel, Directory)


                        _XMLLevel = XMLLevel + "/Clerk"
                        Clerk = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                    End Sub

                End Class

            End Class

            ''' <summary>
            ''' Buttons of the main view's top row; the path segments here are all lower case,
            ''' unlike most of the exception groups.
            ''' </summary>
            Public Class cTopButton

                Public Property Item As XMLStyleSheet.ButtonTemplate
                Public Property Exceptions As XMLStyleSheet.ButtonTemplate
                Public Property HotKeys As XMLStyleSheet.ButtonTemplate
                Public Property Names As XMLStyleSheet.ButtonTemplate
                Public Property OpenDept As XMLStyleSheet.ButtonTemplate
                Public Property Operations As XMLStyleSheet.ButtonTemplate
                Public Property PriceCheck As XMLStyleSheet.ButtonTemplate
                Public Property Quantity As XMLStyleSheet.ButtonTemplate
                Public Property Remarks As XMLStyleSheet.ButtonTemplate
                Public Property Tender As XMLStyleSheet.ButtonTemplate

                ''' <summary>
                ''' Each of the ten properties is filled from XMLLevel plus one lower-case segment,
                ''' in the same order as the properties are declared.
                ''' </summary>
                Public Sub New(ByRef FullXML As System.Xml.XmlDocument, ByVal XMLLevel As String, ByVal Directory As String)

                    Dim _XMLLevel As String

                    _XMLLevel = XMLLevel + "/item"
                    Item = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                    _XMLLevel = XMLLevel + "/exceptions"
                    Exceptions = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                    _XMLLevel = XMLLevel + "/hotkeys"
                    HotKeys = New ButtonTemplate(FullXML, _XMLLevel, Directory)


                    ' The Names property is read from the element "customer", so renaming either
                    ' side alone would break the match.
                    _XMLLevel = XMLLevel + "/customer"
                    Names = New ButtonTemplate(FullXML, _XMLLevel, Directory)


                    _XMLLevel = XMLLevel + "/opendept"
                    OpenDept = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                    _XMLLevel = XMLLevel + "/operations"
                    Operations = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                    _XMLLevel = XMLLevel + "/pricecheck"
                    PriceCheck = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                    ' Quantity is read from the short element name "qty".
                    _XMLLevel = XMLLevel + "/qty"
                    Quantity = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                    _XMLLevel = XMLLevel + "/remarks"
                    Remarks = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                    _XMLLevel = XMLLevel + "/tender"
                    Tender = New ButtonTemplate(FullXML, _XMLLevel, Directory)

                End Sub


            End Class

        End Class

        ''' <summary>
        ''' Number pad settings: a single button template plus the image folder it uses, both stored
        ''' under a "numpad" child of the given level.
        ''' </summary>
        Public Class cNumPad
            Public Property Button As ButtonTemplate
            ''' <summary>
            ''' Private, so the folder read from the XML is only used to build Button and is not
            ''' exposed to callers.
            ''' </summary>
            Private Property Directory As String

            ''' <summary>
            ''' Unlike the main-view classes, no Directory argument is taken; the folder comes from
            ''' the style sheet itself.
            ''' </summary>
            Public Sub New(ByRef FullXML As System.Xml.XmlDocument, ByVal XMLLevel As String)

                Dim _XMLLevel As String
                Dim XMLParser As New XMLPharser

                ' XMLLevel is a ByVal copy, so extending it to ".../numpad" changes only this
                ' constructor's view of the path, not the caller's string; both reads below sit
                ' under it.
                XMLLevel = XMLLevel + "/numpad"

                ' Directory must be read before Button is built, because the next step passes it
                ' to ButtonTemplate; reversing the two would hand over a directory that has not
                ' been set yet.
                _XMLLevel = XMLLevel + "/directory"
                Directory = XMLParser.getString(FullXML, _XMLLevel)

                _XMLLevel = XMLLevel + "/button"
                Button = New ButtonTemplate(FullXML, _XMLLevel, Directory)

            End Sub

        End Class

        ''' <summary>
        ''' Settings for the open-ROA screen: a window title and a list of grid column headers, both
        ''' under an "OpenROA" child of the given level.
        ''' </summary>
        Public Class cOpenROA
            Public Property Title As String
            Public Property DGVHeader As List(Of String)

            ''' <summary>
            ''' Extends the ByVal XMLLevel with "/OpenROA", then reads the title and header list
            ''' relative to that.
            ''' </summary>
            Public Sub New(ByRef FullXML As System.Xml.XmlDocument, ByVal XMLLevel As String)

                Dim _XMLLevel As String
                Dim XMLParser As New XMLPharser

                XMLLevel = XMLLevel + "/OpenROA"

                _XMLLevel = XMLLevel + "/Title"
                Title = XMLParser.getString(FullXML, _XMLLevel)

                ' The headers come from XMLParser.getListOfString on the "dgv" element, so their
                ' content and order are whatever that parser returns for it.
                _XMLLevel = XMLLevel + "/dgv"
                DGVHeader = XMLParser.getListOfString(FullXML, _XMLLevel)

            End Sub

        End Class

        ''' <summary>
        ''' Text settings for the paid-out screen: its title and the labels for the amount and
        ''' reference fields, all read as plain strings with no button templates.
        ''' </summary>
        Public Class cPaidOut
            Public Property lableAmount As String
            Public Property lableReference As String
            Public Property Title As String

            ''' <summary>
            ''' Extends the level with "/PaidOut" and reads three string values beneath it; the
            ''' element names lableAmount and lableReference are spelled exactly as the properties.
            ''' </summary>
            Public Sub New(ByRef FullXML As System.Xml.XmlDocument, ByVal XMLLevel As String)

                Dim _XMLLevel As String
                Dim XMLParser As New XMLPharser

                XMLLevel = XMLLevel + "/PaidOut"
                _XMLLevel = XMLLevel + "/Title"
                Title = XMLParser.getString(FullXML, _XMLLevel)

                _XMLLevel = XMLLevel + "/lableAmount"
                lableAmount = XMLParser.getString(FullXML, _XMLLevel)

                _XMLLevel = XMLLevel + "/lableReference"
                lableReference = XMLParser.getString(FullXML, _XMLLevel)

            End Sub

        End Class


    End Class

End Namespace
