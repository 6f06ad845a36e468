' Copies a database serial record's SerialNum into SerialNumber once, at construction.
Imports CAP.DataBaseModel

Namespace PresentationModel
  Public Class SerialCode

    Public Property SerialNumber As String

    Public Sub New(ByVal source As DBSerial)

      SerialNumber = source.SerialNum

    End Sub

  End Class
End Namespace
