' Builds display style settings for a customer-selection panel, a data grid and a
' transaction-search screen from one XmlDocument. Each constructor receives the whole document and
' a path string, appends its own element name, and reads each setting by appending a child name
' and passing the result to an XMLPharser getter. Nested objects get the extended path, so a
' value's node path joins every level above it. The document is passed ByRef but is only read
' here, and each object keeps the values the getters return.
Namespace PresentationModel.StyleSheet
Partial Public Class XMLStyleSheet

    Partial Public Class cCustomerSelect
        Private _Down As ButtonTemplate
        Private _Add As ButtonTemplate

        Public Property Down As ButtonTemplate
            Get
                Return _Down
            End Get
            Set(value As ButtonTemplate)
                _Down = value
            End Set
        End Property

        Public Property Add As ButtonTemplate
            Get
                Return _Add
            End Get
            Set(value As ButtonTemplate)
                _Add = value
            End Set
        End Property

        ''' <summary>
        ''' Because XMLLevel is passed ByVal, appending "/CustomerSelect" changes only the local
        ''' copy. For XMLLevel "Root" the buttons are read from "Root/CustomerSelect/Details",
        ''' "/Up", "/Down" and "/Add".
        ''' </summary>
        Public Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)
            Dim tmpStr As String
            Dim tmpXML As New XMLPharser
            XMLLevel &= "/CustomerSelect"

            tmpStr = XMLLevel & "/directory"
            ' Directory is read before any button because each ButtonTemplate is given
            ' Me.Directory. Moving this line below them would hand the buttons whatever Directory
            ' held before.
            Me.Directory = tmpXML.getString(FullXML, tmpStr)

            tmpStr = XMLLevel & "/Details"
            Me.Details = New ButtonTemplate(FullXML, tmpStr, Me.Directory)

            tmpStr = XMLLevel & "/Up"
            Me.Up = New ButtonTemplate(FullXML, tmpStr, Me.Directory)

            tmpStr = XMLLevel & "/Down"
            Me.Down = New ButtonTemplate(FullXML, tmpStr, Me.Directory)

            tmpStr = XMLLevel & "/Add"
            Me.Add = New ButtonTemplate(FullXML, tmpStr, Me.Directory)

        End Sub
    End Class

    ''' <summary>
    ''' Grid styling is split into one cCommon block and five cCellStyle blocks, all read beneath a
    ''' "dgv" element under the caller's path.
    ''' </summary>
    Public Class cDGV
        Public Class cCommon
            Public Property BackgroundPicture As String
            Public Property CellHeadTransparent As Boolean
            Public Property DoubleBuffer As Boolean
            Public Property BorderStyle As Integer
            Public Property CellBorderStyle As Integer
            Public Property ColHeadBorderStyle As Integer
            Public Property RowHeadBorderStyle As Integer
            Public Property RowHeadVisible As Boolean
            Public Property GridColor As List(Of Integer)
            Public Property ColHeadText As List(Of String)

            ''' <summary>
            ''' Adds "/common" under the path it is given. For a cDGV built from "Root", the
            ''' background picture is read from "Root/dgv/common/BackgroundPicture".
            ''' </summary>
            Public Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)
                Dim tmpXML As New XMLPharser
                Dim tmpStr As String
                XMLLevel &= "/common"
                tmpStr = XMLLevel & "/BackgroundPicture"
                Me.BackgroundPicture = tmpXML.getString(FullXML, tmpStr)

                tmpStr = XMLLevel & "/CellHeadTransparent"
                ' CBool on a string accepts "True" or "False" in any case, or numeric text where
                ' zero means False. Empty or other text throws InvalidCastException and stops
                ' construction of the whole grid style.
                Me.CellHeadTransparent = CBool(tmpXML.getString(FullXML, tmpStr))

                tmpStr = XMLLevel & "/DoubleBuffer"
                Me.DoubleBuffer = CBool(tmpXML.getString(FullXML, tmpStr))

                tmpStr = XMLLevel & "/BorderStyle"
                ' The four border styles stay raw integers; nothing here checks their range or
                ' maps them to an enumeration.
                Me.BorderStyle = tmpXML.getInt(FullXML, tmpStr)

                tmpStr = XMLLevel & "/CellBorderStyle"
                Me.CellBorderStyle = tmpXML.getInt(FullXML, tmpStr)

                tmpStr = XMLLevel & "/ColHeadBorderStyle"
                Me.ColHeadBorderStyle = tmpXML.getInt(FullXML, tmpStr)

                tmpStr = XMLLevel & "/RowHeadBorderStyle"
                Me.RowHeadBorderStyle = tmpXML.getInt(FullXML, tmpStr)

                tmpStr = XMLLevel & "/RowHeadVisible"
                Me.RowHeadVisible = CBool(tmpXML.getString(FullXML, tmpStr))

                tmpStr = XMLLevel & "/GridColor/RGBColor"
                ' GridColor takes its integers from the RGBColor nodes under GridColor, using the
                ' same pattern as the colour lists in cCellStyle.
                Me.GridColor = tmpXML.getListOfInt(FullXML, tmpStr)

                tmpStr = XMLLevel & "/ColHeadText/text"
                ' One string per text node under ColHeadText, which keeps the column header
                ' captions in a list.
                Me.ColHeadText = tmpXML.getListOfString(FullXML, tmpStr)
            End Sub
        End Class
        Public Class cCellStyle
            Public Property BackColor As List(Of Integer)
            Public Property SelectionBackColor As List(Of Integer)
            Public Property ForeColor As List(Of Integer)
            Public Property ForeSelectColor As List(Of Integer)
            Public Property Allignment As Integer
            Public Property WrapStyle As Boolean
            Public Property Padding As List(Of Integer)

            ''' <summary>
            ''' Unlike the other constructors, this one adds no element name of its own. The
            ''' caller's path must already name the style element, and that lets one class serve all
            ''' five cell styles of the grid.
            ''' </summary>
            Public Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)
                Dim tmpXML As New XMLPharser
                Dim tmpStr As String
                tmpStr = XMLLevel & "/BackColor/RGBColor"
                Me.BackColor = tmpXML.getListOfInt(FullXML, tmpStr)

                tmpStr = XMLLevel & "/SelectionBackColor/RGBColor"
                Me.SelectionBackColor = tmpXML.getListOfInt(FullXML, tmpStr)

                tmpStr = XMLLevel & "/ForeColor/RGBColor"
                Me.ForeColor = tmpXML.getListOfInt(FullXML, tmpStr)

                tmpStr = XMLLevel & "/ForeSelectColor/RGBColor"
                Me.ForeSelectColor = tmpXML.getListOfInt(FullXML, tmpStr)

                tmpStr = XMLLevel & "/Allignment"
                Me.Allignment = tmpXML.getInt(FullXML, tmpStr)

                tmpStr = XMLLevel & "/WrapStyle"
                ' WrapStyle follows the same CBool rule as the flags in cCommon, so empty text
                ' throws.
                Me.WrapStyle = CBool(tmpXML.getString(FullXML, tmpStr))

                tmpStr = XMLLevel & "/Padding/size"
                ' Padding is read from the size nodes under Padding, as a list of integers.
                Me.Padding = tmpXML.getListOfInt(FullXML, tmpStr)
            End Sub
        End Class
        Public Property Common As cCommon
        Public Property DefaultCellStyle As cCellStyle
        Public Property AltRowDefCellStyle As cCellStyle
        Public Property RowDefCellStyle As cCellStyle
        Public Property RowHeadDefCellStyle As cCellStyle
        Public Property ColHeadDefCellStyle As cCellStyle

        Public Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)
            XMLLevel &= "/dgv"
            ' Common and all five cell styles share the path that already ends in "/dgv". From
            ' "Root", DefaultCellStyle colours come from
            ' "Root/dgv/DefaultCellStyle/BackColor/RGBColor".
            Me.Common = New cCommon(FullXML, XMLLevel)
            Dim tmpStr As String
            tmpStr = XMLLevel & "/DefaultCellStyle"
            Me.DefaultCellStyle = New cCellStyle(FullXML, tmpStr)
            tmpStr = XMLLevel & "/AltRowDefCellStyle"
            Me.AltRowDefCellStyle = New cCellStyle(FullXML, tmpStr)
            tmpStr = XMLLevel & "/RowDefCellStyle"
            Me.RowDefCellStyle = New cCellStyle(FullXML, tmpStr)
            tmpStr = XMLLevel & "/RowHeadDefCellStyle"
            Me.RowHeadDefCellStyle = New cCellStyle(FullXML, tmpStr)
            tmpStr = XMLLevel & "/ColHeadDefCellStyle"
            Me.ColHeadDefCellStyle = New cCellStyle(FullXML, tmpStr)
        End Sub
    End Class

    Partial Public Class cFindTrans
        ''' <summary>
        ''' Directory is Private, so only code inside cFindTrans, including its other partial
        ''' declarations, can read or set it.
        ''' </summary>
        Private Property Directory As String

        Public Property [Void] As ButtonTemplate
        Public Property cReturn As ButtonTemplate
        Public Property Search As ButtonTemplate
        Public Property Up As ButtonTemplate
        Public Property Down As ButtonTemplate
        Public Property Print As ButtonTemplate
        Public Property Email As ButtonTemplate
        Public Property Gift As ButtonTemplate
        Public Property Pack As ButtonTemplate
        Public Property Ship As ButtonTemplate
        Public Property Remark As ButtonTemplate
        ''' <summary>
        ''' From here on, the properties are plain strings rather than ButtonTemplate objects, and
        ''' no constructor in this declaration assigns them.
        ''' </summary>
        Public Property Invoice As String
        Public Property SalesCode As String
        Public Property SoldTo As String
        Public Property Remarks As String
        Public Property lDate As String
        Public Property Time As String
        Public Property Station As String
        Public Property SubTotal As String
        Public Property TotalTax As String
        Public Property TotalSale As String
        Public Property ChangeDue As String
        Public Property Title As String
        Public Property Qty As String
        Public Property SL As String
        Public Property Description As String
        Public Property Price As String
        Public Property Total As String
    End Class
End Class
End Namespace
