' Runs the built program once for each set of inputs, side by side, each through stubs/start in a working
' folder of its own that stands for drive C:, and keeps what each run left there for the tests to read.
Public Class ProgramRuns
    Implements IDisposable

    Public Shared ReadOnly Repository As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
    Public ReadOnly Started As Date = Now
    Public ReadOnly Main, Fallback, ShortCode, NoIni As ProgramRun
    ' Answers the public-address lookup with text that holds no dotted address.
    Private ReadOnly lookup As New TcpListener(IPAddress.Loopback, 0)

    Public Sub New()
        lookup.Start()
        lookup.BeginAcceptTcpClient(AddressOf AnswerLookup, Nothing)
        Main = New ProgramRun(Nothing, "C:\EvmeriaShared\EvmeriaSoft\Evmeria.ini", "Practice Code=OLD999" & vbCrLf & "Practice Code=ABC123" & vbCrLf,
                              "C:\Program Files\Apollosoft\SQLSuite\vision.ini", "")
        Fallback = New ProgramRun(Nothing, "C:\apolloshared\EvmeriaSoft\ApUtilityConfig.INI", "Practice_Code=DEF456" & vbCrLf,
                                  "C:\Program Files\Apollosoft\SQLSuite\vision.ini", "",
                                  "C:\Program Files (x86)\Apollosoft\SQLSuite\LetoPostgreSQL.ini", "",
                                  "C:\Apolloshared\64bitSQLSysClrTypes.msi", Nothing)
        ShortCode = New ProgramRun("http://localhost:" & CType(lookup.LocalEndpoint, IPEndPoint).Port, "C:\EvmeriaShared\EvmeriaSoft\Evmeria.ini", "Practice Code=AB1" & vbCrLf)
        NoIni = New ProgramRun("http://localhost:1")
        For Each run In {Main, Fallback, ShortCode, NoIni}
            run.WaitForExit()
        Next
    End Sub

    Private Sub AnswerLookup(result As IAsyncResult)
        Try
            Using client = lookup.EndAcceptTcpClient(result), stream = client.GetStream()
                lookup.BeginAcceptTcpClient(AddressOf AnswerLookup, Nothing)
                stream.Read(New Byte(4095) {}, 0, 4096)
                Dim answer = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Length: 17" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & "No address known.")
                stream.Write(answer, 0, answer.Length)
            End Using
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        lookup.Stop()
        For Each run In {Main, Fallback, ShortCode, NoIni}
            Directory.Delete(run.Folder, True)
        Next
    End Sub
End Class

Public Class ProgramRun
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ' Nothing when the program did not end by itself in time.
    Public ExitCode As Integer?
    Private ReadOnly process As Process

    ' files: pairs of a file name and its text; a text of Nothing makes a folder of that name.
    Public Sub New(lookupProxy As String, ParamArray files As String())
        Directory.CreateDirectory(Folder)
        For i = 0 To files.Length - 1 Step 2
            If files(i + 1) Is Nothing Then Directory.CreateDirectory(Path.Combine(Folder, files(i))) Else File.WriteAllText(Path.Combine(Folder, files(i)), files(i + 1))
        Next
        Dim start As New ProcessStartInfo("bash", Path.Combine(ProgramRuns.Repository, "stubs", "start") & " " & Folder) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        If lookupProxy IsNot Nothing Then start.EnvironmentVariables("PUBLIC_IP_PROXY") = lookupProxy
        process = Process.Start(start)
        process.StandardOutput.ReadToEndAsync()
    End Sub

    Public Sub WaitForExit()
        If process.WaitForExit(180000) Then ExitCode = process.ExitCode Else process.Kill()
    End Sub

    Public Function Text(name As String) As String
        Dim file = Path.Combine(Folder, name)
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file), "")
    End Function

    Public ReadOnly Property Log As String
        Get
            Return Text("C:\Apolloshared\SQLServer2014Update.Log")
        End Get
    End Property

    ' The message: what the log holds after its header and time lines.
    Public ReadOnly Property Message As String
        Get
            Return String.Join(vbCrLf, Log.Split({vbCrLf}, StringSplitOptions.None).Skip(2))
        End Get
    End Property

    ' The values of the one report that the key-delivery stand-in received, or Nothing.
    Public ReadOnly Property Report As String()
        Get
            Dim lines = Text("reports.txt").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Return If(lines.Length = 1, lines(0).Split(ControlChars.Tab), Nothing)
        End Get
    End Property

    Public ReadOnly Property Calls As String()
        Get
            Return Text("calls.log").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Get
    End Property
End Class
