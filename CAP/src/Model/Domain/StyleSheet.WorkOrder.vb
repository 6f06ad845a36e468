' Turns sections of an already parsed XML style sheet into read-only objects that forms query for
' captions, fonts, grid headers and button settings. Each nested form class takes the whole parsed
' sheet, a font and an image directory, and reads only its own section. It copies that section's
' text values into private properties and wraps each button template in a cButton built with the
' same directory and font. Text and fonts are then exposed through read-only properties, so once a
' constructor finishes only the class itself can change them. cButtonCaptionImage pairs a caption
' with an image path formed by joining the directory to a file name.
Imports System.IO
Imports System.Data.SqlClient
Imports CAP.DomainModel
Imports CAP.PresentationModel

Namespace Model.Domain
Partial Public Class StyleSheet

    Partial Public Class cSuspend

        ''' <summary>
        ''' Backing fields are typed Object, while the matching public properties are typed String.
        ''' VB converts the stored value each time it is read, so whatever type the Suspend section
        ''' supplies arrives as text.
        ''' </summary>
        Private _pTitle As Object
        Private _pReference As Object
        Private _pName As Object
        Private _pSalesCode As Object
        Private _pDate As Object
        Private _pTotal As Object

        ''' <summary>
        ''' Returns the font passed to the constructor, the same object handed to each of this
        ''' form's three buttons.
        ''' </summary>
        Public ReadOnly Property sFont As CAP.DomainModel.Font
            Get
                Return Me.pFont
            End Get
        End Property


        ''' <summary>
        ''' Private, so only code in this class can set it; in the shown code that happens only in
        ''' the constructor.
        ''' </summary>
        Private Property pTitle As Object
            Get
                Return _pTitle
            End Get
            Set(value As Object)
                _pTitle = value
            End Set
        End Property
        ''' <summary>
        ''' The implicit Object-to-String conversion happens here on every read. If the section held
        ''' Nothing, the caller gets Nothing rather than an empty string.
        ''' </summary>
        Public ReadOnly Property Title As String
            Get
                Return Me.pTitle
            End Get
        End Property

        Private Property pReference As Object
            Get
                Return _pReference
            End Get
            Set(value As Object)
                _pReference = value
            End Set
        End Property
        Public ReadOnly Property Reference As String
            Get
                Return Me.pReference
            End Get
        End Property

        Private Property pName As Object
            Get
                Return _pName
            End Get
            Set(value As Object)
                _pName = value
            End Set
        End Property
        Public ReadOnly Property Name As String
            Get
                Return Me.pName
            End Get
        End Property

        Private Property pSalesCode As Object
            Get
                Return _pSalesCode
            End Get
            Set(value As Object)
                _pSalesCode = value
            End Set
        End Property
        Public ReadOnly Property SalesCode As String
            Get
                Return Me.pSalesCode
            End Get
        End Property

        Private Property pDate As Object
            Get
                Return _pDate
            End Get
            Set(value As Object)
                _pDate = value
            End Set
        End Property
        ''' <summary>
        ''' Exposed as String whatever type the section supplies, so callers receive text, not a
        ''' date value.
        ''' </summary>
        Public ReadOnly Property oDate As String
            Get
                Return Me.pDate
            End Get
        End Property

        Private Property pTotal As Object
            Get
                Return _pTotal
            End Get
            Set(value As Object)
                _pTotal = value
            End Set
        End Property
        Public ReadOnly Property Total As String
            Get
                Return Me.pTotal
            End Get
        End Property

        ''' <summary>
        ''' The font is stored first and then passed to every button, so the form and its buttons
        ''' share one font object. XMLClass is passed ByRef but only read; the constructor never
        ''' reassigns it.
        ''' </summary>
        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, oFont As DomainModel.Font, directory As String)
            Me.pFont = oFont

            Me.pTitle = XMLClass.Suspend.Title
            Me.pReference = XMLClass.Suspend.Reference
            Me.pName = XMLClass.Suspend.Name
            Me.pSalesCode = XMLClass.Suspend.SalesCode
            Me.pDate = XMLClass.Suspend.oDate
            Me.pTotal = XMLClass.Suspend.Total

            ' Each button is built from its own template in the Suspend section with the same
            ' directory and font, so all three resolve images against one folder.
            Me.PickList = New cButton(XMLClass.Suspend.PickList, directory, oFont)
            Me.PrintGrid = New cButton(XMLClass.Suspend.PrintGrid, directory, oFont)
            Me.Dele = New cButton(XMLClass.Suspend.Dele, directory, oFont)
        End Sub
    End Class

    ' Create a class for Choice form
    Public Class cThreeOpt

        ''' <summary>
        ''' Auto-implemented and private, so the font can be set only inside this class; the
        ''' constructor is the one place that does so.
        ''' </summary>
        Private Property pFont As CAP.DomainModel.Font
        Public ReadOnly Property sFont As CAP.DomainModel.Font
            Get
                Return Me.pFont
            End Get
        End Property

        ''' <summary>
        ''' Stored as Object but read back through the String-typed Title, with the same on-read
        ''' conversion as in cSuspend.
        ''' </summary>
        Private Property pTitle As Object
        Public ReadOnly Property Title As String
            Get
                Return Me.pTitle
            End Get
        End Property

        ''' <summary>
        ''' Unlike the text values, the three choice buttons have public setters, so callers may
        ''' replace them after construction.
        ''' </summary>
        Public Property Choice1 As StyleSheet.cButton
        Public Property Choice2 As StyleSheet.cButton
        Public Property Choice3 As StyleSheet.cButton

        ''' <summary>
        ''' Reads only the ThreeOpt section; every choice button receives the same directory and
        ''' font as the form.
        ''' </summary>
        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, oFont As DomainModel.Font, directory As String)
            Me.pFont = oFont

            Me.pTitle = XMLClass.ThreeOpt.Title

            Me.Choice1 = New cButton(XMLClass.ThreeOpt.Choice1, directory, oFont)
            Me.Choice2 = New cButton(XMLClass.ThreeOpt.Choice2, directory, oFont)
            Me.Choice3 = New cButton(XMLClass.ThreeOpt.Choice3, directory, oFont)
        End Sub
    End Class

    ' Create a class for a Work Order
    Public Class cWorkOrder

        ''' <summary>
        ''' Holds text values only. Unlike the neighbouring form classes, it exposes no font and no
        ''' buttons.
        ''' </summary>
        Private Property pTitle As String
        Public ReadOnly Property Title As String
            Get
                Return Me.pTitle
            End Get
        End Property

        Private Property pWorkReq As String
        Public ReadOnly Property WorkReq As String
            Get
                Return Me.pWorkReq
            End Get
        End Property

        Private Property pPickedUpDesc As String
        Public ReadOnly Property PickedUpDesc As String
            Get
                Return Me.pPickedUpDesc
            End Get
        End Property

        ''' <summary>
        ''' Kept as a String exactly as the section supplies it, not converted to Boolean.
        ''' </summary>
        Private Property pHasBeenPickedUp As String
        Public ReadOnly Property HasBeenPickedUp As String
            Get
                Return Me.pHasBeenPickedUp
            End Get
        End Property

        Private Property pHasBeenCompl As String
        Public ReadOnly Property HasBeenCompl As String
            Get
                Return Me.pHasBeenCompl
            End Get
        End Property

        Private Property pEstComp As String
        Public ReadOnly Property EstComp As String
            Get
                Return Me.pEstComp
            End Get
        End Property

        ''' <summary>
        ''' Copies six values straight across from the WorkOrder section; each is String on both
        ''' sides, so no conversion occurs.
        ''' </summary>
        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, oFont As DomainModel.Font, directory As String)

            Me.pTitle = XMLClass.WorkOrder.Title
            Me.pWorkReq = XMLClass.WorkOrder.WorkReq
            Me.pPickedUpDesc = XMLClass.WorkOrder.PickedUpDesc
            Me.pHasBeenPickedUp = XMLClass.WorkOrder.HasBeenPickedUp
            Me.pHasBeenCompl = XMLClass.WorkOrder.HasBeenCompl
            Me.pEstComp = XMLClass.WorkOrder.EstComp
        End Sub
    End Class

    ' Create a class for a Work Order Choice form
    Public Class cWorkOrderChoice
        ''' <summary>
        ''' Private auto-property set only by the constructor; sFont returns it unchanged.
        ''' </summary>
        Private Property pFont As CAP.DomainModel.Font
        Public ReadOnly Property sFont As CAP.DomainModel.Font
            Get
                Return Me.pFont
            End Get
        End Property

        Private Property pTitle As String
        Public ReadOnly Property Title As String
            Get
                Return Me.pTitle
            End Get
        End Property

        Private Property pEnterNotes As String
        Public ReadOnly Property EnterNotes As String
            Get
                Return Me.pEnterNotes
            End Get
        End Property

        ''' <summary>
        ''' Notes and EnterNotes are separate values read from separate section members, and neither
        ''' is derived from the other.
        ''' </summary>
        Private Property pNotes As String
        Public ReadOnly Property Notes As String
            Get
                Return Me.pNotes
            End Get
        End Property

        Private Property pEnterReference As String
        Public ReadOnly Property EnterReference As String
            Get
                Return Me.pEnterReference
            End Get
        End Property

        Private Property pReference As String
        Public ReadOnly Property Reference As String
            Get
                Return Me.pReference
            End Get
        End Property

        Private Property pWorkOrder As String
        Public ReadOnly Property WorkOrder As String
            Get
                Return Me.pWorkOrder
            End Get
        End Property

        ''' <summary>
        ''' Public setters, so these two buttons can be swapped after the form's text values are
        ''' fixed.
        ''' </summary>
        Public Property Save As StyleSheet.cButton
        Public Property Print As StyleSheet.cButton

        ''' <summary>
        ''' Reads only the WorkOrderChoice section: six strings first, then two buttons built with
        ''' the same directory and font.
        ''' </summary>
        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, oFont As DomainModel.Font, directory As String)
            Me.pFont = oFont

            Me.pTitle = XMLClass.WorkOrderChoice.Title
            Me.pEnterNotes = XMLClass.WorkOrderChoice.EnterNotes
            Me.pNotes = XMLClass.WorkOrderChoice.Notes
            Me.pEnterReference = XMLClass.WorkOrderChoice.EnterReference
            Me.pReference = XMLClass.WorkOrderChoice.Reference
            Me.pWorkOrder = XMLClass.WorkOrderChoice.WorkOrder

            Me.Save = New cButton(XMLClass.WorkOrderChoice.Save, directory, oFont)
            Me.Print = New cButton(XMLClass.WorkOrderChoice.Print, directory, oFont)
        End Sub

    End Class

    ' Create a class for the WorkOrder Info View
    Public Class cWorkOrderInfo

        ''' <summary>
        ''' Title comes from the WorkOrderInfo section and is fixed after construction.
        ''' </summary>
        Private Property pTitle As String
        Public ReadOnly Property Title As String
            Get
                Return Me.pTitle
            End Get
        End Property

        Private Property pFont As CAP.DomainModel.Font
        Public ReadOnly Property sFont As CAP.DomainModel.Font
            Get
                Return Me.pFont
            End Get
        End Property

        ''' <summary>
        ''' Eight navigation and editing buttons, each with a public setter, all built in the
        ''' constructor from matching members of the WorkOrderInfo section.
        ''' </summary>
        Public Property Save As StyleSheet.cButton
        Public Property Add As StyleSheet.cButton
        Public Property Edit As StyleSheet.cButton
        Public Property Clear As StyleSheet.cButton
        Public Property Delete As StyleSheet.cButton
        Public Property Prev As StyleSheet.cButton
        Public Property Nex As StyleSheet.cButton
        Public Property Sele As StyleSheet.cButton

        ''' <summary>
        ''' Every button gets the same directory and font. Each one reads its own template, so
        ''' changing one entry in the section affects only that button.
        ''' </summary>
        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, oFont As DomainModel.Font, directory As String)
            Me.pFont = oFont

            Me.pTitle = XMLClass.WorkOrderInfo.Title
            Me.Save = New cButton(XMLClass.WorkOrderInfo.Save, directory, oFont)
            Me.Add = New cButton(XMLClass.WorkOrderInfo.Add, directory, oFont)
            Me.Edit = New cButton(XMLClass.WorkOrderInfo.Edit, directory, oFont)
            Me.Clear = New cButton(XMLClass.WorkOrderInfo.Clear, directory, oFont)
            Me.Delete = New cButton(XMLClass.WorkOrderInfo.Delete, directory, oFont)
            Me.Prev = New cButton(XMLClass.WorkOrderInfo.Prev, directory, oFont)
            Me.Nex = New cButton(XMLClass.WorkOrderInfo.Nex, directory, oFont)
            Me.Sele = New cButton(XMLClass.WorkOrderInfo.Sele, directory, oFont)
        End Sub
    End Class

    ' Create a Yes or No class
    Public Class cYesOrNo

        ''' <summary>
        ''' Holds only a font and two buttons, with no title or other text of its own.
        ''' </summary>
        Private Property pFont As CAP.DomainModel.Font
        Public ReadOnly Property sFont As CAP.DomainModel.Font
            Get
                Return Me.pFont
            End Get
        End Property

        Public Property Yes As StyleSheet.cButton
        Public Property No As StyleSheet.cButton

        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, oFont As DomainModel.Font, directory As String)
            Me.pFont = oFont

            ' Both buttons come from the YesOrNo section and share the directory and font given to
            ' this class.
            Me.Yes = New cButton(XMLClass.YesOrNo.Yes, directory, oFont)
            Me.No = New cButton(XMLClass.YesOrNo.No, directory, oFont)
        End Sub
    End Class

    ' Create a Open ROA Search class
    Public Class cOpenROA

        ''' <summary>
        ''' Private auto-property set only by the constructor.
        ''' </summary>
        Private Property pFont As CAP.DomainModel.Font
        Public ReadOnly Property sFont As CAP.DomainModel.Font
            Get
                Return Me.pFont
            End Get
        End Property

        Private Property pTitle As String
        Public ReadOnly Property Title As String
            Get
                Return Me.pTitle
            End Get
        End Property

        ''' <summary>
        ''' Stores the list reference returned by the OpenROA section. Any caller that changes the
        ''' list through DGVHeader changes that same list object.
        ''' </summary>
        Private Property pDGVHeader As List(Of String)
        Public ReadOnly Property DGVHeader As List(Of String)
            Get
                Return Me.pDGVHeader
            End Get
        End Property


        ''' <summary>
        ''' Takes a title and a header list from the section; the directory is not needed because no
        ''' button is built here.
        ''' </summary>
        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, oFont As DomainModel.Font, directory As String)
            Me.pFont = oFont

            Me.pTitle = XMLClass.OpenROA.Title
            Me.pDGVHeader = XMLClass.OpenROA.DGVHeader
        End Sub
    End Class

    ' Create a class for other labels and the help site
    Public Class cOthers

        ''' <summary>
        ''' Five private auto-properties, each set once in the constructor and read through a public
        ''' property below.
        ''' </summary>
        Private Property plabelItem As String
        Private Property plabelSubtotal As String
        Private Property plabelTax As String
        Private Property plabelTotal As String
        Private Property pHelpSite As String

        Public ReadOnly Property labelItem As String
            Get
                Return Me.plabelItem
            End Get
        End Property

        Public ReadOnly Property labelSubtotal As String
            Get
                Return Me.plabelSubtotal
            End Get
        End Property

        Public ReadOnly Property labelTax As String
            Get
                Return Me.plabelTax
            End Get
        End Property

        Public ReadOnly Property labelTotal As String
            Get
                Return Me.plabelTotal
            End Get
        End Property

        ''' <summary>
        ''' Returned exactly as read from the section; no checking or joining with the directory is
        ''' done.
        ''' </summary>
        Public ReadOnly Property HelpSite As String
            Get
                Return Me.pHelpSite
            End Get
        End Property

        ''' <summary>
        ''' Reads from the Other block under MainView rather than a section named after this class.
        ''' No font is kept, so callers take the font from elsewhere.
        ''' </summary>
        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, oFont As DomainModel.Font, directory As String)
            Me.plabelItem = XMLClass.MainView.Other.Item
            Me.plabelSubtotal = XMLClass.MainView.Other.Subtotal
            Me.plabelTax = XMLClass.MainView.Other.Tax
            Me.plabelTotal = XMLClass.MainView.Other.Total
            Me.pHelpSite = XMLClass.MainView.Other.HelpSite
        End Sub
    End Class

    ''' <summary>
    ''' Pairs a button caption with a full image path. The path is built once in a constructor and
    ''' never recomputed.
    ''' </summary>
    Public Class cButtonCaptionImage
        Private pCaption As String
        Public ReadOnly Property Caption As String
            Get
                Return Me.pCaption
            End Get
        End Property

        Private pImage As String
        Public ReadOnly Property Image As String
            Get
                Return Me.pImage
            End Get
        End Property

        ''' <summary>
        ''' Builds from a ButtonTemplate entry, reading its Caption and Image members.
        ''' </summary>
        Public Sub New(item As CAP.PresentationModel.StyleSheet.XMLStyleSheet.ButtonTemplate, directory As String)
            Me.pCaption = item.Caption
            ' Plain string concatenation with no separator added, so directory must end in one.
            ' For example, "C:\img\" & "save.png" gives "C:\img\save.png", but "C:\img" gives
            ' "C:\imgsave.png". If item.Image is Nothing, & treats it as empty and the path equals
            ' the directory.
            Me.pImage = directory & item.Image
        End Sub

        ''' <summary>
        ''' Same rule as the template constructor, for callers that have a raw caption and file name
        ''' instead of a template.
        ''' </summary>
        Public Sub New(oCaption As String, oImage As String, directory As String)
            Me.pCaption = oCaption
            ' The same concatenation rule applies: the directory must end in a separator for the
            ' file name to join correctly.
            Me.pImage = directory & oImage
        End Sub

    End Class
End Class

End Namespace
