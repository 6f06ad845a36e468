' Builds typed style-sheet sections from a loaded XmlDocument, one element path at a time. Each
' section constructor appends its own segment (such as "/Suspend") to the caller's path and reads
' each child value through XMLPharser. Button-bearing sections first read a "directory" value and
' hand it to every ButtonTemplate they build. ButtonTemplate then prefixes that directory onto its
' background, click, hover and image values, but never onto its caption. The document itself is
' only read here, so sections can be built in any order from the same FullXML.
Imports System.Xml
Namespace PresentationModel.StyleSheet
Partial Public Class XMLStyleSheet

    Partial Public Class cSuspend
        ''' <summary>
        ''' Backing fields for the three buttons. The constructor fills them from the PickList,
        ''' Delete and Grid child paths, so the field names differ from the XML element names.
        ''' </summary>
        Private _PickList As ButtonTemplate
        Private _Dele As ButtonTemplate
        Private _PrintGrid As ButtonTemplate
        ''' <summary>
        ''' Holds the raw "directory" value. It is kept only so that it can be passed as a prefix to
        ''' each ButtonTemplate below.
        ''' </summary>
        Private _Directory As String

        Public Property PickList As ButtonTemplate
            Get
                Return _PickList
            End Get
            Set(value As ButtonTemplate)
                _PickList = value
            End Set
        End Property

        Public Property Dele As ButtonTemplate
            Get
                Return _Dele
            End Get
            Set(value As ButtonTemplate)
                _Dele = value
            End Set
        End Property

        Public Property PrintGrid As ButtonTemplate
            Get
                Return _PrintGrid
            End Get
            Set(value As ButtonTemplate)
                _PrintGrid = value
            End Set
        End Property

        Private Property Directory As String
            Get
                Return _Directory
            End Get
            Set(value As String)
                _Directory = value
            End Set
        End Property

        ''' <summary>
        ''' XMLLevel is ByVal, so appending "/Suspend" below changes only this local copy and leaves
        ''' the caller's path untouched. For example, "Root" becomes "Root/Suspend", and Title is
        ''' then read from "Root/Suspend/Title".
        ''' </summary>
        Public Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)

            Dim xml As New XMLPharser
            Dim tempString As String
            ' Every read below depends on this suffix being added first, because all child paths
            ' are built from the extended XMLLevel.
            XMLLevel = XMLLevel & "/Suspend"

            tempString = XMLLevel & "/Title"
            Title = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/Reference"
            Reference = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/Name"
            Name = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/SalesCode"
            SalesCode = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/Date"
            oDate = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/Total"
            Total = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/directory"
            ' Directory must be read before the buttons are built. If it were still Nothing, VB
            ' string concatenation would treat it as empty, and the button image paths would
            ' silently lose their folder prefix.
            Directory = xml.getString(FullXML, tempString)

            tempString = XMLLevel & "/PickList"
            ' This button is read from the "/PickList" child of the Suspend element.
            PickList = New ButtonTemplate(FullXML, tempString, Directory)
            tempString = XMLLevel & "/Delete"
            ' The Dele property is read from the "/Delete" element, not "/Dele".
            Dele = New ButtonTemplate(FullXML, tempString, Directory)
            tempString = XMLLevel & "/Grid"
            ' The PrintGrid property is read from the "/Grid" element.
            PrintGrid = New ButtonTemplate(FullXML, tempString, Directory)

        End Sub

    End Class

    ''' <summary>
    ''' Describes a three-choice prompt. All three buttons share the single directory read from the
    ''' ThreeOpt element.
    ''' </summary>
    Public Class cThreeOpt
        Public Property Choice1 As ButtonTemplate
        Public Property Choice2 As ButtonTemplate
        Public Property Choice3 As ButtonTemplate
        Public Property Title As String
        Private Property Directory As String
        Public Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)

            Dim xml As New XMLPharser
            Dim tempString As String
            XMLLevel = XMLLevel & "/ThreeOpt"

            tempString = XMLLevel & "/Title"
            Title = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/directory"
            ' This value is read before Choice1 through Choice3 are constructed, because each of
            ' them takes it as the prefix for its image paths.
            Directory = xml.getString(FullXML, tempString)

            tempString = XMLLevel & "/Choice1"
            Choice1 = New ButtonTemplate(FullXML, tempString, Directory)
            tempString = XMLLevel & "/Choice2"
            Choice2 = New ButtonTemplate(FullXML, tempString, Directory)
            tempString = XMLLevel & "/Choice3"
            Choice3 = New ButtonTemplate(FullXML, tempString, Directory)

        End Sub
    End Class

    ''' <summary>
    ''' Unlike the section classes, this class appends no segment of its own. It reads "/font/..."
    ''' directly beneath whatever path the caller passes in.
    ''' </summary>
    Public Class FontTemplate

        Public Property FontType As String
        Public Property Size As Integer
        Public Property Color As List(Of Integer)
        Public Property Emphasis As List(Of String)

        Public Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)

            Dim xml As New XMLPharser
            Dim tempString As String

            ' Color holds whatever integers XMLPharser returns for the RGBColor elements. Their
            ' count and order are not checked here.
            tempString = XMLLevel & "/font/color/RGBColor"
            Color = xml.getListOfInt(FullXML, tempString)
            tempString = XMLLevel & "/font/type"
            FontType = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/font/size"
            ' Size is the only numeric scalar in this file and is read with getInt rather than
            ' getString.
            Size = xml.getInt(FullXML, tempString)
            tempString = XMLLevel & "/font/emphasis"
            ' Emphasis is read as a list of strings, since an element may carry several emphasis
            ' values.
            Emphasis = xml.getListOfString(FullXML, tempString)

        End Sub

    End Class

    ''' <summary>
    ''' Reads only the background colour list, found at "/background/color/RGBColor" beneath the
    ''' given path.
    ''' </summary>
    Public Class BackgroundTemplate
        Public Property Color As List(Of Integer)
        Public Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)
            Dim xml As New XMLPharser
            XMLLevel = XMLLevel & "/background/color/RGBColor"
            Color = xml.getListOfInt(FullXML, XMLLevel)
        End Sub
    End Class

    ''' <summary>
    ''' Each string property is read from a lowercase child element of XMLLevel: background, click,
    ''' hover, caption and image.
    ''' </summary>
    Public Class ButtonTemplate
        Public Property Background As String
        Public Property Click As String
        Public Property Hover As String
        Public Property Caption As String
        Public Property Image As String
        ''' <summary>
        ''' Directory is joined to the value by plain concatenation, with no separator added. For
        ''' example, "img/" and "btn.png" give "img/btn.png", but "img" and "btn.png" would give
        ''' "imgbtn.png".
        ''' </summary>
        Public Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String, ByVal Directory As String)

            Dim xml As New XMLPharser
            Dim tempString As String

            tempString = XMLLevel & "/background"
            Background = Directory & xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/click"
            Click = Directory & xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/hover"
            Hover = Directory & xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/caption"
            ' Caption is display text rather than a file name, so it is the one value here without
            ' the directory prefix.
            Caption = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/image"
            Image = Directory & xml.getString(FullXML, tempString)

        End Sub
    End Class

    ''' <summary>
    ''' Works the same way as ButtonTemplate: Location gets the directory prefix, while Caption is
    ''' kept exactly as read.
    ''' </summary>
    Public Class ImageTemplate
        Public Property Location As String
        Public Property Caption As String
        Public Sub New(ByRef FullXML As XmlDocument, ByVal XMLLevel As String, ByVal Directory As String)

            Dim xml As New XMLPharser
            Dim tempString As String

            tempString = XMLLevel & "/location"
            Location = Directory & xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/caption"
            Caption = xml.getString(FullXML, tempString)

        End Sub
    End Class

    ''' <summary>
    ''' Holds only label strings, with no directory and no buttons. Even HasBeenPickedUp and
    ''' HasBeenCompl are kept as the raw strings read from the XML.
    ''' </summary>
    Public Class cWorkOrder
        Public Property Title As String
        Public Property WorkReq As String
        Public Property PickedUpDesc As String
        Public Property HasBeenPickedUp As String
        Public Property HasBeenCompl As String
        Public Property EstComp As String

        Public Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)

            Dim xml As New XMLPharser
            Dim tempString As String
            ' The element names read below must sit directly under the "/WorkOrder" element that
            ' this line appends.
            XMLLevel = XMLLevel & "/WorkOrder"

            tempString = XMLLevel & "/Title"
            Title = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/WorkReq"
            WorkReq = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/PickedUpDesc"
            PickedUpDesc = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/HasBeenPickedUp"
            HasBeenPickedUp = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/HasBeenCompl"
            HasBeenCompl = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/EstComp"
            EstComp = xml.getString(FullXML, tempString)


        End Sub
    End Class

    ''' <summary>
    ''' Combines two buttons with several text labels, all read from beneath "/WorkOrderChoice".
    ''' </summary>
    Public Class cWorkOrderChoice
        Private Property Directory As String
        Public Property Save As ButtonTemplate
        Public Property Print As ButtonTemplate
        Public Property Title As String
        Public Property EnterNotes As String
        Public Property Notes As String
        Public Property EnterReference As String
        Public Property Reference As String
        Public Property WorkOrder As String
        Public Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)

            Dim xml As New XMLPharser
            Dim tempString As String

            XMLLevel = XMLLevel & "/WorkOrderChoice"
            tempString = XMLLevel & "/directory"
            ' Directory is read first so that the Save and Print buttons built next receive it as
            ' their prefix.
            Directory = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/Title"
            Title = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/Save"
            Save = New ButtonTemplate(FullXML, tempString, Directory)
            tempString = XMLLevel & "/Print"
            Print = New ButtonTemplate(FullXML, tempString, Directory)
            tempString = XMLLevel & "/EnterNotes"
            EnterNotes = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/Notes"
            Notes = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/EnterReference"
            EnterReference = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/Reference"
            Reference = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/WorkOrder"
            ' This WorkOrder value is a string read from the "/WorkOrder" child of
            ' WorkOrderChoice. It is unrelated to the cWorkOrder class.
            WorkOrder = xml.getString(FullXML, tempString)

        End Sub

    End Class

    ''' <summary>
    ''' Eight buttons share one directory, read from the "/WorkOrderInfo" element.
    ''' </summary>
    Public Class cWorkOrderInfo
        Private Property Directory As String
        Public Property Title As String
        Public Property Save As ButtonTemplate
        Public Property Add As ButtonTemplate
        Public Property Edit As ButtonTemplate
        Public Property Clear As ButtonTemplate
        Public Property Delete As ButtonTemplate
        Public Property Prev As ButtonTemplate
        Public Property Nex As ButtonTemplate
        Public Property Sele As ButtonTemplate

        Public Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)

            Dim xml As New XMLPharser
            Dim tempString As String
            XMLLevel = XMLLevel & "/WorkOrderInfo"

            tempString = XMLLevel & "/directory"
            ' This value must be set before any of the eight ButtonTemplate constructions below,
            ' since each one copies it into its image paths.
            Directory = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/Title"
            Title = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/Save"
            Save = New ButtonTemplate(FullXML, tempString, Directory)
            tempString = XMLLevel & "/Add"
            Add = New ButtonTemplate(FullXML, tempString, Directory)
            tempString = XMLLevel & "/Edit"
            Edit = New ButtonTemplate(FullXML, tempString, Directory)
            tempString = XMLLevel & "/Clear"
            Clear = New ButtonTemplate(FullXML, tempString, Directory)
            tempString = XMLLevel & "/Delete"
            Delete = New ButtonTemplate(FullXML, tempString, Directory)
            tempString = XMLLevel & "/Prev"
            Prev = New ButtonTemplate(FullXML, tempString, Directory)
            tempString = XMLLevel & "/Nex"
            ' The Nex and Sele properties are read from elements with those same shortened names.
            Nex = New ButtonTemplate(FullXML, tempString, Directory)
            tempString = XMLLevel & "/Sele"
            Sele = New ButtonTemplate(FullXML, tempString, Directory)

        End Sub
    End Class

    ''' <summary>
    ''' A two-button confirmation section. Its child elements "/yes" and "/no" are lowercase, unlike
    ''' the capitalised names used in the other sections.
    ''' </summary>
    Public Class cYesOrNo
        Public Property Yes As ButtonTemplate
        Public Property No As ButtonTemplate
        Private Property Directory As String

        Public Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String)

            Dim xml As New XMLPharser
            Dim tempString As String

            XMLLevel = XMLLevel & "/YesOrNo"
            tempString = XMLLevel & "/directory"
            ' Directory is read before either button so that both share the same prefix.
            Directory = xml.getString(FullXML, tempString)
            tempString = XMLLevel & "/yes"
            Yes = New ButtonTemplate(FullXML, tempString, Directory)
            tempString = XMLLevel & "/no"
            No = New ButtonTemplate(FullXML, tempString, Directory)

        End Sub
    End Class

End Class
End Namespace
