' Work order view contracts: IWorkOrderInfo drives an editor over a DBShipping list with command
' buttons, enable flags and five text lines. IYesOrNo configures a two-button prompt, and
' IWorkOrderSave carries the fields of one work order record. Two enums report keyboard and number
' pad outcomes.
Option Explicit On
Imports CAP.Configuration
Imports CAP.Model.Domain

Namespace PresentationModel.Interfaces
    ''' <summary>
    ''' Each command button has a ButtonFactory setter, and most also have a readable Boolean flag;
    ''' Line1 to Line5 pair with BooleanLine1 to BooleanLine5. CallQFrm is the only method here: it
    ''' takes a message and returns a Boolean from the view.
    ''' </summary>
    Public Interface IWorkOrderInfo
        Property Title() As String
        WriteOnly Property Add() As ButtonFactory
        WriteOnly Property Edit() As ButtonFactory
        WriteOnly Property Clear() As ButtonFactory
        WriteOnly Property Save() As ButtonFactory
        WriteOnly Property Delete() As ButtonFactory
        WriteOnly Property Prev() As ButtonFactory
        WriteOnly Property Nex() As ButtonFactory
        WriteOnly Property Sele() As ButtonFactory
        Property BooleanPrev() As Boolean
        Property BooleanNext() As Boolean
        Property BooleanClear() As Boolean
        Property BooleanCancel() As Boolean
        Property BooleanAdd() As Boolean
        Property BooleanDelete() As Boolean
        Property BooleanSave() As Boolean
        Property BooleanEdit() As Boolean
        Property BooleanLine1() As Boolean
        Property BooleanLine2() As Boolean
        Property BooleanLine3() As Boolean
        Property BooleanLine4() As Boolean
        Property BooleanLine5() As Boolean
        Property EditMode() As Boolean
        Property Line1() As String
        Property Line2() As String
        Property Line3() As String
        Property Line4() As String
        Property Line5() As String
        Property lstDBShipping() As List(Of DBShipping)
        Property lstDefault() As List(Of String)
        Property CurrentShippingIndex() As Integer
        Function CallQFrm(ByVal Msg As String) As Boolean

    End Interface
    Public Interface IYesOrNo
        WriteOnly Property Yes() As ButtonFactory
        WriteOnly Property No() As ButtonFactory
    End Interface

    Public Interface IWorkOrderSave
        Property holdUID() As Integer
        Property ARCode() As String
        Property Reference() As String
        Property Ship() As Integer
        Property TaskInfo() As String
        ''' <summary>
        ''' Dates travel as strings and times as Integers, so any parsing or formatting happens
        ''' outside this contract; Status is a single Char.
        ''' </summary>
        Property DateStart() As String
        Property DatePromised() As String
        Property TimePromised() As Integer
        Property DateCompleted() As String
        Property TimeCompleted() As Integer
        Property Comments() As String
        Property DatePickup() As String
        Property SaleID() As Integer
        Property Description() As String
        Property Status() As Char
    End Interface
    ''' <summary>
    ''' Neither enum sets values, so Accept is 0 and Cancel is 1 in both; they are still distinct
    ''' types despite matching members.
    ''' </summary>
    Public Enum KeyboardResult As Integer
        Accept
        Cancel
    End Enum
    Public Enum NumberPadResult As Integer
        Accept
        Cancel
    End Enum
    
End Namespace
