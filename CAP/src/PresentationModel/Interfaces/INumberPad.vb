' Numeric entry view. setDefault takes a starting decimal by reference, and Show returns a
' NumberPadResult.
Namespace PresentationModel.Interfaces
Public Interface INumberPad

    Property ReturnValue() As Decimal

    Sub setDefault(ByRef value As Decimal)
    Function Show() As NumberPadResult
End Interface
End Namespace
