Imports System.Runtime.Serialization

Namespace RegistrationService
    ''' <summary>
    ''' What the station sends the registration service to register or check a device.
    ''' </summary>
    <DataContract(Name:="RegistrationContract", [Namespace]:="http://schemas.datacontract.org/2004/07/RegistrationService")>
    Public Class RegistrationContract
        <DataMember()> Public Property AppName As String
        <DataMember()> Public Property DeviceKey As String
        <DataMember()> Public Property Password As String
        <DataMember()> Public Property RegKey As String
        <DataMember()> Public Property StationNumber As Short
        <DataMember()> Public Property UserName As String
    End Class

    ''' <summary>
    ''' The licence holder a Registration belongs to; the station reads none of its members.
    ''' </summary>
    <DataContract(Name:="Customer", [Namespace]:="http://schemas.datacontract.org/2004/07/RegistrationService")>
    Public Class Customer
    End Class
End Namespace
