' Reads values out of an XmlDocument by XPath: each method runs SelectNodes on the given path and
' returns the matches as a node list, a single string or integer, or a list of either. The
' single-value methods keep only the last match, so a path that matches several nodes yields the
' final one in document order.
Imports System.Xml
Namespace PresentationModel.StyleSheet
Public Class XMLPharser
    Public Function getNodeList(ByVal FUllXML As System.Xml.XmlDocument, ByVal XMLLevel As String) As XmlNodeList
        Return FUllXML.SelectNodes(XMLLevel)
    End Function
    Public Function getString(ByRef FullXML As XmlDocument, ByRef XMLLevel As String) As String
        Dim ans As String = ""

        Dim xmlN As System.Xml.XmlNodeList = FullXML.SelectNodes(XMLLevel)
        For Each xmlNN As XmlNode In xmlN
            ans = xmlNN.InnerText
        Next
        Return ans
    End Function
    ''' <summary>
    ''' A path with no match leaves the Integer default of 0, while a matched node with empty text
    ''' gives -1; any other text goes through Visual Basic's implicit String-to-Integer conversion,
    ''' so non-numeric text raises an exception.
    ''' </summary>
    Public Function getInt(ByRef FullXML As XmlDocument, ByRef XMLLevel As String) As Integer
        Dim ans As Integer
        Dim xmlN As System.Xml.XmlNodeList = FullXML.SelectNodes(XMLLevel)
        For Each xmlNN As XmlNode In xmlN
            If xmlNN.InnerText = "" Then
                ans = -1
            Else
                ans = xmlNN.InnerText
            End If
        Next
        Return ans
    End Function
    Public Function getListOfInt(ByRef FullXML As XmlDocument, ByRef XMLLevel As String) As List(Of Integer)
        Dim ListOfItems As New List(Of Integer)
        Dim ans As Integer
        Dim xmlN As System.Xml.XmlNodeList = FullXML.SelectNodes(XMLLevel)
        For Each xmlNN As XmlNode In xmlN
            ans = xmlNN.InnerText
            ListOfItems.Add(ans)
        Next
        Return ListOfItems
    End Function
    Public Function getListOfString(ByRef FullXML As XmlDocument, ByRef XMLLevel As String) As List(Of String)
        Dim ListOfItems As New List(Of String)
        Dim ans As String
        Dim xmlN As System.Xml.XmlNodeList = FullXML.SelectNodes(XMLLevel)
        For Each xmlNN As XmlNode In xmlN
            ans = xmlNN.InnerText
            ListOfItems.Add(ans)
        Next
        Return ListOfItems
    End Function

End Class
End Namespace
