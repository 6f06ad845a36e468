' Wraps a domain layaway as a read-only row in a list of layaways, reading each value from the
' wrapped layaway every time it is accessed. GetActiveLayaways builds one row for each layaway
' returned by Model.Domain.Layaway.GetActiveList, and GetLayaway returns the wrapped object
' itself.
Imports CAP.PresentationModel

Namespace PresentationModel.Hold
  Public Class LayawayLine

    Private mLayaway As Model.Domain.Layaway

    Public ReadOnly Property Name As String
      Get
        ' With no customer the name is empty; otherwise business, last and first names are joined
        ' by single spaces, so an empty part leaves a doubled or trailing space.
        If mLayaway.LayawayCustomer IsNot Nothing Then
          Return mLayaway.LayawayCustomer.Business & " " & mLayaway.LayawayCustomer.LastName & " " & mLayaway.LayawayCustomer.FirstName
        Else
          Return ""
        End If
      End Get
    End Property

    Public ReadOnly Property Reference As String
      Get
        Return mLayaway.Reference
      End Get
    End Property

    Public ReadOnly Property DateandTime As Date
      Get
        Return mLayaway.Time
      End Get
    End Property

    Public ReadOnly Property SalesCode As String
      Get
        Return mLayaway.LayawaySalesCode.bs
      End Get
    End Property

    Public ReadOnly Property Total As Decimal
      Get
        Return mLayaway.Total
      End Get
    End Property

    Public Sub New _
       (ByRef pLayaway As Model.Domain.Layaway)
      mLayaway = pLayaway
    End Sub

    Public Shared Function GetActiveLayaways() _
       As List(Of LayawayLine)
      Dim oList As New List(Of LayawayLine)
      For Each oLayaway In Model.Domain.Layaway.GetActiveList()
        oList.Add(New LayawayLine(oLayaway))
      Next
      Return oList
    End Function

    Public Function GetLayaway() As Model.Domain.Layaway
      Return mLayaway
    End Function
  End Class
End Namespace
