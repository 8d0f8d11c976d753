Imports System.IO

''' <summary>
''' Each report holds the rows its query selects, in the text the window builds, and leaves out
''' the rest. The rows lie in the past or the future by whole days, so the tests pass at any hour.
''' </summary>
Public Class ReportTests
    ''' <summary>
    ''' Read once, so every row and every expected line hangs off the same midnight.
    ''' </summary>
    Private Shared ReadOnly today As Date = Now.Date

    Private Shared Sub CreateOverrides()
        ' The pending report should hold tomorrow's unexecuted, uncancelled rows 21 at 8:00 and 26
        ' at 9:00, and the failed report rows 25 and 26. The history report should hold the
        ' executed rows 31 and 33. The cancelled rows 22, 27 and 34 appear in no report.
        CreateDatabase(ZONE_ROW,
                       OverrideRow(21, SCHEDULED, 0, "NULL", today.AddDays(1).AddHours(8), today.AddDays(1).AddHours(8)),
                       OverrideRow(22, SCHEDULED, 0, "NULL", today.AddDays(1).AddHours(8), today.AddDays(1).AddHours(8), cancelled:="1"),
                       OverrideRow(23, SCHEDULED, 1, "1", today.AddDays(1).AddHours(10), today.AddDays(1).AddHours(10)),
                       OverrideRow(24, SCHEDULED, 0, "NULL", today.AddDays(-1).AddHours(8), today.AddDays(-1).AddHours(8)),
                       OverrideRow(25, SCHEDULED, 0, "6", today.AddDays(1).AddHours(8.5), today.AddDays(1).AddHours(8.5)),
                       OverrideRow(26, SCHEDULED, 0, "5", today.AddDays(1).AddHours(9), today.AddDays(1).AddHours(9)),
                       OverrideRow(27, SCHEDULED, 0, "6", today.AddDays(1).AddHours(7), today.AddDays(1).AddHours(7), cancelled:="1"),
                       OverrideRow(31, SCHEDULED, 1, "1", today.AddDays(-1).AddHours(6), today.AddDays(-1).AddHours(10)),
                       OverrideRow(32, SCHEDULED, 1, "1", today.AddDays(-9).AddHours(10), today.AddDays(-9).AddHours(10)),
                       OverrideRow(33, IMMEDIATE, 1, "1", today.AddDays(-30).AddHours(10), today.AddDays(-30).AddHours(10)),
                       OverrideRow(34, SCHEDULED, 1, "1", today.AddDays(-2).AddHours(10), today.AddDays(-2).AddHours(10), cancelled:="1"),
                       OverrideRow(35, SCHEDULED, 1, "6", today.AddDays(-3).AddHours(10), today.AddDays(-3).AddHours(10)))
    End Sub

    ''' <summary>
    ''' CStr renders the date and the time alone in the current culture. For example, a SCHEDULED
    ''' row for tomorrow at 8:30 gives the type, then 1 hour, 30 minutes on that date at that time
    ''' for Zone #7 (Gym).
    ''' </summary>
    Private Shared Function Line(ByVal type As String, ByVal at As Date) As String
        Return type & "1 hour, 30 minutes on " & CStr(at.Date) & " at " & CStr(TimeOnly(at)) & " for Zone #7 (Gym)"
    End Function

    ''' <summary>
    ''' Each report gets a new folder and database, runs the button handler on a window that is
    ''' never shown, and reads the file the handler wrote into the working folder.
    ''' </summary>
    Private Shared Function Report(ByVal handlerName As String, ByVal fileName As String) As String()
        UseNewWorkingFolder()
        CreateOverrides()
        Using window As Main = NewWindow()
            RunHandler(window, handlerName)
        End Using
        Return File.ReadAllLines(fileName)
    End Function

    <Fact>
    Public Sub PendingReport()
        ' Pending lines have no type prefix and run earliest first.
        Assert.Equal({Line("", today.AddDays(1).AddHours(8)), Line("", today.AddDays(1).AddHours(9))},
                     Report("btnPending_Click", "PendingOverrides.log"))
    End Sub

    <Fact>
    Public Sub HistoryReport()
        ' Scheduled rows show when they ran, immediate rows when they started.
        Assert.Equal({Line("SCHEDULED ", today.AddDays(-1).AddHours(10)), Line("IMMEDIATE ", today.AddDays(-30).AddHours(10))},
                     Report("btnHistory_Click", "OverrideHistory.log"))
    End Sub

    <Fact>
    Public Sub FailedReport()
        ' Failures are listed latest first, 9:00 before 8:30.
        Assert.Equal({Line("SCHEDULED ", today.AddDays(1).AddHours(9)), Line("SCHEDULED ", today.AddDays(1).AddHours(8.5))},
                     Report("btnFailed_Click", "FailureHistory.log"))
    End Sub
End Class
