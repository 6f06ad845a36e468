' Client-side WCF contracts for a registration service: two enums serialized as data contracts,
' and a service contract with four operations. Registration and device checks send a
' RegistrationContract and get a RegStatus back, while customer registration returns a string. The
' Name, Namespace, Action and ConfigurationName strings must match what the service and the client
' configuration use, or calls and deserialization fail.
Option Strict On
Option Explicit On

Imports System.Runtime.Serialization

Namespace RegistrationService
    
    ''' <summary>
    ''' Values are fixed at 0 to 9. EnumMember puts the member name on the wire, so renaming a
    ''' member such as Theftted or Accepted7Days breaks exchange with the service even if its number
    ''' stays the same.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    <System.Runtime.Serialization.DataContractAttribute(Name:="RegStatus", [Namespace]:="http://schemas.datacontract.org/2004/07/RegistrationService")>  _
    Public Enum RegStatus As Integer
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Accepted = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Rejected = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Theftted = 2
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        BadUserNameOrPassword = 3
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        BadRegKeyOrStationNumber = 4
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        ExceededChanges = 5
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Exception = 6
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Expired = 7
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Exception2 = 8
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Accepted7Days = 9
    End Enum
    
    ''' <summary>
    ''' Customer lookup outcome, valued 0 to 2 and serialized by member name like RegStatus.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    <System.Runtime.Serialization.DataContractAttribute(Name:="GetCustomerResult", [Namespace]:="http://schemas.datacontract.org/2004/07/RegistrationService")>  _
    Public Enum GetCustomerResult As Integer
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Retrieved = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        NotFound = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        GetError = 2
    End Enum
    
    ''' <summary>
    ''' ConfigurationName is the contract name that the client endpoint configuration must
    ''' reference.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="RegistrationService.IRegistrationService")>  _
    Public Interface IRegistrationService
        
        ''' <summary>
        ''' GetData takes an Integer and returns a String; the contract says nothing more about its
        ''' content.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IRegistrationService/GetData", ReplyAction:="http://tempuri.org/IRegistrationService/GetDataResponse")>  _
        Function GetData(ByVal value As Integer) As String
        
        ''' <summary>
        ''' RegistrationCheck and RegisterDevice share the same argument and result types, so only
        ''' their Action values tell them apart on the wire.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IRegistrationService/RegistrationCheck", ReplyAction:="http://tempuri.org/IRegistrationService/RegistrationCheckResponse")>  _
        Function RegistrationCheck(ByVal composite As CAP.RegistrationService.RegistrationContract) As CAP.RegistrationService.RegStatus
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IRegistrationService/RegisterDevice", ReplyAction:="http://tempuri.org/IRegistrationService/RegisterDeviceResponse")>  _
        Function RegisterDevice(ByVal composite As CAP.RegistrationService.RegistrationContract) As CAP.RegistrationService.RegStatus
        
        ''' <summary>
        ''' RegisterCustomer sends a Customer and gets a plain String back rather than an enum
        ''' status.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IRegistrationService/RegisterCustomer", ReplyAction:="http://tempuri.org/IRegistrationService/RegisterCustomerResponse")>  _
        Function RegisterCustomer(ByVal composite As CAP.RegistrationService.Customer) As String
    End Interface
    
End Namespace
