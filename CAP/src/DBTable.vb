Imports System.Data.OleDb
Imports System.Collections.Generic

''' <summary>
''' Base for table record classes: builds SQL text from the column list for a table in queries.xml,
''' reads typed reader columns with fallback values for nulls, and loads records through the shared
''' connection by calling bGetQuery, Initalize, GetNewDBClass and GetNewLstDBClass late-bound on the
''' object it is given.
''' </summary>
Public MustInherit Class DBTable

    Public Enum RecordInDatabaseStatus
        RecordInDatabase = 0
        RecordNotInDatabase = 1
    End Enum

    Public Enum SaveResult
        Success = 0
        Failed = 1
    End Enum
    ''' <summary>
    ''' Load sets this to RecordInDatabase only when the Select returned a row, and to
    ''' RecordNotInDatabase otherwise.
    ''' </summary>
    Public Property InDatabaseStatus As RecordInDatabaseStatus
    ''' <summary>
    ''' Reads queries.xml from the working directory, takes the Column nodes under
    ''' rootbeer/TableName and builds a statement that starts with the psQueryType text, then
    ''' appends each condition in list order with a leading space; it always returns True. For
    ''' example, columns A and B of table T give Select "A", "B" From T with (nolock).
    ''' </summary>
    Public Function bGetQuery(ByVal TableName As String, ByVal Conditions As List(Of DBCondition), ByRef psQuery As String, Optional psQueryType As String = "Select") As Boolean
        Dim StockCount As New Xml.XmlDocument
        Dim Columns As Xml.XmlNodeList
        Dim DBName As String
        ' Stays True until the first column is written, so only the first column goes without a
        ' leading comma.
        Dim ConnectToken = True

        StockCount.Load("queries.xml")
        Columns = StockCount.SelectNodes("rootbeer/" + TableName + "/Column")

        ' The XML lookup above has already used the unreplaced name, so queries.xml keys the table
        ' by its literal StoreNumber name while the SQL gets the configured store number.
        If TableName.Contains("StoreNumber") Then
            TableName = Replace(TableName, "StoreNumber", Configuration.Common.Instance().StoreNumber)
        End If
        DBName = psQueryType
        Select Case psQueryType
            Case "Select"
                For Each Column As Xml.XmlNode In Columns
                    If Not Column Is Nothing Then
                        If ConnectToken Then
                            DBName += " " + """" + Column.InnerText + """"
                            ConnectToken = False
                        Else
                            DBName += ", " + """" + Column.InnerText + """"
                        End If
                    End If
                Next
                DBName += " From " + TableName + " with (nolock)"
            Case "Select Top 1"
                For Each Column As Xml.XmlNode In Columns
                    If Not Column Is Nothing Then
                        If ConnectToken Then
                            DBName += " " + """" + Column.InnerText + """"
                            ConnectToken = False
                        Else
                            DBName += ", " + """" + Column.InnerText + """"
                        End If
                    End If
                Next
                DBName += " From " + TableName + " with (nolock)"
            ' For columns A and B this gives Update T Set "A"=@A, "B"=@B; any WHERE clause has to
            ' come from Conditions.
            Case "Update"
                DBName += " " + TableName + " Set "
                For Each Column As Xml.XmlNode In Columns
                    If Not Column Is Nothing Then
                        If ConnectToken Then
                            ConnectToken = False
                            DBName += """" + Column.InnerText + """=@" + Column.InnerText
                        Else
                            DBName += ", " + """" + Column.InnerText + """=@" + Column.InnerText
                        End If
                    End If
                Next
            ' For columns A and B this gives Insert INTO T("A", "B") Values (@A, @B). The INTO
            ' clause is written with the first column, so a table with no columns gets none.
            Case "Insert"
                Dim DBNameHelper As String = "Values ("
                For Each Column As Xml.XmlNode In Columns
                    If Not Column Is Nothing Then
                        If ConnectToken Then
                            DBName += " INTO " + TableName
                            DBName += "(""" + Column.InnerText + """"
                            DBNameHelper += "@" + Column.InnerText
                            ConnectToken = False
                        Else
                            DBName += ", """ + Column.InnerText + """"
                            DBNameHelper += ", @" + Column.InnerText
                        End If
                    End If
                Next
                DBName += ") "
                DBNameHelper += ") "
                DBName += DBNameHelper
            ' Delete uses no columns; only the table name and the conditions make up the
            ' statement.
            Case "Delete"
                DBName += " From " + TableName + " "
            Case Else
        End Select
        ' Conditions may be empty but must be a list, since a For Each over Nothing throws.
        For Each lCondition As DBCondition In Conditions
            DBName += " " + lCondition.Condition
        Next
        psQuery = DBName
        Return True
    End Function

    ''' <summary>
    ''' On any failure, including a key that is not a column of the reader, a message box is shown
    ''' and Value keeps whatever it held before the call; the other overloads do the same.
    ''' </summary>
    Public Sub Read(ByRef Value As String, ByVal pReader As OleDbDataReader, ByVal Key As String)
        Try
            Value = pReader(Key).ToString
            ' A DBNull column gives an empty string from ToString, so both null and empty columns
            ' come back as a single space.
            If (Value Is Nothing) Or (Value = "") Then
                Value = " "
            End If
        Catch ex As Exception
            MsgBox("Error in DBTable Read assigning string " + Key + " to String: " + ex.Message)
        End Try
    End Sub
    Public Sub Read(ByRef Value As Date, ByVal pReader As OleDbDataReader, ByVal Key As String)
        Try
            Value = If(IsDBNull(pReader(Key)), Nothing, pReader(Key))
            ' DBNull becomes Nothing, which for a Date is the default date, so null columns end up
            ' as Date.MinValue.
            If Value = Nothing Then
                Value = Date.MinValue
            End If
        Catch ex As Exception
            MsgBox("Error in DBTable Read assigning string " + Key + " to Date: " + ex.Message)
        End Try
    End Sub
    Public Sub Read(ByRef Value As Integer, ByVal pReader As OleDbDataReader, ByVal Key As String)
        Try
            Value = If(IsDBNull(pReader(Key)), Nothing, pReader(Key))
            ' Null columns read as 0, the same as a stored 0.
            If Value = Nothing Then
                Value = 0
            End If
        Catch ex As Exception
            MsgBox("Error in DBTable Read assigning string " + Key + " to int: " + ex.Message)
        End Try
    End Sub
    Public Sub Read(ByRef Value As Char, ByVal pReader As OleDbDataReader, ByVal Key As String)
        Try
            If IsDBNull(pReader(Key)) Then
                Value = " "
            Else
                ' A null character compares equal to Nothing, so the check below turns it into a
                ' space just like DBNull.
                Value = pReader(Key)
                If Value = Nothing Then
                    Value = " "
                End If
            End If
        Catch ex As Exception
            MsgBox("Error in DBTable Read assigning string " + Key + " to Char: " + ex.Message)
        End Try
    End Sub
    Public Sub Read(ByRef Value As Decimal, ByVal pReader As OleDbDataReader, ByVal Key As String)
        Try
            Value = If(IsDBNull(pReader(Key)), Nothing, pReader(Key))
            ' Null columns read as 0, the same as a stored 0.
            If Value = Nothing Then
                Value = 0
            End If
        Catch ex As Exception
            MsgBox("Error in DBTable Read assigning string " + Key + " to Decimal: " + ex.Message)
        End Try
    End Sub
    Public Sub Read(ByRef Value As Double, ByVal pReader As OleDbDataReader, ByVal Key As String)
        Try
            Value = If(IsDBNull(pReader(Key)), Nothing, pReader(Key))
            ' Null columns read as 0, the same as a stored 0.
            If Value = Nothing Then
                Value = 0
            End If
        Catch ex As Exception
            MsgBox("Error in DBTable Read assigning string " + Key + " to Double: " + ex.Message)
        End Try
    End Sub
    Public Sub Read(ByRef Value As Boolean, ByVal pReader As OleDbDataReader, ByVal Key As String)
        Try
            Value = If(IsDBNull(pReader(Key)), Nothing, pReader(Key))
            ' Null columns read as False, the same as a stored False.
            If Value = Nothing Then
                Value = False
            End If
        Catch ex As Exception
            MsgBox("Error in DBTable Read assigning string " + Key + " to Boolean: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the object's own Select on the shared connection and fills lDB from the first row only,
    ''' setting InDatabaseStatus either way. It returns the same lDB object, or Nothing after
    ''' showing the error when OleDb fails; other exceptions reach the caller. ExecuteReader does
    ''' not open the connection, so it has to be open already.
    ''' </summary>
    Shared Function Load(ByRef lstDBCondition As List(Of DBCondition), ByRef lDB As Object, ByVal TableName As String)
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim query As String = ""

        Try
            ' DBCondition.Condition doubles the apostrophes of a value itself.
            Dim dbObject = CAP.Data.DBMgr.getDBConnection.DBConnection

            If lDB.bGetQuery(TableName, lstDBCondition, query, "Select") Then
                cmd = New OleDbCommand(query, dbObject)
                reader = cmd.ExecuteReader()
                If reader.Read() Then
                    lDB.Initalize(reader)
                    lDB.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordInDatabase
                Else
                    lDB.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordNotInDatabase
                End If
                ' Closing the reader frees the shared connection for the next command.
                reader.Close()
                cmd.Dispose()
            Else
                lDB.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordNotInDatabase
            End If

            Return lDB
        Catch exception As OleDb.OleDbException
            ErrorHandlerContainer.ErrorHandler.ShowError(exception.ToString & " Database Loading error in " & TableName, "Unable to load data. Please contact support.", PresentationModel.ErrorType.Critical)

            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' lDB serves as a prototype: GetNewLstDBClass supplies the list and every row gets a fresh
    ''' object from GetNewDBClass, so entries never share one instance. Because lDB is ByRef, the
    ''' caller's variable afterwards refers to the last row object, or stays unchanged when there
    ''' are no rows. Unlike Load, this has no error handling.
    ''' </summary>
    Shared Function LoadList(ByVal lstDBCondition As List(Of DBCondition), ByRef lDB As Object, ByVal TableName As String) As Object
        Dim lstReturn As Object = lDB.GetNewLstDBClass()
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim query As String = ""

        Dim dbObject = CAP.Data.DBMgr.getDBConnection.DBConnection

        If lDB.bGetQuery(TableName, lstDBCondition, query, "Select") Then
            cmd = New OleDbCommand(query, dbObject)
            reader = cmd.ExecuteReader()
            While reader.Read()
                lDB = lDB.GetNewDBClass()
                lDB.Initalize(reader)
                lstReturn.Add(lDB)
            End While
            reader.Close()
            cmd.Dispose()
        End If

        Return lstReturn
    End Function

    ''' <summary>
    ''' Doubles each apostrophe so the text can sit inside a single-quoted SQL literal, for example
    ''' O'Brien becomes O''Brien; Nothing is returned as Nothing.
    ''' </summary>
    Shared Function FixLine(ByVal line As String) As String
        If line IsNot Nothing Then
            line = line.Replace("'", "''")
            Return line
        Else
            Return Nothing
        End If
    End Function

    Shared Function FixLine(ByVal line As Char) As String
        If line = "'" Then
            Return "''"
        Else
            Return line.ToString
        End If

    End Function

    ''' <summary>
    ''' The numeric overloads only format with ToString, which follows the current culture's number
    ''' format.
    ''' </summary>
    Shared Function FixLine(ByVal line As Integer) As String
        Return line.ToString
    End Function

    Shared Function FixLine(ByVal line As Decimal) As String
        Return line.ToString
    End Function

    Shared Function FixLine(ByVal line As Double) As String
        Return line.ToString
    End Function

    Shared Function ReplaceLine(ByVal query As String, ByVal atLine As String, ByVal line As String, Optional ByVal last As Boolean = False) As String
        If last Then
            Return Replace(query, atLine, "'" + FixLine(line) + "'")
        Else
            Return Replace(query, atLine + ",", "'" + FixLine(line) + "',")
        End If
    End Function

    Shared Function ReplaceLine(ByVal query As String, ByVal atLine As String, ByVal line As Char, Optional ByVal last As Boolean = False) As String
        If Char.IsControl(line) Then line = " "

        If last Then
            Return Replace(query, atLine, "'" + FixLine(line) + "'")
        Else
            Return Replace(query, atLine + ",", "'" + FixLine(line) + "',")
        End If

    End Function

    ''' <summary>
    ''' Numbers are put in without quotes.
    ''' </summary>
    Shared Function ReplaceLine(ByVal query As String, ByVal atLine As String, ByVal line As Integer, Optional ByVal last As Boolean = False) As String
        If last Then
            Return Replace(query, atLine, FixLine(line))
        Else
            Return Replace(query, atLine + ",", FixLine(line) + ",")
        End If
    End Function

    Shared Function ReplaceLine(ByVal query As String, ByVal atLine As String, ByVal line As Decimal, Optional ByVal last As Boolean = False) As String
        If last Then
            Return Replace(query, atLine, FixLine(line))
        Else
            Return Replace(query, atLine + ",", FixLine(line) + ",")
        End If
    End Function

    Shared Function ReplaceLine(ByVal query As String, ByVal atLine As String, ByVal line As Double, Optional ByVal last As Boolean = False) As String
        If last Then
            Return Replace(query, atLine, FixLine(line))
        Else
            Return Replace(query, atLine + ",", FixLine(line) + ",")
        End If
    End Function

    ''' <summary>
    ''' The parameter form of ReplaceLine: the first atLine placeholder becomes a ? and its value is
    ''' added to values, so the values are bound in the order the placeholders are replaced. As in
    ''' ReplaceLine, Nothing goes as "" and a control character as a space.
    ''' </summary>
    Shared Function ReplaceParameter(ByVal query As String, ByVal atLine As String, ByVal value As Object, ByVal values As List(Of Object), Optional ByVal last As Boolean = False) As String
        ' Unlike ReplaceLine, only the first match is replaced, because of the Start 1 and Count 1
        ' arguments. OleDb binds ? markers by position, so calls have to follow the placeholders
        ' from left to right. The value is added even when atLine is not found, and then values
        ' holds more entries than the query has markers.
        If value Is Nothing Then value = ""
        ' A Char is stored as a String so it is bound as text.
        If TypeOf value Is Char Then value = If(Char.IsControl(CChar(value)), " ", value.ToString)
        values.Add(value)
        Return Replace(query, atLine + If(last, "", ","), "?" + If(last, "", ","), 1, 1)
    End Function

End Class
