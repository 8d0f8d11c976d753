Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Each test starts in a new working folder, builds the window behind the licence check and drives
''' its heartbeat through Tick. Between ticks it changes the database or the files the window looks
''' for, then ticks again to see the labels, event list and log follow.
''' </summary>
Public Class HeartbeatTests

    <Fact>
    Public Sub DatabaseStatus()
        ' No database exists yet, so opening the file named by Data Source fails, and the test
        ' expects that to show as a red error.
        UseNewWorkingFolder()
        Using window As Main = NewWindow()
            Tick(window)
            Assert.Equal("error", LabelText(window, "lblDBconnection"))
            Assert.Equal(Color.Red, window.Controls("lblDBconnection").ForeColor)
            ' The tick stops before the checks that need the database.
            Assert.Equal("unknown", LabelText(window, "lblOPCstatus"))

            ' CreateDatabase writes an empty file and runs the shipped schema, so the second tick
            ' can open it; with no override rows the OPC status moves from unknown to Unavailable.
            CreateDatabase()
            Tick(window)
            Assert.Equal("OK", LabelText(window, "lblDBconnection"))
            Assert.Equal("Unavailable", LabelText(window, "lblOPCstatus"))
        End Using
    End Sub

    <Fact>
    Public Sub EventLog_ListsTodaysResultsNewestOnTop()
        UseNewWorkingFolder()
        Dim today As Date = Now.Date
        ' Row 11 ran, 12 is a curtailment that ran, 13 has a try count of 6, 14 has not run after
        ' 5 tries, and 15 ran yesterday; only 11, 12 and 13 are expected as lines.
        CreateDatabase(ZONE_ROW,
                       OverrideRow(11, SCHEDULED, 1, "1", today.AddMinutes(1), today.AddMinutes(1)),
                       OverrideRow(12, CURTAIL, 1, "1", today.AddMinutes(2), today.AddMinutes(2)),
                       OverrideRow(13, SCHEDULED, 0, "6", today.AddMinutes(3), today.AddMinutes(3)),
                       OverrideRow(14, SCHEDULED, 0, "5", today.AddMinutes(4), today.AddMinutes(4)),
                       OverrideRow(15, SCHEDULED, 1, "1", today.AddDays(-1), today.AddDays(-1)))
        Using window As Main = NewWindow()
            Tick(window)

            ' Lines run newest first by execute time. The failure line's dump carries the row's
            ' tag, address and instance, then 1, then its object code, its attribute and its fPK
            ' 13. fTimeDuration 1 and fDurationMinutes 30 give 1 hour, 30 minutes.
            Dim expected As String() = {
                "[" & Format(today.AddMinutes(3), "hh:mm tt, MM/dd/yy") & "] ZONE ACTIVATION FAILURE - Zone #7 (Gym)  DUMP = ZD_TAG || 1200 || 3 || 1 || 5 || 85 || 13",
                "[" & Format(today.AddMinutes(2), "hh:mm tt, MM/dd/yy") & "] CURTAILED Zone #7 in 1 hour, 30 minutes (Gym).",
                "[" & Format(today.AddMinutes(1), "hh:mm tt, MM/dd/yy") & "] ACTIVATED Zone #7 - 1 hour, 30 minutes (Gym). User requested 1 hour, 30 minutes starting at " &
                    CStr(TimeOnly(today.AddMinutes(1))) & " on " & CStr(today)}
            Dim events As List(Of String) = EventLog(window)
            Assert.Equal(expected, events.Take(3))
            ' Below them only the scheduling service's restart: the rows still retrying or of
            ' another day are left out.
            Assert.Equal(4, events.Count)
            ' The same three lines also land in today's log file, whose name carries the date as
            ' _MM_dd_yyyy.
            Dim logText As String = File.ReadAllText(LogFile)
            Assert.All(expected, Sub(line) Assert.Contains(line, logText))
            Assert.DoesNotContain(events, Function(line) line.EndsWith(": Starting main routine"))

            ' An empty debug file in the working folder is enough for the next tick to add the
            ' main-routine line.
            File.WriteAllText("C:\ZoneDial\Debug_Status_Window.txt", "")
            Tick(window)
            Assert.Contains(EventLog(window), Function(line) line.EndsWith(": Starting main routine"))
        End Using
    End Sub

    <Fact>
    Public Sub OpcStatus_FollowsTheTicksResults()
        UseNewWorkingFolder()
        Dim today As Date = Now.Date
        ' One row ran today and one failed, so the first tick should show Comm OK; once the row
        ' that ran is deleted only the failure is left, and the label should read Failing.
        CreateDatabase(ZONE_ROW,
                       OverrideRow(11, SCHEDULED, 1, "1", today.AddMinutes(1), today.AddMinutes(1)),
                       OverrideRow(12, SCHEDULED, 0, "6", today.AddMinutes(2), today.AddMinutes(2)))
        Using window As Main = NewWindow()
            Tick(window)
            Assert.Equal("Comm OK", LabelText(window, "lblOPCstatus"))

            RunSql("DELETE FROM tbl_Executed_Overrides WHERE fExecuted = 1")
            Tick(window)
            Assert.Equal("Failing", LabelText(window, "lblOPCstatus"))
        End Using
    End Sub

    <Fact>
    Public Sub LoginAndUpdateLabels()
        UseNewWorkingFolder()
        Dim yesterday As Date = Now.Date.AddDays(-1)
        CreateDatabase("INSERT INTO tbl_Status VALUES (" & Stored(yesterday) & ", " & Stored(TimeOnly(#2:05:09 PM#)) & ", " &
                       Stored(Now.Date) & ", " & Stored(TimeOnly(#12:00:09 AM#)) & ")")
        Using window As Main = NewWindow()
            Tick(window)
            ' The login, yesterday at 2:05:09 PM, is expected as month/day and a 12-hour time
            ' without seconds, 02:05p; the transaction, today at 12:00:09 AM, keeps its seconds,
            ' 12:00:09a.
            Assert.Equal(yesterday.Month & "/" & yesterday.Day & " 02:05p", LabelText(window, "lblLastLogin"))
            Assert.Equal("12:00:09a", LabelText(window, "lblLastTransaction"))

            RunSql("DELETE FROM tbl_Status")
            Tick(window)
            Assert.Equal("unknown", LabelText(window, "lblLastLogin"))
            Assert.Equal("unknown", LabelText(window, "lblLastTransaction"))
        End Using
    End Sub

    ''' <summary>
    ''' A stand-in program that leaves a marker file when it runs. Under Mono, Process.Start drops the
    ''' drive letter of a Windows path and turns its backslashes into slashes, so it looks for the
    ''' programs from the root of the file system.
    ''' </summary>
    Private Shared Sub InstallProgram(ByVal windowsPath As String, ByVal marker As String)
        ' For example, C:\A\b.exe loses its first two characters and becomes /A/b.exe, a path from
        ' the root.
        Dim programPath As String = windowsPath.Substring(2).Replace("\", "/")
        Directory.CreateDirectory(Path.GetDirectoryName(programPath))
        ' The marker path is made absolute now, against the test's working folder, so the script
        ' leaves it there whatever folder the program starts in.
        File.WriteAllText(programPath, "#!/bin/sh" & vbLf & "touch '" & Path.GetFullPath(marker) & "'" & vbLf)
        Process.Start(New ProcessStartInfo("chmod", "+x """ & programPath & """") With {.UseShellExecute = False}).WaitForExit()
    End Sub

    ''' <summary>
    ''' The test does not wait on the programs the window starts, so this polls every 20 ms for up
    ''' to 5 seconds and then checks the marker once more.
    ''' </summary>
    Private Shared Function Started(ByVal marker As String) As Boolean
        Dim deadline As Date = Now.AddSeconds(5)
        Do Until File.Exists(marker) OrElse Now > deadline
            Threading.Thread.Sleep(20)
        Loop
        Return File.Exists(marker)
    End Function

    <Fact>
    Public Sub RestartsTheMissingParts()
        UseNewWorkingFolder()
        CreateDatabase()
        Using window As Main = NewWindow()
            ' Turning on the phone interface and web-link monitoring makes the tick also check the
            ' modem and web-link programs. None of them exist yet, so every restart fails.
            SetField(window, "bUsingPhoneInterface", True)
            CType(window.Controls("cbMonitorWebLink"), CheckBox).Checked = True
            Tick(window)
            Assert.Contains(EventLog(window), Function(line) line.StartsWith("ZoneDial Scheduling Service restart FAILED "))
            Assert.Equal("Unavailable", LabelText(window, "lblSchedulerStatus"))
            Assert.Equal("Not installed", LabelText(window, "lblWebLink"))
            Assert.Equal("Inactive", LabelText(window, "lblModemStatus"))

            ' With bRunningApplication set, the next tick also tries to start the scheduling
            ' application, which is still absent.
            SetField(window, "bRunningApplication", True)
            Tick(window)
            Assert.Contains(EventLog(window), Function(line) line.StartsWith("ZoneDial Scheduling Application start FAILED "))

            Try
                InstallProgram("c:\Zonedial\Scheduler\MelneTix_Scheduling_Application.exe", "scheduler.started")
                InstallProgram("C:\Zonedial\Modem\ZoneDial.exe", "modem.started")
                InstallProgram("C:\Program Files\DorroTo\WebLink.exe", "weblink.started")
                ' The window itself looks for WebLink.exe in the working folder.
                File.WriteAllText("C:\Program Files\DorroTo\WebLink.exe", "")
                Tick(window)
                Assert.True(Started("scheduler.started"))
                Assert.True(Started("modem.started"))
                Assert.Equal("OK", LabelText(window, "lblModemStatus"))
                Assert.True(Started("weblink.started"))
                Assert.Equal("Restarted", LabelText(window, "lblWebLink"))
            Finally
                ' The scripts were made at the root of the file system, so they are removed there;
                ' /Program Files goes only when nothing else is left in it.
                Directory.Delete("/Zonedial", True)
                Directory.Delete("/Program Files/DorroTo", True)
                If Not Directory.EnumerateFileSystemEntries("/Program Files").Any() Then Directory.Delete("/Program Files")
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub WebsiteStatus_FollowsTheWebServer()
        UseNewWorkingFolder()
        ' Listening on port 0 lets the system pick a free port, and the listener is stopped at
        ' once so HttpListener can take that port.
        Dim portFinder As New TcpListener(IPAddress.Loopback, 0)
        portFinder.Start()
        Dim site As String = "http://127.0.0.1:" & CType(portFinder.LocalEndpoint, IPEndPoint).Port & "/"
        portFinder.Stop()

        Using server As New HttpListener()
            server.Prefixes.Add(site)
            server.Start()
            ' Answers 200 for /up and 500 for any other path. When the Using block disposes the
            ' server, GetContext throws and the loop ends; as a background thread it cannot keep
            ' the process alive.
            Dim answering As New Threading.Thread(
                Sub()
                    Try
                        Do
                            Dim context As HttpListenerContext = server.GetContext()
                            context.Response.StatusCode = If(context.Request.Url.AbsolutePath = "/up", 200, 500)
                            context.Response.Close()
                        Loop
                    Catch ex As Exception
                        ' the listener was stopped
                    End Try
                End Sub) With {.IsBackground = True}
            answering.Start()

            CreateDatabase("INSERT INTO tbl_Configuration VALUES ('" & site & "up', '" & site & "down')")
            Using window As Main = NewWindow()
                Tick(window)
                Assert.Equal("OK", LabelText(window, "lblSiteStatus"))

                ' With the two URLs swapped the status is still OK, and only when both answer 500
                ' does it become N/A. The test therefore expects OK while either URL answers.
                RunSql("UPDATE tbl_Configuration SET fWebURL = '" & site & "down', fLocalURL = '" & site & "up'")
                Tick(window)
                Assert.Equal("OK", LabelText(window, "lblSiteStatus"))

                RunSql("UPDATE tbl_Configuration SET fLocalURL = '" & site & "down'")
                Tick(window)
                Assert.Equal("N/A", LabelText(window, "lblSiteStatus"))
            End Using
        End Using
    End Sub
End Class
