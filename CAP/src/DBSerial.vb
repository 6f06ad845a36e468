Imports System.Data.OleDb
Imports CAP.Data
Imports CAP.PresentationModel

Public Class DBSerial
    Inherits DBTable
    ''' <summary>
    ''' Table name handed to the shared DBTable load helpers and to bGetQuery; the duplicate-key
    ''' message that Save matches names the same table, 'dbo.serial'.
    ''' </summary>
    Const DBName As String = "serial"

    Public Property InvUID As Integer
    Public Property RecDate As String
    Public Property SoldDate As String
    Public Property SerialNum As String
    Public Property HasSold As Char

    Public Property RecPO As String
    Public Property SoldInvoice As String
    Public Property Vendor As String
    Public Property LineNum As Integer

    Public Property Importer As String
    Public Property Country As String
    Public Property Manufacturer As String

    ''' <summary>
    ''' Starts with InvUID at -1, HasSold at the Char default and every other text field empty, and
    ''' marks the record as not in the database until a load or save changes that.
    ''' </summary>
    Public Sub New()
        InvUID = -1
        RecDate = ""
        SoldDate = ""
        SerialNum = ""
        HasSold = Nothing
        RecPO = ""
        SoldInvoice = ""
        Vendor = ""
        LineNum = 0
        Importer = ""
        Country = ""
        Manufacturer = ""

        InDatabaseStatus = RecordInDatabaseStatus.RecordNotInDatabase
    End Sub

    ''' <summary>
    ''' Fills each property from the reader column of the same name, so the reader must be on a row
    ''' whose result set has all twelve columns.
    ''' </summary>
    Public Overloads Sub Initalize(pReader As OleDbDataReader)
        Read(InvUID, pReader, "InvUID")
        Read(RecDate, pReader, "RecDate")
        Read(SoldDate, pReader, "SoldDate")
        Read(SerialNum, pReader, "SerialNum")
        Read(HasSold, pReader, "HasSold")

        Read(RecPO, pReader, "RecPO")
        Read(SoldInvoice, pReader, "SoldInvoice")
        Read(Vendor, pReader, "Vendor")
        Read(LineNum, pReader, "LineNum")

        Read(Importer, pReader, "Importer")
        Read(Country, pReader, "Country")
        Read(Manufacturer, pReader, "Manufacturer")
    End Sub

    ''' <summary>
    ''' Passes a fresh DBSerial as the template that the base loader fills. Save relies on the
    ''' result's InDatabaseStatus to tell whether a matching row exists.
    ''' </summary>
    Public Overloads Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBSerial
        Dim tDBSerial As New DBSerial()
        Return CType(DBTable.Load(lstDBCondition, tDBSerial, DBName), DBSerial)
    End Function

    ''' <summary>
    ''' Gives a blank instance, with the same defaults as the constructor, to callers that need a
    ''' new object of this type.
    ''' </summary>
    Public Function GetNewDBClass() As DBSerial
        Return New DBSerial()
    End Function

    Public Function GetNewLstDBClass() As List(Of DBSerial)
        Return New List(Of DBSerial)()
    End Function
    ''' <summary>
    ''' Same pattern as Load, but the base helper returns every matching row, and the result is cast
    ''' back to a list of DBSerial.
    ''' </summary>
    Public Overloads Shared Function LoadList(lstDBCondition As List(Of DBCondition)) As List(Of DBSerial)
        Dim tDBSerial As New DBSerial
        Return CType(DBTable.LoadList(lstDBCondition, tDBSerial, DBName), List(Of DBSerial))
    End Function

    ''' <summary>
    ''' Builds a single Where condition on the item key. For example, InvUID 42 becomes InvUID =
    ''' "42", which gives all serials recorded for that item.
    ''' </summary>
    Public Overloads Shared Function LoadList(InvUID As Integer) As List(Of DBSerial)
        Dim lstDBCondition As New List(Of DBCondition)
        Dim tDBCondition As DBCondition

        tDBCondition = New DBCondition("InvUID", "=", CStr(InvUID), "Where")
        lstDBCondition.Add(tDBCondition)

        Return LoadList(lstDBCondition)
    End Function

    ''' <summary>
    ''' Upsert keyed on SerialNum. The existing row decides between an Insert and an Update query,
    ''' the @ placeholders are filled from Me, and the command runs. A duplicate-key failure gets
    ''' one retry, by deleting this serial and inserting again. Every failure path shows a critical
    ''' error and returns Failed rather than throwing, apart from non-OleDb exceptions raised
    ''' outside the inner Try.
    ''' </summary>
    Public Overloads Function Save() As SaveResult
        Try
            Dim lstDBCondition As List(Of DBCondition) = New List(Of DBCondition)
            Dim tDBcondition As DBCondition

            tDBcondition = New DBCondition("SerialNum", "=", Me.SerialNum, "Where")
            lstDBCondition.Add(tDBcondition)

            ' The lookup uses only SerialNum, so an existing row for this serial under any InvUID
            ' leads to an Update.
            Dim tDBSerial As DBSerial = DBSerial.Load(lstDBCondition)


            Dim bQueryStatus As Boolean = False
            Dim strQuery As String = ""

            Dim tOleDbCommand As OleDbCommand
            Dim tOLEDBConnection As OleDbConnection = DBMgr.getDBConnection.DBConnection()

            If tDBSerial.InDatabaseStatus = RecordInDatabaseStatus.RecordNotInDatabase Then
                ' An Insert needs no Where clause, so the SerialNum condition is dropped before
                ' the query is built.
                lstDBCondition.Clear()
                bQueryStatus = tDBSerial.bGetQuery(DBName, lstDBCondition, strQuery, "Insert")
            Else
                bQueryStatus = tDBSerial.bGetQuery(DBName, lstDBCondition, strQuery, "Update")
            End If

            If bQueryStatus = True Then
                ' Every placeholder is replaced by text substitution in the query string. Only the
                ' last call, for @Manufacturer, passes True.
                strQuery = ReplaceLine(strQuery, "@InvUID", Me.InvUID, False)
                strQuery = ReplaceLine(strQuery, "@RecDate", Me.RecDate, False)
                strQuery = ReplaceLine(strQuery, "@SoldDate", Me.SoldDate, False)
                strQuery = ReplaceLine(strQuery, "@SerialNum", Me.SerialNum, False)
                strQuery = ReplaceLine(strQuery, "@HasSold", Me.HasSold, False)

                strQuery = ReplaceLine(strQuery, "@RecPO", Me.RecPO, False)
                strQuery = ReplaceLine(strQuery, "@SoldInvoice", Me.SoldInvoice, False)
                strQuery = ReplaceLine(strQuery, "@Vendor", Me.Vendor, False)
                strQuery = ReplaceLine(strQuery, "@LineNum", Me.LineNum, False)

                strQuery = ReplaceLine(strQuery, "@Importer", Me.Importer, False)
                strQuery = ReplaceLine(strQuery, "@Country", Me.Country, False)
                strQuery = ReplaceLine(strQuery, "@Manufacturer", Me.Manufacturer, True)

                tOleDbCommand = New OleDbCommand(strQuery, tOLEDBConnection)

                Try
                    tOleDbCommand.ExecuteNonQuery()

                    Return SaveResult.Success
                Catch ex As Exception
                    ' Only this exact unique-index message leads to the delete-and-reinsert path.
                    ' Any other execution error goes straight to the critical error below.
                    If ex.Message.Contains("Cannot insert duplicate key row in object 'dbo.serial' with unique index 'idx_0'. The duplicate key value is") Then
                        Try
                            ' Remove deletes by both SerialNum and the current InvUID. If no
                            ' delete query can be built, or the delete throws, it returns False
                            ' and control falls through to the failure report.
                            If Remove() Then
                                lstDBCondition.Clear()
                                ' The Insert query is rebuilt with an empty condition list and
                                ' filled with the same values as the first attempt.
                                bQueryStatus = tDBSerial.bGetQuery(DBName, lstDBCondition, strQuery, "Insert")

                                If bQueryStatus = True Then
                                    strQuery = ReplaceLine(strQuery, "@InvUID", Me.InvUID, False)
                                    strQuery = ReplaceLine(strQuery, "@RecDate", Me.RecDate, False)
                                    strQuery = ReplaceLine(strQuery, "@SoldDate", Me.SoldDate, False)
                                    strQuery = ReplaceLine(strQuery, "@SerialNum", Me.SerialNum, False)
                                    strQuery = ReplaceLine(strQuery, "@HasSold", Me.HasSold, False)

                                    strQuery = ReplaceLine(strQuery, "@RecPO", Me.RecPO, False)
                                    strQuery = ReplaceLine(strQuery, "@SoldInvoice", Me.SoldInvoice, False)
                                    strQuery = ReplaceLine(strQuery, "@Vendor", Me.Vendor, False)
                                    strQuery = ReplaceLine(strQuery, "@LineNum", Me.LineNum, False)

                                    strQuery = ReplaceLine(strQuery, "@Importer", Me.Importer, False)
                                    strQuery = ReplaceLine(strQuery, "@Country", Me.Country, False)
                                    strQuery = ReplaceLine(strQuery, "@Manufacturer", Me.Manufacturer, True)

                                    tOleDbCommand = New OleDbCommand(strQuery, tOLEDBConnection)

                                    ' An error from this second attempt is caught by the inner
                                    ' Catch and reported as Failed, so there is no further retry.
                                    tOleDbCommand.ExecuteNonQuery()

                                    Return SaveResult.Success
                                End If
                            End If

                            ErrorHandlerContainer.ErrorHandler.ShowError("There was a problem with the Database", "", ErrorType.Critical)
                            Return SaveResult.Failed
                        Catch innerEx As Exception
                            ErrorHandlerContainer.ErrorHandler.ShowError("There was a problem with the Database", "", ErrorType.Critical)
                            Return SaveResult.Failed
                        End Try
                    Else
                        ErrorHandlerContainer.ErrorHandler.ShowError("There was a problem with the Database", "", ErrorType.Critical)
                        Return SaveResult.Failed
                    End If
                End Try
            Else
                ' bGetQuery returned False, so no Insert or Update text was produced and nothing
                ' was sent to the database.
                ErrorHandlerContainer.ErrorHandler.ShowError("There was a problem with the Queries.xml", "Get Latest Update", ErrorType.Critical)
                Return SaveResult.Failed
            End If
        Catch ex As OleDbException
            ErrorHandlerContainer.ErrorHandler.ShowError(ex.ToString(), "Check that your database is running", ErrorType.Critical)
            Return SaveResult.Failed
        End Try
    End Function


    ''' <summary>
    ''' Deletes the row matching this object's SerialNum and InvUID together. It returns True once
    ''' the delete command runs, even if no row matched, and False if the query cannot be built or
    ''' execution throws.
    ''' </summary>
    Public Function Remove() As Boolean
        Dim lstDBCondition As New List(Of DBCondition)
        ' This instance is used only to call bGetQuery. The list is still empty at this point, and
        ' the Where and And conditions are added afterwards.
        Dim tDBserial As DBSerial = DBSerial.Load(lstDBCondition)

        Dim strQuery As String = ""

        Dim tDBCondition As DBCondition
        tDBCondition = New DBCondition("SerialNum", "=", Me.SerialNum, "Where")
        lstDBCondition.Add(tDBCondition)
        tDBCondition = New DBCondition("InvUID", "=", CStr(Me.InvUID), "And")
        lstDBCondition.Add(tDBCondition)

        Dim bQueryStatus As Boolean = tDBserial.bGetQuery(DBName, lstDBCondition, strQuery, "Delete")
        Dim tOleDbCommand As OleDbCommand
        Dim tOLEDBConnection As OleDbConnection

        If bQueryStatus Then
            Try
                tOLEDBConnection = DBMgr.getDBConnection.DBConnection()

                tOleDbCommand = New OleDbCommand(strQuery, tOLEDBConnection)

                tOleDbCommand.ExecuteNonQuery()

                Return True

            Catch ex As Exception
                Return False
            End Try
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Makes a memberwise clone, copying every property and the inherited state. All properties
    ''' here are integers, chars or immutable strings, so changing the copy's properties does not
    ''' affect the original.
    ''' </summary>
    Public Shared Function Copy(value As DBSerial) As DBSerial
        Return CType(value.MemberwiseClone(), DBSerial)
    End Function

End Class
