' Declares view contracts through which a presenter pushes button setups into the screens that
' implement them. Nearly every member is a WriteOnly property typed ButtonFactory, so a view
' receives each button's setup but cannot hand it back, and any state the presenter needs must be
' kept on its own side. IButton covers the main screen, and the smaller interfaces cover price
' check, standard dialog, keyboard, number pad and item list controls. ITenderButton alone exposes
' read-write lists. A class implementing any of these must supply every setter, with names exactly
' as declared.
Option Explicit On
Imports CAP.Model.Domain
Imports CAP.Configuration

Namespace PresentationModel.Interfaces.Buttons
    ''' <summary>
    ''' Setters are grouped by area: ten single buttons named for screen functions, then cash
    ''' buttons, quick, tender, link and special slots, hotkey navigation, exception, operation and
    ''' remarks buttons, and finally plain-text labels and a help string.
    ''' </summary>
    Public Interface IButton
        ''' <summary>
        ''' There is no batch setter, so each button is configured through its own assignment.
        ''' </summary>
        WriteOnly Property Item() As ButtonFactory
        WriteOnly Property Qty() As ButtonFactory
        WriteOnly Property Names() As ButtonFactory
        WriteOnly Property PriceCheck() As ButtonFactory
        WriteOnly Property Tender() As ButtonFactory
        WriteOnly Property HotKeys() As ButtonFactory
        WriteOnly Property OpenDept() As ButtonFactory
        WriteOnly Property Exceptions() As ButtonFactory
        WriteOnly Property Operations() As ButtonFactory
        WriteOnly Property Remarks() As ButtonFactory


        ''' <summary>
        ''' Six numbered cash buttons plus a separate CashChange button; adding a seventh slot means
        ''' adding a member here and to every implementing view.
        ''' </summary>
        WriteOnly Property CashMain1() As ButtonFactory
        WriteOnly Property CashMain2() As ButtonFactory
        WriteOnly Property CashMain3() As ButtonFactory
        WriteOnly Property CashMain4() As ButtonFactory
        WriteOnly Property CashMain5() As ButtonFactory
        WriteOnly Property CashMain6() As ButtonFactory
        WriteOnly Property CashChange() As ButtonFactory


        ''' <summary>
        ''' Fixed-size slot sets: four quick, ten tender, two link and three special buttons, each
        ''' numbered from 1 without leading zeros, unlike the exception and operation sets below.
        ''' </summary>
        WriteOnly Property QuickButton1() As ButtonFactory
        WriteOnly Property QuickButton2() As ButtonFactory
        WriteOnly Property QuickButton3() As ButtonFactory
        WriteOnly Property QuickButton4() As ButtonFactory
        WriteOnly Property TenderButton1() As ButtonFactory
        WriteOnly Property TenderButton2() As ButtonFactory
        WriteOnly Property TenderButton3() As ButtonFactory
        WriteOnly Property TenderButton4() As ButtonFactory
        WriteOnly Property TenderButton5() As ButtonFactory
        WriteOnly Property TenderButton6() As ButtonFactory
        WriteOnly Property TenderButton7() As ButtonFactory
        WriteOnly Property TenderButton8() As ButtonFactory
        WriteOnly Property TenderButton9() As ButtonFactory
        WriteOnly Property TenderButton10() As ButtonFactory
        WriteOnly Property LinkButton1() As ButtonFactory
        WriteOnly Property LinkButton2() As ButtonFactory
        WriteOnly Property SpecialButton1() As ButtonFactory
        WriteOnly Property SpecialButton2() As ButtonFactory
        WriteOnly Property SpecialButton3() As ButtonFactory

        ''' <summary>
        ''' HotKeysButton plus First, Next, Prev and Last setters, named for moving through a hotkey
        ''' list.
        ''' </summary>
        WriteOnly Property HotKeysButton() As ButtonFactory
        WriteOnly Property HotKeysFirst() As ButtonFactory
        WriteOnly Property HotKeysNext() As ButtonFactory
        WriteOnly Property HotKeysPrev() As ButtonFactory
        WriteOnly Property HotKeysLast() As ButtonFactory
        ''' <summary>
        ''' These three are typed CAP.Configuration.HK, not ButtonFactory; their names pair them
        ''' with the special, link and quick slots above.
        ''' </summary>
        WriteOnly Property SpecialKeySet() As CAP.Configuration.HK
        WriteOnly Property LinkKeySet() As CAP.Configuration.HK
        WriteOnly Property QuickKeySet() As CAP.Configuration.HK

        ''' <summary>
        ''' Exception buttons use two-digit numbering: ten for items, nine for sales (01 to 09) and
        ''' two others, so names must keep the leading zero.
        ''' </summary>
        WriteOnly Property ExcItemButton01() As ButtonFactory
        WriteOnly Property ExcItemButton02() As ButtonFactory
        WriteOnly Property ExcItemButton03() As ButtonFactory
        WriteOnly Property ExcItemButton04() As ButtonFactory
        WriteOnly Property ExcItemButton05() As ButtonFactory
        WriteOnly Property ExcItemButton06() As ButtonFactory
        WriteOnly Property ExcItemButton07() As ButtonFactory
        WriteOnly Property ExcItemButton08() As ButtonFactory
        WriteOnly Property ExcItemButton09() As ButtonFactory
        WriteOnly Property ExcItemButton10() As ButtonFactory

        WriteOnly Property ExcSaleButton01() As ButtonFactory
        WriteOnly Property ExcSaleButton02() As ButtonFactory
        WriteOnly Property ExcSaleButton03() As ButtonFactory
        WriteOnly Property ExcSaleButton04() As ButtonFactory
        WriteOnly Property ExcSaleButton05() As ButtonFactory
        WriteOnly Property ExcSaleButton06() As ButtonFactory
        WriteOnly Property ExcSaleButton07() As ButtonFactory
        WriteOnly Property ExcSaleButton08() As ButtonFactory
        WriteOnly Property ExcSaleButton09() As ButtonFactory

        WriteOnly Property ExcOthButton01() As ButtonFactory
        WriteOnly Property ExcOthButton02() As ButtonFactory

        ''' <summary>
        ''' Operation buttons run 01 to 18 and then 21 to 26, giving 24 setters; there is no
        ''' OperationButton19 or OperationButton20 to implement or call.
        ''' </summary>
        WriteOnly Property OperationButton01() As ButtonFactory
        WriteOnly Property OperationButton02() As ButtonFactory
        WriteOnly Property OperationButton03() As ButtonFactory
        WriteOnly Property OperationButton04() As ButtonFactory
        WriteOnly Property OperationButton05() As ButtonFactory
        WriteOnly Property OperationButton06() As ButtonFactory
        WriteOnly Property OperationButton07() As ButtonFactory
        WriteOnly Property OperationButton08() As ButtonFactory
        WriteOnly Property OperationButton09() As ButtonFactory
        WriteOnly Property OperationButton10() As ButtonFactory
        WriteOnly Property OperationButton11() As ButtonFactory
        WriteOnly Property OperationButton12() As ButtonFactory
        WriteOnly Property OperationButton13() As ButtonFactory
        WriteOnly Property OperationButton14() As ButtonFactory
        WriteOnly Property OperationButton15() As ButtonFactory
        WriteOnly Property OperationButton16() As ButtonFactory
        WriteOnly Property OperationButton17() As ButtonFactory
        WriteOnly Property OperationButton18() As ButtonFactory
        WriteOnly Property OperationButton21() As ButtonFactory
        WriteOnly Property OperationButton22() As ButtonFactory
        WriteOnly Property OperationButton23() As ButtonFactory
        WriteOnly Property OperationButton24() As ButtonFactory
        WriteOnly Property OperationButton25() As ButtonFactory
        WriteOnly Property OperationButton26() As ButtonFactory


        
        ''' <summary>
        ''' Nine numbered remark buttons, followed by four named action buttons for accept, cancel,
        ''' change and help.
        ''' </summary>
        WriteOnly Property RemarksButton1() As ButtonFactory
        WriteOnly Property RemarksButton2() As ButtonFactory
        WriteOnly Property RemarksButton3() As ButtonFactory
        WriteOnly Property RemarksButton4() As ButtonFactory
        WriteOnly Property RemarksButton5() As ButtonFactory
        WriteOnly Property RemarksButton6() As ButtonFactory
        WriteOnly Property RemarksButton7() As ButtonFactory
        WriteOnly Property RemarksButton8() As ButtonFactory
        WriteOnly Property RemarksButton9() As ButtonFactory
        WriteOnly Property RemarksButtonAccept() As ButtonFactory
        WriteOnly Property RemarksButtonCancel() As ButtonFactory
        WriteOnly Property RemarksButtonChange() As ButtonFactory
        WriteOnly Property RemarksButtonHelp() As ButtonFactory


        ''' <summary>
        ''' Min takes a ButtonFactory, but the item, subtotal, tax and total labels take plain
        ''' strings, so those labels receive text only, with no button setup.
        ''' </summary>
        WriteOnly Property Min() As ButtonFactory
        WriteOnly Property labelItem() As String
        WriteOnly Property labelSubtotal() As String
        WriteOnly Property labelTax() As String
        WriteOnly Property labelTotal() As String

        WriteOnly Property HelpSite() As String

    End Interface

    ''' <summary>
    ''' Price check screens receive only an Add button.
    ''' </summary>
    Public Interface IPriceCheckButtons
        WriteOnly Property Add() As ButtonFactory
    End Interface

    ''' <summary>
    ''' Four setters common to dialog-style views; an implementer must provide all four even if a
    ''' screen shows fewer buttons.
    ''' </summary>
    Public Interface IStandardButton
        WriteOnly Property Accept() As ButtonFactory
        WriteOnly Property Cancel() As ButtonFactory
        WriteOnly Property Clear() As ButtonFactory
        WriteOnly Property ExitB() As ButtonFactory
    End Interface
    ''' <summary>
    ''' On-screen keyboard: digits 0 to 9, letters A to Z and the Space, Shift, Caps and Back keys
    ''' take ButtonFactory, 40 setters in all, while ButtonSpecial0 to ButtonSpecial9 take plain
    ''' strings.
    ''' </summary>
    Public Interface IKeyBoardButtons
        WriteOnly Property Button0() As ButtonFactory
        WriteOnly Property Button1() As ButtonFactory
        WriteOnly Property Button2() As ButtonFactory
        WriteOnly Property Button3() As ButtonFactory
        WriteOnly Property Button4() As ButtonFactory
        WriteOnly Property Button5() As ButtonFactory
        WriteOnly Property Button6() As ButtonFactory
        WriteOnly Property Button7() As ButtonFactory
        WriteOnly Property Button8() As ButtonFactory
        WriteOnly Property Button9() As ButtonFactory
        WriteOnly Property ButtonA() As ButtonFactory
        WriteOnly Property ButtonB() As ButtonFactory
        WriteOnly Property ButtonC() As ButtonFactory
        WriteOnly Property ButtonD() As ButtonFactory
        WriteOnly Property ButtonE() As ButtonFactory
        WriteOnly Property ButtonF() As ButtonFactory
        WriteOnly Property ButtonG() As ButtonFactory
        WriteOnly Property ButtonH() As ButtonFactory
        WriteOnly Property ButtonI() As ButtonFactory
        WriteOnly Property ButtonJ() As ButtonFactory
        WriteOnly Property ButtonK() As ButtonFactory
        WriteOnly Property ButtonL() As ButtonFactory
        WriteOnly Property ButtonM() As ButtonFactory
        WriteOnly Property ButtonN() As ButtonFactory
        WriteOnly Property ButtonO() As ButtonFactory
        WriteOnly Property ButtonP() As ButtonFactory
        WriteOnly Property ButtonQ() As ButtonFactory
        WriteOnly Property ButtonR() As ButtonFactory
        WriteOnly Property ButtonS() As ButtonFactory
        WriteOnly Property ButtonT() As ButtonFactory
        WriteOnly Property ButtonU() As ButtonFactory
        WriteOnly Property ButtonV() As ButtonFactory
        WriteOnly Property ButtonW() As ButtonFactory
        WriteOnly Property ButtonX() As ButtonFactory
        WriteOnly Property ButtonY() As ButtonFactory
        WriteOnly Property ButtonZ() As ButtonFactory
        WriteOnly Property ButtonSpace() As ButtonFactory
        WriteOnly Property ButtonShift() As ButtonFactory
        WriteOnly Property ButtonCaps() As ButtonFactory
        WriteOnly Property ButtonBack() As ButtonFactory
        WriteOnly Property ButtonSpecial0() As String
        WriteOnly Property ButtonSpecial1() As String
        WriteOnly Property ButtonSpecial2() As String
        WriteOnly Property ButtonSpecial3() As String
        WriteOnly Property ButtonSpecial4() As String
        WriteOnly Property ButtonSpecial5() As String
        WriteOnly Property ButtonSpecial6() As String
        WriteOnly Property ButtonSpecial7() As String
        WriteOnly Property ButtonSpecial8() As String
        WriteOnly Property ButtonSpecial9() As String

    End Interface
    ''' <summary>
    ''' Number pad: ten digit setters named by word, plus a decimal point and a negative sign,
    ''' twelve setters in all.
    ''' </summary>
    Public Interface INumPad
        WriteOnly Property bZero() As ButtonFactory
        WriteOnly Property bOne() As ButtonFactory
        WriteOnly Property bTwo() As ButtonFactory
        WriteOnly Property bThree() As ButtonFactory
        WriteOnly Property bFour() As ButtonFactory
        WriteOnly Property bFive() As ButtonFactory
        WriteOnly Property bSix() As ButtonFactory
        WriteOnly Property bSeven() As ButtonFactory
        WriteOnly Property bEight() As ButtonFactory
        WriteOnly Property bNine() As ButtonFactory
        WriteOnly Property bDecimal() As ButtonFactory
        WriteOnly Property bNegative() As ButtonFactory
    End Interface
    ''' <summary>
    ''' Item list controls: a details button and up and down buttons.
    ''' </summary>
    Public Interface IItemsButtons
        WriteOnly Property Details() As ButtonFactory
        WriteOnly Property Up() As ButtonFactory
        WriteOnly Property Down() As ButtonFactory
    End Interface
    ''' <summary>
    ''' Unlike the other interfaces here, both members are read-write lists, so a caller can read
    ''' back what was assigned; one holds ButtonFactory entries and the other holds TenderType
    ''' entries.
    ''' </summary>
    Public Interface ITenderButton
        Property TenderButton() As List(Of ButtonFactory)
        Property lstTenderType() As List(Of TenderType)
    End Interface
End Namespace
