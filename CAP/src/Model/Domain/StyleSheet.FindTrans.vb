' Builds read-only screen settings for three screens by reading matching sections of an
' XMLStyleSheet. Each nested class's constructor reads its own section (FindTrans, HKAddDept or
' HKConversion). Button entries are wrapped in cButton objects that share the directory and font
' passed in. Label strings are copied into private backing properties and exposed through
' getter-only wrappers. The XMLStyleSheet must already hold a populated section when a constructor
' runs, because nothing is read from it afterwards. With Option Strict Off, assigning XML members
' to String properties compiles even where a conversion is needed, and any failing conversion
' surfaces only at runtime.
Option Strict Off

Imports CAP.PresentationModel.StyleSheet
Imports CAP.DomainModel
Imports CAP.Common


Namespace Model.Domain

    Partial Public Class StyleSheet


        ''' <summary>
        ''' Holds the FindTrans section of the style sheet: eleven buttons, a font and sixteen label
        ''' strings, all filled by the constructor.
        ''' </summary>
        Public Class cFindTrans

#Region "Fields"

            ''' <summary>
            ''' Set only in the constructor; outside code reads it through sFont.
            ''' </summary>
            Private Property pFont() As Font

            Public ReadOnly Property sFont() As Font
                Get
                    Return pFont
                End Get
            End Property

#End Region

#Region "Buttons"
            ''' <summary>
            ''' Buttons have public setters, so a caller can swap one out after construction, unlike
            ''' the label strings below; the constructor builds each from the FindTrans entry of the
            ''' same name.
            ''' </summary>
            Public Property Void() As cButton
            Public Property cReturn() As cButton
            Public Property Search() As cButton
            Public Property Up() As cButton
            Public Property Down() As cButton
            Public Property Print() As cButton
            Public Property Email() As cButton
            Public Property Gift() As cButton
            Public Property Pack() As cButton
            Public Property Ship() As cButton
            Public Property Remark() As cButton
#End Region
#Region "Fields"
            ''' <summary>
            ''' Each label uses a private auto-property as storage plus a public getter-only
            ''' wrapper, so outside code can read the text but only the constructor assigns it.
            ''' </summary>
            Private Property pInvoice() As String

            Public ReadOnly Property Invoice() As String
                Get
                    Return pInvoice
                End Get
            End Property

            Private Property pSalesCode() As String

            Public ReadOnly Property SalesCode() As String
                Get
                    Return pSalesCode
                End Get
            End Property

            Private Property pSoldTo() As String

            Public ReadOnly Property SoldTo() As String
                Get
                    Return pSoldTo
                End Get
            End Property

            Private Property pRemarks() As String

            Public ReadOnly Property Remarks() As String
                Get
                    Return pRemarks
                End Get
            End Property

            Private Property pDate() As String

            ''' <summary>
            ''' Takes its value from the FindTrans section's lDate member, matching that source
            ''' name.
            ''' </summary>
            Public ReadOnly Property lDate() As String
                Get
                    Return pDate
                End Get
            End Property

            Private Property pTime() As String

            Public ReadOnly Property Time() As String
                Get
                    Return pTime
                End Get
            End Property

            Private Property pStation() As String

            Public ReadOnly Property Station() As String
                Get
                    Return pStation
                End Get
            End Property

            Private Property pSubTotal() As String

            Public ReadOnly Property SubTotal() As String
                Get
                    Return pSubTotal
                End Get
            End Property

            Private Property pTotalTax() As String

            Public ReadOnly Property TotalTax() As String
                Get
                    Return pTotalTax
                End Get
            End Property

            Private Property pTotalSale() As String

            Public ReadOnly Property TotalSale() As String
                Get
                    Return pTotalSale
                End Get
            End Property

            Private Property pChangeDue() As String

            Public ReadOnly Property ChangeDue() As String
                Get
                    Return pChangeDue
                End Get
            End Property

            Private Property pTitle() As String

            Public ReadOnly Property Title() As String
                Get
                    Return pTitle
                End Get
            End Property

            Private Property pQty() As String

            Public ReadOnly Property Qty() As String
                Get
                    Return pQty
                End Get
            End Property

            ''' <summary>
            ''' Passed through unchanged from the FindTrans section's SL member.
            ''' </summary>
            Private Property pSL() As String

            Public ReadOnly Property SL() As String
                Get
                    Return pSL
                End Get
            End Property

            Private Property pDescription() As String

            Public ReadOnly Property Description() As String
                Get
                    Return pDescription
                End Get
            End Property

            Private Property pPrice() As String

            Public ReadOnly Property Price() As String
                Get
                    Return pPrice
                End Get
            End Property

            Private Property pTotal() As String

            Public ReadOnly Property Total() As String
                Get
                    Return pTotal
                End Get
            End Property
#End Region

            ''' <summary>
            ''' XMLClass is ByRef, but this constructor never reassigns it, so the caller's variable
            ''' is left as is. If XMLClass or its FindTrans section is Nothing, the first button
            ''' line throws a NullReferenceException and no instance is returned.
            ''' </summary>
            Public Sub New(ByRef XMLClass As XMLStyleSheet, ByVal oFont As Font, ByVal directory As String)
                ' Every button gets the same directory and oFont, so they all share one font
                ' object and resolve any paths against the same folder.
                Void = New cButton(XMLClass.FindTrans.Void, directory, oFont)
                cReturn = New cButton(XMLClass.FindTrans.cReturn, directory, oFont)
                Search = New cButton(XMLClass.FindTrans.Search, directory, oFont)
                Up = New cButton(XMLClass.FindTrans.Up, directory, oFont)
                Down = New cButton(XMLClass.FindTrans.Down, directory, oFont)
                Print = New cButton(XMLClass.FindTrans.Print, directory, oFont)
                ' The Me qualifier changes nothing here; it is the same assignment as the lines
                ' around it.
                Me.Email = New cButton(XMLClass.FindTrans.Email, directory, oFont)
                Gift = New cButton(XMLClass.FindTrans.Gift, directory, oFont)
                Pack = New cButton(XMLClass.FindTrans.Pack, directory, oFont)
                Ship = New cButton(XMLClass.FindTrans.Ship, directory, oFont)
                Remark = New cButton(XMLClass.FindTrans.Remark, directory, oFont)
                ' The font is stored after the buttons are built, but the buttons receive oFont
                ' directly, so this order has no effect on them.
                pFont = oFont
                ' The strings are assigned in a different order than they are declared; each
                ' assignment stands alone, so the order can change freely.
                pQty = XMLClass.FindTrans.Qty
                pSL = XMLClass.FindTrans.SL
                pDescription = XMLClass.FindTrans.Description
                pPrice = XMLClass.FindTrans.Price
                pTotal = XMLClass.FindTrans.Total
                pInvoice = XMLClass.FindTrans.Invoice
                pSalesCode = XMLClass.FindTrans.SalesCode
                pSoldTo = XMLClass.FindTrans.SoldTo
                pRemarks = XMLClass.FindTrans.Remarks
                pDate = XMLClass.FindTrans.lDate
                pTime = XMLClass.FindTrans.Time
                pStation = XMLClass.FindTrans.Station
                pSubTotal = XMLClass.FindTrans.SubTotal
                pTotalTax = XMLClass.FindTrans.TotalTax
                pTotalSale = XMLClass.FindTrans.TotalSale
                pChangeDue = XMLClass.FindTrans.ChangeDue
                pTitle = XMLClass.FindTrans.Title
            End Sub

        End Class

        ''' <summary>
        ''' Holds only the HKAddDept label strings, with no buttons or font, although the
        ''' constructor keeps the same three-parameter shape as its siblings.
        ''' </summary>
        Public Class cHKAddDept

#Region "Fields"

            ''' <summary>
            ''' The public name is spelled Titel while its value comes from the section's Title
            ''' member; renaming Titel would break callers that read it.
            ''' </summary>
            Private Property pTitel() As String

            Public ReadOnly Property Titel() As String
                Get
                    Return pTitel
                End Get
            End Property

            Private Property pLabelDeptCode() As String

            Public ReadOnly Property LabelDeptCode() As String
                Get
                    Return pLabelDeptCode
                End Get
            End Property

            Private Property pLabelDeptName() As String

            Public ReadOnly Property LabelDeptName() As String
                Get
                    Return pLabelDeptName
                End Get
            End Property

            Private Property pLabelPrice() As String

            Public ReadOnly Property LabelPrice() As String
                Get
                    Return pLabelPrice
                End Get
            End Property

            Private Property pLabelCost() As String

            Public ReadOnly Property LabelCost() As String
                Get
                    Return pLabelCost
                End Get
            End Property

            Private Property pLabelTax() As String

            Public ReadOnly Property LabelTax() As String
                Get
                    Return pLabelTax
                End Get
            End Property

#End Region

            ''' <summary>
            ''' oFont and directory are accepted but not read, so the caller can build this class
            ''' the same way as the other two.
            ''' </summary>
            Public Sub New(ByRef XMLClass As XMLStyleSheet, ByVal oFont As Font, ByVal directory As String)
                ' A missing HKAddDept section throws on this first read, before any label is set.
                pTitel = XMLClass.HKAddDept.Title
                pLabelDeptCode = XMLClass.HKAddDept.LabelDeptCode
                pLabelDeptName = XMLClass.HKAddDept.LabelDeptName
                pLabelPrice = XMLClass.HKAddDept.LabelPrice
                pLabelCost = XMLClass.HKAddDept.LabelCost
                pLabelTax = XMLClass.HKAddDept.LabelTax
            End Sub

        End Class

        ''' <summary>
        ''' Holds the HKConversion section: six buttons, a font and a title string.
        ''' </summary>
        Public Class cHKConversion

#Region "Fields"

            Private Property pFont() As Font

            Public ReadOnly Property sFont() As Font
                Get
                    Return pFont
                End Get
            End Property

            ''' <summary>
            ''' Backing storage for Titel, which is declared after the buttons but filled from the
            ''' section's Title member.
            ''' </summary>
            Private Property pTitel() As String

            ''' <summary>
            ''' Like the FindTrans buttons, these have public setters and are built from the
            ''' HKConversion entries of the same names.
            ''' </summary>
            Public Property Import() As cButton
            Public Property Prev() As cButton
            Public Property sNext() As cButton
            Public Property ModifyB() As cButton
            Public Property SaveB() As cButton
            Public Property ResetDefault() As cButton


            Public ReadOnly Property Titel() As String
                Get
                    Return pTitel
                End Get
            End Property

#End Region

            ''' <summary>
            ''' Builds the buttons first and then assigns the title and font; the steps are
            ''' independent, so their order does not matter.
            ''' </summary>
            Public Sub New(ByRef XMLClass As XMLStyleSheet, ByVal oFont As Font, ByVal directory As String)
                Import = New cButton(XMLClass.HKConversion.Import, directory, oFont)
                Prev = New cButton(XMLClass.HKConversion.Prev, directory, oFont)
                sNext = New cButton(XMLClass.HKConversion.sNext, directory, oFont)
                ModifyB = New cButton(XMLClass.HKConversion.ModifyB, directory, oFont)
                SaveB = New cButton(XMLClass.HKConversion.SaveB, directory, oFont)
                ResetDefault = New cButton(XMLClass.HKConversion.ResetDefault, directory, oFont)
                pTitel = XMLClass.HKConversion.Title
                ' The same oFont object passed to every button is exposed through sFont.
                pFont = oFont
            End Sub

        End Class
    End Class

End Namespace
