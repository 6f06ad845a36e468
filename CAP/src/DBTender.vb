''' <summary>
''' Holds the fields of one tender record, from amount and card holder name to authorization,
''' reference and result codes, as plain settable properties; it inherits DBTable and adds no
''' reading or loading code of its own.
''' </summary>
Public Class DBTender
    Inherits DBTable

    Public Property [Type] As Integer
    Public Property TransType As String
    Public Property NameOnCard As String
    Public Property Amount As Decimal
    Public Property Ref As String
    Public Property Auth As String
    Public Property BogusAccountNum As String
    Public Property Label As String
    Public Property AID As String
    Public Property ARQC As String
    Public Property TC As String
    Public Property Entry As String
    Public Property ExpDate As String
    Public Property ResultCode As String
    Public Property ResultTxt As String
    Public Property Hostcode As String
End Class
