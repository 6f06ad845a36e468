' Pairs each additional-info definition with one customer's stored value. LoadList returns one
' entry per definition, with Info set to the customer's value or left empty. Save writes one entry
' back for a given customer code.
Namespace Model.Domain
Public Class CustomerAdditionalInfo
    Public Property DefinitionID As Integer
    Public Property Info As String
    Public Property Description As String
    ''' <summary>
    ''' The string definition ID is converted to Integer when it is assigned.
    ''' </summary>
    Public Sub New(ByRef pDefinitionID As String, ByRef pDescription As String)
        Me.DefinitionID = pDefinitionID
        Me.Description = pDescription
        Me.Info = ""
    End Sub
    Public Shared Function LoadList(Optional ByVal ARCode As String = "") As List(Of CustomerAdditionalInfo)
        Dim listToReturn As New List(Of CustomerAdditionalInfo)
        Dim info As CustomerAdditionalInfo
        Dim condition As New List(Of DBCondition)
        ' At this point the condition list is still empty, so every definition loads; the same
        ' list is then filled for the customer query.
        Dim DBList As List(Of DBAdditionalInfo) = DBAdditionalInfo.LoadList(condition)
        Dim custDBList As List(Of DBCustomerAdditionalInfo)
        ' A blank or whitespace-only ARCode returns an empty list.
        If Trim(ARCode).Length > 0 Then
            condition.Add(New DBCondition("ARCode", "=", ARCode, "Where"))
            custDBList = DBCustomerAdditionalInfo.LoadList(condition)
            For Each item In DBList
                info = New CustomerAdditionalInfo(item.DefinitionID, item.Description)
                For Each ci In custDBList
                    If ci.DefinitionID = item.DefinitionID Then
                        info.Info = ci.Info
                        ' The first stored value for a definition wins.
                        Exit For
                    End If
                Next
                listToReturn.Add(info)
            Next
        End If
        Return listToReturn
    End Function
    Public Function Save(ByVal ARCode As String) As SaveResult
        Dim DBinfo As New DBCustomerAdditionalInfo
        With Me
            DBinfo.ARCode = ARCode
            DBinfo.DefinitionID = .DefinitionID
            DBinfo.Info = .Info
        End With
        ' Any result other than Failed is reported as Success.
        If DBinfo.Save = DBTable.SaveResult.Failed Then
            Return SaveResult.Failed
        Else
            Return SaveResult.Success
        End If

    End Function


End Class
End Namespace
