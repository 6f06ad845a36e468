' Builds two shared tables of tender types from DBTenderTypes records: one keyed by trimmed,
' upper-cased description and one keyed by database ID. Each public lookup calls Intialize when
' its table is Nothing and then reads the cached dictionaries, so records load once per process.
' Intialize adds a built-in void tender, leaves types 9, 11 and 12 out of both tables, and puts
' type 4 under the single key "DEBIT". A lookup by description falls back to prefix matching, and
' a lookup by ID returns "" or Nothing when it misses.
Imports CAP.Model.Domain
Namespace Configuration
Public Class TenderType
    Public Property ID As Integer
    Public Property Description As String
    Public Property TenderType As Integer
    Public Property EDC As Boolean
    Public Property Drawer As Boolean
    Public Property PrintReceipt As Boolean
    Public Property ExchangeRate As [Decimal]

    ''' <summary>
    ''' Only the first type-4 record is stored here, under "DEBIT".
    ''' </summary>
    Private Shared mTenderList As Dictionary(Of String, TenderType)

    ''' <summary>
    ''' Holds every record except types 9, 11 and 12, including type-4 records that are left out of
    ''' the description table.
    ''' </summary>
    Private Shared mTenderLoadList As Dictionary(Of Integer, TenderType)

    Private Shared Sub Intialize()
        Dim language As StyleSheet = StyleSheet.getInstance()
        mTenderList = New Dictionary(Of String, TenderType)()
        mTenderLoadList = New Dictionary(Of Integer, TenderType)()

        Dim lConditionList As New List(Of DBCondition)

        Dim lTenderTypeList As List(Of DBTenderTypes) = DBTenderTypes.LoadList(lConditionList)
        ' Adds a void tender, ID 160 and type 16, that is marked as not in the database. Its
        ' description comes from the language style sheet.
        Dim lDBTenderType As New DBTenderTypes
        With lDBTenderType
            .Description = language.Main.Void
            .Drawer = "N"
            .EDC = "N"
            .ID = 160
            .ExchangeRate = 0.0
            .InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordNotInDatabase
            .PrintReceipt = "N"
            .TenderType = 16
        End With
        lTenderTypeList.Add(lDBTenderType)


        Dim lTender As TenderType
        For Each lDBTenderTypes As DBTenderTypes In lTenderTypeList
            lTender = New TenderType(lDBTenderTypes)
            Try
                ' Later type-4 records are skipped here and keep their database description.
                If lTender.TenderType = 4 Then
                    If Not mTenderList.ContainsKey("DEBIT") Then
                        mTenderList.Add("DEBIT", lTender)
                        lTender.Description = "DEBIT"
                    End If
                ElseIf lTender.TenderType <> 9 And lTender.TenderType <> 12 And lTender.TenderType <> 11 Then
                    mTenderList.Add(Trim(lDBTenderTypes.Description.ToUpper), lTender)
                    lTender.Description = Trim(lDBTenderTypes.Description.ToUpper)
                End If
                
            Catch ex As ArgumentException
                ErrorHandlerContainer.ErrorHandler.ShowError(ex.ToString, "You may have a duplicate tender setup in your configuration.", Global.CAP.PresentationModel.ErrorType.User)
            End Try
            ' This runs even after a duplicate-description error, so the record can still be found
            ' by ID.
            If lTender.TenderType <> 9 And lTender.TenderType <> 12 And lTender.TenderType <> 11 Then
                mTenderLoadList.Add(lDBTenderTypes.ID, lTender)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Used as the not-found result; its Description is Nothing and its flags are False.
    ''' </summary>
    Private Sub New()
        ID = 0
    End Sub

    Private Sub New(ByVal pDBTenderType As DBTenderTypes)
        Me.ID = pDBTenderType.ID
        Me.Description = pDBTenderType.Description
        Me.TenderType = pDBTenderType.TenderType

        ' "y" or "Y" gives True, and any other value gives False; EDC and Drawer use the same
        ' rule.
        If UCase(pDBTenderType.PrintReceipt) = "Y" Then
            PrintReceipt = True
        Else
            PrintReceipt = False
        End If

        If UCase(pDBTenderType.EDC) = "Y" Then
            EDC = True
        Else
            Me.EDC = False
        End If

        If UCase(pDBTenderType.Drawer) = "Y" Then
            Drawer = True
        Else
            Drawer = False
        End If

        ExchangeRate = pDBTenderType.ExchangeRate
    End Sub

    ''' <summary>
    ''' The exact lookup upper-cases the argument but does not trim it. For example, " VISA" misses
    ''' and its prefix " VI" matches no trimmed key, so it returns the ID-0 object.
    ''' </summary>
    Public Shared Function Instance(ByVal psDescription As String) As TenderType
        If (mTenderList Is Nothing) Then
            Intialize()
        End If
        If psDescription Is Nothing Then
            psDescription = New String("")
        End If
        Try
            Return mTenderList(psDescription.ToUpper)
        Catch ex As System.Collections.Generic.KeyNotFoundException
            If Trim(psDescription) <> "" Then
                ' Goes in dictionary order. FOO and EBT map to each other; the checks see the
                ' argument as given, so only upper-case input hits them. Otherwise the first key
                ' sharing three leading characters (all of a shorter argument) wins, e.g. "visa
                ' card" finds "VISA".
                For Each Key As System.Collections.Generic.KeyValuePair(Of String, TenderType) In mTenderList
                    If psDescription.StartsWith("FOO".ToUpper()) Then
                        If Key.Key.Contains("EBT") Then
                            psDescription = (Key.Key)
                            Return mTenderList(psDescription)
                        End If
                    End If

                    If psDescription.StartsWith("EBT".ToUpper()) Then
                        If Key.Key.StartsWith("FOO") Then
                            psDescription = (Key.Key)
                            Return mTenderList(psDescription)
                        End If
                    End If

                    If (Key.Key.StartsWith(Left(psDescription, 3).ToUpper())) Then
                        psDescription = (Key.Key)
                        Return mTenderList(psDescription)
                    End If
                Next
            End If

            Return New TenderType
        End Try
    End Function

    ''' <summary>
    ''' Returns the stored description: trimmed upper case, "DEBIT" for the first type-4 tender, or
    ''' the database text for other type-4 records.
    ''' </summary>
    Public Shared Function Instance(ByVal ID As Integer) As String
        If (mTenderLoadList Is Nothing) Then
            Intialize()
        End If
        Try
            Return mTenderLoadList(ID).Description
        Catch ex As System.Collections.Generic.KeyNotFoundException
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Builds a new list on each call, but the list holds the cached objects themselves, so edits
    ''' to them change later lookups.
    ''' </summary>
    Public Shared Function GetTenders() As List(Of TenderType)
        Dim lList As List(Of TenderType) = New List(Of TenderType)
        If (mTenderLoadList Is Nothing) Then
            Intialize()
        End If

        For Each lTender As System.Collections.Generic.KeyValuePair(Of Integer, TenderType) In mTenderLoadList
            lList.Add(lTender.Value)
        Next
        Return lList
    End Function

    ''' <summary>
    ''' Unlike the description lookup, a miss here returns Nothing.
    ''' </summary>
    Public Shared Function Tender(ByRef num As Integer) As TenderType
        If (mTenderLoadList Is Nothing) Then
            Intialize()
        End If
        Try
            Return mTenderLoadList(num)
        Catch ex As System.Collections.Generic.KeyNotFoundException
            Return Nothing
        End Try
    End Function
End Class
End Namespace
