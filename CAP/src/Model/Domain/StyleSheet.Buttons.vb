' Builds the change-due screen's button set from the parsed XML stylesheet. Each of the ten
' buttons is made from its matching node in the ChangeDue section. Every button gets the same
' image directory and font. The font is also kept so callers can read it through oFont.
Namespace Model.Domain
Partial Public Class StyleSheet
    Partial Public Class cActions
        Partial Public Class cChangeDue
            Private Property pFont As DomainModel.Font
            ''' <summary>
            ''' Returns the font that was passed to the constructor.
            ''' </summary>
            Public ReadOnly Property oFont As DomainModel.Font
                Get
                    Return pFont
                End Get
            End Property

            Public Property bCash As StyleSheet.cButton
            Public Property bCheck As StyleSheet.cButton
            Public Property bCoupon As StyleSheet.cButton
            Public Property bCredit As StyleSheet.cButton
            Public Property bGiftCert As StyleSheet.cButton
            Public Property bFBWallet As StyleSheet.cButton
            Public Property bEBT As StyleSheet.cButton
            Public Property bNextcharge As StyleSheet.cButton
            Public Property bChangeDue As StyleSheet.cButton
            Public Property bClear As StyleSheet.cButton


            ''' <summary>
            ''' Only the ChangeDue section of the XML object is read, whatever the parameter is
            ''' called.
            ''' </summary>
            Public Sub New(ByRef XMLStandardButtons As CAP.PresentationModel.StyleSheet.XMLStyleSheet, ByVal oFont As DomainModel.Font, ByVal directory As String)
                Dim XMLClass = XMLStandardButtons.ChangeDue
                Me.bCash = New StyleSheet.cButton(XMLClass.bCash, directory, oFont)
                Me.bCheck = New StyleSheet.cButton(XMLClass.bCheck, directory, oFont)
                Me.bCoupon = New StyleSheet.cButton(XMLClass.bCoupon, directory, oFont)
                Me.bCredit = New StyleSheet.cButton(XMLClass.bCredit, directory, oFont)
                Me.bGiftCert = New StyleSheet.cButton(XMLClass.bGiftCert, directory, oFont)
                Me.bFBWallet = New StyleSheet.cButton(XMLClass.bFBWallet, directory, oFont)
                Me.bEBT = New StyleSheet.cButton(XMLClass.bEBT, directory, oFont)
                Me.bNextcharge = New StyleSheet.cButton(XMLClass.bNextcharge, directory, oFont)
                Me.bChangeDue = New StyleSheet.cButton(XMLClass.bChangeDue, directory, oFont)
                Me.bClear = New StyleSheet.cButton(XMLClass.bClear, directory, oFont)

                Me.pFont = oFont
            End Sub
        End Class
    End Class
End Class
End Namespace
