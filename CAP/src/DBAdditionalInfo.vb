Imports System.Data.Oledb
Public Class DBAdditionalInfo
    Inherits DBTable
#Region "Members"
    'DatabaseTable
    Const DBName As String = "AIDEF"
#End Region
#Region "Primary Key"

#End Region

#Region "Field Members"
    Public Property DefinitionID() As Integer
    Public Property Description() As String
    Public Property Spare() As String
#End Region

#Region "Constructor"

    Public Sub New()
    End Sub

#End Region

#Region "File Access"

    ''' <summary>
    ''' Copies one row from an open reader. DefinitionID comes straight from the reader item, while
    ''' the two text columns go through the inherited Read helper.
    ''' </summary>
    Public Sub Initalize(ByVal poddrReader As OleDbDataReader)
        DefinitionID = poddrReader.Item("DefinitionID")
        Read(Description, poddrReader, "Description")
        Read(Spare, poddrReader, "Spare")
    End Sub

    ''' <summary>
    ''' Looks up the ID by an exact match on Description. Any exception, including one raised during
    ''' the load, is shown in a message box and 0 is returned in its place.
    ''' </summary>
    Public Shared Function LoadDefinitionID(ByVal Description As String) As Integer
        Try
            Dim ldbc As New List(Of DBCondition)
            Dim oDBC As New DBCondition("Description", "=", Description, "Where")
            ldbc.Add(oDBC)
            Dim DBA As DBAdditionalInfo = DBAdditionalInfo.Load(ldbc)
            Return DBA.DefinitionID
        Catch ex As Exception
            MsgBox("Error in DBAdditionalInfo LoadDefinitionID: " & ex.Message)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' A blank instance is handed over with the conditions so the shared base loader has an object
    ''' of this type to fill.
    ''' </summary>
    Public Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBAdditionalInfo
        Dim oFB As New DBAdditionalInfo
        Return DBTable.Load(lstDBCondition, oFB, DBName)
    End Function

#End Region
#Region "Over"
    Public Function GetNewDBClass() As DBAdditionalInfo
        Return New DBAdditionalInfo
    End Function
    Public Function GetNewLstDBClass() As List(Of DBAdditionalInfo)
        Return New List(Of DBAdditionalInfo)
    End Function
    ''' <summary>
    ''' Uses the same template pattern as Load, but for every matching row instead of one.
    ''' </summary>
    Public Shared Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBAdditionalInfo)
        Dim oDB As New DBAdditionalInfo
        Return DBTable.LoadList(lstDBCondition, oDB, DBName)
    End Function
#End Region
    
End Class
