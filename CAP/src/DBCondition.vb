''' <summary>
''' Represents a Condition object.
''' A Db Condition is typically included in an sql statement.
''' e.g. Where field = value. Where and value are Conditions.
''' </summary>
Public Class DBCondition
    Public Property field As String
    Public Property comparison As String
    Public Property value As String
    Public Property whereandor As String

    Public Sub New(ByVal pField As String, ByVal pComparison As String, ByVal pValue As String, Optional ByVal pWhereAndOr As String = "Where")
        field = pField
        comparison = pComparison
        value = pValue
        whereandor = pWhereAndOr
    End Sub
    ''' <summary>        
    ''' Return the actual condition as string                
    ''' </summary>
    Public Function Condition() As String
        If Trim(field).Length > 0 Then
            If whereandor = "ORDER BY" Then
                Return whereandor & " " & """" & field & """" & " " & value
            Else
                ' In order to search for things like Name, we need to be able to trim the field and value before comparing them.  
                'This was done for grading transactions, which expects that a name can be entered without leading or trailing spaces.  
                'Since the field name in the database has leading spaces, we will check to see if the passed field starts with a specific 
                'function name that trims it to the length of a passed value.  In this case we will then not use the "" around the table name.
                If field.StartsWith("RTrim(Ltrim(") Then
                    Return whereandor & " " & field & comparison & " '" & Replace(value, "'", "''") & "'"
                Else
                    Return whereandor & " " & """" & field & """" & " " & comparison & " '" & Replace(value, "'", "''") & "'"
                End If
            End If
        Else
            Return whereandor
        End If
    End Function
End Class
