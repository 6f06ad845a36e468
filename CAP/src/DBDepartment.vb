''' <summary>
''' Maps one row of the Departments table onto typed properties and offers shared lookups for it.
''' Initalize copies a reader's current row into the properties. The shared Load and LoadList
''' overloads each pass their conditions, a fresh DBDepartment and the table name to the
''' three-argument overloads that do the query.
''' </summary>
Public Class DBDepartment
    Inherits DBTable

#Region "Properties"
    ''' <summary>
    ''' Table name used by every Load and LoadList call below.
    ''' </summary>
    Private Const DBName As String = "Departments"
    Public Property DeptCode As String
    Public Property Department As String
    Public Property TaxCode As String
    Public Property Margin As Double
    Public Property Discount As String
    Public Property Poll As String
    Public Property verifyAge As String
    Public Property spare1 As String
    Public Property CheckAge As String
    Public Property SalesCommission As String
    Public Property Spare2 As String
#End Region

#Region "Constructor"
#End Region

#Region "Initalize"
    ''' <summary>
    ''' The reader must already be positioned on a row.
    ''' </summary>
    Public Sub Initalize(ByVal poddrReader As System.Data.OleDb.OleDbDataReader)
        DeptCode = poddrReader("DeptCode")
        Department = poddrReader("Department")
        TaxCode = poddrReader("TaxCode")
        Margin = poddrReader("Margin")
        Discount = poddrReader("Discount")
        Poll = poddrReader("Poll")
        verifyAge = poddrReader("verifyAge")
        spare1 = poddrReader("spare1")
        CheckAge = poddrReader("CheckAge")
        ' The column name differs from the property name here.
        SalesCommission = poddrReader("SaleComm")
        Spare2 = poddrReader("Spare2")
    End Sub

    ''' <summary>
    ''' Returns an empty instance; nothing is read.
    ''' </summary>
    Public Function GetNewDBClass() As DBDepartment
        Return New DBDepartment
    End Function

    Public Function GetNewLstDBClass() As System.Collections.Generic.List(Of DBDepartment)
        Return New System.Collections.Generic.List(Of DBDepartment)
    End Function
#End Region

#Region "data retrieval"

    ''' <summary>
    ''' Returns every Departments row matching the caller's conditions.
    ''' </summary>
    Public Shared Overloads Function LoadList(ByVal lstDBCondition As System.Collections.Generic.List(Of DBCondition)) As System.Collections.Generic.List(Of DBDepartment)
        Return LoadList(lstDBCondition, New DBDepartment, DBName)
    End Function

    Public Overloads Shared Function Load(ByRef lstDBCondition As System.Collections.Generic.List(Of DBCondition)) As DBDepartment
        Return Load(lstDBCondition, New DBDepartment, DBName)
    End Function

    ''' <summary>
    ''' Wraps the code in a single DeptCode condition tagged "Where", so Load("12") looks up
    ''' department "12".
    ''' </summary>
    Public Overloads Shared Function Load(ByVal DeptCode As String) As DBDepartment
        Dim pdbcConditions As New System.Collections.Generic.List(Of DBCondition)
        Dim pdbcPageID As New DBCondition("DeptCode", "=", DeptCode, "Where")
        pdbcConditions.Add(pdbcPageID)
        Return Load(pdbcConditions, New DBDepartment, DBName)
    End Function
#End Region

End Class
