' Models the hot key layout as sets of groups of buttons (HK, HKS, HKG, HKB) and moves it between
' that model and HotKeys.xml under a choclate root. Loading walks down one level at a time: each
' matching node is copied into its own XmlDocument, so the next class can query it with a path
' relative to its own root. Loading also pads each set to at least 4 groups, and pads a group with
' fewer than 8 buttons to 8. Save rebuilds the file from scratch, appending each set, group and
' button at the end, and strips the data path that loading put in front of image paths.
Imports System.Xml
Imports CAP.Model.Domain
Imports CAP.PresentationModel.StyleSheet
Imports CAP.Configuration
Imports System.Windows.Forms
Imports System.IO

Namespace Configuration
Public Class HK
    Public Property HotKeySet As List(Of HKS)
    ''' <summary>
    ''' With no document, reads HotKeys.xml from the data path; otherwise parses the one given. Each
    ''' set node becomes an HKS in file order.
    ''' </summary>
    Sub New(Optional ByVal existingXML As XmlDocument = Nothing)
        Dim SL As String = "choclate"
        Dim FUllXML As New XmlDocument
        Dim xmlPharser As New XMLPharser
        Dim AxmlNoList As XmlNodeList
        Dim xmlNodeDoc As New XmlDocument
        Dim alXmlDoc As New List(Of XmlDocument)
        Dim al As New List(Of XmlNode)
        Dim HKS As HKS
        Dim ALHKS As New List(Of HKS)
        If Not existingXML Is Nothing Then
            FUllXML = existingXML
        Else
            LoadXML(FUllXML)
        End If
        SL &= "/set"
        AxmlNoList = xmlPharser.getNodeList(FUllXML, SL)
        For Each xn As XmlNode In AxmlNoList
            al.Add(xn)
        Next

        For Each xn As XmlNode In al
            xmlNodeDoc = New XmlDocument
            ' The deep ImportNode copies the set into a standalone document whose root is the set
            ' element, which is why HKS is given the path "set".
            xmlNodeDoc.AppendChild(xmlNodeDoc.ImportNode(xn, True))
            alXmlDoc.Add(xmlNodeDoc)
        Next
        For Each xDoc As XmlDocument In alXmlDoc
            HKS = New HKS(xDoc, "set")
            ALHKS.Add(HKS)
        Next
        HotKeySet = ALHKS
    End Sub
    Private Sub LoadXML(ByRef FUllXML As XmlDocument)
        Dim Path As String = Configuration.DatabaseSettings.GetDatabaseSetting.DataPath
        FUllXML.XmlResolver = Nothing
        FUllXML.Load(Path & "/HotKeys.xml")
    End Sub
    ''' <summary>
    ''' Sets, groups and buttons must be written in this nested order, because CreateXMLGroup and
    ''' CreateXMLButton always append to the last set and last group in the document.
    ''' </summary>
    Sub Save()
        Dim HKSDoc As New Xml.XmlDocument
        Dim HKSDecNode As Xml.XmlDeclaration
        Dim HKSDocRoot As Xml.XmlElement
        HKSDecNode = HKSDoc.CreateXmlDeclaration("1.0", "utf-8", Nothing)
        HKSDoc.AppendChild(HKSDecNode)
        HKSDocRoot = HKSDoc.CreateElement("choclate")
        HKSDoc.AppendChild(HKSDocRoot)
        For Each HKset In Me.HotKeySet
            CreateXMLSet(HKSDoc, HKSDocRoot)
            For Each HKG In HKset.Group
                CreateXMLGroup(HKSDoc)
                ' Only full 8-button groups are renumbered: a button at positions 1 to 7 that is
                ' still numbered 0 takes its position, so a padded button at index 3 is saved as
                ' 3. Position 0 keeps its number, and the in-memory button changes too.
                If HKG.HotKeyButton.Count = 8 Then
                    Dim i As Integer = 0
                    For Each HKB In HKG.HotKeyButton
                        If i > 0 Then
                            If HKB.ButtonNumber = 0 Then
                                HKB.ButtonNumber = i
                            End If
                        End If
                        i = i + 1
                    Next

                End If
                For Each HKB In HKG.HotKeyButton
                    CreateXMLButton(HKSDoc, HKB)
                Next
            Next
        Next
        Dim FullPath As String = Configuration.DatabaseSettings.GetDatabaseSetting.DataPath & "\HotKeys.xml"
        HKSDoc.Save(FullPath)
    End Sub
    Private Sub CreateXMLSet(ByRef Doc As XmlDocument, ByVal DocRoot As Xml.XmlElement)

        Dim nNode As XmlNode
        nNode = Doc.CreateElement("set")
        DocRoot.AppendChild(nNode)
    End Sub
    Private Sub CreateXMLGroup(ByRef Doc As XmlDocument)

        Dim Eroot As XmlElement
        Eroot = Doc.DocumentElement
        Dim xnodeList As XmlNodeList
        ' Absolute XPath, so this depends on the root being choclate as created in Save.
        xnodeList = Eroot.SelectNodes("/choclate/set")
        Dim nodeCount As Integer = xnodeList.Count
        Dim nNode As XmlNode
        nNode = Doc.CreateElement("group")
        ' In an empty set LastChild is Nothing, and InsertAfter then places the group first, which
        ' for an empty set is the same as appending.
        xnodeList(nodeCount - 1).InsertAfter(nNode, xnodeList(nodeCount - 1).LastChild)
    End Sub
    Private Sub CreateXMLButton(ByRef Doc As XmlDocument, ByVal button As Global.CAP.Configuration.HKB)
        Dim Root As XmlElement
        Root = Doc.DocumentElement
        Dim xNodeList As XmlNodeList
        xNodeList = Root.SelectNodes("/choclate/set/group")
        Dim xNodeCOUNT As Integer = xNodeList.Count
        Dim DocNode As XmlNode
        DocNode = Doc.CreateElement("button")
        Dim xnode As XmlNode
        xnode = Doc.CreateElement("buttonNum")
        xnode.InnerText = button.ButtonNumber
        DocNode.AppendChild(xnode)
        xnode = Doc.CreateElement("typeNum")
        xnode.InnerText = button.Type
        DocNode.AppendChild(xnode)
        ' Type 9 buttons write one typeString element per entry in MultiLineString; other types
        ' write a single one.
        If button.Type = 9 Then
            For Each str As String In button.MultiLineString
                xnode = Doc.CreateElement("typeString")
                xnode.InnerText = str
                DocNode.AppendChild(xnode)
            Next
        Else

            xnode = Doc.CreateElement("typeString")
            xnode.InnerText = button.TypeString
        End If
        ' Appends the single typeString from the else branch. For Type 9 the node is already the
        ' last child, so appending it again leaves the order unchanged.
        DocNode.AppendChild(xnode)
        xnode = Doc.CreateElement("image")
        ' The argument is a property passed ByRef, so VB writes the shortened value back and the
        ' button keeps the relative path after Save.
        RemoveDataPath(button.Image)
        xnode.InnerText = button.Image
        DocNode.AppendChild(xnode)
        xnode = Doc.CreateElement("imageHover")
        RemoveDataPath(button.ImageHover)
        xnode.InnerText = button.ImageHover
        DocNode.AppendChild(xnode)
        xnode = Doc.CreateElement("imageClick")
        RemoveDataPath(button.ImageClick)
        xnode.InnerText = button.ImageClick
        DocNode.AppendChild(xnode)
        xnode = Doc.CreateElement("caption")
        xnode.InnerText = button.Caption
        DocNode.AppendChild(xnode)
        xnode = Doc.CreateElement("color")
        xnode.InnerText = button.Color
        DocNode.AppendChild(xnode)
        ' Goes into the last group in the whole document, which is the one CreateXMLGroup just
        ' added.
        xNodeList(xNodeCOUNT - 1).InsertAfter(DocNode, xNodeList(xNodeCOUNT - 1).LastChild)
    End Sub
    Private Sub RemoveDataPath(ByRef path As String)
        ' VB treats Nothing as equal to "", so empty or Nothing paths are skipped. Replace removes
        ' every occurrence of the data path plus a backslash.
        If path <> "" Then
            Dim PAthToRemove As String = DatabaseSettings.GetDatabaseSetting.DataPath & "\"
            path = Replace(path, PAthToRemove, "")
        End If

    End Sub
