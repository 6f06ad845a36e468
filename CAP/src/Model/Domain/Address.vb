' Maps shipping address rows, looked up by ARCode through DBShipping, onto a name plus four
' display lines, and writes them back. An address comes from the single row for a code, from a
' customer's street and city fields, or as one entry per row in LoadList. AddressInDB and Save
' copy the same six fields onto a fresh DBShipping record. Only the ARCode constructor sets
' ARCode; addresses built from a customer or by LoadList leave it Nothing.
Imports CAP.Model.DatabaseAccess

Namespace Model.Domain


    Public Class Address
        Property ARCode As String
        Property FullName As String
        Property Line1 As String
        Property Line2 As String
        Property Line3 As String
        Property Line4 As String

        Public Sub New()

        End Sub


        Public Sub New(ByVal pARCode As String)


            ' Single quotes are doubled before the value reaches DBCondition, so a code like
            ' O'Neil becomes O''Neil; that escaped form is also what stays in ARCode and is later
            ' saved.
            Me.ARCode = Replace(pARCode, "'", "''")
            Dim tCondition As DBCondition
            Dim dbseList As New List(Of DBCondition)

            Dim remote As New DBShipping


            tCondition = New DBCondition("ARCode", "=", ARCode, "Where")
            dbseList.Add(tCondition)

            remote = DBShipping.Load(dbseList)

            ' When no row matches, FullName gets placeholder text and each line a single space, so
            ' callers still get printable values rather than Nothing.
            If remote.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordNotInDatabase Then
                FullName = "No Shipping Address Found"
                Line1 = " "
                Line2 = " "
                Line3 = " "
                Line4 = " "

            Else
                FullName = remote.NameShipTo
                Line1 = remote.line1
                Line2 = remote.line2
                Line3 = remote.Line3
                Line4 = remote.line4

            End If

        End Sub

        Public Sub New(ByVal pCustomer As Customer)
            With pCustomer
                FullName = .FirstName & " " & .LastName
                Line1 = .Street

                ' Street2 gets its own line only when it has non-blank text; otherwise the city
                ' line moves up to Line2. For example, Street2 "  " gives Line2 "Town, ST 12345"
                ' with Line3 and Line4 empty.
                If Trim(.Street2) > "" Then
                    Line2 = .Street2
                    Line3 = .City & ", " & .State & " " & .Zip
                    Line4 = ""
                Else
                    Line2 = .City & ", " & .State & " " & .Zip
                    Line3 = ""
                    Line4 = ""
                End If
            End With
        End Sub

        Public Function AddressInDB() As Boolean
            Dim DBSE As New DBShipping


            With DBSE
                .line1 = Line1
                .line2 = Line2
                .Line3 = Line3
                .line4 = Line4
                .NameShipTo = FullName
                .ARCode = ARCode

            End With
            
            ' The lookup matches on all six copied fields together, and on the blank Flag Save stores.
            If DBSE.CheckIfExists Then
                Return True
            Else
                Return False
            End If


        End Function

        Public Shared Function LoadList(ByVal pARCode As String)
            Dim RevList As New List(Of Address)
            ' Same quote doubling as the single-row constructor.
            Dim ARC As String = Replace(pARCode, "'", "''")
            Dim tAddress As Address


            Dim tCondition As DBCondition
            Dim dbseList As New List(Of DBCondition)

            Dim remoteList As New List(Of DBShipping)

            tCondition = New DBCondition("ARCode", "=", ARC, "Where")

            dbseList.Add(tCondition)


            remoteList = DBShipping.LoadList(dbseList)

            ' Results keep the order DBShipping.LoadList returns, and ARCode is not copied onto
            ' them; an unknown code yields an empty list.
            For Each remote As DBShipping In remoteList
                tAddress = New Address

                With tAddress
                    .FullName = remote.NameShipTo
                    .Line1 = remote.line1
                    .Line2 = remote.line2
                    .Line3 = remote.Line3
                    .Line4 = remote.line4

                End With
                RevList.Add(tAddress)

            Next

            Return RevList
        End Function

        Public Sub Save()
            Dim DBSE As New DBShipping

            With DBSE
                .line1 = Line1
                .line2 = Line2
                .Line3 = Line3
                .line4 = Line4
                .NameShipTo = FullName
                .ARCode = ARCode

            End With

            ' Save and AddressInDB build the record identically, so a caller can test AddressInDB
            ' first to avoid storing the same address twice.
            DBSE.Save()

        End Sub

    End Class

End Namespace
