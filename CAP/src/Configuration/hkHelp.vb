' Holds one process-wide KeyContainer that pairs the hot key tree (HK) with a HotKeyFile tracking
' the current set index. Instance builds the container on first use from HotKeys.xml, while Update
' and LoadSpecificHKXMLFile replace it from another document. The Save methods use the stored
' container directly, so Instance or Update must have run first. HotKeyFactory parses a text line
' into a HotKey.
Imports System.Xml
Imports CAP.Configuration
Imports CAP.Model.Domain
Namespace Configuration
Public Class HotKeyFile

    ''' <summary>
    ''' Starts at 1, and ChangeHotKeySet keeps it between 1 and SizeOfHotKeySet - 1, so index 0 is
    ''' reached only through SetHotKeySet.
    ''' </summary>
    Private HotKeySetIndex As Integer = 1
    Public Sub ChangeHotKeySet(ByVal pDirection As HotKeyDirection)
        Select Case pDirection
            Case HotKeyDirection.First
                HotKeySetIndex = 1
            Case HotKeyDirection.Last
                ' With 5 sets this gives 4; with no sets it gives -1.
                HotKeySetIndex = KeyContainer.Instance().HotKeys.HotKeySet.Count - 1
            Case HotKeyDirection.NextSet
                If HotKeySetIndex < KeyContainer.Instance().HotKeys.HotKeySet.Count - 1 Then
                    HotKeySetIndex += 1
                End If
            Case HotKeyDirection.Previous
                If HotKeySetIndex > 1 Then
                    HotKeySetIndex -= 1
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Stores any value without a check, and later moves are relative to it.
    ''' </summary>
    Public Sub SetHotKeySet(ByVal num As Integer)
        HotKeySetIndex = num
    End Sub
    Public ReadOnly Property CurrentHotKeySet() As Integer
        Get
            Return HotKeySetIndex
        End Get
    End Property
    Public ReadOnly Property ZeroHotKeySet() As HotKeySet
        Get
            ' Filled on first use: a HotKeySet made while the container is being built would ask
            ' KeyContainer.Instance for a container that does not exist yet.
            If lstHotKeySet.Count = 0 Then lstHotKeySet.Add(New HotKeySet)
            Return lstHotKeySet(0)
        End Get
    End Property
    Public ReadOnly Property SizeOfHotKeySet() As Integer
        Get
            Return KeyContainer.Instance().HotKeys.HotKeySet.Count
        End Get
    End Property
    Public lstHotKeySet As New List(Of HotKeySet)
End Class

Public Class HotKeyAddItemHelper
    ''' <summary>
    ''' Only a button whose Type is 1 passes its TypeString to Sale.AddItem; other types do nothing.
    ''' Bad indexes throw from the list lookups.
    ''' </summary>
    Sub New(SetIndex As Integer, GroupIndex As Integer, ButtonIndex As Integer)
        Dim sltemp As String = KeyContainer.Instance().HotKeys.HotKeySet(SetIndex).Group(GroupIndex).HotKeyButton(ButtonIndex).TypeString


        If KeyContainer.Instance().HotKeys.HotKeySet(SetIndex).Group(GroupIndex).HotKeyButton(ButtonIndex).Type = 1 Then
           Sale.AddItem(sltemp, 1, False)
        End If

    End Sub
End Class
Public Class HotKeyFactory


    ''' <summary>
    ''' Splits on '[' and cuts a fixed-length prefix from fields 2 to 6 (8, 5, 5, 9 and 8
    ''' characters). Fewer than seven fields, or a field shorter than its prefix, throws; for
    ''' example, a 12-character caption field yields a 4-character caption.
    ''' </summary>
    Public Shared Function CreateHotKey(ByVal ButtonLine As String) As HotKey
        Dim NewHotKey As New HotKey
        Dim workspace As String() = ButtonLine.Split("[")
        NewHotKey.LinkSet = workspace(6).Substring(8)
        NewHotKey.IDSelect = workspace(5).Substring(9)
        NewHotKey.IconPath = DatabaseSettings.GetDatabaseSetting.DataPath & "\PICTURES\" & workspace(4).Substring(5)
        NewHotKey.ItemSL = workspace(3).Substring(5)
        NewHotKey.Caption = workspace(2).Substring(8)
        Return NewHotKey
    End Function


End Class
Public Class KeyContainer
    Private Shared mKeyContainer As KeyContainer
    Public HotKeys As HK
    Public HKSet As HotKeyFile
    Private Sub New()
        HotKeys = New HK

        HKSet = New HotKeyFile
    End Sub
    Private Sub New(ByRef HKXML As XmlDocument)
        HotKeys = New HK(HKXML)

        HKSet = New HotKeyFile
    End Sub
    ''' <summary>
    ''' The first call loads the default HotKeys.xml through HK's parameterless constructor.
    ''' </summary>
    Public Shared Function Instance() As KeyContainer
        If mKeyContainer Is Nothing Then
            mKeyContainer = New KeyContainer
        End If
        Return mKeyContainer
    End Function
    ''' <summary>
    ''' Replaces the whole container and resets the set index to 1; objects still holding the old HK
    ''' keep seeing it.
    ''' </summary>
    Public Shared Sub Update(ByRef HKXML As XmlDocument)
        mKeyContainer = New KeyContainer(HKXML)
    End Sub
    Public Shared Sub SaveToXML()
        ' Always writes HotKeys.xml in the data path, whichever file was loaded.
        mKeyContainer.HotKeys.Save()
    End Sub
    Public Shared Sub SaveHKButton(ByVal HKButton As HKB, ByVal page As Integer, ByVal HKGroup As Integer, ByVal HKButtonNum As Integer)
        mKeyContainer.HotKeys.HotKeySet(page).Group(HKGroup).HotKeyButton(HKButtonNum) = HKButton
    End Sub
    Public Shared Sub LoadSpecificHKXMLFile(ByVal file As String)
        If System.IO.File.Exists(file) Then
            Dim HkxmlLoad As New System.Xml.XmlDocument
            HkxmlLoad.XmlResolver = Nothing
            HkxmlLoad.Load(file)
            Update(HkxmlLoad)
        End If


    End Sub
    ''' <summary>
    ''' Copies only the three image paths onto the existing button.
    ''' </summary>
    Public Shared Sub SaveBGHKButton(ByVal HKButton As HKB, ByVal page As Integer, ByVal HKGroup As Integer, ByVal HKButtonNum As Integer)
        mKeyContainer.HotKeys.HotKeySet(page).Group(HKGroup).HotKeyButton(HKButtonNum).Image = HKButton.Image
        mKeyContainer.HotKeys.HotKeySet(page).Group(HKGroup).HotKeyButton(HKButtonNum).ImageClick = HKButton.ImageClick
        mKeyContainer.HotKeys.HotKeySet(page).Group(HKGroup).HotKeyButton(HKButtonNum).ImageHover = HKButton.ImageHover
    End Sub
End Class
End Namespace
