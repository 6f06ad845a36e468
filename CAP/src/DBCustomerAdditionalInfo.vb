Imports System.Data.Oledb
Public Class DBCustomerAdditionalInfo
    Inherits DBTable

#Region "Members"
    ''' <summary>
    ''' Table holding per-customer values for each additional-info definition.
    ''' </summary>
    Const DBName As String = "NameAdditionalInfo"
#End Region

#Region "Field Members"
    Public Property ARCode() As String
    Public Property DefinitionID() As Integer
    
    Public Property Info() As String

#End Region

#Region "Constructor"

    Public Sub New()
        ' DefinitionID of -1 marks an object not yet tied to any definition.
        ARCode = "" : DefinitionID = -1 : Info = ""
    End Sub

#End Region

#Region "File Access"

    ''' <summary>
    ''' Reads all three columns straight from reader items, without the Read helper the other tables
    ''' use.
    ''' </summary>
    Public Sub Initalize(ByVal poddrReader As OleDbDataReader)
        DefinitionID = poddrReader.Item("DefinitionID")
        ARCode = poddrReader.Item("ARCode")
        Info = poddrReader.Item("Info")
    End Sub

    Public Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBCustomerAdditionalInfo
        Dim oFB As New DBCustomerAdditionalInfo
        Return DBTable.Load(lstDBCondition, oFB, DBName)
    End Function

#End Region
#Region "Over"
    Public Function GetNewDBClass() As DBCustomerAdditionalInfo
        Return New DBCustomerAdditionalInfo
    End Function
    Public Function GetNewLstDBClass() As List(Of DBCustomerAdditionalInfo)
        Return New List(Of DBCustomerAdditionalInfo)
    End Function
    Public Shared Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBCustomerAdditionalInfo)
        Dim oDB As New DBCustomerAdditionalInfo
        Return DBTable.LoadList(lstDBCondition, oDB, DBName)
    End Function
#End Region

    ''' <summary>
    ''' Saves keyed on the pair of ARCode and DefinitionID. A second save for the same pair updates
    ''' that row instead of inserting another. Returns Success only after the command has run.
    ''' </summary>
    Public Function Save() As SaveResult
        Try
            Dim lstDBCondition As New List(Of DBCondition)
            Dim oDBC As DBCondition
            oDBC = New DBCondition("arcode", "=", ARCode, "Where")
            lstDBCondition.Add(oDBC)
            oDBC = New DBCondition("DefinitionID", "=", DefinitionID, "and")
            lstDBCondition.Add(oDBC)
            Dim DBChk As DBCustomerAdditionalInfo
            DBChk = Load(lstDBCondition)
            Dim bSuccess As Boolean = False
            Dim sCommand As String = ""

            Dim ocmdRequest As OleDbCommand
            Dim oconPOS As OleDbConnection = Data.DBMgr.getDBConnection().DBConnection

            If DBChk.InDatabaseStatus = RecordInDatabaseStatus.RecordNotInDatabase Then
                ' An insert takes no Where clause, so both conditions are cleared. The update
                ' keeps them so that only the row for this pair changes.
                lstDBCondition.Clear()
                bSuccess = DBChk.bGetQuery(DBName, lstDBCondition, sCommand, "Insert")
            Else
                bSuccess = DBChk.bGetQuery(DBName, lstDBCondition, sCommand, "Update")
            End If

            If bSuccess Then
                sCommand = ReplaceLine(sCommand, "@ARCode", ARCode, False)
                sCommand = ReplaceLine(sCommand, "@DefinitionID", DefinitionID, False)
                sCommand = ReplaceLine(sCommand, "@Info", Info, True)
                ocmdRequest = New OleDbCommand(sCommand, oconPOS)
                ocmdRequest.ExecuteNonQuery()
                Return SaveResult.Success
            Else
                ' A false result from bGetQuery is treated as a missing or bad query definition,
                ' and the method returns Failed.
                ErrorHandlerContainer.ErrorHandler.ShowError("There was a problem with the Queries.xml", "Get Latest Update", PresentationModel.ErrorType.Critical)
                Return SaveResult.Failed
            End If
        Catch ex As OleDbException
            ErrorHandlerContainer.ErrorHandler.ShowError(ex.ToString, "Check that your database is running", PresentationModel.ErrorType.Critical)
            Return SaveResult.Failed
        End Try
    End Function

    ''' <summary>
    ''' Encrypts with a key derived from the customer's identity. DecryptCard must be given the same
    ''' three values, so any change to ARCode, LastName or Business yields a different key.
    ''' </summary>
    Public Shared Function EncryptCard(ByVal sText As String, ByVal ARCode As String, ByVal LastName As String, ByVal Business As String) As String
        Dim sKey As String = GetKey(ARCode, LastName, Business)
        Return EncryptionHandler.EncryptString(sText, sKey)
    End Function
    Public Shared Function DecryptCard(ByVal sText As String, ByVal ARCode As String, ByVal LastName As String, ByVal Business As String) As String
        Dim sKey As String = GetKey(ARCode, LastName, Business)
        Return EncryptionHandler.DecryptString(sText, sKey)
    End Function
    ''' <summary>
    ''' Builds the key text from the left-trimmed ARCode cut to 7 characters. It then appends the
    ''' first 7 characters of LastName, or of Business only when LastName is blank. The result is
    ''' trimmed and hashed with SHA-256. Example: ARCode "  AB123" with LastName "Robertson" gives
    ''' "AB123Roberts" before hashing.
    ''' </summary>
    Private Shared Function GetKey(ARCode As String, LastName As String, Business As String) As String
        Dim sKey As String = ""
        Dim scpt As New clsSHA256
        sKey = LTrim(ARCode)
        If sKey.Length > 7 Then sKey = Left(sKey, 7)
        If Trim(LastName).Length > 0 Then
            ' LastName is not trimmed before it is cut, so leading spaces use up part of its 7
            ' characters.
            sKey &= Left(LastName, 7)
        ElseIf Trim(Business).Length > 0 Then
            sKey &= Left(Business, 7)
        End If
        Return scpt.SHA256(Trim(sKey))
    End Function
End Class
