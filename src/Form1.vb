' Runs once when the form loads, as an unattended updater. It gathers the practice code, network
' addresses, host name, OS bitness and SQL Server version. It then stops two services, unpacks
' four embedded MSI packages to C:\Apolloshared, installs the set that matches the detected
' bitness, and restarts the services. Every step appends a pipe-separated fragment to
' installmessage, and any unpack or install failure clears successornot. Form1_Load fixes the call
' order: the folder and practice code come first, the result is reported to a web service, and the
' log is written just before the process ends. Most steps swallow their own exceptions, so one
' failure does not stop the rest.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Text.RegularExpressions
Imports Microsoft.Win32

Public Class Form1
    Dim tblSourceConfigtable As DataTable
    Dim SourceConfigtable As SqlDataAdapter
    Dim dsSupplies As New DataSet
    Dim oCon As SqlConnection
    Dim postdatabasefound = ""
    '-----Global Var. 1
    Dim postgrespassword = "<postgres-password>"
    Dim postgresconnectinstring = ""
    Dim patientcounttable = "SRPatient"
    Dim clinsysid = 0
    Dim clinsysname = ""
    ''' <summary>
    ''' Report text built up by every step in call order; endapplication writes it to the log and
    ''' servicecall sends it.
    ''' </summary>
    Dim installmessage = ""
    ''' <summary>
    ''' Replaced unconditionally at the end of grabclinsys, so this default is never reported once
    ''' Load has run.
    ''' </summary>
    Dim installver = "DF No Software Found"
    Dim systemonepathfound = "C:\SystemOneExtracts\"
    Dim osversionfound = "32 Bit"
    Dim postinstallpathfound = ""
    Dim progfilepathfound As String = ""
    Dim a3serviceorstandalone = "A3 Running as Application"
    Dim vernow = ""
    Dim sqsrunnerrunning = False
    Dim postgresservicename = "postgres"
    Dim a3runningas = "A3 is Standalone |  "
    ''' <summary>
    ''' Starts True and is only ever set to False, by the unpack or install steps in runmsi;
    ''' servicecall reports its final value.
    ''' </summary>
    Dim successornot = True
    Dim ifpilotdontgetreportversionsviapostres = False
    ''' <summary>
    ''' The default is overwritten by osversioncheck, which runs before runmsi reads this value to
    ''' choose which packages to install.
    ''' </summary>
    Dim osversion = "64 Bit"
    Dim sqlserversion = "Cannot Obtain SQLServer Version"

    ''' <summary>
    ''' Order matters: readlogandinifiles creates C:\Apolloshared before runmsi writes there,
    ''' servicecall needs the finished installmessage, and endapplication must stay last because it
    ''' ends the process.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call getprogfilepath()
        Call readlogandinifiles()
        Call getipandhostname()
        Call osversioncheck()
        Call getversionofsqlserverinstalled()
        Call runmsi()
        ' Set here because grabclinsys builds installver from it.
        vernow = "PostGres Queries 2.0.4.8"
        Call grabclinsys()
        Call servicecall()
        Call endapplication()
    End Sub
    Public Sub osversioncheck()
        Dim osversionpath As String
        ' Bitness is inferred from the Program Files path; for example "C:\Program Files (x86)\"
        ' contains "86" and gives "64 Bit", while "C:\Program Files\" gives "32 Bit".
        osversionpath = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\"
        If osversionpath.Contains("86") Then
            osversion = "64 Bit"
        Else
            osversion = "32 Bit"
        End If
        Try
            installmessage = installmessage & vbCrLf & "OS " & osversion & " | "
        Catch ex As Exception

        End Try
    End Sub
    Public Sub getversionofsqlserverinstalled()

        ' Uses Windows authentication against the local APOLLOMED instance, with a 5 second
        ' timeout so that a missing instance fails quickly and leaves the default text.
        Dim masterconstring As String = "Data Source=.\APOLLOMED;Initial Catalog=master;Trusted_Connection=yes;Connection Timeout=5"
        Dim mastercon As New SqlConnection(masterconstring)
        Try
            Dim VersionQuery As String = "SELECT @@version"
            Dim VersionAdapter As New SqlDataAdapter(VersionQuery, mastercon)
            Dim versionDS As New DataSet
            VersionAdapter.Fill(versionDS, "version")
            ' Keeps the text before the first dash minus one character. For example, "Microsoft
            ' SQL Server 2014 - 12.0..." becomes "Microsoft SQL Server 2014". If the text has no
            ' dash, IndexOf returns -1, Substring throws, and the default message stays.
            sqlserversion = versionDS.Tables("version").Rows(0).Item(0).ToString.Substring(0, versionDS.Tables("version").Rows(0).Item(0).ToString.IndexOf("-") - 1)
            VersionAdapter.Dispose()
            mastercon.Close()
        Catch ex As Exception
            mastercon.Close()
        Finally
            mastercon.Close()
        End Try


        '''''''''''EDTV2 CONNECTION STRING!!!!!!

        Dim sourceconstringedtv2 As String = sqlserverstringpassword.Text
        ' The connection string comes from the form's text box. The query succeeds only if
        ' EDTV2.dbo.SourceConfiguration can be read, which is all the check needs, so the returned
        ' rows are ignored.
        Dim SourceConfigconedtv2 As New SqlConnection(sourceconstringedtv2)
        Try
            Dim EDTV2Query As String = "SELECT @@version FROM EDTV2.dbo.SourceConfiguration"
            Dim EDTV2Adapter As New SqlDataAdapter(EDTV2Query, SourceConfigconedtv2)
            Dim EDTV2DS As New DataSet
            EDTV2Adapter.Fill(EDTV2DS, "SourceConfiguration")
            EDTV2Adapter.Dispose()
            SourceConfigconedtv2.Close()
            sqlserversion = sqlserversion & " - EDTV2 DB Found OK"
        Catch ex As Exception
            sqlserversion = sqlserversion & " - NO EDTV2 DB Found"
            SourceConfigconedtv2.Close()
        Finally
            SourceConfigconedtv2.Close()
        End Try

        If sqlserversion <> "" Then
            installmessage = installmessage & sqlserversion & "| " & vbCrLf
        End If
    End Sub
    Public Sub runmsi()
        'STOP SERVICE!
        Try
            ' Stops both services before the packages are installed; the 10 second pause gives
            ' them time to stop, since Shell returns without waiting for sc.
            Shell("sc stop EvmeriaGuardian", AppWinStyle.Hide)
            Shell("sc stop EvmeriaRegulator", AppWinStyle.Hide)
            System.Threading.Thread.Sleep(10000)
        Catch ex As Exception

        End Try
        Dim defaultsuccess = True
        Try
            ' If any of the four writes fails, none of the installs run, but the services below
            ' are still restarted.
            File.WriteAllBytes("C:\Apolloshared\64bitSQLSysClrTypes.msi", My.Resources._64bitSQLSysClrTypes)
            File.WriteAllBytes("C:\Apolloshared\64bitSharedManagementObjects.msi", My.Resources._64bitSharedManagementObjects)
            File.WriteAllBytes("C:\Apolloshared\32bitSQLSysClrTypes.msi", My.Resources._32bitSQLSysClrTypes)
            File.WriteAllBytes("C:\Apolloshared\32bitSharedManagementObjects.msi", My.Resources._32bitSharedManagementObjects)
        Catch ex As Exception
            installmessage = installmessage & "Cant unpack MSI Files to C:\Apolloshared | " & vbCrLf
            defaultsuccess = False
            successornot = False
        End Try


        If defaultsuccess = True Then
            ' A 64 Bit result installs the 64-bit and then the 32-bit pair. Any other value
            ' installs only the 32-bit pair.
            If osversion.ToString.Contains("64") Then
                'LETS GO 64BIT!
                '------------------------------------------------------------------------------------------------------------------64Bit SQLSysClrTypes
                Try
                    Dim process As New Process
                    Dim startInfo As New ProcessStartInfo
                    startInfo.FileName = "msiexec.exe"
                    ' /qb shows basic progress only and /norestart suppresses any reboot.
                    ' WaitForExit(180000) waits at most 3 minutes. If msiexec still runs then,
                    ' ExitCode throws; an exit code other than 0 or 3010 (installed, restart left to
                    ' later) is thrown too. Either failure is logged and clears successornot.
                    startInfo.Arguments = " /qb /i C:\Apolloshared\64bitSQLSysClrTypes.msi ALLUSERS=1 /norestart"
                    process.StartInfo = startInfo
                    process.Start()
                    process.WaitForExit(180000)
                    If process.ExitCode <> 0 AndAlso process.ExitCode <> 3010 Then Throw New Exception("Exit Code " & process.ExitCode)
                    installmessage = installmessage & "SQLSysClrTypes.msi Installed OK | " & vbCrLf
                Catch ex As Exception
                    installmessage = installmessage & "SQLSysClrTypes.msi " & ex.Message & " | " & vbCrLf
                    successornot = False
                End Try
                '64Bit SQLSharedManagementObjects
                Try
                    Dim process As New Process
                    Dim startInfo As New ProcessStartInfo
                    startInfo.FileName = "msiexec.exe"
                    startInfo.Arguments = " /qb /i C:\Apolloshared\64bitSharedManagementObjects.msi ALLUSERS=1 /norestart"
                    process.StartInfo = startInfo
                    process.Start()
                    process.WaitForExit(180000)
                    If process.ExitCode <> 0 AndAlso process.ExitCode <> 3010 Then Throw New Exception("Exit Code " & process.ExitCode)
                    installmessage = installmessage & "SharedManagementObjects.msi Installed OK | " & vbCrLf
                Catch ex As Exception
                    installmessage = installmessage & "SharedManagementObjects.msi " & ex.Message & " | " & vbCrLf
                    successornot = False
                End Try
                '32Bit SQLSysClrTypes
                Try
                    ' The 32-bit results on a 64-bit OS are not logged, but a failure still clears
                    ' successornot.
                    Dim process As New Process
                    Dim startInfo As New ProcessStartInfo
                    startInfo.FileName = "msiexec.exe"
                    startInfo.Arguments = " /qb /i C:\Apolloshared\32bitSQLSysClrTypes.msi ALLUSERS=1 /norestart"
                    process.StartInfo = startInfo
                    process.Start()
                    process.WaitForExit(180000)
                    If process.ExitCode <> 0 AndAlso process.ExitCode <> 3010 Then Throw New Exception("Exit Code " & process.ExitCode)
                Catch ex As Exception
                    successornot = False
                End Try
                '32Bit SharedManagementObjects
                Try
                    Dim process As New Process
                    Dim startInfo As New ProcessStartInfo
                    startInfo.FileName = "msiexec.exe"
                    startInfo.Arguments = " /qb /i C:\Apolloshared\32bitSharedManagementObjects.msi ALLUSERS=1 /norestart"
                    process.StartInfo = startInfo
                    process.Start()
                    process.WaitForExit(180000)
                    If process.ExitCode <> 0 AndAlso process.ExitCode <> 3010 Then Throw New Exception("Exit Code " & process.ExitCode)
                Catch ex As Exception
                    successornot = False
                End Try

            Else
                'MSI 32BIT - SQLSysClrTypes
                Try
                    Dim process As New Process
                    Dim startInfo As New ProcessStartInfo
                    startInfo.FileName = "msiexec.exe"
                    startInfo.Arguments = " /qb /i C:\Apolloshared\32bitSQLSysClrTypes.msi ALLUSERS=1 /norestart"
                    process.StartInfo = startInfo
                    process.Start()
                    process.WaitForExit(180000)
                    If process.ExitCode <> 0 AndAlso process.ExitCode <> 3010 Then Throw New Exception("Exit Code " & process.ExitCode)
                    installmessage = installmessage & "SQLSysClrTypes.msi Installed OK |" & vbCrLf
                Catch ex As Exception
                    installmessage = installmessage & "SQLSysClrTypes.msi " & ex.Message & " | " & vbCrLf
                    successornot = False
                End Try
                'MSI 32BIT - SharedManagementObjects
                Try
                    Dim process As New Process
                    Dim startInfo As New ProcessStartInfo
                    startInfo.FileName = "msiexec.exe"
                    startInfo.Arguments = " /qb /i C:\Apolloshared\32bitSharedManagementObjects.msi ALLUSERS=1 /norestart"
                    process.StartInfo = startInfo
                    process.Start()
                    process.WaitForExit(180000)
                    If process.ExitCode <> 0 AndAlso process.ExitCode <> 3010 Then Throw New Exception("Exit Code " & process.ExitCode)
                    installmessage = installmessage & "SharedManagementObjects.msi Installed OK |" & vbCrLf
                Catch ex As Exception
                    installmessage = installmessage & "SharedManagementObjects.msi " & ex.Message & " | " & vbCrLf
                    successornot = False
                End Try
            End If

        End If

        'START SERVICE!
        Try
            ' Runs whether or not any package was installed, so the services are always restarted
            ' after the stop above.
            System.Threading.Thread.Sleep(10000)
            Shell("sc start EvmeriaRegulator", AppWinStyle.Hide)
            Shell("sc start EvmeriaGuardian", AppWinStyle.Hide)
        Catch ex As Exception

        End Try
    End Sub

    Public Sub grabclinsys()

        ''''''''''''GRAB SOME CLINSYS INFO!!!!!!!!!!
        Try
            ' Each check can overwrite the one before it, so the last match wins. For example, if
            ' both vision.ini and LetoPostgreSQL.ini exist, the result is "-EMIS LETO". If no file
            ' exists, the name stays empty.
            If System.IO.File.Exists("C:\Program Files (x86)\Apollosoft\SQLSuite\Microtest.ini") Then
                clinsysname = "-Microtest"
            End If
            If System.IO.File.Exists("C:\Program Files\Apollosoft\SQLSuite\Microtest.ini") Then
                clinsysname = "-Microtest"
            End If
            If System.IO.File.Exists("C:\Program Files (x86)\Apollosoft\SQLSuite\Healthysoft.ini") Then
                clinsysname = "-Healthysoft"
            End If
            If System.IO.File.Exists("C:\Program Files\Apollosoft\SQLSuite\Healthysoft.ini") Then
                clinsysname = "-Healthysoft"
            End If
            If System.IO.File.Exists("C:\Program Files (x86)\Apollosoft\SQLSuite\vision.ini") Then
                clinsysname = "-Vision"
            End If
            If System.IO.File.Exists("C:\Program Files\Apollosoft\SQLSuite\vision.ini") Then
                clinsysname = "-Vision"
            End If
            If System.IO.File.Exists("C:\Program Files (x86)\Apollosoft\SQLSuite\emispcs.ini") Then
                clinsysname = "-PCS"
            End If
            If System.IO.File.Exists("C:\Program Files\Apollosoft\SQLSuite\emispcs.ini") Then
                clinsysname = "-PCS"
            End If

            If System.IO.File.Exists("C:\Program Files (x86)\Apollosoft\EDT\Evmeria.Orpheus.IM1.EMIS.BulkDataLoader.dll") Then
                clinsysname = "-EMIS IM1"
            End If
            If System.IO.File.Exists("C:\Program Files (x86)\Apollosoft\EDT\Evmeria.Orpheus.IM1.TPP.BulkDataLoader.dll") Then
                clinsysname = "-TPP IM1"
            End If
            'IF EMISLETO
            If System.IO.File.Exists("C:\Program Files (x86)\Apollosoft\SQLSuite\LetoPostgreSQL.ini") Then
                clinsysname = "-EMIS LETO"
            End If
            If System.IO.File.Exists("C:\Program Files\Apollosoft\SQLSuite\LetoPostgreSQL.ini") Then
                clinsysname = "-EMIS LETO"
            End If
        Catch ex As Exception

        End Try
        installver = vernow & clinsysname
    End Sub
    ''' <summary>
    ''' Writes the log, removes the unpacked MSIs, and then terminates the whole application with
    ''' End, so no code placed after a call to this method would run.
    ''' </summary>
    Public Sub endapplication()
        'Write Log
        Try
            Dim oWrite As StreamWriter
            ' Opening the writer with a path overwrites any previous log, so the file only ever
            ' holds the latest run.
            oWrite = New StreamWriter("C:\Apolloshared\SQLServer2014Update.Log")
            oWrite.Write("SQLServer 2014 Management Objects: 2.0.4.8" & vbCrLf & "Time: " & Now.ToString() & vbCrLf & installmessage.ToString())
            oWrite.Close()
        Catch ex As Exception

        End Try

        'Delete MSI's
        Try
            ' File.Delete does not throw for a missing file. Any other failure skips the remaining
            ' deletes because all four share one Try.
            System.IO.File.Delete("C:\Apolloshared\64bitSQLSysClrTypes.msi")
            System.IO.File.Delete("C:\Apolloshared\64bitSharedManagementObjects.msi")
            System.IO.File.Delete("C:\Apolloshared\32bitSQLSysClrTypes.msi")
            System.IO.File.Delete("C:\Apolloshared\32bitSharedManagementObjects.msi")
        Catch ex As Exception

        End Try
        'End Kill!
        End
    End Sub

    Public Sub servicecall()
        Try
            ' Sends the practice code, install label, success flag and message to the web service.
            ' A failed call is ignored, and only the local log then records the outcome.
            Dim techsupportwebservice = New N3WebService.IMKeyDeliveryService()
            techsupportwebservice.ReportInstallResult(natcode.Text, clinsysid, installver, successornot, installmessage)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub readlogandinifiles()
        Try
            ' The folder is needed by runmsi for the MSI files and by endapplication for the log.
            System.IO.Directory.CreateDirectory("C:\Apolloshared")
        Catch ex As Exception

        End Try
        ''''''''''''''''''''''''''''''''''''''''''''''''''''Grab NAT
        Try
            natcode.Text = "XXXXXX"

            ' The INI text is loaded into the readinfiles box and scanned line by line; the last
            ' matching line wins. For example, "Practice Code=ABC123" yields "ABC123". The match
            ' ignores case but the Replace does not, so a line with other casing keeps its prefix.
            If System.IO.File.Exists("C:\EvmeriaShared\EvmeriaSoft\Evmeria.ini") Then
                readinfiles.Text = ""
                Dim str As New StreamReader("C:\EvmeriaShared\EvmeriaSoft\Evmeria.ini")
                readinfiles.Text = str.ReadToEnd
                str.Close()
                For Each line As String In readinfiles.Lines
                    If line.ToLower.Contains("practice code") Then
                        natcode.Text = line.Replace("Practice Code=", "").Trim
                    End If
                Next
            Else
                ' The fallback INI is read only when Evmeria.ini is absent.
                If System.IO.File.Exists("C:\apolloshared\EvmeriaSoft\ApUtilityConfig.INI") Then
                    readinfiles.Text = ""
                    Dim str As New StreamReader("C:\apolloshared\EvmeriaSoft\ApUtilityConfig.INI")
                    readinfiles.Text = str.ReadToEnd
                    str.Close()
                    For Each line As String In readinfiles.Lines
                        ' This match is case-sensitive and needs the exact "Practice_Code=" key.
                        If line.Contains("Practice_Code=") Then
                            natcode.Text = line.Replace("Practice_Code=", "").Trim
                        End If
                    Next
                End If


            End If

            ' Any value shorter than six characters, including an empty one, falls back to the
            ' "XXXXXX" placeholder.
            If natcode.Text.Length < 6 Then
                natcode.Text = "XXXXXX"
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public Sub getprogfilepath()
        'DIFFERENTIATE 64BIT OS's!
        Try
            ' The same "86" test as osversioncheck selects which PostgreSQL 9.4 registry key to
            ' read for the install base directory.
            progfilepathfound = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\"
            If progfilepathfound.Contains("86") Then
                osversionfound = "64 Bit"
                postinstallpathfound = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\PostgreSQL\Installations\postgresql-x64-9.4", "Base Directory", Nothing)
                ' A missing key or value returns Nothing, which VB treats as equal to "", so the
                ' default path is used.
                If postinstallpathfound = "" Then
                    postinstallpathfound = "C:\Program Files\PostgreSQL\9.4"
                End If
            Else
                osversionfound = "32 Bit"
                postinstallpathfound = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\PostgreSQL\Installations\postgresql-9.4", "Base Directory", Nothing)
                If postinstallpathfound = "" Then
                    postinstallpathfound = "C:\Program Files\PostgreSQL\9.4"
                End If
            End If

        Catch ex As Exception

        End Try

        Try
            ' Makes sure an Apollosoft folder exists under the detected Program Files path.
            If Not System.IO.Directory.Exists(progfilepathfound & "Apollosoft\") Then
                System.IO.Directory.CreateDirectory(progfilepathfound & "Apollosoft\")
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub getipandhostname()
        ipfound.Text = ""
        Try
            ' Adapter names, descriptions and addresses are appended to readinfiles, which still
            ' holds the INI text from readlogandinifiles; the scan below covers both.
            For Each adapter As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                If adapter.NetworkInterfaceType = NetworkInterfaceType.Loopback Then
                    Continue For
                End If
                readinfiles.AppendText(adapter.Name & Environment.NewLine)
                readinfiles.AppendText(adapter.Description & Environment.NewLine)

                For Each uniCastIpAddressInfo As UnicastIPAddressInformation In adapter.GetIPProperties().UnicastAddresses
                    Try
                        readinfiles.AppendText("IP Address : " & uniCastIpAddressInfo.Address.ToString() & Environment.NewLine)
                    Catch ex As Exception

                    End Try


                Next
            Next

            For Each line1 As String In readinfiles.Lines
                If line1.ToLower.Contains("ip address") Then
                    ' IPv6 addresses with a scope ID contain "%", so those lines are skipped.
                    If Not line1.Contains("%") Then
                        Dim address = line1.Replace("IP Address : ", "")
                        If address.StartsWith("192.") Then
                            ipfound.Text = address
                        End If
                        If address.StartsWith("172.") Then
                            ipfound.Text = address
                        End If
                        If address.StartsWith("10.") Then
                            ipfound.Text = address
                            Exit For
                        End If
                    End If
                End If

            Next

            installmessage = installmessage & vbCrLf & "IP " & ipfound.Text & " | "
        Catch ex As Exception

        End Try

        ''''''''''''publicip
        Dim extIP As String = ""
        Try
            Dim client As WebClient = New WebClient()
            Dim answer As String = client.DownloadString("http://publicip.example")
            ' Takes the first dotted-quad match in the response. If there is no match, indexing
            ' the empty collection throws, which is caught and leaves extIP empty.
            extIP = New Regex("\d{1,3}\.\d{1,3}\.\d{1,3}\.\d{1,3}").Matches(answer)(0).ToString()
        Catch ex As Exception

        End Try
        Try
            ' An empty extIP, from a failed download or no match, is reported as N/A.
            If extIP.Contains(".") Then
                installmessage = installmessage & vbCrLf & "PUBLIC IP " & extIP & " | "
            Else
                installmessage = installmessage & vbCrLf & "PUBLIC IP N/A | "
            End If
        Catch ex As Exception

        End Try


        ''''''''''''Hostname
        Try
            ' Uses the NetBIOS machine name as the last fragment of the message.
            installmessage = installmessage & vbCrLf & "Host " & System.Environment.MachineName & " | "
        Catch ex As Exception
        End Try

    End Sub
End Class
