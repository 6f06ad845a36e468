Imports CAP.Data

Public Class DBHoldLine
    Inherits DBTable
    Private Const DBName As String = "HoldLine"

    Public Property Reference As String = "-1"
    Public Property LineNum As Integer = -1
    Public Property Amount As Decimal = 0
    Public Property Cost As Decimal = 0
    Public Property Dept As String = ""
    Public Property Desc As String = ""
    Public Property Discount As Double = 0
    Public Property DiscountIt As Char = " "
    Public Property Exception As String = ""
    Public Property Kit As String = ""
    Public Property KitQty As Decimal = 0
    Public Property LineTax As Decimal = 0
    Public Property OrigPrice As Decimal = 0
    Public Property Price As Decimal = 0
    Public Property Shipped As Decimal = 0
    Public Property SCode As String = ""
    Public Property Serialized As Char = " "
    Public Property SL As String = ""
    Public Property Spare As String = ""
    Public Property TaxAmount As Decimal = 0
    Public Property TaxIt As Char = " "
    Public Property Vendor As String = ""
    Public Property ordered As Decimal = 0
    Public Property SubDesc As String = ""
    Public Property Status As Char = " "
    Public Property HoldUID As Integer = -1

#Region "Save Function/Methods"
    ''' <summary>
    ''' Copies each column of the reader's current row into the matching property through the
    ''' inherited Read helper. Two column names differ from their properties: "Description" fills
    ''' Desc and "OriginalPrice" fills OrigPrice.
    ''' </summary>
    Public Sub Initalize(ByRef pReader As OleDb.OleDbDataReader)
        Me.Read(Reference, pReader, "Reference")
        Me.Read(LineNum, pReader, "LineNum")
        Me.Read(Amount, pReader, "Amount")
        Me.Read(Cost, pReader, "Cost")
        Me.Read(Dept, pReader, "Dept")
        Me.Read(Desc, pReader, "Description")
        Me.Read(Discount, pReader, "Discount")
        Me.Read(DiscountIt, pReader, "DiscountIt")
        Me.Read(Exception, pReader, "Exception")
        Me.Read(Kit, pReader, "Kit")
        Me.Read(KitQty, pReader, "KitQty")
        Me.Read(LineTax, pReader, "LineTax")
        Me.Read(OrigPrice, pReader, "OriginalPrice")
        Me.Read(Price, pReader, "Price")
        Me.Read(Shipped, pReader, "Shipped")
        Me.Read(SCode, pReader, "SCode")
        Me.Read(Serialized, pReader, "Serialized")
        Me.Read(SL, pReader, "SL")
        Me.Read(Spare, pReader, "Spare")
        Me.Read(TaxAmount, pReader, "TaxAmount")
        Me.Read(TaxIt, pReader, "TaxIt")
        Me.Read(Vendor, pReader, "Vendor")
        Me.Read(ordered, pReader, "Ordered")
        Me.Read(Status, pReader, "Status")
        Me.Read(HoldUID, pReader, "HoldUID")
        Me.Read(SubDesc, pReader, "SubDesc")


        ' SL is kept unpacked in memory and packed again by sSLPack in Save, so each load and save
        ' round-trips it through DBInventory.
        SL = DBInventory.sSLUnpack(SL)

    End Sub

    ''' <summary>
    ''' Saves this line as an insert or an update, keyed by Reference plus LineNum. A new row gets a
    ''' HoldUID if it has none. An existing row keeps the HoldUID already stored. The SQL text comes
    ''' from bGetQuery, and its @ placeholders are then filled from the properties.
    ''' </summary>
    Public Sub Save()

        Dim lDBConditionList As New List(Of DBCondition)
        Dim lDBConditionHoldLine = New DBCondition("Reference", "=", Reference, "Where")
        lDBConditionList.Add(lDBConditionHoldLine)

        lDBConditionHoldLine = New DBCondition("LineNum", "=", LineNum, "And")
        lDBConditionList.Add(lDBConditionHoldLine)

        ' Looks up a stored row with the same Reference and LineNum. A Reference of "-1" (the
        ' property default) or blank on the result is taken as "no row yet".
        Dim lDBTemp As DBHoldLine = DBHoldLine.Load(lDBConditionList)

        Dim IsOK As Boolean = False
        Dim lQuery As String = ""

        Dim lOleConn As OleDb.OleDbConnection = DBMgr.getDBConnection.DBConnection
        If lDBTemp.Reference = "-1" Or Trim(lDBTemp.Reference) = "" Then
            ' A HoldUID of -1 or 0 counts as unassigned, so one is derived from the highest
            ' HoldUID now in the table.
            If HoldUID = -1 Or HoldUID = 0 Then
                Dim lGetQuery As String = "SELECT Max(HoldUID) as LastHoldUID FROM HoldLine"
                Dim lHoldCommand As New OleDb.OleDbCommand(lGetQuery, lOleConn)
                Dim lCustReader As OleDb.OleDbDataReader = lHoldCommand.ExecuteReader()
                If lCustReader.Read Then
                    ' A line with LineNum above 0 joins the current highest HoldUID, while any
                    ' other LineNum starts a new hold at max + 1. For example, with max 41, a
                    ' LineNum 0 line gets 42. A LineNum 1 line saved after it reads max 42 and
                    ' gets 42 too.
                    If LineNum > 0 Then
                        Try
                            ' Max over an empty table returns NULL, and assigning it to an Integer
                            ' throws, so HoldUID falls back to -1 here.
                            HoldUID = lCustReader.Item("LastHoldUID")
                        Catch ex As Exception
                            HoldUID = -1
                        End Try
                    Else
                        Try
                            HoldUID = lCustReader.Item("LastHoldUID")
                        Catch ex As Exception
                            ' On an empty table the fallback -1 becomes 0 after the increment
                            ' below.
                            HoldUID = -1
                        End Try
                        HoldUID = HoldUID + 1
                    End If
                End If
                lCustReader.Close()
            End If
            ' The insert needs no WHERE clause, so the Reference/LineNum conditions are dropped
            ' before the query is built.
            lDBConditionList.Clear()
            IsOK = lDBTemp.bGetQuery(DBName, lDBConditionList, lQuery, "Insert")
        Else
            ' The in-memory HoldUID is replaced by the stored one, so the update writes back the
            ' hold the row already belongs to.
            HoldUID = lDBTemp.HoldUID
            IsOK = lDBTemp.bGetQuery(DBName, lDBConditionList, lQuery, "Update")
        End If

        ' When bGetQuery reports failure, nothing is executed and Save returns without any signal.
        If IsOK Then
            ' Each named placeholder in the query text is replaced with the property's value. Only
            ' the final SubDesc call passes True as the last argument.
            lQuery = ReplaceLine(lQuery, "@Reference", Reference, False)
            lQuery = ReplaceLine(lQuery, "@LineNum", LineNum, False)
            lQuery = ReplaceLine(lQuery, "@Amount", Amount, False)
            lQuery = ReplaceLine(lQuery, "@Cost", Cost, False)
            lQuery = ReplaceLine(lQuery, "@Dept", Dept, False)
            lQuery = ReplaceLine(lQuery, "@Description", Desc, False)
            lQuery = ReplaceLine(lQuery, "@Discount", Discount, False)
            lQuery = ReplaceLine(lQuery, "@DiscountIt", DiscountIt, False)
            lQuery = ReplaceLine(lQuery, "@Exception", Exception, False)
            lQuery = ReplaceLine(lQuery, "@Kit", Kit, False)
            lQuery = ReplaceLine(lQuery, "@KitQty", KitQty, False)
            lQuery = ReplaceLine(lQuery, "@LineTax", LineTax, False)
            lQuery = ReplaceLine(lQuery, "@OriginalPrice", OrigPrice, False)
            lQuery = ReplaceLine(lQuery, "@Price", Price, False)
            lQuery = ReplaceLine(lQuery, "@Shipped", Shipped, False)
            lQuery = ReplaceLine(lQuery, "@SCode", SCode, False)
            lQuery = ReplaceLine(lQuery, "@Serialized", Serialized, False)
            ' SL is packed back into its stored form, the inverse of the unpack in Initalize.
            lQuery = ReplaceLine(lQuery, "@SL", DBInventory.sSLPack(SL), False)
            lQuery = ReplaceLine(lQuery, "@Spare", Spare, False)
            lQuery = ReplaceLine(lQuery, "@TaxAmount", TaxAmount, False)
            lQuery = ReplaceLine(lQuery, "@TaxIt", TaxIt, False)
            lQuery = ReplaceLine(lQuery, "@Vendor", Vendor, False)
            lQuery = ReplaceLine(lQuery, "@ordered", ordered, False)
            lQuery = ReplaceLine(lQuery, "@Status", Status, False)
            lQuery = ReplaceLine(lQuery, "@HoldUID", HoldUID, False)
            lQuery = ReplaceLine(lQuery, "@SubDesc", SubDesc, True)

            ' Runs on the same connection that was used for the HoldUID lookup.
            Dim lCommand As New OleDb.OleDbCommand(lQuery, lOleConn)
            lCommand.CommandType = CommandType.Text


            lCommand.ExecuteNonQuery()
        End If

    End Sub

