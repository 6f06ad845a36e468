' Holds one shared helper whose constructor loads a sale from the database and exposes it as
' CurrentSale. Shared entry points pass a sale to Sale.MakeReturn. Instance creates the helper
' lazily, while NewInstance always replaces it and so reloads the sale.
Imports CAP.Model.DAO

Namespace Model.Domain

Public Class TransactionHelper

    Private Shared mTransactionHelper As TransactionHelper
    Private currentIndex As Integer
    Private mSale As Sale

    ReadOnly Property CurrentSale As Sale
        Get

            Return mSale
        End Get
    End Property


    Private Sub New()


        ' The conditions ask for sales whose Status is not "P", newest SaleID first. The second
        ' entry carries only the ORDER BY clause.
        Dim lListCondition As New List(Of DBCondition)
        Dim lCondition As New DBCondition("Status", "<>", "P", "Where")

        lListCondition.Add(lCondition)
        lCondition = New DBCondition("", "", "", "Order by SaleID DESC")


        lListCondition.Add(lCondition)

        Me.mSale = Sale.LoadSale(lListCondition)
        currentIndex = 0
    End Sub

    Public Shared Function NewInstance() As TransactionHelper
        mTransactionHelper = New TransactionHelper()
        Return mTransactionHelper
    End Function

    Public Shared Function Instance() As TransactionHelper

        If mTransactionHelper Is Nothing Then
            mTransactionHelper = New TransactionHelper

        End If
        Return mTransactionHelper
    End Function


    ''' <summary>
    ''' Reads the shared field directly, so Instance or NewInstance must have run first.
    ''' </summary>
    Public Overloads Shared Sub MakeReturn()
        Domain.Sale.MakeReturn(mTransactionHelper.CurrentSale)

    End Sub
    Public Overloads Shared Sub MakeReturn(ByVal invoice As String)
        Domain.Sale.MakeReturn(Domain.Sale.LoadSale(invoice))

    End Sub
    Public Overloads Shared Sub MakeReturn(ByVal pSale As Sale)
        Domain.Sale.MakeReturn(pSale)

    End Sub

End Class


End Namespace
