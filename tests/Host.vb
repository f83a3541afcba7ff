Imports System.Net
Imports System.Net.Sockets

' What the tests share: a registry folder, the stand-in update server on a folder the tests
' publish to, the SecureChat stand-in builds that tests/run makes, and the message loop.
Module Host
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "securechat-tests-" & Process.GetCurrentProcess().Id)
    Public ReadOnly Published As String = Path.Combine(Root, "published")
    Public ReadOnly Builds As String = Path.GetDirectoryName(Path.GetDirectoryName(GetType(Host).Assembly.Location))

    Sub New()
        Directory.CreateDirectory(Path.Combine(Published, "downlinks"))
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Root, "registry"))
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim server As Process = Process.Start("mono", String.Format("""{0}"" ""{1}"" {2}", Path.Combine(Builds, "tests", "UpdateServer.exe"), Published, port))
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() server.Kill()
        PumpUntil(Function() Connects(port), 10)
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & port)
    End Sub

    Private Function Connects(ByVal port As Integer) As Boolean
        Try
            Using client As New TcpClient("127.0.0.1", port)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    ' A new current folder, holding SecureChat.exe when a file is given for it.
    Function NewCurrentFolder(Optional ByVal chatProgram As String = Nothing) As String
        Dim folder As String = Path.Combine(Root, Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        If chatProgram IsNot Nothing Then File.Copy(chatProgram, Path.Combine(folder, "SecureChat.exe"))
        Environment.CurrentDirectory = folder
        Return folder
    End Function

    Function SecureChatBuild(ByVal version As String) As String
        Return Path.Combine(Builds, "SecureChat-" & version, "SecureChat.exe")
    End Function

    ' A native process named SecureChat, which Mono finds by that name (a managed one it does not).
    Function StartNativeSecureChat() As Process
        Dim program As String = Path.Combine(Directory.CreateDirectory(Path.Combine(Root, "native")).FullName, "SecureChat")
        File.Copy("/bin/sleep", program, True)
        Return Process.Start(program, "60")
    End Function

    Function PumpUntil(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 30) As Boolean
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do Until done() OrElse watch.Elapsed.TotalSeconds > seconds
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return done()
    End Function

    ' Answers every message box that opens while the loop runs, keeping its text in asked.
    Function AnswerMessageBoxes(ByVal answer As Func(Of DialogResult), ByVal asked As List(Of String)) As Timer
        Dim answering As New Timer With {.Interval = 100}
        AddHandler answering.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           Dim text As Reflection.FieldInfo = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                           If text IsNot Nothing AndAlso box.Visible Then
                                               asked.Add(CStr(text.GetValue(box)))
                                               box.DialogResult = answer()
                                           End If
                                       Next
                                   End Sub
        answering.Start()
        Return answering
    End Function
End Module
