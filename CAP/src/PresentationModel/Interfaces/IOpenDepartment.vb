' Open-department sale view. The presenter supplies the department list and reads back the code,
' name, price, tax code, description and cost.
Imports CAP.Model.Domain
Namespace PresentationModel.Interfaces
Public Interface IOpenDepartment
    ReadOnly Property DepartmentCode() As String
    ReadOnly Property DepartmentName() As String

    ReadOnly Property Price() As Decimal
    ReadOnly Property TaxCode() As String

    ReadOnly Property Description() As String


    ReadOnly Property Cost() As Decimal

    WriteOnly Property lstDepartment() As List(Of Department)

    Sub Show()
End Interface
End Namespace
