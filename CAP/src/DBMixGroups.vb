Imports CAP.Data

Public Class DBMixGroups
    Inherits DBTable

    ''' <summary>
    ''' Table name passed to DBTable when building and loading queries. The next-ID query in Save
    ''' also names this table in its own text.
    ''' </summary>
    Const DBName As String = "MixGroups"

    Public Property MixGroupUID() As Integer
    Public Property Label() As String
    Public Property Code() As Char
    Public Property Built() As Integer
    Public Property startdate() As Date
    Public Property enddate() As Date
    Public Property Spare() As String

    ''' <summary>
    ''' A new instance carries the label "Empty". Save reads that label on a loaded object as the
    ''' sign that no stored row matched.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Label = "Empty"
    End Sub

    ''' <summary>
    ''' Copies the current reader row into the properties, one column per property, using column
    ''' names that match the property names.
    ''' </summary>
    Sub Initalize(ByVal pReader As OleDb.OleDbDataReader)
        Me.Read(MixGroupUID, pReader, "MixGroupUID")
        Me.Read(Label, pReader, "Label")
        Me.Read(Code, pReader, "Code")
        Me.Read(Built, pReader, "Built")
        Me.Read(startdate, pReader, "startdate")
        Me.Read(enddate, pReader, "enddate")
        Me.Read(Spare, pReader, "Spare")
    End Sub

    ''' <summary>
    ''' Builds a single Where condition on MixGroupUID, with the ID passed as text, and returns
    ''' whatever Load yields. LoadByCode does the same on the Code column.
    ''' </summary>
    Public Shared Function LoadByID(ByRef ID As String) As DBMixGroups
        Dim lstCon As New List(Of DBCondition)
        Dim dbCon As New DBCondition("MixGroupUID", "=", ID, "Where")
        lstCon.Add(dbCon)
        Return DBMixGroups.Load(lstCon)
    End Function

    Public Shared Function LoadByCode(ByRef ID As String) As DBMixGroups
        Dim lstCon As New List(Of DBCondition)
        Dim dbCon As New DBCondition("Code", "=", ID, "Where")
        lstCon.Add(dbCon)
        Return DBMixGroups.Load(lstCon)
    End Function

    ''' <summary>
    ''' Hands a fresh instance and the table name to DBTable.Load, then casts the result back to
    ''' this type.
    ''' </summary>
    Public Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBMixGroups
        Dim dbRetClass As DBMixGroups = New DBMixGroups
        Return DirectCast(DBTable.Load(lstDBCondition, dbRetClass, DBName), DBMixGroups)
    End Function

    Public Sub Save()
        Dim ldbCon As DBCondition
        ldbCon = New DBCondition("MixGroupUID", "=", Me.MixGroupUID, "Where")
        Dim lDBConditionList As New List(Of DBCondition)
        lDBConditionList.Add(ldbCon)
        Save(lDBConditionList)
    End Sub

    ''' <summary>
    ''' Looks up the row the conditions select, then builds an Insert or an Update through DBTable.
    ''' It fills the placeholders from this object's values, not from the loaded row.
    ''' </summary>
    Public Sub Save(ByRef lDBConditionList As List(Of DBCondition))
        Dim dbRetClass As DBMixGroups
        dbRetClass = DBMixGroups.Load(lDBConditionList)
        Dim ret As Boolean = False
        Dim strQuery As String = ""
        Dim dbCmd As OleDb.OleDbCommand
        Dim lDBConnection As OleDb.OleDbConnection = DBMgr.getDBConnection.DBConnection
        Dim ldbCon As DBCondition
        ' A loaded object still holding the constructor's "Empty" label, or a zero UID, counts as
        ' no existing row and leads to an insert. The conditions are cleared before the Insert is
        ' built.
        If dbRetClass.Label = "Empty" Or dbRetClass.MixGroupUID = 0 Then
            lDBConditionList.Clear()
            ret = dbRetClass.bGetQuery(DBName, lDBConditionList, strQuery, "Insert")
            ' The new UID is one more than the current maximum, e.g. a maximum of 41 gives 42. It
            ' is read after the Insert text is built but before the placeholders are filled, so
            ' @MixGroupUID receives it.
            Dim LLastIDstrQuery As String = "SELECT MAX(MixGroupUID) + 1 AS MixGroupUID From MixGroups WITH (nolock)"
            Dim LLastIDCmd As New OleDb.OleDbCommand(LLastIDstrQuery, lDBConnection)
            Dim LLastIDlstRConn As OleDb.OleDbDataReader = LLastIDCmd.ExecuteReader()
            If LLastIDlstRConn.Read Then
                Me.MixGroupUID = LLastIDlstRConn.Item("MixGroupUID")
            End If
            LLastIDlstRConn.Close()
            LLastIDCmd.Dispose()
        Else
            lDBConditionList.Clear()
            ' An update is keyed on this object's UID, replacing whatever conditions the caller
            ' passed in.
            ldbCon = New DBCondition("MixGroupUID", "=", Me.MixGroupUID, "Where")
            lDBConditionList.Add(ldbCon)
            ret = dbRetClass.bGetQuery(DBName, lDBConditionList, strQuery, "Update")
        End If
        If (ret) Then
            strQuery = DBTable.ReplaceLine(strQuery, "@MixGroupUID", Me.MixGroupUID, False)
            strQuery = DBTable.ReplaceLine(strQuery, "@Label", Me.Label, False)
            strQuery = DBTable.ReplaceLine(strQuery, "@Code", Me.Code, False)
            strQuery = DBTable.ReplaceLine(strQuery, "@Built", Me.Built, False)
            ' Dates are written as four-digit year, month and day text, so any time-of-day part is
            ' dropped.
            strQuery = DBTable.ReplaceLine(strQuery, "@startdate", Me.startdate.ToString("yyyy-MM-dd"), False)
            strQuery = DBTable.ReplaceLine(strQuery, "@enddate", Me.enddate.ToString("yyyy-MM-dd"), False)
            strQuery = DBTable.ReplaceLine(strQuery, "@Spare", Me.Spare, True)
            dbCmd = New System.Data.OleDb.OleDbCommand(strQuery, lDBConnection)
            dbCmd.ExecuteNonQuery()
        End If
    End Sub
End Class
