Imports System.Xml
Imports System.Security.Cryptography.Xml
Imports System.Security.Cryptography

Imports CAP.Configuration
Imports System.IO

Public Class OnlineRegistrationSettings
    Public Property AppName As String
    Public Property UserName As String
    Public Property Password As String
    Public Property Key As String
    Public Property ValidThrough As Date
    Public Property DeviceKey As String
    ''' <summary>
    ''' Defaults to 1. The station number also prefixes the registration file name in Save,
    ''' SaveNode, Load and LoadNode.
    ''' </summary>
    Public Property Station As Short = 1
    Public Property RegistrationStatus As RegistrationService.RegStatus
    ''' <summary>
    ''' Overwrites DataPath\RegisterDevice.txt on every call, so only the last station number or
    ''' exception message written is kept.
    ''' </summary>
    Private Sub WriteToFile(Content As String)
        Dim FileName As String
        FileName = CAP.Configuration.DatabaseSettings.GetDatabaseSetting.DataPath & "\" & "RegisterDevice.txt"
        Dim sw As New StreamWriter(FileName)

        sw.Write(Content)

        sw.Close()

    End Sub
    Public Sub New()
        ' This default is always replaced, because Load sets RegistrationStatus on every branch.
        RegistrationStatus = RegistrationService.RegStatus.Theftted
    End Sub
    Public Sub New(ByRef piRegistration As Model.Presentation.IRegistration)
        Password = piRegistration.Password
        Key = piRegistration.Key
        UserName = piRegistration.UserName
        Station = piRegistration.Station
        ' Stays Exception until RegisterDevice stores the service's answer.
        RegistrationStatus = RegistrationService.RegStatus.Exception
    End Sub
    Public Sub Save(Optional Days7 As Boolean = False)
        Dim xmlDoc As XmlDocument = New XmlDocument()
        Dim psAppPath As String = DatabaseSettings.GetDatabaseSetting.AppPath
        Dim psFileName As String = "usajili.xml"
        ' The shared setting is updated and saved before the file name is built, because SaveNode
        ' and LoadNode rebuild the path from this setting rather than from the Station property.
        ' For example, Station 2 gives AppPath\2usajili.xml.
        DatabaseSettings.GetDatabaseSetting.Station = Station
        DatabaseSettings.GetDatabaseSetting.Save
        WriteToFile(Station)
        psFileName = psAppPath & "\" & DatabaseSettings.GetDatabaseSetting.Station & psFileName

        ' The old file is removed so the new one starts with just an empty Registration root.
        If File.Exists(psFileName) Then
            File.Delete(psFileName)
        End If

        'Create new file
        Dim fs As FileStream = File.Create(psFileName)

        fs.Close()

        Dim newElem As XmlNode = xmlDoc.CreateElement("Registration")
        newElem.InnerXml = ""
        xmlDoc.AppendChild(newElem)
        xmlDoc.Save(psFileName)

        ' Each SaveNode call reloads the file from disk and saves it again, so the local xmlDoc
        ' does not hold these nodes until it is reloaded below.
        Me.SaveNode("Registration", "UserName", Me.UserName)
        Me.SaveNode("Registration", "Password", Me.Password)
        ' Key is escaped because SaveNode assigns InnerXml, which parses markup. For example,
        ' "a&b" is stored as the text a&b instead of failing to parse.
        Me.SaveNode("Registration", "Key", Me.FixXMLData(Me.Key))
        If Days7 Then
            ' The date is written as a culture-dependent short date string, and Load converts it
            ' back to a Date.
            Me.SaveNode("Registration", "ValidThrough", Now.AddDays(7).ToShortDateString)
        Else
            Me.SaveNode("Registration", "ValidThrough", Now.AddDays(30).ToShortDateString)
        End If

        ' The reload picks up the nodes written by SaveNode, so the signature covers every field.
        xmlDoc.Load(psFileName)

        Dim cspParams As New CspParameters()
        cspParams.KeyContainerName = "XML_DSIG_RSA_KEY"
        cspParams.Flags = CspProviderFlags.UseMachineKeyStore
        ' Key number 2 selects the signature key of the machine-level container. Load must use the
        ' same container to verify the file.
        cspParams.KeyNumber = 2
        Dim rsaKey As New RSACryptoServiceProvider(cspParams)

        ' Sign the XML document.
        Me.SignXml(xmlDoc, rsaKey)

        xmlDoc.Save(psFileName)
    End Sub
    Function FixXMLData(ByVal line As String) As String
        ' The & is replaced first so that entities produced by the later replacements are not
        ' escaped twice. For example, "<" becomes "&lt;" and not "&amp;lt;".
        If line.Contains("&") Then
            line = line.Replace("&", "&amp;")
        End If
        If line.Contains("""") Then
            line = line.Replace("""", "&quot;")
        End If
        If line.Contains("'") Then
            line = line.Replace("'", "&apos;")
        End If
        If line.Contains("<") Then
            line = line.Replace("<", "&lt;")
        End If
        If line.Contains(">") Then
            line = line.Replace(">", "&gt;")
        End If
        Return line
    End Function
    Sub SignXml(ByVal xmlDoc As XmlDocument, ByVal Key As RSA)
        ' Check arguments.
        If (xmlDoc Is Nothing) Then
            Throw New ArgumentException("xmlDoc")
        End If
        If (Key Is Nothing) Then
            Throw New ArgumentException("Key")
        End If

        ' Create a SignedXml object.
        Dim signedXml As New SignedXml(xmlDoc)

        ' Add the key to the SignedXml document.
        signedXml.SigningKey = Key

        ' Create a reference to be signed.
        Dim reference As New Reference()
        ' An empty Uri references the whole document.
        reference.Uri = ""

        ' Add an enveloped transformation to the reference.
        Dim env As New XmlDsigEnvelopedSignatureTransform()
        ' The enveloped transform leaves the Signature element out of the digest, which lets it be
        ' appended inside the root it signs.
        reference.AddTransform(env)

        ' Add the reference to the SignedXml object.
        signedXml.AddReference(reference)

        ' Compute the signature.
        signedXml.ComputeSignature()

        ' Get the XML representation of the signature and save
        ' it to an XmlElement object.
        Dim xmlDigitalSignature As XmlElement = signedXml.GetXml()

        ' Append the element to the XML document.
        xmlDoc.DocumentElement.AppendChild(xmlDoc.ImportNode(xmlDigitalSignature, True))


    End Sub

    ''' <summary>
    ''' If Parent/Child already exists, its content is replaced; otherwise a new child is appended
    ''' under the parent. psInnerXML is parsed as markup, and the parent node must already exist.
    ''' </summary>
    Private Sub SaveNode(ByVal psParentNode As String, ByVal psChildNode As String, ByVal psInnerXML As String)
        Dim xmlDoc As XmlDocument = New XmlDocument()
        Dim psAppPath As String = DatabaseSettings.GetDatabaseSetting.AppPath
        Dim psFileName As String = "usajili.xml"
        psFileName = psAppPath & "\" & DatabaseSettings.GetDatabaseSetting.Station & psFileName

        xmlDoc.Load(psFileName)

        Dim newElem, targetNode As XmlNode
        Dim lsPath As String = psParentNode & "/" & psChildNode

        targetNode = xmlDoc.SelectSingleNode(lsPath)
        If targetNode Is Nothing Then
            targetNode = xmlDoc.SelectSingleNode(psParentNode)
            newElem = xmlDoc.CreateElement(psChildNode)
            newElem.InnerXml = psInnerXML
            targetNode.AppendChild(newElem)
        Else
            targetNode.InnerXml = psInnerXML
        End If

        xmlDoc.Save(psFileName)
    End Sub
    ''' <summary>
    ''' Outcomes: no file gives Rejected, a failed signature check gives Theftted, a missing root
    ''' gives Rejected, and otherwise Accepted with the fields loaded.
    ''' </summary>
    Public Shared Function Load() As OnlineRegistrationSettings
        Dim myRegistration As New OnlineRegistrationSettings
        Dim xmlDoc As New XmlDocument()
        Dim psAppPath As String = DatabaseSettings.GetDatabaseSetting.AppPath
        Dim psFileName As String = "usajili.xml"

        psFileName = psAppPath & "\" & DatabaseSettings.GetDatabaseSetting.Station & psFileName



        If File.Exists(psFileName) Then

            xmlDoc.Load(psFileName)

            ' Verify the signature of the signed XML. 
            Dim cspParams As New CspParameters()
            cspParams.KeyContainerName = "XML_DSIG_RSA_KEY"
            cspParams.Flags = CspProviderFlags.UseMachineKeyStore
            cspParams.KeyNumber = 2
            Dim rsaKey As New RSACryptoServiceProvider(cspParams)

            ' The file must have been signed with the same machine key container used in Save.
            Dim blnValidSignature As Boolean = VerifyXml(xmlDoc, rsaKey)
            If blnValidSignature Then
                Dim ndRegistration As XmlNode
                ndRegistration = xmlDoc.SelectSingleNode("Registration")
                If Not ndRegistration Is Nothing Then

                    With myRegistration
                        ' Each LoadNode call reads the file from disk again instead of using the
                        ' xmlDoc verified above.
                        .UserName = LoadNode("Registration/UserName")
                        .Password = LoadNode("Registration/Password")
                        .Key = LoadNode("Registration/Key")
                        ' LoadNode returns a string, and assigning it to the Date property
                        ' converts it using the current culture.
                        .ValidThrough = LoadNode("Registration/ValidThrough")
                        ' Station comes from the shared settings, which also chose which file was
                        ' read.
                        .Station = DatabaseSettings.GetDatabaseSetting.Station
                    End With
                    myRegistration.RegistrationStatus = RegistrationService.RegStatus.Accepted
                Else
                    myRegistration.RegistrationStatus = RegistrationService.RegStatus.Rejected
                End If
            Else
                myRegistration.RegistrationStatus = RegistrationService.RegStatus.Theftted
            End If
        Else
            myRegistration.RegistrationStatus = RegistrationService.RegStatus.Rejected
        End If


        Return myRegistration
    End Function
    ''' <summary>
    ''' Every failure, including null arguments and a missing or duplicated signature, is caught and
    ''' reported as False instead of being thrown.
    ''' </summary>
    Public Shared Function VerifyXml(ByVal Doc As XmlDocument, ByVal Key As RSA) As Boolean
        Try
            ' Check arguments.
            If (Doc Is Nothing) Then
                Throw New ArgumentException("Doc")
            End If
            If (Key Is Nothing) Then
                Throw New ArgumentException("Key")
            End If

            ' Create a new SignedXml object and pass it
            ' the XML document class.
            Dim signedXml As SignedXml = New SignedXml(Doc)

            ' Find the "Signature" node and create a new
            ' XmlNodeList object.
            Dim nodeList As XmlNodeList = Doc.GetElementsByTagName("Signature")

            ' Throw an exception if no signature was found.
            If (nodeList.Count <= 0) Then
                Throw New CryptographicException("Verification failed: No Signature was found in the document.")
            End If

            ' This example only supports one signature for
            ' the entire XML document.  Throw an exception 
            ' if more than one signature was found.
            If (nodeList.Count >= 2) Then
                Throw New CryptographicException("Verification failed: More that one signature was found for the document.")
            End If

            ' Load the first <signature> node.  
            signedXml.LoadXml(CType(nodeList(0), XmlElement))

            ' Check the signature and return the result.
            Return signedXml.CheckSignature(Key)
        Catch e As Exception
            Return False
        End Try
    End Function 'VerifyXml
    ''' <summary>
    ''' Returns the node's markup rather than its text, so characters escaped on save, such as &amp;
    ''' in Key, come back in escaped form. A missing node yields an empty string.
    ''' </summary>
    Private Shared Function LoadNode(ByVal psNodePath As String) As String
        Dim xmlDoc As XmlDocument = New XmlDocument()
        Dim psAppPath As String = DatabaseSettings.GetDatabaseSetting.AppPath
        Dim psFileName As String = "usajili.xml"

        psFileName = psAppPath & "\" & DatabaseSettings.GetDatabaseSetting.Station & psFileName


        xmlDoc.Load(psFileName)

        Dim targetNode As XmlNode
        targetNode = xmlDoc.SelectSingleNode(psNodePath)
        If targetNode Is Nothing Then
            Return ""
        Else

            Return targetNode.InnerXml
        End If

    End Function
    ''' <summary>
    ''' Returns True whenever the service call completes, whatever status it returns. Callers must
    ''' read RegistrationStatus to learn whether the device was accepted.
    ''' </summary>
    Public Function RegisterDevice(AppName As String) As Boolean
        Try
            Dim oRegistrationContract As New RegistrationService.RegistrationContract

            Dim oRegistrationService As New RegistrationService.RegistrationServiceClient

            Dim oRegistrationStatus As RegistrationService.RegStatus = Nothing

            oRegistrationContract.AppName = AppName
            ' The device key is computed fresh on each call from the network adapters present.
            oRegistrationContract.DeviceKey = ComputeDeviceKey()
            oRegistrationContract.Password = Me.Password
            oRegistrationContract.RegKey = Me.Key
            oRegistrationContract.StationNumber = Me.Station
            oRegistrationContract.UserName = Me.UserName
            oRegistrationService.ClientCredentials.Windows.ClientCredential.UserName = "Administrator"
            oRegistrationService.ClientCredentials.Windows.ClientCredential.Password = "YOUR_SERVICE_PASSWORD"
            oRegistrationService.ClientCredentials.Windows.ClientCredential.Domain = "203.0.113.10:81"
            oRegistrationService.Open()
            oRegistrationStatus = oRegistrationService.RegisterDevice(oRegistrationContract)
            oRegistrationService.Close()

            If oRegistrationStatus = RegistrationService.RegStatus.Accepted Then
                Me.UserName = oRegistrationContract.UserName
                Me.Password = oRegistrationContract.Password
                Me.Key = oRegistrationContract.RegKey
                ' Accepted writes a signed file valid for 30 days. Accepted7Days, below, writes
                ' one valid for 7 days. Other statuses leave any existing file untouched.
                Me.Save(False)
            ElseIf oRegistrationStatus = RegistrationService.RegStatus.Accepted7Days Then
                Me.UserName = oRegistrationContract.UserName
                Me.Password = oRegistrationContract.Password
                Me.Key = oRegistrationContract.RegKey
                Me.Save(True)
            Else
                'do nothing
            End If
            RegistrationStatus = oRegistrationStatus
            Return True
        Catch e As Exception
            ' The exception message overwrites RegisterDevice.txt.
            WriteToFile(e.Message)
            RegistrationStatus = RegistrationService.RegStatus.Exception

            Return False
        End Try
    End Function
    ''' <summary>
    ''' The service is contacted only when the local signed file loads as Accepted. Otherwise the
    ''' status from Load is returned unchanged.
    ''' </summary>
    Public Shared Function CheckRegistration(ByVal AppName As String) As RegistrationService.RegStatus
        Dim myRegistration As OnlineRegistrationSettings = Load()
        If myRegistration.RegistrationStatus = RegistrationService.RegStatus.Accepted Then
            'Time to check
            Dim oRegistrationContract As New RegistrationService.RegistrationContract
            oRegistrationContract.AppName = AppName
            oRegistrationContract.DeviceKey = myRegistration.ComputeDeviceKey
            oRegistrationContract.Password = myRegistration.Password
            oRegistrationContract.RegKey = myRegistration.Key
            ' The station number is read from the shared settings rather than from the loaded
            ' object.
            oRegistrationContract.StationNumber = DatabaseSettings.GetDatabaseSetting.Station
            oRegistrationContract.UserName = myRegistration.UserName

            Dim pbChecked As Boolean = True
            Try
                Dim oRegistrationService As New RegistrationService.RegistrationServiceClient
                ' When reachable, the service's answer replaces the local Accepted status.
                myRegistration.RegistrationStatus = oRegistrationService.RegistrationCheck(oRegistrationContract)
                oRegistrationService.Close()
            Catch e As Exception
                myRegistration.WriteToFile(e.Message)
                pbChecked = False
            End Try
            If Not pbChecked Then
                ' Offline fallback. ValidThrough holds midnight at the start of the stored date,
                ' so the grace period ends as that day begins. While it lasts, the status stays
                ' Accepted; afterwards it becomes Expired.
                If Now <= myRegistration.ValidThrough Then
                    myRegistration.RegistrationStatus = RegistrationService.RegStatus.Accepted
                    Dim LDays As Long = DateDiff(DateInterval.Day, Now, myRegistration.ValidThrough)
                    ' Shows a message box whenever fewer than 7 whole days remain, so it appears
                    ' on each offline check during that final week.
                    If LDays < 7 Then  'Alert User 
                        MsgBox(CStr(DateDiff(DateInterval.Day, Now, myRegistration.ValidThrough)) & " Days Remaining before registration expires")
                    End If
                Else
                    myRegistration.RegistrationStatus = RegistrationService.RegStatus.Expired
                End If
            End If


            Return myRegistration.RegistrationStatus
        Else
            Return myRegistration.RegistrationStatus
        End If

    End Function
    ''' <summary>
    ''' Each adapter's hexadecimal MAC string is prepended, so the key reverses enumeration order:
    ''' adapters A then B give "BA". Adding, removing or reordering adapters changes the key, and a
    ''' machine with no adapters yields an empty string.
    ''' </summary>
    Public Function ComputeDeviceKey() As String
        Dim lsDeviceSerial As String = ""
        For Each nic As Net.NetworkInformation.NetworkInterface In Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces
            lsDeviceSerial = nic.GetPhysicalAddress.ToString & lsDeviceSerial
        Next
        Return lsDeviceSerial
    End Function

End Class
