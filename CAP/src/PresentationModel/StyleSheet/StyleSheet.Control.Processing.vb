' Builds settings objects for several screens from one loaded style sheet XML document. Each
' constructor takes the document and a parent path, adds its own section name to that path, then
' reads node text through XMLPharser.getString and wraps button nodes in ButtonTemplate. Sections
' that have buttons first read a "directory" node and pass that same value to each of their
' buttons, so it must be read before any ButtonTemplate is built. Label text lives in a "Labels"
' child, which is reached by extending the section path after the direct children have been read.
Namespace PresentationModel.StyleSheet
Partial Public Class XMLStyleSheet


    Partial Public Class cFindTrans

        ''' <summary>
        ''' Reads the FindTrans section. XMLLevel is passed by value, so adding to it changes only
        ''' this local copy and leaves the caller's path as it was. With a parent path of "Root",
        ''' the Void button is read from "Root/FindTrans/Void" and the invoice label from
        ''' "Root/FindTrans/Labels/Invoice".
        ''' </summary>
        Public Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)
            Dim XMLString As String
            Dim pharser As New XMLPharser

            'Get Directory
            XMLLevel = XMLLevel & "/FindTrans"
            ' Directory is read first because every ButtonTemplate below receives it as its third
            ' argument.
            XMLString = XMLLevel & "/directory"
            Directory = pharser.getString(FullXML, XMLString)


            'Get Button

            XMLString = XMLLevel & "/Void"
            ' Each button gets its own child path but shares the one Directory value read above.
            Void = New ButtonTemplate(FullXML, XMLString, Directory)

            XMLString = XMLLevel & "/Return"
            cReturn = New ButtonTemplate(FullXML, XMLString, Directory)

            XMLString = XMLLevel & "/Search"
            Search = New ButtonTemplate(FullXML, XMLString, Directory)

            XMLString = XMLLevel & "/Up"
            Up = New ButtonTemplate(FullXML, XMLString, Directory)

            XMLString = XMLLevel & "/Down"
            Down = New ButtonTemplate(FullXML, XMLString, Directory)

            XMLString = XMLLevel & "/Print"
            Print = New ButtonTemplate(FullXML, XMLString, Directory)

            XMLString = XMLLevel & "/Email"
            Email = New ButtonTemplate(FullXML, XMLString, Directory)

            XMLString = XMLLevel & "/Gift"
            Gift = New ButtonTemplate(FullXML, XMLString, Directory)

            XMLString = XMLLevel & "/Pack"
            Pack = New ButtonTemplate(FullXML, XMLString, Directory)

            XMLString = XMLLevel & "/Ship"
            Ship = New ButtonTemplate(FullXML, XMLString, Directory)

            XMLString = XMLLevel & "/Remark"
            Remark = New ButtonTemplate(FullXML, XMLString, Directory)

            'Get grids
            XMLString = XMLLevel & "/Qty"
            ' These grid entries are read as plain strings directly under FindTrans, before the
            ' path is extended with Labels.
            Qty = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/SL"
            SL = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/Description"
            Description = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/Price"
            Price = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/Total"
            Total = pharser.getString(FullXML, XMLString)

            'begin labels
            XMLLevel = XMLLevel & "/Labels"

            ' From here XMLLevel ends in "/FindTrans/Labels", so every remaining read, including
            ' the title, comes from the Labels child.
            XMLString = XMLLevel & "/Invoice"
            Invoice = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/SalesCode"
            SalesCode = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/SoldTo"
            SoldTo = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/Remarks"
            Remarks = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/Date"
            lDate = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/Time"
            Time = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/Station"
            Station = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/SubTotal"
            SubTotal = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/TotalTax"
            TotalTax = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/TotalSale"
            TotalSale = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/ChangeDue"
            ChangeDue = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/Title"
            ' The title is taken from Labels/Title, not from a Title node directly under
            ' FindTrans.
            title = pharser.getString(FullXML, XMLString)


        End Sub
    End Class

    ''' <summary>
    ''' Holds label text for the HotKeyAddDept section; it has no buttons, so no directory node is
    ''' read.
    ''' </summary>
    Public Class pHKAddDept

        Public Property Title As String
        Public Property LabelDeptCode As String
        Public Property LabelDeptName As String
        Public Property LabelPrice As String
        Public Property LabelCost As String
        Public Property LabelTax As String

        ''' <summary>
        ''' Each property is read once from a direct child of HotKeyAddDept, with no Labels level in
        ''' between.
        ''' </summary>
        Public Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)
            Dim XMLString As String
            Dim pharser As New XMLPharser
            XMLLevel = XMLLevel & "/HotKeyAddDept"

            XMLString = XMLLevel & "/Title"
            Title = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/LabelDeptCode"
            LabelDeptCode = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/LabelDeptName"
            LabelDeptName = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/LabelPrice"
            LabelPrice = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/LabelCost"
            LabelCost = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/LabelTax"
            LabelTax = pharser.getString(FullXML, XMLString)
        End Sub

    End Class

    ''' <summary>
    ''' Holds the buttons and title for the HotKeyConversion section.
    ''' </summary>
    Public Class cHKConversion
        ''' <summary>
        ''' Being private, it serves only as the shared value handed to the buttons while the object
        ''' is built.
        ''' </summary>
        Private Property Directory As String


        Public Property Title As String
        Public Property Import As ButtonTemplate
        Public Property Prev As ButtonTemplate
        Public Property sNext As ButtonTemplate
        Public Property ModifyB As ButtonTemplate
        Public Property SaveB As ButtonTemplate
        Public Property ResetDefault As ButtonTemplate

        Public Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)
            Dim XMLString As String
            Dim pharser As New XMLPharser
            XMLLevel = XMLLevel & "/HotKeyConversion"

            ' Must be read before the buttons, which each receive it.
            XMLString = XMLLevel & "/directory"
            Directory = pharser.getString(FullXML, XMLString)


            XMLString = XMLLevel & "/Import"
            Import = New ButtonTemplate(FullXML, XMLString, Directory)

            XMLString = XMLLevel & "/Prev"
            Prev = New ButtonTemplate(FullXML, XMLString, Directory)

            XMLString = XMLLevel & "/Next"
            ' The Next node is stored in sNext, and Modify, Save and Default likewise fill
            ' ModifyB, SaveB and ResetDefault, so node names and property names differ here.
            sNext = New ButtonTemplate(FullXML, XMLString, Directory)

            XMLString = XMLLevel & "/Modify"
            ModifyB = New ButtonTemplate(FullXML, XMLString, Directory)

            XMLString = XMLLevel & "/Save"
            SaveB = New ButtonTemplate(FullXML, XMLString, Directory)

            XMLString = XMLLevel & "/Default"
            ResetDefault = New ButtonTemplate(FullXML, XMLString, Directory)

            ' Only the title sits under Labels here; the buttons were read from direct children of
            ' HotKeyConversion.
            XMLLevel = XMLLevel & "/Labels"

            XMLString = XMLLevel & "/Title"
            Title = pharser.getString(FullXML, XMLString)


        End Sub
    End Class

    ''' <summary>
    ''' Holds the navigation buttons and label text for the ItemDetail section.
    ''' </summary>
    Public Class cItemsDetail
        Private Property Directory As String
        Public Property NextItem As ButtonTemplate
        Public Property PrevItem As ButtonTemplate
        '----labels
        Public Property labelSL As String
        Public Property labelItemID As String
        Public Property labelSerialized As String
        Public Property labelDescription As String
        Public Property labelSubDescription As String
        Public Property labelPriceCode As String
        Public Property labelListPrice As String
        Public Property labelCost As String
        Public Property labelTaxCode As String
        Public Property labelDepartment As String
        Public Property labelQOH As String
        Public Property labelQOO As String
        Public Property labelInFron As String
        Public Property labelInBack As String
        Public Property Title As String
        Public Property Discount As String
        Public Property StartDate As String
        Public Property EndDate As String

        ''' <summary>
        ''' Reads from two levels: Title, Discount, StartDate and EndDate come directly from
        ''' ItemDetail, while the label properties come from ItemDetail/Labels.
        ''' </summary>
        Public Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)
            Dim XMLString As String
            Dim pharser As New XMLPharser
            XMLLevel = XMLLevel & "/ItemDetail"

            XMLString = XMLLevel & "/directory"
            Directory = pharser.getString(FullXML, XMLString)

            ' Unlike FindTrans and HotKeyConversion, the title here is a direct child of the
            ' section, not of Labels.
            XMLString = XMLLevel & "/Title"
            Title = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/Discount"
            Discount = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/StartDate"
            StartDate = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/EndDate"
            EndDate = pharser.getString(FullXML, XMLString)


            ' The Forward node fills NextItem and Back fills PrevItem, and both share the
            ' Directory read above.
            XMLString = XMLLevel & "/Forward"
            NextItem = New ButtonTemplate(FullXML, XMLString, Directory)

            XMLString = XMLLevel & "/Back"
            PrevItem = New ButtonTemplate(FullXML, XMLString, Directory)

            ' Every read after this line uses ItemDetail/Labels. The node names are the property
            ' names without the "label" prefix, so labelQOH comes from Labels/QOH.
            XMLLevel = XMLLevel & "/Labels"
            XMLString = XMLLevel & "/SL"
            labelSL = pharser.getString(FullXML, XMLString)
            XMLString = XMLLevel & "/ItemID"
            labelItemID = pharser.getString(FullXML, XMLString)
            XMLString = XMLLevel & "/Serialized"
            labelSerialized = pharser.getString(FullXML, XMLString)
            XMLString = XMLLevel & "/Description"
            labelDescription = pharser.getString(FullXML, XMLString)
            XMLString = XMLLevel & "/SubDescription"
            labelSubDescription = pharser.getString(FullXML, XMLString)
            XMLString = XMLLevel & "/PriceCode"
            labelPriceCode = pharser.getString(FullXML, XMLString)
            XMLString = XMLLevel & "/ListPrice"
            labelListPrice = pharser.getString(FullXML, XMLString)
            XMLString = XMLLevel & "/Cost"
            labelCost = pharser.getString(FullXML, XMLString)
            XMLString = XMLLevel & "/TaxCode"
            labelTaxCode = pharser.getString(FullXML, XMLString)
            XMLString = XMLLevel & "/Department"
            labelDepartment = pharser.getString(FullXML, XMLString)
            XMLString = XMLLevel & "/QOH"
            labelQOH = pharser.getString(FullXML, XMLString)
            XMLString = XMLLevel & "/QOO"
            labelQOO = pharser.getString(FullXML, XMLString)
            XMLString = XMLLevel & "/InFron"
            labelInFron = pharser.getString(FullXML, XMLString)
            XMLString = XMLLevel & "/InBack"
            labelInBack = pharser.getString(FullXML, XMLString)

        End Sub
    End Class

    ''' <summary>
    ''' Holds only the three buttons of the ItemSelect section, with no labels or title.
    ''' </summary>
    Public Class cItemsSelect
        Private Property Directory As String

        Public Property Details As ButtonTemplate
        Public Property Up As ButtonTemplate
        Public Property Down As ButtonTemplate

        Public Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)
            Dim XMLString As String
            Dim pharser As New XMLPharser

            ' With a parent path of "Root", the buttons come from "Root/ItemSelect/Details", "/Up"
            ' and "/Down", and all of them get the directory from "Root/ItemSelect/directory".
            XMLLevel = XMLLevel & "/ItemSelect"

            XMLString = XMLLevel & "/directory"
            Directory = pharser.getString(FullXML, XMLString)

            XMLString = XMLLevel & "/Details"
            Details = New ButtonTemplate(FullXML, XMLString, Directory)

            XMLString = XMLLevel & "/Up"
            Up = New ButtonTemplate(FullXML, XMLString, Directory)

            XMLString = XMLLevel & "/Down"
            Down = New ButtonTemplate(FullXML, XMLString, Directory)


        End Sub
    End Class
End Class
End Namespace
