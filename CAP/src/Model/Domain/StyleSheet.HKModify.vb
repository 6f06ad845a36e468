' Turns the HKModify section of a deserialized XML stylesheet into a domain object, and declares
' the item-detail presentation values, both nested inside the partial StyleSheet class. cHKModify
' does all its work in its constructor. It builds six cButton instances from child nodes of
' XMLClass.HKModify, giving each the same directory and font, then copies that section's text
' members into private backing properties. Those strings can then be read only through read-only
' wrappers, while the button properties stay publicly settable. cItemDetail uses the same pattern
' of private backing properties behind read-only wrappers for its font, title and labels, and adds
' two settable navigation buttons.
Namespace Model.Domain
Partial Public Class StyleSheet

#Region "cHKModify"
    ''' <summary>
    ''' Holds the HKModify text values and buttons for one stylesheet. Every string is fixed at
    ''' construction, but any caller may replace the six cButton properties afterwards.
    ''' </summary>
    Public Class cHKModify
        ''' <summary>
        ''' Holds the font passed to the constructor, which also hands the same value to every
        ''' cButton it builds, so sFont and the buttons start from one font.
        ''' </summary>
        Private Property pFont As DomainModel.Font
        ''' <summary>
        ''' Read-only wrapper: outside code can read the font but cannot reassign it, because the
        ''' setter of pFont is private to this class.
        ''' </summary>
        Public ReadOnly Property sFont As DomainModel.Font
            Get
                Return pFont
            End Get
        End Property

        ''' <summary>
        ''' Backing value for Titel, filled from the XML member Title; only the property names here
        ''' use the Titel spelling.
        ''' </summary>
        Private Property pTitel As String
        Public ReadOnly Property Titel As String
            Get
                Return pTitel
            End Get
        End Property

        Private Property pCaption As String
        Public ReadOnly Property Caption As String
            Get
                Return pCaption
            End Get
        End Property

        ''' <summary>
        ''' Background, BackgroundClick and BackgroundHover hold raw strings straight from the XML,
        ''' with no parsing or checking here, so whatever format the stylesheet uses reaches callers
        ''' unchanged.
        ''' </summary>
        Private Property pBackground As String
        Public ReadOnly Property Background As String
            Get
                Return pBackground
            End Get
        End Property

        Private Property pBackgroundClick As String
        Public ReadOnly Property BackgroundClick As String
            Get
                Return pBackgroundClick
            End Get
        End Property

        Private Property pBackgroundHover As String
        Public ReadOnly Property BackgroundHover As String
            Get
                Return pBackgroundHover
            End Get
        End Property

        Private Property pModify As String
        Public ReadOnly Property Modify As String
            Get
                Return pModify
            End Get
        End Property

        Private Property pAll As String
        Public ReadOnly Property All As String
            Get
                Return pAll
            End Get
        End Property

        Private Property pSelected As String
        Public ReadOnly Property Selected As String
            Get
                Return pSelected
            End Get
        End Property

        ''' <summary>
        ''' Type through Type10 and cbType1 through cbType10 map one-to-one onto XML members of the
        ''' same names. Adding an eleventh entry needs a backing property, a wrapper and an
        ''' assignment in the constructor.
        ''' </summary>
        Private Property pType As String
        ''' <summary>
        ''' Type is a reserved word in Visual Basic, so the declaration brackets it; callers can
        ''' still write obj.Type after a dot without brackets, as the constructor does on the XML
        ''' side.
        ''' </summary>
        Public ReadOnly Property [Type] As String
            Get
                Return pType
            End Get
        End Property

        Private Property pType1 As String
        Public ReadOnly Property Type1 As String
            Get
                Return pType1
            End Get
        End Property

        Private Property pType2 As String
        Public ReadOnly Property Type2 As String
            Get
                Return pType2
            End Get
        End Property

        Private Property pType3 As String
        Public ReadOnly Property Type3 As String
            Get
                Return pType3
            End Get
        End Property

        Private Property pType4 As String
        Public ReadOnly Property Type4 As String
            Get
                Return pType4
            End Get
        End Property

        Private Property pType5 As String
        Public ReadOnly Property Type5 As String
            Get
                Return pType5
            End Get
        End Property

        Private Property pType6 As String
        Public ReadOnly Property Type6 As String
            Get
                Return pType6
            End Get
        End Property

        Private Property pType7 As String
        Public ReadOnly Property Type7 As String
            Get
                Return pType7
            End Get
        End Property

        Private Property pType8 As String
        Public ReadOnly Property Type8 As String
            Get
                Return pType8
            End Get
        End Property

        Private Property pType9 As String
        Public ReadOnly Property Type9 As String
            Get
                Return pType9
            End Get
        End Property

        Private Property pType10 As String
        Public ReadOnly Property Type10 As String
            Get
                Return pType10
            End Get
        End Property

        Private Property pcbType1 As String
        Public ReadOnly Property cbType1 As String
            Get
                Return pcbType1
            End Get
        End Property

        Private Property pcbType2 As String
        Public ReadOnly Property cbType2 As String
            Get
                Return pcbType2
            End Get
        End Property

        Private Property pcbType3 As String
        Public ReadOnly Property cbType3 As String
            Get
                Return pcbType3
            End Get
        End Property

        Private Property pcbType4 As String
        Public ReadOnly Property cbType4 As String
            Get
                Return pcbType4
            End Get
        End Property

        Private Property pcbType5 As String
        Public ReadOnly Property cbType5 As String
            Get
                Return pcbType5
            End Get
        End Property

        Private Property pcbType6 As String
        Public ReadOnly Property cbType6 As String
            Get
                Return pcbType6
            End Get
        End Property

        Private Property pcbType7 As String
        Public ReadOnly Property cbType7 As String
            Get
                Return pcbType7
            End Get
        End Property

        Private Property pcbType8 As String
        Public ReadOnly Property cbType8 As String
            Get
                Return pcbType8
            End Get
        End Property

        Private Property pcbType9 As String
        Public ReadOnly Property cbType9 As String
            Get
                Return pcbType9
            End Get
        End Property

        Private Property pcbType10 As String
        Public ReadOnly Property cbType10 As String
            Get
                Return pcbType10
            End Get
        End Property

        ''' <summary>
        ''' Unlike the strings, these six button properties have public setters and no backing
        ''' field, so other code can swap any of them after construction.
        ''' </summary>
        Public Property Preview As cButton
        Public Property Sample As cButton
        Public Property TypeString As cButton
        Public Property BG As cButton
        Public Property Click As cButton
        Public Property Hover As cButton

        ''' <summary>
        ''' Reads everything from XMLClass.HKModify. If that section is Nothing, the first member
        ''' access throws NullReferenceException before any property is set, so no half-filled
        ''' object is returned. XMLClass is declared ByRef but is only read. cButton takes directory
        ''' before font, the reverse of this constructor's parameter order.
        ''' </summary>
        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, oFont As DomainModel.Font, directory As String)
            ' The buttons are created before any string is copied, and an exception from any
            ' cButton constructor aborts the whole construction. Example: given directory D and
            ' font F, all six buttons receive D and F, each with its own XML node (preview,
            ' Sample, TypeString, BG, Click, Hover).
            Preview = New cButton(XMLClass.HKModify.preview, directory, oFont)
            Sample = New cButton(XMLClass.HKModify.Sample, directory, oFont)
            TypeString = New cButton(XMLClass.HKModify.TypeString, directory, oFont)
            BG = New cButton(XMLClass.HKModify.BG, directory, oFont)
            Click = New cButton(XMLClass.HKModify.Click, directory, oFont)
            Hover = New cButton(XMLClass.HKModify.Hover, directory, oFont)

            ' Each string is copied as is, so if the XML member holds Nothing, the matching
            ' read-only property returns Nothing too; callers should allow for that.
            pTitel = XMLClass.HKModify.Title
            pFont = oFont
            pTitel = XMLClass.HKModify.Title
            pCaption = XMLClass.HKModify.Caption
            pBackground = XMLClass.HKModify.Background
            pBackgroundClick = XMLClass.HKModify.BackgroundClick
            pBackgroundHover = XMLClass.HKModify.BackgroundHover
            pModify = XMLClass.HKModify.Modify
            pAll = XMLClass.HKModify.All
            pSelected = XMLClass.HKModify.Selected
            pType = XMLClass.HKModify.Type
            pType1 = XMLClass.HKModify.Type1
            pType2 = XMLClass.HKModify.Type2
            pType3 = XMLClass.HKModify.Type3
            pType4 = XMLClass.HKModify.Type4
            pType5 = XMLClass.HKModify.Type5
            pType6 = XMLClass.HKModify.Type6
            pType7 = XMLClass.HKModify.Type7
            pType8 = XMLClass.HKModify.Type8
            pType9 = XMLClass.HKModify.Type9
            pType10 = XMLClass.HKModify.Type10
            ' Each cbTypeN is filled separately from TypeN; nothing here ties the two lists
            ' together or checks that both have the same number of non-empty entries.
            pcbType1 = XMLClass.HKModify.cbType1
            pcbType2 = XMLClass.HKModify.cbType2
            pcbType3 = XMLClass.HKModify.cbType3
            pcbType4 = XMLClass.HKModify.cbType4
            pcbType5 = XMLClass.HKModify.cbType5
            pcbType6 = XMLClass.HKModify.cbType6
            pcbType7 = XMLClass.HKModify.cbType7
            pcbType8 = XMLClass.HKModify.cbType8
            pcbType9 = XMLClass.HKModify.cbType9
            pcbType10 = XMLClass.HKModify.cbType10
        End Sub
    End Class
#End Region

#Region "cItemDetail"
    Partial Public Class cItemDetail
        ''' <summary>
        ''' Every backing property in cItemDetail has a private setter, so only code in cItemDetail
        ''' itself can fill it; until then each read-only wrapper returns Nothing.
        ''' </summary>
        Private Property pFont As DomainModel.Font
        Public ReadOnly Property sFont As DomainModel.Font
            Get
                Return pFont
            End Get
        End Property
        ''' <summary>
        ''' NextItem and PrevItem are plain auto-properties that any caller may assign; they hold
        ''' Nothing until set.
        ''' </summary>
        Public Property NextItem As cButton
        Public Property PrevItem As cButton

        ''' <summary>
        ''' Backing value for LabelSL. The backing name is spelled Lable while the wrapper says
        ''' Label, so search for pLableSL when tracing where it is assigned.
        ''' </summary>
        Private Property pLableSL As String
        Public ReadOnly Property LabelSL As String
            Get
                Return pLableSL
            End Get
        End Property

        Private Property pTitle As String
        Public ReadOnly Property Title As String
            Get
                Return pTitle
            End Get
        End Property

        Private Property pDiscount As String
        Public ReadOnly Property Discount As String
            Get
                Return pDiscount
            End Get
        End Property

        ''' <summary>
        ''' StartDate and EndDate are kept as strings, not dates; no parsing or range check happens
        ''' here, so their text goes out exactly as stored.
        ''' </summary>
        Private Property pStartDate As String
        Public ReadOnly Property StartDate As String
            Get
                Return pStartDate
            End Get
        End Property

        Private Property pEndDate As String
        Public ReadOnly Property EndDate As String
            Get
                Return pEndDate
            End Get
        End Property


        ''' <summary>
        ''' The label backing properties are grouped here, and their read-only wrappers follow in
        ''' the same order; keep both lists in step when adding or renaming a label.
        ''' </summary>
        Private Property plabelItemID As String
        Private Property plabelSerialized As String
        Private Property plabelDescription As String
        Private Property plabelSubDescription As String
        Private Property plabelPriceCode As String
        Private Property plabelListPrice As String
        Private Property plabelCost As String
        Private Property plabelTaxCode As String
        Private Property plabelDepartment As String
        Private Property plabelQOH As String
        Private Property plabelQOO As String
        Private Property plabelInFron As String
        Private Property plabelInBack As String

        ''' <summary>
        ''' Each labelX wrapper returns plabelX unchanged, with no formatting or fallback text, so
        ''' an unset label shows up as Nothing at the caller.
        ''' </summary>
        Public ReadOnly Property labelItemID As String
            Get
                Return plabelItemID
            End Get
        End Property
        Public ReadOnly Property labelSerialized As String
            Get
                Return plabelSerialized
            End Get
        End Property
        Public ReadOnly Property labelDescription As String
            Get
                Return plabelDescription
            End Get
        End Property
        Public ReadOnly Property labelSubDescription As String
            Get
                Return plabelSubDescription
            End Get
        End Property
        Public ReadOnly Property labelPriceCode As String
            Get
                Return plabelPriceCode
            End Get
        End Property
        Public ReadOnly Property labelListPrice As String
            Get
                Return plabelListPrice
            End Get
        End Property
        Public ReadOnly Property labelCost As String
            Get
                Return plabelCost
            End Get
        End Property
        Public ReadOnly Property labelTaxCode As String
            Get
                Return plabelTaxCode
            End Get
        End Property
        Public ReadOnly Property labelDepartment As String
            Get
                Return plabelDepartment
            End Get
        End Property
        Public ReadOnly Property labelQOH As String
            Get
                Return plabelQOH
            End Get
        End Property
        Public ReadOnly Property labelQOO As String
            Get
                Return plabelQOO
            End Get
        End Property
        ''' <summary>
        ''' labelInFron keeps this spelling in both the backing and the public name, so callers must
        ''' use it exactly as written.
        ''' </summary>
        Public ReadOnly Property labelInFron As String
            Get
                Return plabelInFron
            End Get
        End Property
        Public ReadOnly Property labelInBack As String
            Get
                Return plabelInBack
            End Get
        End Property

    End Class
#End Region

End Class
End Namespace
