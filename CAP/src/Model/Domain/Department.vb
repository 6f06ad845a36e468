' Turns DBDepartment rows into Department objects, either one by code or all rows from an empty
' condition list. Initialize does the field copying for both paths and turns a blank age-check
' value into 0.
Namespace Model.Domain
Public Class Department
    Public Property DeptCode As String
    Public Property Name As String
    Public Property TaxCode As String
    Public Property Margin As Decimal
    Public Property CheckAge As Integer

    Public Shared Function LoadAllActive() As List(Of Department)
        Dim myList As New List(Of Department)
        Dim returnList As New List(Of DBDepartment)
        Dim condition As New List(Of DBCondition)
        ' The empty condition list loads every row that DBDepartment.LoadList returns.
        returnList = DBDepartment.LoadList(condition)
        For Each item In returnList
            myList.Add(Initialize(item))
        Next
        Return myList
    End Function
    Public Shared Function Initialize(ByRef pDBDepartment As DBDepartment) As Department
        Dim mydepartment As New Department
        With mydepartment
            .DeptCode = pDBDepartment.DeptCode
            .Name = pDBDepartment.Department
            .TaxCode = pDBDepartment.TaxCode
            .Margin = pDBDepartment.Margin
            ' A blank or whitespace-only CheckAge becomes 0; any other text is converted to
            ' Integer on assignment.
            If Trim(pDBDepartment.CheckAge) <> "" Then
                .CheckAge = pDBDepartment.CheckAge
            Else
                .CheckAge = 0
            End If
        End With
        Return mydepartment
    End Function
    Public Shared Function LoadDepartment(ByVal DeptCode As String) As Department
        ' The loaded row goes straight to Initialize without a check.
        Dim myDeptData As DBDepartment = DBDepartment.Load(DeptCode)
        Return Department.Initialize(myDeptData)
    End Function
End Class
End Namespace
