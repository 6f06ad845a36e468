Imports System.IO
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One CAP installation for the whole test run, as a program using the library would set it up:
''' the registry settings (Mono keeps its own registry), a data folder copied from the shipped
''' DataPath files, a database made from the shipped schema, and an IError that records errors.
''' CAP reads its settings once per process, so every test shares this one setup.
''' </summary>
Public NotInheritable Class TestEnvironment
    Private Shared ReadOnly Locker As New Object
    Private Shared mReady As Boolean

    Public Shared ReadOnly Property Root As String = Path.Combine(Path.GetTempPath(), "cap-tests-" & Process.GetCurrentProcess().Id)
    Public Shared ReadOnly Property DataPath As String = Path.Combine(Root, "data")
    Public Shared ReadOnly Property Errors As New RecordingError
    Public Shared Property SmtpPort As Integer

    Public Shared ReadOnly Property RepoRoot As String
        Get
            Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
            Do Until Directory.Exists(Path.Combine(dir, "CAP"))
                dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
            Loop
            Return dir
        End Get
    End Property

    Public Shared Sub Ready()
        SyncLock Locker
            If mReady Then Return
            If Directory.Exists(Root) Then Directory.Delete(Root, True)
            Directory.CreateDirectory(DataPath)
            For Each f In Directory.GetFiles(Path.Combine(RepoRoot, "CAP", "src", "DataPath"))
                File.Copy(f, Path.Combine(DataPath, Path.GetFileName(f)))
            Next
            SaveSetting("CAP Settings", "DATABASE", "Provider", "SQLOLEDB")
            SaveSetting("CAP Settings", "DATABASE", "Server", Root)
            SaveSetting("CAP Settings", "DATABASE", "DATAPATH", DataPath)
            SaveSetting("CAP Settings", "DATABASE", "DBName", "CAPDATA8")
            SaveSetting("CAP Settings", "DATABASE", "STATION", "1")
            SaveSetting("CAP Settings", "DATABASE", "UserName", "sa")
            SaveSetting("CAP Settings", "DATABASE", "Password", "")
            ' E-mail goes to an SMTP server on this machine (EmailTests starts one on this port).
            Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            probe.Start()
            SmtpPort = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
            probe.Stop()
            SaveSetting("CAP Settings", "EMAIL", "SMTPServer", "localhost")
            SaveSetting("CAP Settings", "EMAIL", "SMPTPort", SmtpPort.ToString())
            SaveSetting("CAP Settings", "EMAIL", "UserID", "till@example.com")
            SaveSetting("CAP Settings", "EMAIL", "UserPasssword", "secret")
            ' Returns are tracked, so Sale.Save also saves the internal-use sale of items not put back in stock.
            CAP.Configuration.INI.getInstance().WriteData("INVENTORY", "Add tracking for returned Items", "Yes")
            CAP.ErrorHandlerContainer.ErrorHandler = New CAP.ErrorHandler(Errors)
            File.WriteAllBytes(Path.Combine(Root, "CAPDATA8.db"), New Byte() {})
            Execute(File.ReadAllText(Path.Combine(RepoRoot, "CAP", "src", "schema.sql")))
            Execute(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "seed.sql")))
            mReady = True
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs SQL on CAP's own connection. The OleDb types stand both in CAP (the stand-in) and in
    ''' System.Data, so this names neither.
    ''' </summary>
    Public Shared Sub Execute(ByVal sql As String)
        Dim con As Object = CAP.Data.DBMgr.getDBConnection().DBConnection()
        Dim cmd As Object = Activator.CreateInstance(con.GetType().Assembly.GetType("System.Data.OleDb.OleDbCommand"), sql, con)
        cmd.ExecuteNonQuery()
    End Sub
End Class

''' <summary>
''' The IError a program hands to CAP: here it keeps what was shown, for the tests to read.
''' </summary>
Public Class RecordingError
    Implements CAP.PresentationModel.IError
    Public ReadOnly Property Shown As New List(Of String)
    Public Sub Show(psErrorText As String, psResolutionText As String, psErrorLevel As CAP.PresentationModel.ErrorType) Implements CAP.PresentationModel.IError.Show
        Shown.Add(psErrorLevel.ToString() & ": " & psErrorText & " | " & psResolutionText)
    End Sub
End Class
