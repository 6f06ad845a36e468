Imports System.Data.Oledb
Public Class DBFrequentBuyer
    Inherits DBTable

#Region "Members"
    'DatabaseTable
    Const DBName As String = "FrequentBuyer"
#End Region

#Region "Primary Key"

#End Region

#Region "Field Members"
    Public Property Arcode() As String
    Public Property AwardTotAmt() As Decimal
    Public Property StartDate() As String
    Public Property CurBalance() As Decimal
    Public Property Goal() As Decimal
    Public Property AwardAmount() As Decimal
#End Region

#Region "Constructor"

    Public Sub New()
        ' "Empty" is the marker Save uses to tell that no stored row was read into the object.
        Arcode = "Empty"
        AwardTotAmt = 0.0
        StartDate = ""
        CurBalance = 0.0
        Goal = 0.0
        AwardAmount = 0.0
    End Sub

#End Region

#Region "File Access"

    ''' <summary>
    ''' Fills every field through the inherited Read helper. Column names must match the
    ''' placeholders Save replaces.
    ''' </summary>
    Public Sub Initalize(ByVal pReader As OleDbDataReader)
        Read(Arcode, pReader, "ARCode")
        Read(AwardTotAmt, pReader, "AwardTotAmt")
        Read(StartDate, pReader, "StartDate")
        Read(CurBalance, pReader, "CurBalance")
        Read(Goal, pReader, "Goal")
        Read(AwardAmount, pReader, "AwardAmount")
    End Sub

    ''' <summary>
    ''' A blank instance serves as the template the base loader fills.
    ''' </summary>
    Public Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBFrequentBuyer
        Dim oFB As New DBFrequentBuyer
        Return DBTable.Load(lstDBCondition, oFB, DBName)
    End Function

    ''' <summary>
    ''' Convenience overload that loads by a single ARCODE equality condition.
    ''' </summary>
    Public Shared Function Load(ByVal ARCode As String) As DBFrequentBuyer
        Dim lst As New List(Of DBCondition)
        Dim oDBC As New DBCondition("ARCODE", "=", ARCode, "Where")
        lst.Add(oDBC)

        Return Load(lst)
    End Function

    ''' <summary>
    ''' Saves keyed on ARCODE. Unlike the cash drop and customer info tables, it chooses between
    ''' insert and update by the Arcode marker rather than by InDatabaseStatus.
    ''' </summary>
    Public Sub Save()
        Dim oLstDBc As New List(Of DBCondition)
        Dim oDBC As DBCondition
        oDBC = New DBCondition("ARCODE", "=", Arcode, "Where")
        oLstDBc.Add(oDBC)

        Dim DBChk As DBFrequentBuyer
        DBChk = DBFrequentBuyer.Load(oLstDBc)

        Dim bSuccess As Boolean = False
        Dim sCommand As String = ""

        Dim ocmdRequest As OleDbCommand
        Dim oconPOS As OleDbConnection = Data.DBMgr.getDBConnection().DBConnection

        ' If Load read no row, the returned object keeps the constructor's "Empty" code and an
        ' insert is built. A stored row whose code really is "Empty" would also take this path.
        If DBChk.Arcode = "Empty" Then
            ' An insert takes no Where clause. The update branch keeps the ARCODE condition to
            ' target the existing row.
            oLstDBc.Clear()
            bSuccess = DBChk.bGetQuery(DBName, oLstDBc, sCommand, "Insert")
        Else
            bSuccess = DBChk.bGetQuery(DBName, oLstDBc, sCommand, "Update")
        End If

        ' If no query is built, the write is silently skipped. Errors from running the command
        ' propagate to the caller.
        If bSuccess Then
            sCommand = ReplaceLine(sCommand, "@ARCode", Arcode, False)
            sCommand = ReplaceLine(sCommand, "@AwardTotAmt", AwardTotAmt, False)
            sCommand = ReplaceLine(sCommand, "@StartDate", StartDate, False)
            sCommand = ReplaceLine(sCommand, "@CurBalance", CurBalance, False)
            sCommand = ReplaceLine(sCommand, "@Goal", Goal, False)
            sCommand = ReplaceLine(sCommand, "@AwardAmount", AwardAmount, True)

            ocmdRequest = New OleDbCommand(sCommand, oconPOS)
            ocmdRequest.CommandType = CommandType.Text
            ocmdRequest.ExecuteNonQuery()
        End If
    End Sub

#End Region

End Class
