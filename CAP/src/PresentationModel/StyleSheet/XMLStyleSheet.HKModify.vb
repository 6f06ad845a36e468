' Builds style-sheet settings objects from an XmlDocument by extending a caller-supplied XPath
' base with fixed element names. Each outer constructor appends its own element name, reads a
' "directory" value first and hands it to the child constructors (ButtonTemplate or sButton), so
' that read must stay ahead of the children. All values come from XMLPharser.getString, which
' returns "" for a missing node and the last node's text when several match. The objects only read
' the document and hold what they read.
Imports System.Xml
Namespace PresentationModel.StyleSheet
Partial Public Class XMLStyleSheet


    ''' <summary>
    ''' Collects two groups under HotKeyModify: six ButtonTemplate objects built from child
    ''' elements, and plain label strings read from the nested Labels element.
    ''' </summary>
    Public Class cHKModify
        ''' <summary>
        ''' Filled from the "directory" element and used only inside the constructor, where it is
        ''' passed to every ButtonTemplate.
        ''' </summary>
        Private Property Directory As String
        Public Property Caption As String
        Public Property Background As String
        Public Property BackgroundClick As String
        Public Property BackgroundHover As String
        Public Property Modify As String
        Public Property All As String
        Public Property Selected As String
        Public Property Type As String
        Public Property Type1 As String
        Public Property Type2 As String
        Public Property Type3 As String
        Public Property Type4 As String
        Public Property Type5 As String
        Public Property Type6 As String
        Public Property Type7 As String
        Public Property Type8 As String
        Public Property Type9 As String
        Public Property Type10 As String
        Public Property cbType1 As String
        Public Property cbType2 As String
        Public Property cbType3 As String
        Public Property cbType4 As String
        Public Property cbType5 As String
        Public Property cbType6 As String
        Public Property cbType7 As String
        Public Property cbType8 As String
        Public Property cbType9 As String
        Public Property cbType10 As String

        Public Property Title As String
        Public Property preview As ButtonTemplate
        Public Property Sample As ButtonTemplate
        Public Property TypeString As ButtonTemplate
        Public Property BG As ButtonTemplate
        Public Property Click As ButtonTemplate
        Public Property Hover As ButtonTemplate

        ''' <summary>
        ''' XMLLevel is ByVal, so the appends below change only the local copy. With XMLLevel
        ''' "/Root", the paths become "/Root/HotKeyModify/directory", "/Root/HotKeyModify/preview"
        ''' and so on, then "/Root/HotKeyModify/Labels/Caption".
        ''' </summary>
        Public Sub New(ByRef FullXML As XmlDocument, ByVal XMLLevel As String)
            Dim xPharser As New XMLPharser
            XMLLevel = XMLLevel & "/HotKeyModify"
            Dim XMLIndividualLevel As String = XMLLevel & "/directory"
            ' Directory has to be set before the ButtonTemplate constructors run because each
            ' receives it; a missing directory element passes "".
            Directory = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/preview"
            preview = New ButtonTemplate(FullXML, XMLIndividualLevel, Directory)
            XMLIndividualLevel = XMLLevel & "/Sample"
            Sample = New ButtonTemplate(FullXML, XMLIndividualLevel, Directory)
            XMLIndividualLevel = XMLLevel & "/TypeString"
            TypeString = New ButtonTemplate(FullXML, XMLIndividualLevel, Directory)
            XMLIndividualLevel = XMLLevel & "/BG"
            BG = New ButtonTemplate(FullXML, XMLIndividualLevel, Directory)
            XMLIndividualLevel = XMLLevel & "/Click"
            Click = New ButtonTemplate(FullXML, XMLIndividualLevel, Directory)
            XMLIndividualLevel = XMLLevel & "/Hover"
            Hover = New ButtonTemplate(FullXML, XMLIndividualLevel, Directory)
            ' From here XMLLevel points at the Labels element, so every later path is under
            ' Labels; moving a ButtonTemplate line below this would make it look under Labels
            ' instead.
            XMLLevel = XMLLevel & "/Labels"

            XMLIndividualLevel = XMLLevel & "/Caption"
            Caption = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/Background"
            Background = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/BackgroundClick"
            BackgroundClick = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/BackgroundHover"
            BackgroundHover = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/Modify"
            Modify = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/All"
            All = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/Selected"
            Selected = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/Type"
            ' Each label property holds the text of the last node matching its path, or "" when
            ' none exists.
            Type = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/Type1"
            Type1 = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/Type2"
            Type2 = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/Type3"
            Type3 = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/Type4"
            Type4 = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/Type5"
            Type5 = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/Type6"
            Type6 = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/Type7"
            Type7 = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/Type8"
            Type8 = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/Type9"
            Type9 = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/Type10"
            Type10 = xPharser.getString(FullXML, XMLIndividualLevel)

            ' The cbType1 to cbType10 values are read from elements of the same names under
            ' Labels, separate from Type1 to Type10.
            XMLIndividualLevel = XMLLevel & "/cbType1"
            cbType1 = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/cbType2"
            cbType2 = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/cbType3"
            cbType3 = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/cbType4"
            cbType4 = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/cbType5"
            cbType5 = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/cbType6"
            cbType6 = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/cbType7"
            cbType7 = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/cbType8"
            cbType8 = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/cbType9"
            cbType9 = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/cbType10"
            cbType10 = xPharser.getString(FullXML, XMLIndividualLevel)

            XMLIndividualLevel = XMLLevel & "/Title"
            Title = xPharser.getString(FullXML, XMLIndividualLevel)
        End Sub
    End Class
    ''' <summary>
    ''' Builds four sButton objects under StandardButtons that all share the one directory value
    ''' read first.
    ''' </summary>
    Public Class cStandardButtons
        Private Property Directory As String
        Public Property Accept As sButton
        Public Property Cancel As sButton
        Public Property Clear As sButton
        Public Property bExit As sButton
        Public Sub New(ByRef FullXML As XmlDocument, ByVal XMLLevel As String)
            Dim xPharser As New XMLPharser
            XMLLevel = XMLLevel & "/StandardButtons"
            Dim XMLIndividualLevel As String = XMLLevel & "/directory"
            Directory = xPharser.getString(FullXML, XMLIndividualLevel)
            XMLIndividualLevel = XMLLevel & "/accept"
            ' With XMLLevel "/Root" this button reads "/Root/StandardButtons/accept/background",
            ' ".../click" and so on.
            Accept = New sButton(FullXML, XMLIndividualLevel, Directory)
            XMLIndividualLevel = XMLLevel & "/cancel"
            Cancel = New sButton(FullXML, XMLIndividualLevel, Directory)
            XMLIndividualLevel = XMLLevel & "/clear"
            Clear = New sButton(FullXML, XMLIndividualLevel, Directory)
            XMLIndividualLevel = XMLLevel & "/exit"
            bExit = New sButton(FullXML, XMLIndividualLevel, Directory)

        End Sub
        ''' <summary>
        ''' Reads one button's five child elements; Background, Click, Hover and Image are prefixed
        ''' with Directory by plain string concatenation, with no separator added.
        ''' </summary>
        Public Class sButton
            Public Property Background As String
            Public Property Click As String
            Public Property Hover As String
            Public Property Caption As String
            Public Property Image As String
            Public Sub New(ByRef FullXML As XmlDocument, ByVal XMLLevel As String, ByVal Directory As String)
                Dim xPharser As New XMLPharser
                Dim XMLIndividualLevel As String = XMLLevel & "/background"
                ' Directory "img/" and background text "ok.png" give "img/ok.png", while Directory
                ' "img" gives "imgok.png"; a missing background element leaves just the directory.
                Background = Directory & xPharser.getString(FullXML, XMLIndividualLevel)
                XMLIndividualLevel = XMLLevel & "/click"
                Click = Directory & xPharser.getString(FullXML, XMLIndividualLevel)
                XMLIndividualLevel = XMLLevel & "/hover"
                Hover = Directory & xPharser.getString(FullXML, XMLIndividualLevel)
                XMLIndividualLevel = XMLLevel & "/caption"
                ' Caption is the only one of the five values stored without the directory prefix.
                Caption = xPharser.getString(FullXML, XMLIndividualLevel)
                XMLIndividualLevel = XMLLevel & "/image"
                Image = Directory & xPharser.getString(FullXML, XMLIndividualLevel)

            End Sub
        End Class
    End Class
End Class
End Namespace
