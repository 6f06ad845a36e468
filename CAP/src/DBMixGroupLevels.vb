Imports CAP.Data

''' <summary>
''' Holds one row of the MixGrpLv table: a quantity level and a discount level tied to a mix group
''' by MixGroupUID.
''' </summary>
Public Class DBMixGroupLevels
    Inherits DBTable
    Private Const DBName As String = "MixGrpLv"

    Public Property MixGroupLevelUID As Integer
    Public Property MixGroupUID As Integer
    ''' <summary>
    ''' QtyLevel starts at -1, while the other integers start at 0.
    ''' </summary>
    Public Property QtyLevel As Integer = -1
    Public Property DiscountLevel As Integer

#Region "Save Function/Methods"
    ''' <summary>
    ''' Fills the four properties from the reader's current row. Each column name matches its
    ''' property.
    ''' </summary>
    Public Sub Initalize(ByVal pReader As OleDb.OleDbDataReader)
        Me.Read(MixGroupLevelUID, pReader, "MixGroupLevelUID")
        Me.Read(MixGroupUID, pReader, "MixGroupUID")
        Me.Read(QtyLevel, pReader, "QtyLevel")
        Me.Read(DiscountLevel, pReader, "DiscountLevel")
    End Sub
#End Region
#Region "Load Functions and Methods"
    Public Overloads Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBMixGroupLevels
        Dim lDBTemp = New DBMixGroupLevels
        Return Load(lstDBCondition, lDBTemp, DBName)
    End Function
    Public Function GetNewDBClass() As DBMixGroupLevels
        Return New DBMixGroupLevels
    End Function
    Public Function GetNewLstDBClass() As List(Of DBMixGroupLevels)
        Return New List(Of DBMixGroupLevels)
    End Function
    ''' <summary>
    ''' Returns every level row whose MixGroupUID equals ID, through the condition-based LoadList.
    ''' </summary>
    Public Shared Function LoadListByGroupID(ByVal ID As Integer) As List(Of DBMixGroupLevels)
        Dim lDBConditionList As New List(Of DBCondition)
        Dim lDBConditionGrpLevel As New DBCondition("MixGroupUID", "=", ID, "Where")
        lDBConditionList.Add(lDBConditionGrpLevel)
        Return DBMixGroupLevels.LoadList(lDBConditionList)
    End Function
    Public Overloads Shared Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBMixGroupLevels)
        Dim lDBTemp = New DBMixGroupLevels
        Return LoadList(lstDBCondition, lDBTemp, DBName)
    End Function
#End Region
#Region "Save Functions and Methods"
    ''' <summary>
    ''' Wraps this row's MixGroupLevelUID in a single WHERE condition and passes it to the
    ''' list-taking Save overload.
    ''' </summary>
    Public Sub Save()
        Dim lDBConditionList As New DBCondition("MixGroupLevelUID", "=", Me.MixGroupLevelUID, "Where")
        Dim Temp = New List(Of DBCondition)
        Temp.Add(lDBConditionList)
        Save(Temp)
    End Sub


    Public Sub Save(ByRef lDBConditionList As List(Of DBCondition))

    End Sub
#End Region

End Class
