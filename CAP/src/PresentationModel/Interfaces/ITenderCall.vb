Imports CAP.Configuration

Namespace PresentationModel.Interfaces
''' <summary>
''' One callback for each tender kind; Currency and Other receive a configured TenderType by
''' reference.
''' </summary>
Public Interface ITenderCall
    Sub OnAccount()
    Sub Cash()
    Sub Check()
    Sub Card()
    Sub Currency(ByRef tender As TenderType)
    Sub Other(ByRef tender As TenderType)
    Sub Inactive()
    Sub EBT()
    Sub FSA()
    Sub BillTo()
    Sub Cancel()
End Interface
End Namespace
