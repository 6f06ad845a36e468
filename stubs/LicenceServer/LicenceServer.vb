' Stand-in for the licence (registration) web service, which is the maker's server and can't be had
' here (more in LicenceServer.vbproj). It answers over the contract CAP's RegistrationService/Reference.Contracts.vb
' names (actions http://tempuri.org/IRegistrationService/*, data contracts in
' http://schemas.datacontract.org/2004/07/RegistrationService) and refuses every request.
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace RegistrationService
    <DataContract(Name:="RegStatus", [Namespace]:="http://schemas.datacontract.org/2004/07/RegistrationService")>
    Public Enum RegStatus
        <EnumMember> Accepted = 0
        <EnumMember> Rejected = 1
    End Enum

    <DataContract(Name:="RegistrationContract", [Namespace]:="http://schemas.datacontract.org/2004/07/RegistrationService")>
    Public Class RegistrationContract
        <DataMember> Public Property AppName As String
        <DataMember> Public Property DeviceKey As String
        <DataMember> Public Property Password As String
        <DataMember> Public Property RegKey As String
        <DataMember> Public Property StationNumber As Short
        <DataMember> Public Property UserName As String
    End Class

    <ServiceContract(Name:="IRegistrationService", [Namespace]:="http://tempuri.org/")>
    Public Interface IRegistrationService
        <OperationContract> Function RegistrationCheck(composite As RegistrationContract) As RegStatus
        <OperationContract> Function RegisterDevice(composite As RegistrationContract) As RegStatus
    End Interface

    ''' <summary>Knows no licence, so every device and every check is refused.</summary>
    <ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Single)>
    Public Class RefusingRegistrationService
        Implements IRegistrationService

        Public Function RegistrationCheck(composite As RegistrationContract) As RegStatus Implements IRegistrationService.RegistrationCheck
            Return Refuse("RegistrationCheck", composite)
        End Function

        Public Function RegisterDevice(composite As RegistrationContract) As RegStatus Implements IRegistrationService.RegisterDevice
            Return Refuse("RegisterDevice", composite)
        End Function

        Private Shared Function Refuse(operation As String, c As RegistrationContract) As RegStatus
            Console.WriteLine("{0} app={1} station={2} user={3} device={4}: Rejected",
                              operation, c?.AppName, c?.StationNumber, c?.UserName, c?.DeviceKey)
            Return RegStatus.Rejected
        End Function
    End Class
End Namespace

Namespace LicenceServer
    Module Program
        Function Main(args As String()) As Integer
            If args.Length <> 1 Then
                Console.Error.WriteLine("usage: LicenceServer.exe http://127.0.0.1:<port>/<path>")
                Return 2
            End If
            Using host As New ServiceHost(GetType(RegistrationService.RefusingRegistrationService), New Uri(args(0)))
                host.AddServiceEndpoint(GetType(RegistrationService.IRegistrationService), New BasicHttpBinding(), "")
                host.Open()
                Console.WriteLine("listening " & args(0))
                Console.In.ReadToEnd()
                host.Close()
            End Using
            Return 0
        End Function
    End Module
End Namespace