End Class
Public Class HKB
    Public Property ButtonNumber As Integer
    Public Property Image As String
    Public Property ImageHover As String
    Public Property ImageClick As String
    ''' <summary>
    ''' Only Caption has a default; the other strings of a button made with New() start as Nothing.
    ''' </summary>
    Public Property Caption As String = ""
    Public Property Type As Integer
    Public Property TypeString As String
    Public Property Color As String
    Public Property MultiLineString As List(Of String)
    Sub New()
    End Sub
    ''' <summary>
    ''' Reads fields from a document whose root is one button element. The data path and a backslash
    ''' are put in front of each image path, even an empty one, and HK.Save removes that prefix
    ''' again.
    ''' </summary>
    Public Sub New(ByVal FUllXML As XmlDocument, ByVal XMLLevel As String)
        Dim xmlPharser As New XMLPharser
        Dim APath As String

        APath = XMLLevel & "/buttonNum"
        ButtonNumber = xmlPharser.getInt(FUllXML, APath)
        APath = XMLLevel & "/typeNum"
        Type = xmlPharser.getInt(FUllXML, APath)
        APath = XMLLevel & "/typeString"
        If Type = 9 Then
            MultiLineString = xmlPharser.getListOfString(FUllXML, APath)
        Else
            TypeString = xmlPharser.getString(FUllXML, APath)
        End If

        APath = XMLLevel & "/image"
        Image = DatabaseSettings.GetDatabaseSetting.DataPath & "\" & xmlPharser.getString(FUllXML, APath)
        APath = XMLLevel & "/imageHover"
        ImageHover = DatabaseSettings.GetDatabaseSetting.DataPath & "\" & xmlPharser.getString(FUllXML, APath)
        APath = XMLLevel & "/imageClick"
        ImageClick = DatabaseSettings.GetDatabaseSetting.DataPath & "\" & xmlPharser.getString(FUllXML, APath)
        APath = XMLLevel & "/caption"
        Caption = xmlPharser.getString(FUllXML, APath)
        APath = XMLLevel & "/color"
        Color = xmlPharser.getString(FUllXML, APath)
    End Sub
