' The patcher's jobs and the rules they rest on, read from what the program runs of ProgramRuns left.
Public Class ProgramTests
    Implements IClassFixture(Of ProgramRuns)

    ''' <summary>
    ''' All four runs have ended in the fixture's constructor before any test starts, so these tests
    ''' only read what the runs left behind.
    ''' </summary>
    Private ReadOnly runs As ProgramRuns

    Public Sub New(runs As ProgramRuns)
        Me.runs = runs
    End Sub

    ''' <summary>
    ''' Reads a package's text from src/Resources; the expected msiexec call lines end with this
    ''' text, trimmed of trailing whitespace.
    ''' </summary>
    Private Shared Function Package(name As String) As String
        Return File.ReadAllText(Path.Combine(ProgramRuns.Repository, "src", "Resources", name))
    End Function

    <Fact>
    Public Sub StartsRunsItsLoadSequenceAndEndsByItself()
        Assert.Equal(0, runs.Main.ExitCode)
    End Sub

    <Fact>
    Public Sub ReportsTheLastPracticeCodeOfEvmeriaIni()
        ' Field 0 of a report is the operation, so 1 is the practice code. Main's Evmeria.ini has
        ' OLD999 and then ABC123, and the later line wins.
        Assert.Equal("ABC123", runs.Main.Report(1))
    End Sub

    <Fact>
    Public Sub TheMessageHoldsTheMachineFacts()
        Dim lines = runs.Main.Message.Split({vbCrLf}, StringSplitOptions.None)
        ' Each unicast address of this machine becomes "IP address | ". One message line must
        ' equal such a text and must not be the loopback one.
        Dim addresses = NetworkInterface.GetAllNetworkInterfaces().SelectMany(Function(adapter) adapter.GetIPProperties().UnicastAddresses).Select(Function(address) "IP " & address.Address.ToString() & " | ")
        Assert.Contains(lines, Function(line) line.StartsWith("OS 32 Bit | "))
        Assert.Contains(lines, Function(line) addresses.Contains(line) AndAlso line <> "IP 127.0.0.1 | ")
        Assert.Contains("PUBLIC IP 127.0.0.1 | ", lines)
        Assert.Contains("Host " & Environment.MachineName & " | ", lines)
    End Sub

    <Fact>
    Public Sub TheMessageHoldsTheSqlServerFallback()
        Assert.Contains("| Cannot Obtain SQLServer Version - NO EDTV2 DB Found| ", runs.Main.Message)
    End Sub

    <Fact>
    Public Sub StopsTheServicesInstallsThePackagesForItsArchitectureAndStartsThemAgain()
        Dim calls = runs.Main.Calls
        ' Six calls: the two stops in either order (hence OrderBy), the two installs in fixed
        ' order, then the two starts.
        Assert.Equal(6, calls.Length)
        Assert.Equal({"sc stop EvmeriaGuardian", "sc stop EvmeriaRegulator"}, calls.Take(2).OrderBy(Function(c) c))
        Assert.Equal("msiexec installed C:\Apolloshared\32bitSQLSysClrTypes.msi: " & Package("32bitSQLSysClrTypes.msi").TrimEnd(), calls(2))
        Assert.Equal("msiexec installed C:\Apolloshared\32bitSharedManagementObjects.msi: " & Package("32bitSharedManagementObjects.msi").TrimEnd(), calls(3))
        Assert.Equal({"sc start EvmeriaGuardian", "sc start EvmeriaRegulator"}, calls.Skip(4).OrderBy(Function(c) c))
        Assert.Contains("SQLSysClrTypes.msi Installed OK |" & vbCrLf & "SharedManagementObjects.msi Installed OK |", runs.Main.Message)
    End Sub

    <Fact>
    Public Sub InstallerVersionNamesTheClinicalSystemOfTheMarkerFile()
        Assert.Equal("PostGres Queries 2.0.4.8-Vision", runs.Main.Report(3))
    End Sub

    <Fact>
    Public Sub ReportsTheInstallResultToTheKeyDeliveryService()
        Assert.Equal({"ReportInstallResult", "ABC123", "0", "PostGres Queries 2.0.4.8-Vision", "true", runs.Main.Message.Replace(vbCrLf, "\n")}, runs.Main.Report)
    End Sub

    <Fact>
    Public Sub WritesTheLogAndDeletesThePackages()
        Dim lines = runs.Main.Log.Split({vbCrLf}, StringSplitOptions.None)
        Assert.Equal("SQLServer 2014 Management Objects: 2.0.4.8", lines(0))
        ' The time line must parse to a time from one second before the fixture began up to now.
        Assert.InRange(Date.Parse(lines(1).Replace("Time: ", "")), runs.Started.AddSeconds(-1), Now)
        Assert.Contains("Host " & Environment.MachineName & " | ", lines)
        Assert.Empty(Directory.GetFiles(runs.Main.Folder, "*.msi"))
    End Sub

    <Fact>
    Public Sub PracticeCodeFallsBackToTheUtilityConfigThenToThePlaceholder()
        Assert.Equal("DEF456", runs.Fallback.Report(1))
        ' ShortCode's code AB1 and NoIni's missing ini both end in the placeholder.
        Assert.Equal("XXXXXX", runs.ShortCode.Report(1))
        Assert.Equal("XXXXXX", runs.NoIni.Report(1))
    End Sub

    <Fact>
    Public Sub TheLaterMarkerCheckWinsAndNoMarkerNamesNoSystem()
        ' Fallback has both vision.ini and LetoPostgreSQL.ini. The later marker check decides,
        ' giving EMIS LETO.
        Assert.Equal("PostGres Queries 2.0.4.8-EMIS LETO", runs.Fallback.Report(3))
        Assert.Equal("PostGres Queries 2.0.4.8", runs.ShortCode.Report(3))
    End Sub

    <Fact>
    Public Sub AnUnpackFailureSkipsTheInstallsButStartsTheServicesAgain()
        ' Fallback makes C:\Apolloshared\64bitSQLSysClrTypes.msi a folder, so the package cannot
        ' be written at that path.
        Assert.Contains("Cant unpack MSI Files to C:\Apolloshared | ", runs.Fallback.Message)
        Assert.Equal("false", runs.Fallback.Report(4))
        ' Cutting at the last space drops the service names. Only stops and starts remain, with no
        ' msiexec call.
        Assert.Equal({"sc stop", "sc stop", "sc start", "sc start"}, runs.Fallback.Calls.Select(Function(c) c.Substring(0, c.LastIndexOf(" "))))
    End Sub

    <Fact>
    Public Sub PublicAddressIsNotAvailableWithoutADottedAnswer()
        ' ShortCode's lookup answers "No address known.", while NoIni's lookup points at port 1 on
        ' localhost.
        Assert.Contains(vbCrLf & "PUBLIC IP N/A | " & vbCrLf, runs.ShortCode.Message)
        Assert.Contains(vbCrLf & "PUBLIC IP N/A | " & vbCrLf, runs.NoIni.Message)
    End Sub
End Class
