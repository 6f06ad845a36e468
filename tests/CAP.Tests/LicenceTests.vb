Imports System.IO
Imports System.Security.Cryptography
Imports System.Xml
Imports CAP.RegistrationService
Imports Xunit

Public Class LicenceTests
    ''' <summary>
    ''' Path of the licence file CheckRegistration reads. It is the station name put before a fixed
    ''' file name, in the application folder taken from the database settings.
    ''' </summary>
    Private ReadOnly Licence As String

    ''' <summary>
    ''' xUnit builds a fresh instance for each test, so the licence file is deleted before every
    ''' test. The first assertion of the refusal test depends on there being no file.
    ''' </summary>
    Public Sub New()
        TestEnvironment.Ready()
        Dim settings = CAP.Configuration.DatabaseSettings.GetDatabaseSetting
        Licence = Path.Combine(settings.AppPath, settings.Station & "usajili.xml")
        File.Delete(Licence)
    End Sub

    <Fact>
    Public Sub CheckRegistrationRefusesNoLicenceAndAForgedOne()
        Assert.Equal(RegStatus.Rejected, CAP.OnlineRegistrationSettings.CheckRegistration("CAP"))

        Dim forged As New XmlDocument()
        ' ValidThrough is 30 days ahead, so the licence is refused for its signature rather than
        ' its date.
        forged.LoadXml("<Registration><UserName>clerk</UserName><Password>pw</Password><Key>K-1</Key><ValidThrough>" &
                       Today.AddDays(30).ToShortDateString() & "</ValidThrough></Registration>")
        ' It is signed with a new 1024-bit RSA key made on the spot. The signature is well formed
        ' but not made by the key the check expects, and the check reports that as Theftted.
        Call New CAP.OnlineRegistrationSettings().SignXml(forged, New RSACryptoServiceProvider(1024))
        forged.Save(Licence)
        Assert.Equal(RegStatus.Theftted, CAP.OnlineRegistrationSettings.CheckRegistration("CAP"))
    End Sub

    <Fact>
    Public Sub TheLicenceServerRefusesTheDeviceAndItsCheckAndNothingIsSaved()
        Dim client As New RegistrationServiceClient()
        ' The server runs under mono with the client's endpoint address and with its standard
        ' input and output redirected. Its output lines are read as a log of the calls it got.
        ' Closing its input in the Finally is what ends it, and the test waits up to ten seconds
        ' for it to exit.
        Dim server = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LicenceServer.exe") &
            """ " & client.Endpoint.Address.Uri.ToString()) With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        Try
            ' Waiting for the listening line keeps the calls below from racing the server's start.
            Assert.StartsWith("listening", server.StandardOutput.ReadLine())
            Dim station As New CAP.OnlineRegistrationSettings(New RegistrationScreen)
            ' RegisterDevice returns True even though the server refuses. The refusal shows in
            ' RegistrationStatus and in no licence being written.
            Assert.True(station.RegisterDevice("CAP"))
            Assert.StartsWith("RegisterDevice app=CAP station=1 user=clerk", server.StandardOutput.ReadLine())
            Assert.Equal(RegStatus.Rejected, station.RegistrationStatus)
            Assert.False(File.Exists(Licence))

            Assert.Equal(RegStatus.Rejected, client.RegistrationCheck(New RegistrationContract With {.AppName = "CAP", .StationNumber = 1}))
            client.Close()
        Finally
            server.StandardInput.Close()
            server.WaitForExit(10000)
        End Try
    End Sub

    Private Class RegistrationScreen
        Implements CAP.Model.Presentation.IRegistration
        Public Property UserName As String = "clerk" Implements CAP.Model.Presentation.IRegistration.UserName
        Public Property Password As String = "pw" Implements CAP.Model.Presentation.IRegistration.Password
        Public Property Key As String = "K-1" Implements CAP.Model.Presentation.IRegistration.Key
        Public Property Station As Short = 1 Implements CAP.Model.Presentation.IRegistration.Station
    End Class
End Class
