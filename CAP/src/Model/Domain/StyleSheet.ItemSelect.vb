' Turns the parsed style sheet XML into domain settings for item detail, item selection and
' keyboard screens. Each constructor reads its own section of the XMLStyleSheet, builds cButton
' objects from the entries in that section, and passes the same directory and font to every
' button. The font is also kept on the object, so sFont can return it later. cKeyboard declares
' one button property per key.
Imports CAP.PresentationModel
Imports CAP.DomainModel

Namespace Model.Domain
Partial Public Class StyleSheet
    Partial Public Class cItemDetail

        ''' <summary>
        ''' Reads only XMLClass.ItemDetail. XMLClass is never reassigned, so passing it ByRef has no
        ''' effect on the caller. Both navigation buttons get the same directory and font.
        ''' </summary>
        Public Sub New(ByRef XMLClass As PresentationModel.StyleSheet.XMLStyleSheet, ByVal oFont As Font, ByVal directory As String)
            With XMLClass
                pFont = oFont
                NextItem = New cButton(.ItemDetail.NextItem, directory, oFont)
                PrevItem = New cButton(.ItemDetail.PrevItem, directory, oFont)
                ' Label texts, and below them the title, discount and date values, are copied
                ' across unchanged. No value is checked or defaulted, so whatever the XML class
                ' holds ends up here as is.
                pLableSL = .ItemDetail.labelSL
                plabelSerialized = .ItemDetail.labelSerialized
                plabelDescription = .ItemDetail.labelDescription
                plabelSubDescription = .ItemDetail.labelSubDescription
                plabelPriceCode = .ItemDetail.labelPriceCode
                plabelListPrice = .ItemDetail.labelListPrice
                plabelCost = .ItemDetail.labelCost
                plabelTaxCode = .ItemDetail.labelTaxCode
                plabelDepartment = .ItemDetail.labelDepartment
                plabelQOH = .ItemDetail.labelQOH
                plabelQOO = .ItemDetail.labelQOO
                plabelInFron = .ItemDetail.labelInFron
                plabelInBack = .ItemDetail.labelInBack
                plabelItemID = .ItemDetail.labelItemID

                pTitle = .ItemDetail.Title
                pDiscount = .ItemDetail.Discount
                pStartDate = .ItemDetail.StartDate
                pEndDate = .ItemDetail.EndDate
            End With

        End Sub

    End Class


    ''' <summary>
    ''' Holds the three buttons of the item selection screen and the font they share.
    ''' </summary>
    Public Class cItemSelect
        Private Property pFont As Font
        Public ReadOnly Property sFont As Font
            Get
                ' Assigning to the property's own name sets the getter's return value. It does not
                ' call the property again.
                sFont = pFont
            End Get
        End Property
        Public Property Details As cButton
        Public Property Up As cButton
        Public Property Down As cButton
        ''' <summary>
        ''' Each button is built from its matching entry in XMLClass.ItemSelect, with the shared
        ''' directory and font. The font is stored last, but no step here depends on that order.
        ''' </summary>
        Public Sub New(ByRef XMLClass As PresentationModel.StyleSheet.XMLStyleSheet, ByVal oFont As Font, ByVal directory As String)
            With XMLClass
                Details = New cButton(.ItemSelect.Details, directory, oFont)
                Up = New cButton(.ItemSelect.Up, directory, oFont)
                Down = New cButton(.ItemSelect.Down, directory, oFont)
                pFont = oFont

            End With
        End Sub

    End Class

    Partial Public Class cKeyboard
        ''' <summary>
        ''' Follows the same pattern as cItemSelect. The font is held privately and exposed
        ''' read-only through sFont.
        ''' </summary>
        Private Property pFont As Font
        Public ReadOnly Property sFont As Font
            Get
                sFont = pFont
            End Get
        End Property
        ''' <summary>
        ''' There is one button per letter, then n0 to n9 and s0 to s9 as two sets of ten further
        ''' buttons, followed by Space, Shift, Caps and Back.
        ''' </summary>
        Public Property a As cButton
        Public Property b As cButton
        Public Property c As cButton
        Public Property d As cButton
        Public Property e As cButton
        Public Property f As cButton
        Public Property g As cButton
        Public Property h As cButton
        Public Property i As cButton
        Public Property j As cButton
        Public Property k As cButton
        Public Property l As cButton
        Public Property m As cButton
        Public Property n As cButton
        Public Property o As cButton
        Public Property p As cButton
        Public Property q As cButton
        Public Property r As cButton
        Public Property s As cButton
        Public Property t As cButton
        Public Property u As cButton
        Public Property v As cButton
        Public Property w As cButton
        Public Property x As cButton
        Public Property y As cButton
        Public Property z As cButton
        Public Property n0 As cButton
        Public Property n1 As cButton
        Public Property n2 As cButton
        Public Property n3 As cButton
        Public Property n4 As cButton
        Public Property n5 As cButton
        Public Property n6 As cButton
        Public Property n7 As cButton
        Public Property n8 As cButton
        Public Property n9 As cButton
        Public Property Space As cButton
        Public Property Shift As cButton
        Public Property Caps As cButton
        Public Property Back As cButton
        Public Property s0 As cButton
        Public Property s1 As cButton
        Public Property s2 As cButton
        Public Property s3 As cButton
        Public Property s4 As cButton
        Public Property s5 As cButton
        Public Property s6 As cButton
        Public Property s7 As cButton
        Public Property s8 As cButton
        Public Property s9 As cButton

    End Class

End Class
End Namespace