#End Region
#Region "Load Functions and Methods"
    ''' <summary>
    ''' Delegates to the inherited generic Load, passing a blank instance and this table's name.
    ''' </summary>
    Public Overloads Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBHoldLine
        Dim lDBTemp = New DBHoldLine
        Return Load(lstDBCondition, lDBTemp, DBName)
    End Function
    ''' <summary>
    ''' Fetches the line whose HoldUID matches, using a single WHERE condition.
    ''' </summary>
    Public Overloads Shared Function Load(ByVal HoldUID As Integer) As DBHoldLine

        Dim lDBConditionList As New List(Of DBCondition)
        Dim lDBConditionLine = New DBCondition("HoldUID", "=", HoldUID, "Where")
        lDBConditionList.Add(lDBConditionLine)
        Return DBHoldLine.Load(lDBConditionList)

    End Function
    ''' <summary>
    ''' Returns every line stored under the given Reference. The argument is only read, although it
    ''' is passed ByRef.
    ''' </summary>
    Public Overloads Shared Function LoadList(ByRef line As String) As List(Of DBHoldLine)
        Dim lDBConditionList As New List(Of DBCondition)
        Dim lDBConditionHoldLine As DBCondition
        lDBConditionHoldLine = New DBCondition("Reference", "=", line, "Where")
        lDBConditionList.Add(lDBConditionHoldLine)
        Return DBHoldLine.LoadList(lDBConditionList)
    End Function

    ''' <summary>
    ''' Returns every line that belongs to the given hold number.
    ''' </summary>
    Public Overloads Shared Function LoadList(ByVal HoldUID As Integer) As List(Of DBHoldLine)

        Dim lDBConditionList As New List(Of DBCondition)
        Dim lDBConditionLine = New DBCondition("HoldUID", "=", HoldUID, "Where")
        lDBConditionList.Add(lDBConditionLine)
        Return DBHoldLine.LoadList(lDBConditionList)

    End Function
    Public Function GetNewDBClass() As DBHoldLine
        Return New DBHoldLine
    End Function

    Public Function GetNewLstDBClass() As List(Of DBHoldLine)
        Return New List(Of DBHoldLine)
    End Function
    ''' <summary>
    ''' Delegates to the inherited generic LoadList with a blank instance and this table's name, so
    ''' each condition-based query goes through here.
    ''' </summary>
    Public Overloads Shared Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBHoldLine)
        Dim lDBTemp = New DBHoldLine
        Return LoadList(lstDBCondition, lDBTemp, DBName)
    End Function
#End Region

End Class
