' The key-delivery client, N3WebService.IMKeyDeliveryService, against the stand-in from stubs/.
Public Class KeyDeliveryStandIn
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Public ReadOnly Url As String
    Private ReadOnly service As Process

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Dim program = Path.Combine(ProgramRuns.Repository, "stubs", "KeyDelivery", "bin", "Debug", "net48", "KeyDelivery.exe")
        service = Process.Start(New ProcessStartInfo("mono", program & " 0 " & Folder) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Url = "http://localhost:" & service.StandardOutput.ReadLine().Split(" "c).Last() & "/IMKeyDelivery/Service.asmx"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        service.Kill()
        Directory.Delete(Folder, True)
    End Sub
End Class

Public Class KeyDeliveryTests
    Implements IClassFixture(Of KeyDeliveryStandIn)

    Private ReadOnly standIn As KeyDeliveryStandIn
    Private ReadOnly client As New N3WebService.IMKeyDeliveryService()

    Public Sub New(standIn As KeyDeliveryStandIn)
        Me.standIn = standIn
        client.Url = standIn.Url
    End Sub

    Private Shared Function Rows(count As Integer) As DataTable
        Dim table As New DataTable("Versions")
        table.Columns.Add("Version")
        For i = 1 To count
            table.Rows.Add("2.0.4." & i)
        Next
        Return table
    End Function

    <Fact>
    Public Sub TheOtherOperationsAnswerForThePractice()
        Dim practice = File.ReadAllLines(Path.Combine(ProgramRuns.Repository, "stubs", "KeyDelivery", "practices.txt")).Select(Function(line) line.Split(ControlChars.Tab)).Single(Function(fields) fields(0) = "DEF456")
        Assert.Equal({practice(1), practice(2), practice(3), practice(4), practice(5)},
                     {client.ReturnGPGPrivateKey("DEF456"), client.ReturnPassphrase("DEF456"), client.ReturnSFTPIP("DEF456"), client.ReturnGUID("DEF456"), client.ReturnSFTPPrivateKey("DEF456")})
        ' The event-based async call is turned into a task through this source and waited on for
        ' up to 30 seconds.
        Dim completed As New Threading.Tasks.TaskCompletionSource(Of String)
        AddHandler client.ReturnGUIDCompleted, Sub(sender, e) completed.SetResult(e.Result)
        client.ReturnGUIDAsync("DEF456")
        Assert.True(completed.Task.Wait(30000))
        Assert.Equal(practice(4), completed.Task.Result)
        Assert.Equal("OK", client.ReportPatchResult("DEF456", "2.0.4.8", True))
        ' The boolean arrives as the XML text "true". The file must hold exactly one line, so no
        ' other test in this class may send a report.
        Assert.Equal("ReportPatchResult" & ControlChars.Tab & "DEF456" & ControlChars.Tab & "2.0.4.8" & ControlChars.Tab & "true" & vbLf, File.ReadAllText(Path.Combine(standIn.Folder, "reports.txt")))
        ' clearTable is True, so the count is 2 whatever rows earlier tests left.
        Assert.Equal("2", client.IMReturnDataTable(Rows(2), True))
    End Sub

    <Fact>
    Public Sub AnUnknownPracticeCodeIsASoapFault()
        Assert.Throws(Of SoapException)(Function() client.ReturnPassphrase("ZZZ999"))
    End Sub

    <Fact>
    Public Sub ClearTableDropsTheRowsHeldBefore()
        ' Traced: clearing keeps 2, merging 3 more without clearing makes 5, and clearing again
        ' leaves only the 1 new row.
        Assert.Equal("2", client.IMReturnDataTable(Rows(2), True))
        Assert.Equal("5", client.IMReturnDataTable(Rows(3), False))
        Assert.Equal("1", client.IMReturnDataTable(Rows(1), True))
    End Sub
End Class
