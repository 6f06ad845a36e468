Imports System.Xml

Namespace PresentationModel.StyleSheet
    Partial Public Class XMLStyleSheet
        ''' <summary>
        ''' Holds the change-due screen's buttons; it is Nothing until a cChangeDue is assigned.
        ''' </summary>
        Public Property ChangeDue As cChangeDue

        ''' <summary>
        ''' The change-due screen's tender buttons, read from ChangeDue under the given level: one
        ''' directory shared by every button, then one element per button.
        ''' </summary>
        Public Class cChangeDue
            Public Property bCash As ButtonTemplate
            Public Property bCheck As ButtonTemplate
            Public Property bCoupon As ButtonTemplate
            Public Property bCredit As ButtonTemplate
            Public Property bGiftCert As ButtonTemplate
            Public Property bFBWallet As ButtonTemplate
            Public Property bEBT As ButtonTemplate
            Public Property bNextcharge As ButtonTemplate
            Public Property bChangeDue As ButtonTemplate
            Public Property bClear As ButtonTemplate

            ''' <summary>
            ''' For a level of "X" the section read is "X/ChangeDue", and the caller's string stays
            ''' as passed because XMLLevel is ByVal.
            ''' </summary>
            Public Sub New(ByRef FullXML As XmlDocument, ByVal XMLLevel As String)
                Dim Pharser As New XMLPharser
                XMLLevel = XMLLevel + "/ChangeDue"
                ' Read first because every button below is built with it; it is kept only in this
                ' local, not as a property.
                Dim Directory As String = Pharser.getString(FullXML, XMLLevel + "/directory")
                ' Each button's tag is its property name without the leading "b", so bCash reads
                ' "X/ChangeDue/Cash".
                bCash = New ButtonTemplate(FullXML, XMLLevel + "/Cash", Directory)
                bCheck = New ButtonTemplate(FullXML, XMLLevel + "/Check", Directory)
                bCoupon = New ButtonTemplate(FullXML, XMLLevel + "/Coupon", Directory)
                bCredit = New ButtonTemplate(FullXML, XMLLevel + "/Credit", Directory)
                bGiftCert = New ButtonTemplate(FullXML, XMLLevel + "/GiftCert", Directory)
                bFBWallet = New ButtonTemplate(FullXML, XMLLevel + "/FBWallet", Directory)
                bEBT = New ButtonTemplate(FullXML, XMLLevel + "/EBT", Directory)
                ' The tag is spelled "Nextcharge" with a lowercase c, the same as the property.
                bNextcharge = New ButtonTemplate(FullXML, XMLLevel + "/Nextcharge", Directory)
                ' This button's element repeats the section name, giving the path
                ' "X/ChangeDue/ChangeDue".
                bChangeDue = New ButtonTemplate(FullXML, XMLLevel + "/ChangeDue", Directory)
                bClear = New ButtonTemplate(FullXML, XMLLevel + "/Clear", Directory)
            End Sub
        End Class
    End Class
End Namespace
