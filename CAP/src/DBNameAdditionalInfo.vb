Imports System.Data.OleDb

Public Class DBNameAdditionalInfo
       Inherits DBTable


       ''' <summary>
       ''' Table name handed to the inherited Load in the overload below.
       ''' </summary>
       Private Const DBName As String = "NameAdditionalInfo"

       Public Property Arcode As String
       Public Property DefinitionID As Integer
       Public Property Info As String


       Public Sub New()
           ' Arcode holds "Empty" until Initalize fills it from a reader row.
           Arcode = "Empty"
       End Sub


       Public Sub Initalize(ByVal pReader As OleDbDataReader)
           Read(Arcode, pReader, "Arcode")
           Read(DefinitionID, pReader, "DefinitionID")
           Read(Info, pReader, "Info")

       End Sub


       Public Shared Function LoadInfo(ByVal ARCode As String, ByVal DefinitionID As Integer) As DBNameAdditionalInfo
           Dim lstCondition As New List(Of DBCondition)
           ' The ARCode value is trimmed first. This condition carries "Where" and the next one
           ' carries "And", so the list order must stay as it is.
           Dim dtmDBCondition As New DBCondition("ARCode", "=", Trim(ARCode), "Where")
           lstCondition.Add(dtmDBCondition)
           dtmDBCondition = New DBCondition("DefinitionID", "=", DefinitionID, "And")
           lstCondition.Add(dtmDBCondition)
           Return Load(lstCondition)
       End Function

       Public Overloads Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBNameAdditionalInfo
           Dim dtmDBTable As New DBNameAdditionalInfo
           ' A new, empty instance goes to the inherited Load together with this class's table
           ' name.
           Return Load(lstDBCondition, dtmDBTable, DBName)
       End Function

   End Class
