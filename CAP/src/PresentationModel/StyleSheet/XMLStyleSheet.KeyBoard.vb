' Builds the button templates for an on-screen keyboard from a style sheet XML document. The
' nested cKeyBoard constructor appends "/keyboard" to the caller's path and reads a directory
' string from beneath it. It then creates one ButtonTemplate per key element, handing each the
' same document, that key's path and the shared directory. The directory has to be read before any
' template is created, because every template receives it.
Imports System.Xml
Imports System.IO
Imports CAP.Utility
Namespace PresentationModel.StyleSheet
Partial Public Class XMLStyleSheet
    ''' <summary>
    ''' Holds fifty ButtonTemplate properties: 26 letters, ten n digits, four special keys and ten s
    ''' keys. The constructor assigns each one exactly once, and each property name matches the
    ''' child element name it is read from.
    ''' </summary>
    Public Class cKeyBoard
        ''' <summary>
        ''' Kept private and read only once, in the constructor. The same value is passed to every
        ''' ButtonTemplate, so all keys share one directory setting.
        ''' </summary>
        Private Property Directory As String
        ''' <summary>
        ''' Letter keys a through z are read from lowercase child elements of the same name, so a
        ''' comes from "/a".
        ''' </summary>
        Public Property a As ButtonTemplate
        Public Property b As ButtonTemplate
        Public Property c As ButtonTemplate
        Public Property d As ButtonTemplate
        Public Property e As ButtonTemplate
        Public Property f As ButtonTemplate
        Public Property g As ButtonTemplate
        Public Property h As ButtonTemplate
        Public Property i As ButtonTemplate
        Public Property j As ButtonTemplate
        Public Property k As ButtonTemplate
        Public Property l As ButtonTemplate
        Public Property m As ButtonTemplate
        Public Property n As ButtonTemplate
        Public Property o As ButtonTemplate
        Public Property p As ButtonTemplate
        Public Property q As ButtonTemplate
        Public Property r As ButtonTemplate
        Public Property s As ButtonTemplate
        Public Property t As ButtonTemplate
        Public Property u As ButtonTemplate
        Public Property v As ButtonTemplate
        Public Property w As ButtonTemplate
        Public Property x As ButtonTemplate
        Public Property y As ButtonTemplate
        Public Property z As ButtonTemplate
        ''' <summary>
        ''' Visual Basic identifiers cannot start with a digit, so the digit keys carry an n prefix,
        ''' and the style sheet elements are named n0 to n9 to match.
        ''' </summary>
        Public Property n0 As ButtonTemplate
        Public Property n1 As ButtonTemplate
        Public Property n2 As ButtonTemplate
        Public Property n3 As ButtonTemplate
        Public Property n4 As ButtonTemplate
        Public Property n5 As ButtonTemplate
        Public Property n6 As ButtonTemplate
        Public Property n7 As ButtonTemplate
        Public Property n8 As ButtonTemplate
        Public Property n9 As ButtonTemplate
        ''' <summary>
        ''' These four paths use capitalised element names, unlike the lowercase letter keys. XML
        ''' element names are case-sensitive, so the style sheet must spell them the same way.
        ''' </summary>
        Public Property Space As ButtonTemplate
        Public Property Shift As ButtonTemplate
        Public Property Caps As ButtonTemplate
        Public Property Back As ButtonTemplate
        ''' <summary>
        ''' The s keys follow the same pattern as the digits, read from elements s0 to s9.
        ''' </summary>
        Public Property s0 As ButtonTemplate
        Public Property s1 As ButtonTemplate
        Public Property s2 As ButtonTemplate
        Public Property s3 As ButtonTemplate
        Public Property s4 As ButtonTemplate
        Public Property s5 As ButtonTemplate
        Public Property s6 As ButtonTemplate
        Public Property s7 As ButtonTemplate
        Public Property s8 As ButtonTemplate
        Public Property s9 As ButtonTemplate


        ''' <summary>
        ''' FullXML is passed ByRef but never reassigned here, so the caller's variable is left
        ''' unchanged. XMLLevel is ByVal, so appending "/keyboard" below changes only the local
        ''' copy.
        ''' </summary>
        Public Sub New(ByRef FullXML As XmlDocument, ByVal XMLLevel As String)
            ' This parser is used only for the directory lookup. Each ButtonTemplate does its own
            ' reading from FullXML.
            Dim XML As New XMLPharser
            Dim temp As String

            ' Every path below hangs off this one. For example, if XMLLevel is "style", the
            ' directory is read from "style/keyboard/directory" and key a from "style/keyboard/a".
            XMLLevel += "/keyboard"
            temp = XMLLevel & "/directory"
            ' This must come before the first ButtonTemplate, otherwise the templates would
            ' receive Directory while it is still unset.
            Me.Directory = XML.getString(FullXML, temp)

            ' Each key takes two steps: build the path into temp, then construct the template.
            ' Adding a key means adding a property above and another such pair here, with matching
            ' names.
            temp = XMLLevel & "/a"
            Me.a = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/b"
            Me.b = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/c"
            Me.c = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/d"
            Me.d = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/e"
            Me.e = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/f"
            Me.f = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/g"
            Me.g = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/h"
            Me.h = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/i"
            Me.i = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/j"
            Me.j = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/k"
            Me.k = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/l"
            Me.l = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/m"
            Me.m = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/n"
            Me.n = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/o"
            Me.o = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/p"
            Me.p = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/q"
            Me.q = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/r"
            Me.r = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/s"
            Me.s = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/t"
            Me.t = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/u"
            Me.u = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/v"
            Me.v = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/w"
            Me.w = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/x"
            Me.x = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/y"
            Me.y = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/z"
            Me.z = New ButtonTemplate(FullXML, temp, Me.Directory)
            ' Digit keys use the n-prefixed element names, so n0 comes from ".../keyboard/n0".
            temp = XMLLevel & "/n0"
            Me.n0 = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/n1"
            Me.n1 = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/n2"
            Me.n2 = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/n3"
            Me.n3 = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/n4"
            Me.n4 = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/n5"
            Me.n5 = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/n6"
            Me.n6 = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/n7"
            Me.n7 = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/n8"
            Me.n8 = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/n9"
            Me.n9 = New ButtonTemplate(FullXML, temp, Me.Directory)
            ' The special keys are built in the same way, from the capitalised element names.
            temp = XMLLevel & "/Space"
            Me.Space = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/Shift"
            Me.Shift = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/Caps"
            Me.Caps = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/Back"
            Me.Back = New ButtonTemplate(FullXML, temp, Me.Directory)
            ' The s keys are the last group built, running from s0 up to s9; after this, every
            ' property of the class has been assigned.
            temp = XMLLevel & "/s0"
            Me.s0 = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/s1"
            Me.s1 = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/s2"
            Me.s2 = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/s3"
            Me.s3 = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/s4"
            Me.s4 = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/s5"
            Me.s5 = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/s6"
            Me.s6 = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/s7"
            Me.s7 = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/s8"
            Me.s8 = New ButtonTemplate(FullXML, temp, Me.Directory)
            temp = XMLLevel & "/s9"
            Me.s9 = New ButtonTemplate(FullXML, temp, Me.Directory)
        End Sub


    End Class

End Class
End Namespace
