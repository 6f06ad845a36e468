' Defines two serializable record types that carry registration and device data across a service
' boundary, plus a client proxy that forwards four operations to a remote registration service. A
' Registration holds a Customer reference and an array of Device, and a Device holds a
' Registration reference and a RegistrationId, so an object graph built from them can point back
' on itself. Each record keeps its values in private backing fields and exposes them through
' data-member properties whose setters raise PropertyChanged only when the stored value differs.
' The client adds no logic of its own: every operation hands its argument to the base class's
' channel and returns whatever that channel returns.
Option Strict On
Option Explicit On


Namespace RegistrationService
    
    ''' <summary>
    ''' The contract name and namespace given here set the element names used on the wire, so they
    ''' must match what the service expects. Serializable lets the same fields also go through
    ''' field-based runtime serialization.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Registration", [Namespace]:="http://schemas.datacontract.org/2004/07/RegistrationService"),  _
     System.SerializableAttribute()>  _
    Public Class Registration
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds members found in incoming data that this contract does not declare, so they can be
        ''' written back out unchanged; NonSerialized keeps it out of field-based serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField means a field-based stream that lacks this field still deserializes,
        ''' leaving the field at its type default (False here, Nothing for references, 0 for
        ''' numbers).
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ActiveField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AppNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CustomerField As Customer
        
        ''' <summary>
        ''' Kept separately from CustomerField; assigning either one does not update the other.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Customer_IdField As Integer
        
        ''' <summary>
        ''' May be Nothing or empty; because the setter compares references, changing elements
        ''' inside the same array raises no notification.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DevicesField() As Device
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IdField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KeyField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RegisteredStationsField As Short
        
        ''' <summary>
        ''' When absent from a field-based stream this stays at Date.MinValue.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ValidThroughField As Date
        
        ''' <summary>
        ''' Browsable(false) hides this from designer property grids; unlike the data properties,
        ''' its setter raises no change notification.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Active() As Boolean
            Get
                Return Me.ActiveField
            End Get
            Set
                ' Value types are compared with Equals, so assigning True when the field already
                ' holds True returns without storing or raising the event.
                If (Me.ActiveField.Equals(value) <> true) Then
                    Me.ActiveField = value
                    Me.RaisePropertyChanged("Active")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AppName() As String
            Get
                Return Me.AppNameField
            End Get
            Set
                ' Strings are compared by reference, not by text: assigning a separately built
                ' "abc" over an existing "abc" still raises the event, while assigning Nothing
                ' over Nothing does not.
                If (Object.ReferenceEquals(Me.AppNameField, value) <> true) Then
                    Me.AppNameField = value
                    Me.RaisePropertyChanged("AppName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Customer() As Customer
            Get
                Return Me.CustomerField
            End Get
            Set
                ' Reference comparison only; a different Customer instance with identical contents
                ' still counts as a change.
                If (Object.ReferenceEquals(Me.CustomerField, value) <> true) Then
                    Me.CustomerField = value
                    Me.RaisePropertyChanged("Customer")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Customer_Id() As Integer
            Get
                Return Me.Customer_IdField
            End Get
            Set
                If (Me.Customer_IdField.Equals(value) <> true) Then
                    Me.Customer_IdField = value
                    Me.RaisePropertyChanged("Customer_Id")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Devices() As Device()
            Get
                Return Me.DevicesField
            End Get
            Set
                ' Replacing the array with a new one raises "Devices"; adding to or editing the
                ' existing array does not.
                If (Object.ReferenceEquals(Me.DevicesField, value) <> true) Then
                    Me.DevicesField = value
                    Me.RaisePropertyChanged("Devices")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Id() As Integer
            Get
                Return Me.IdField
            End Get
            Set
                If (Me.IdField.Equals(value) <> true) Then
                    Me.IdField = value
                    Me.RaisePropertyChanged("Id")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Key() As String
            Get
                Return Me.KeyField
            End Get
            Set
                If (Object.ReferenceEquals(Me.KeyField, value) <> true) Then
                    Me.KeyField = value
                    Me.RaisePropertyChanged("Key")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Short limits the stored count to the range -32768 to 32767.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RegisteredStations() As Short
            Get
                Return Me.RegisteredStationsField
            End Get
            Set
                If (Me.RegisteredStationsField.Equals(value) <> true) Then
                    Me.RegisteredStationsField = value
                    Me.RaisePropertyChanged("RegisteredStations")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ValidThrough() As Date
            Get
                Return Me.ValidThroughField
            End Get
            Set
                ' Date.Equals compares ticks only, so values that differ only in Kind (for example
                ' Utc and Local with the same ticks) are treated as equal and raise nothing.
                If (Me.ValidThroughField.Equals(value) <> true) Then
                    Me.ValidThroughField = value
                    Me.RaisePropertyChanged("ValidThrough")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Subscribers receive the property name that changed; setters that find no difference
        ''' never fire it.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Copies the event's backing delegate into a local before testing it, so a handler removed
        ''' between the test and the call cannot cause a call on Nothing. Protected so derived
        ''' classes can raise notifications for their own members.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the setters only store the value.
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Same pattern as Registration: wire-named data contract, optional fields, and setters that
    ''' notify only on a real change.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Device", [Namespace]:="http://schemas.datacontract.org/2004/07/RegistrationService"),  _
     System.SerializableAttribute()>  _
    Public Class Device
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Carries undeclared incoming members through a round trip; excluded from field-based
        ''' serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' A Short, so it cannot hold values above 32767.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DeviceChangesField As Short
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DeviceKeyField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IdField As Integer
        
        ''' <summary>
        ''' This and RegistrationIdField are independent; setting one leaves the other untouched.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RegistrationField As Registration
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RegistrationIdField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StationNumberField As Short
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DeviceChanges() As Short
            Get
                Return Me.DeviceChangesField
            End Get
            Set
                ' Equals on a Short returns False for a boxed Integer of the same numeric value,
                ' but here value is already a Short, so equal numbers always compare equal.
                If (Me.DeviceChangesField.Equals(value) <> true) Then
                    Me.DeviceChangesField = value
                    Me.RaisePropertyChanged("DeviceChanges")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DeviceKey() As String
            Get
                Return Me.DeviceKeyField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DeviceKeyField, value) <> true) Then
                    Me.DeviceKeyField = value
                    Me.RaisePropertyChanged("DeviceKey")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Id() As Integer
            Get
                Return Me.IdField
            End Get
            Set
                If (Me.IdField.Equals(value) <> true) Then
                    Me.IdField = value
                    Me.RaisePropertyChanged("Id")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Setting this does not add the device to that registration's Devices array; both sides
        ''' must be set separately if both are wanted.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Registration() As Registration
            Get
                Return Me.RegistrationField
            End Get
            Set
                ' Reference comparison, so reassigning the same Registration instance raises
                ' nothing.
                If (Object.ReferenceEquals(Me.RegistrationField, value) <> true) Then
                    Me.RegistrationField = value
                    Me.RaisePropertyChanged("Registration")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RegistrationId() As Integer
            Get
                Return Me.RegistrationIdField
            End Get
            Set
                If (Me.RegistrationIdField.Equals(value) <> true) Then
                    Me.RegistrationIdField = value
                    Me.RaisePropertyChanged("RegistrationId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StationNumber() As Short
            Get
                Return Me.StationNumberField
            End Get
            Set
                ' Equal station numbers leave the field unchanged and raise no event.
                If (Me.StationNumberField.Equals(value) <> true) Then
                    Me.StationNumberField = value
                    Me.RaisePropertyChanged("StationNumber")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The local copy makes the null test and the call use the same delegate.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' ClientBase(Of T) builds and owns the communication channel; these constructors only choose
    ''' how the endpoint is found. The client must be closed or aborted by its caller to release
    ''' that channel.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class RegistrationServiceClient
        Inherits System.ServiceModel.ClientBase(Of CAP.RegistrationService.IRegistrationService)
        Implements CAP.RegistrationService.IRegistrationService
        
        ''' <summary>
        ''' Uses the single endpoint configured for this contract; fails if none or more than one is
        ''' configured.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Picks a named endpoint from configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Uses the named endpoint's settings but sends to the given address string instead of the
        ''' configured one.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration at all; binding and address come entirely from the caller.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Each call is a round trip through the channel; communication failures and service faults
        ''' surface as exceptions from this call.
        ''' </summary>
        Public Function GetData(ByVal value As Integer) As String Implements CAP.RegistrationService.IRegistrationService.GetData
            Return MyBase.Channel.GetData(value)
        End Function
        
        ''' <summary>
        ''' Passes the contract object to the service and returns the status it reports; nothing is
        ''' checked or cached locally.
        ''' </summary>
        Public Function RegistrationCheck(ByVal composite As CAP.RegistrationService.RegistrationContract) As CAP.RegistrationService.RegStatus Implements CAP.RegistrationService.IRegistrationService.RegistrationCheck
            Return MyBase.Channel.RegistrationCheck(composite)
        End Function
        
        ''' <summary>
        ''' Same forwarding as RegistrationCheck; any validation of the contract happens on the
        ''' service side.
        ''' </summary>
        Public Function RegisterDevice(ByVal composite As CAP.RegistrationService.RegistrationContract) As CAP.RegistrationService.RegStatus Implements CAP.RegistrationService.IRegistrationService.RegisterDevice
            Return MyBase.Channel.RegisterDevice(composite)
        End Function
        
        ''' <summary>
        ''' Returns the service's String reply unchanged; a faulted channel must be replaced before
        ''' further calls.
        ''' </summary>
        Public Function RegisterCustomer(ByVal composite As CAP.RegistrationService.Customer) As String Implements CAP.RegistrationService.IRegistrationService.RegisterCustomer
            Return MyBase.Channel.RegisterCustomer(composite)
        End Function
    End Class
    
End Namespace