End Class

Public Class HKG
    Public Property HotKeyButton As List(Of HKB)
    ''' <summary>
    ''' Eight empty buttons, all numbered 0, used to pad a set to four groups.
    ''' </summary>
    Sub New()
        Dim alHKB As New List(Of HKB)
        For i = 0 To 7
            Dim aButton As New HKB
            alHKB.Add(aButton)
        Next
        HotKeyButton = alHKB
    End Sub
    Sub New(ByVal FUllXML As XmlDocument, ByVal XMLLevel As String)
        Dim xmlPharser As New XMLPharser
        Dim AxmlNoList As XmlNodeList
        Dim xmlNodeDoc As New XmlDocument
        Dim alXmlDoc As New List(Of XmlDocument)
        Dim al As New List(Of XmlNode)
        Dim APath As String
        Dim AHKB As HKB
        Dim ALHKB As New List(Of HKB)
        APath = XMLLevel & "/button"
        AxmlNoList = xmlPharser.getNodeList(FUllXML, APath)
        For Each xn As XmlNode In AxmlNoList
            al.Add(xn)
        Next
        For Each xn As XmlNode In al
            xmlNodeDoc = New XmlDocument
            xmlNodeDoc.AppendChild(xmlNodeDoc.ImportNode(xn, True))
            alXmlDoc.Add(xmlNodeDoc)
        Next
        For Each xnDoc As XmlDocument In alXmlDoc
            AHKB = New HKB(xnDoc, "button")
            ALHKB.Add(AHKB)
        Next
        ' Sorted by ButtonNumber so the padding below can fill the slots in order.
        ALHKB.Sort(Function(x, y) x.ButtonNumber.CompareTo(y.ButtonNumber))
        ' Fewer than 8 buttons are spread into slots 0 to 7 by number, with empty buttons in the
        ' gaps. For example, buttons numbered 2 and 5 land in slots 2 and 5, and the other six
        ' slots get new buttons. A duplicate number takes the next slot, and a number above 7 is
        ' left out. Groups with 8 or more buttons keep their sorted list unchanged.
        If ALHKB.Count < 8 Then
            Dim number = 0
            Dim newHKB As New List(Of HKB)
            For number = 0 To 7
                If ALHKB.Count > 0 Then
                    If ALHKB.Item(0).ButtonNumber <= number Then
                        newHKB.Add(ALHKB.Item(0))
                        ALHKB.RemoveAt(0)
                    Else
                        Dim HKButtonTemp As New HKB()
                        newHKB.Add(HKButtonTemp)
                    End If
                Else
                    Dim HKButtonTemp As New HKB()
                    newHKB.Add(HKButtonTemp)
                End If
            Next
            ALHKB = newHKB
        End If



        HotKeyButton = ALHKB
    End Sub
End Class
Public Class HKS
    Public Property Group As List(Of HKG)

    ''' <summary>
    ''' Reads groups from a document whose root is one set element, copying each into its own
    ''' document as HK does for sets.
    ''' </summary>
    Sub New(ByVal FUllXML As XmlDocument, ByVal XMLLevel As String)
        Dim xmlPharser As New XMLPharser

        Dim AxmlNoList As XmlNodeList
        Dim xmlNodeDoc As New XmlDocument
        Dim alXmlDoc As New List(Of XmlDocument)
        Dim al As New List(Of XmlNode)
        Dim APath As String
        Dim AHKG As HKG
        Dim ALHKG As New List(Of HKG)
        APath = XMLLevel & "/group"

        AxmlNoList = xmlPharser.getNodeList(FUllXML, APath)
        For Each xn As XmlNode In AxmlNoList
            al.Add(xn)
        Next
        For Each xn As XmlNode In al
            xmlNodeDoc = New XmlDocument
            xmlNodeDoc.AppendChild(xmlNodeDoc.ImportNode(xn, True))
            alXmlDoc.Add(xmlNodeDoc)
        Next
        For Each xnDoc As XmlDocument In alXmlDoc
            AHKG = New HKG(xnDoc, "group")
            ALHKG.Add(AHKG)
        Next
        ' A set with fewer than 4 groups is filled up to 4 with empty ones. Sets with 4 or more
        ' groups are unchanged.
        If ALHKG.Count < 4 Then
            For num As Integer = ALHKG.Count To 3
                Dim emptyGroup As New HKG
                ALHKG.Add(emptyGroup)

            Next
        End If
        Group = ALHKG
    End Sub
End Class


End Namespace
