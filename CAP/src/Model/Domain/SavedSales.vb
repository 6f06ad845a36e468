Namespace Model.Domain
''' <summary>
''' This is a singleton class that provides a list of objects which represent saved sales. The Save, Load, & Delete functions 
''' provide access to the sales saved in memory. Once you've saved a sale, you can maniuplate the original without changing
''' the saved copy.
''' </summary>
''' <remarks>For more information about this singleton pattern, view this site: 
''' http://stackoverflow.com/questions/3784363/singleton-in-vb-net </remarks>
    Public Class SavedSales

#Region "Singleton Pattern Implimentation"
        ''' <summary>
        ''' Five fixed slots. An empty slot is Nothing, which is what Save looks for and what Load
        ''' and Delete put back.
        ''' </summary>
        Private Property SavedSales0 As Sale
        Private Property SavedSales1 As Sale
        Private Property SavedSales2 As Sale
        Private Property SavedSales3 As Sale
        Private Property SavedSales4 As Sale

        Private Sub New()
            ' Constructor is 'private'
        End Sub

        Private Shared objSingleton As SavedSales
        Private Shared classLocker As New Object
#End Region

        ''' <summary>
        ''' Saves a copy of the passed in sale to memory and returns the new indexed location for loading.
        ''' </summary>
        ''' <returns>Returns the index where the sale is saved in session. If the session is full, this returns a -1.</returns>
        Public Function Save(ByVal value As Sale) As Integer
            ' The slot keeps what Sale.Copy returns, not the caller's reference.
            value = Sale.Copy(value)
            ' Fills the lowest free slot, so after Load(1) the next Save goes back into slot 1
            ' even while slot 4 is empty.
            If SavedSales0 Is Nothing Then
                SavedSales0 = value
                Return 0
            ElseIf SavedSales1 Is Nothing Then
                SavedSales1 = value
                Return 1
            ElseIf SavedSales2 Is Nothing Then
                SavedSales2 = value
                Return 2
            ElseIf SavedSales3 Is Nothing Then
                SavedSales3 = value
                Return 3
            ElseIf SavedSales4 Is Nothing Then
                SavedSales4 = value
                Return 4
            Else
                Return -1
            End If
        End Function

        ''' <summary>
        ''' Loading clears the slot, so a saved sale can be loaded only once. An index outside 0 to
        ''' 4 and an empty slot both return Nothing.
        ''' </summary>
        Public Function Load(ByVal value As Integer) As Sale
            Select Case value
                Case 0
                    Load = SavedSales0
                    SavedSales0 = Nothing
                Case 1
                    Load = SavedSales1
                    SavedSales1 = Nothing
                Case 2
                    Load = SavedSales2
                    SavedSales2 = Nothing
                Case 3
                    Load = SavedSales3
                    SavedSales3 = Nothing
                Case 4
                    Load = SavedSales4
                    SavedSales4 = Nothing
                Case Else
                    Load = Nothing 'Error case
            End Select
        End Function

        ''' <summary>
        ''' An index outside 0 to 4 is ignored.
        ''' </summary>
        Public Sub Delete(ByVal value As Integer)
            Select Case value
                Case 0
                    SavedSales0 = Nothing
                Case 1
                    SavedSales1 = Nothing
                Case 2
                    SavedSales2 = Nothing
                Case 3
                    SavedSales3 = Nothing
                Case 4
                    SavedSales4 = Nothing
            End Select
        End Sub

#Region "Singleton Pattern Implimentation"
        ''' <summary>
        ''' The second check inside the lock stops two threads that both saw Nothing from each
        ''' creating an instance.
        ''' </summary>
        Public Shared Function getInstance() As SavedSales
            If objSingleton Is Nothing Then
                SyncLock (classLocker)
                    If objSingleton Is Nothing Then
                        objSingleton = New SavedSales
                    End If
                End SyncLock
            End If
            Return objSingleton
        End Function
#End Region
    End Class
End Namespace
