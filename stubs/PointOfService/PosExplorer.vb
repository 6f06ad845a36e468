' Stand-in for the POS for .NET receipt printer device (Microsoft.PointOfService): the real
' assembly ships only with the POS for .NET SDK, no NuGet feed serves it, and no printer is
' attached here. This file finds devices by logical name.
' Known devices: the logical names listed, separated by ";", in the environment variable
' POSPRINTER_DEVICES (blanks around a name are ignored, case is not compared). Any other name,
' or an unset variable, means no such device: GetDevice returns Nothing.
' Print calls go to a journal file: POSPRINTER_JOURNAL, or PosPrinter.journal.txt in the temp
' folder (see PosPrinter.vb).

Imports System.Collections.Generic
Imports System.Collections.ObjectModel

Namespace Microsoft.PointOfService

    ''' <summary>The device type names GetDevice takes. Only the printer exists here.</summary>
    Public NotInheritable Class DeviceType
        Public Const PosPrinter As String = "PosPrinter"

        Private Sub New()
        End Sub
    End Class

    ''' <summary>A configured device, as GetDevice and GetDevices return it.</summary>
    Public Class DeviceInfo
        Friend ReadOnly LogicalName As String

        Friend Sub New(logicalName As String)
            Me.LogicalName = logicalName
        End Sub
    End Class

    Public Class DeviceCollection
        Inherits ReadOnlyCollection(Of DeviceInfo)

        Friend Sub New(devices As IList(Of DeviceInfo))
            MyBase.New(devices)
        End Sub
    End Class

    Public NotInheritable Class PosExplorer

        Private Const DevicesVariable As String = "POSPRINTER_DEVICES"

        ''' <summary>One printer for each name in POSPRINTER_DEVICES.</summary>
        Public Function GetDevices() As DeviceCollection
            Dim devices As New List(Of DeviceInfo)
            For Each name As String In KnownNames()
                devices.Add(New DeviceInfo(name))
            Next
            Return New DeviceCollection(devices)
        End Function

        ''' <summary>
        ''' The printer with this logical name, or Nothing when the type is not PosPrinter or the
        ''' name is not listed in POSPRINTER_DEVICES.
        ''' </summary>
        Public Function GetDevice(type As String, logicalName As String) As DeviceInfo
            If type <> DeviceType.PosPrinter OrElse logicalName Is Nothing Then
                Return Nothing
            End If
            For Each name As String In KnownNames()
                If String.Equals(name, logicalName.Trim(), StringComparison.OrdinalIgnoreCase) Then
                    Return New DeviceInfo(name)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>A closed printer for the device; the caller opens it.</summary>
        Public Function CreateInstance(device As DeviceInfo) As PosDevice
            If device Is Nothing Then
                Throw New ArgumentNullException(NameOf(device))
            End If
            Return New PosPrinter(device.LogicalName)
        End Function

        Private Shared Function KnownNames() As List(Of String)
            Dim names As New List(Of String)
            Dim list As String = Environment.GetEnvironmentVariable(DevicesVariable)
            If list Is Nothing Then
                Return names
            End If
            For Each part As String In list.Split(";"c)
                If part.Trim() <> "" Then
                    names.Add(part.Trim())
                End If
            Next
            Return names
        End Function

    End Class

End Namespace
