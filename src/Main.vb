Imports System.IO
Imports ADODB

Public Class Main
    ''' <summary>
    ''' Only the first tick sees this as True, and it then looks back two hours, so the window opens
    ''' with recent activity already listed.
    ''' </summary>
    Dim bFirstTime As Boolean = True
    ''' <summary>
    ''' Lower bound on fSchedulerExecuteTime for the tick's override query. It is set to Now just
    ''' after the query text is built, so each tick reports rows stamped from the previous tick's
    ''' query onward.
    ''' </summary>
    Dim dtLastUpdateTime As DateTime

    Const TBL_STATUS_REC_KEY As String = "18000000000000000000"
    ''' <summary>
    ''' These values go straight into Timer.Interval, so they are milliseconds. ONE_MINUTE is the
    ''' normal cycle, and TWO_SECONDS is used for the first tick and for a retry while the
    ''' connection is busy.
    ''' </summary>
    Const ONE_MINUTE As Long = 60000
    Const FIVE_SECONDS As Long = 5000
    Const TWO_SECONDS As Long = 2000
    
    Private bCheckForPhoneModule As Boolean = True  ' start off with the assumption that the Phone interface is being used

    ''' <summary>
    ''' This starting value comes from a different file name than the one Main_Load and every tick
    ''' use. Those replace it with the existence of Debug_Status_Window.txt, and it controls only
    ''' logStatus.
    ''' </summary>
    Dim DEBUG_MODE As Boolean = File.Exists("C:\ZoneDial\Debug_Status.txt")

    ''' <summary>
    ''' These are compared with the fType column: 0 is a scheduled override, 1 an immediate one, 2 a
    ''' curtailment.
    ''' </summary>
    Const SCHEDULED_OVERRIDE As Integer = 0, IMMEDIATE_OVERRIDE As Integer = 1, CURTAIL_OVERRIDE = 2

    Dim DataSourceName As String
    Dim AppClosed As Boolean = False


    ''' <summary>
    ''' Every exception handler in the form appends to this path. The tick rebuilds it, so logging
    ''' moves to a new file when the date changes.
    ''' </summary>
    Public logFileName As String = ""
    Dim bCheckPhoneModule As Boolean = False

    Const STR_INSTALL_FOLDER As String = "c:\ZoneDial\"
    Const STR_LOGS_FOLDER As String = "c:\ZoneDial\Logs\"
    ' Declare the Database connection object
    Private activeConn As New ADODB.Connection
    Dim LogsFolder As System.IO.DirectoryInfo

    Dim lastMaintenanceDate As Date = #3/21/2008#

#Region "declare OPC Server objects"
    Dim Server As OPCAutomation.OPCServer
    Const OPC_WRITE_RETRY_COUNT = 3
    Const OPC_READ_RETRY_COUNT = 2
#End Region

    ''' <summary>
    ''' This is the limit on fExecuteTryCount. The tick reports a failed row with 5 or more tries as
    ''' an activation failure, the Failed export selects counts of 5 or more, and the Pending and
    ''' History exports leave out counts above 5.
    ''' </summary>
    Const MAX_RETRY_COUNT As Int16 = 5

    Const HEARTBEAT_INTERVAL As Int32 = 15000

    Dim skipProcessing As Boolean = False
    ''' <summary>
    ''' Only AddTextToList sets this, and only for heartbeat messages. Every call shown passes
    ''' False, so it keeps -1.
    ''' </summary>
    Dim curHeartBeatLineNumber As Int16 = -1

    '---------------------------------------------------------------------------------
    '         The following variables are used for the test stuff

    Dim Unique_ClientHandle As Integer = 1

    Const MAX_INT32_VALUE As Integer = 2000000000
    ' Variables to hold the three parts of a group to be added.

    Dim ItemIDs(1) As String
    Dim accessPaths(1) As String
    Dim ClientHandles(1) As Integer
    Dim DataTypes(1) As Short
    Dim Int32Values(1) As Integer
    Dim Values(1) As Object
    Dim serverHandles As System.Array
    Dim Errors As System.Array
    '---------------------------------------------------------------------------------

    Public Const DUMMY_DATA_FLAG As String = "0"   ' this is what shows up in the sDatbase complex's sDatabase when no assignment has been made

    ''' <summary>
    ''' Main_Load calls its checkLicense, whose result decides whether the process keeps running and
    ''' which interfaces are reported.
    ''' </summary>
    Dim Licenser As New Licensing_DLL.ZoneDial_Licensing
    Dim bUsingPhoneInterface As Boolean = False
    Dim bUsingWebInterface As Boolean = True

    ''' <summary>
    ''' True only when the licence type is exactly "APPLICATION". In the tick it chooses between
    ''' relaunching the scheduler as a process and restarting it as a Windows service.
    ''' </summary>
    Dim bRunningApplication As Boolean = False

    Private Sub Main_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancelling here keeps this event from closing the form. The separate Closing handler
        ' calls ShutdownApplication, whose End stops the process.
        e.Cancel = True     ' dont allow user to interrupt the application
    End Sub

    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The "_MM_dd_yyyy" suffix gives one log file per calendar day, with the month first.
        logFileName = STR_LOGS_FOLDER & "Status_Window" & Format(Now, "_MM_dd_yyyy") & ".log"


        Dim msg As String = ""
        Dim sLicensingErrorMessage As String = ""
        Dim eStatus As Boolean
        Dim sLicenseType As String = ""
        Dim bLicensePresent As Boolean = False

        ' checkLicense fills msg, sLicenseType and the other arguments by reference. When it
        ' returns False the error is shown and End stops the process at once, so no timer is ever
        ' armed.
        If Not Licenser.checkLicense(False, 2, _
                                  sLicensingErrorMessage, _
                                  msg, _
                                  eStatus, _
                                  sLicenseType, _
                                  bLicensePresent) Then
            MsgBox(sLicensingErrorMessage)
            End
        End If
        bRunningApplication = (sLicenseType = "APPLICATION")

        ' InStr returns a position, and its conversion to Boolean is True for any nonzero value.
        ' For example, a lowercased msg of "phone,web" gives 1 for "phone", so the flag is True;
        ' if the word is absent, InStr gives 0 and the flag is False.
        bUsingPhoneInterface = InStr(msg.ToLower, "phone")
        ' The web flag taken from the licence is replaced just below by whether the web site's
        ' Web.config file exists.
        bUsingWebInterface = InStr(msg.ToLower, "web")

        DEBUG_MODE = File.Exists("C:\ZoneDial\Debug_Status_Window.txt")

        If File.Exists("C:\ZoneDial\WebServer\ZoneDial\Web.config") Then
            bUsingWebInterface = True
            logStatus("Web interface is active")
        Else
            bUsingWebInterface = False
        End If
        If bUsingPhoneInterface Then
            logStatus("Phone interface is active")
        End If
        ' The modem labels appear only when the phone interface is licensed. The status keeps its
        ' "?" until a tick has to launch the modem program.
        lblModem.Visible = bUsingPhoneInterface
        lblModemStatus.Visible = bUsingPhoneInterface
        lblModemStatus.Text = "?"

        ' A marker file turns on web link monitoring. Without it the checkbox and both web link
        ' labels are hidden, and because the tick restarts the web link only when the box is
        ' checked, no restart is tried.
        cbMonitorWebLink.Checked = File.Exists("C:\ZoneDial\WeblinkStart_YES.txt")
        cbMonitorWebLink.Visible = cbMonitorWebLink.Checked
        lblWebLink.Visible = cbMonitorWebLink.Visible
        lblWeblinkServer.Visible = cbMonitorWebLink.Visible
        Dim sText As String = "ZoneDial Status Window activated " & DateTime.Now.ToString("F")
        AddTextToList(sText, False)

        ' The first check runs two seconds after load, and each tick then normally sets the next
        ' interval to ONE_MINUTE.
        timerHeartbeat.Interval = TWO_SECONDS
        timerHeartbeat.Enabled = True


    End Sub


    Private Sub Main_Window_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ShutdownApplication()
    End Sub

    Private Sub logStatus(ByVal message As String)
        ' These messages appear only in debug mode, and because they go through AddTextToList they
        ' reach both the list and the daily log.
        If DEBUG_MODE Then
            Dim msg As String = DateTime.Now.ToString("F") & ": " & message
            AddTextToList(msg, False)
        End If
    End Sub

    ''' <summary>
    ''' Each tick makes the full health pass. The timer is stopped first so that a slow pass, with
    ''' HTTP timeouts and service starts, cannot run into the next tick, and the outer Finally
    ''' always restarts it.
    ''' </summary>
    Private Sub timerHeartbeat_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerHeartbeat.Tick

        timerHeartbeat.Enabled = False

        ' A True value here means the database could not be used, and the second Try returns
        ' early. Despite its name, bRefreshFast left True leads to the one-minute interval, while
        ' False keeps the two-second retry.
        Dim bRefreshTimerHeartbeat As Boolean = False

        Dim bRefreshFast As Boolean = True
        Dim sDeviceFailureMessage As String = ""
        ' Each flag becomes True once its stage has finished. If an exception cuts the pass short,
        ' the Finally block sets the labels of the stages not reached to "unknown".
        Dim bOPCserverOK As Boolean = False
        Dim bZoneDialServiceOK As Boolean = False
        Dim bLast_Login_OK As Boolean = False
        Dim bDB_Connection_OK As Boolean = False
        Dim bLast_Transaction_OK As Boolean = False
        Dim bWebsite_OK As Boolean = False

        Dim sSQL As String
        Dim rsRecordSet As ADODB.Recordset

        ' This default is used only when tbl_Configuration returns no row.
        Dim sWebSiteURL As String = "http://localhost/zonedial/login.aspx"

        Try

            ' The file is checked again on every tick, so debug logging can be switched on or off
            ' by creating or deleting it, without a restart.
            DEBUG_MODE = File.Exists("C:\ZoneDial\Debug_Status_Window.txt")

            ' The name is rebuilt on every tick so that a window left running past midnight writes
            ' to the new day's file.
            logFileName = STR_LOGS_FOLDER & "Status_Window" & Format(Now, "_MM_dd_yyyy") & ".log"


            lblDBconnection.ForeColor = Color.Green
            lblDBconnection.Text = "OK"

            ' OpenDB_Connection returns "open", "retry", "error" or "no action". Only "error" and
            ' "retry" stop the tick; "no action" goes on like "open".
            Dim sOpenDB_Connection As String = OpenDB_Connection()
            If sOpenDB_Connection <> "open" Then
                If sOpenDB_Connection = "error" Then
                    '
                    '   This is a fatal error and should only occur on startup
                    '
                    lblLastTransaction.ForeColor = Color.Red
                    lblDBconnection.Text = "error"
                    lblDBconnection.ForeColor = Color.Red
                    lblLastLogin.ForeColor = Color.Red
                    lblLastLogin.Text = "unknown"
                    sDeviceFailureMessage = "no DB"
                    ' Because bRefreshFast stays True, the early exit below sets the next tick one
                    ' minute away.
                    bRefreshTimerHeartbeat = True
                ElseIf sOpenDB_Connection = "retry" Then
                    '
                    '   We may have just missed a cycle - try again later...
                    '
                    timerHeartbeat.Interval = TWO_SECONDS
                    ' With bRefreshFast False the two-second interval set here survives the early
                    ' exit, so a busy connection is tried again soon.
                    bRefreshFast = False
                    '   added 2/8/2008
                    '
                    lblDBconnection.ForeColor = Color.Gold
                    lblDBconnection.Text = "busy"
                    bRefreshTimerHeartbeat = True
                End If
            End If

        Catch ex As Exception
            ' Exceptions from the connection step are only logged, and the second Try still runs.
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
        End Try

        bDB_Connection_OK = True

        ' These are per-tick tallies. The two counts set the OPC label after the loop, and
        ' sUpdateRecordIDs gathers the quoted keys of the executed rows.
        Dim iUpdateRecordCount As Short = 0
        Dim sUpdateRecordIDs As String = ""
        Dim iSuccessfulOverrideCount As Int32 = 0
        Dim iFailedOverrideCount As Int32 = 0

        Try

            logStatus("Starting main routine")
            ' When the database step flagged a problem, the process and website checks are skipped
            ' for this tick.
            If bRefreshTimerHeartbeat Then
                logStatus("Exiting - no DB connection available")
                If bRefreshFast Then timerHeartbeat.Interval = ONE_MINUTE
                timerHeartbeat.Enabled = True
                Exit Sub
            End If


            logStatus("Check OPC Server status")
            ' The process is looked up both with and without the .exe suffix. This label may be
            ' replaced further down by the override outcome counts when the query returns rows.
            If findOtherInstanceByName("LinkOPC") Or findOtherInstanceByName("LinkOPC.exe") Then
                lblOPCstatus.Text = "Running"
                lblOPCstatus.ForeColor = Color.Green
            Else
                lblOPCstatus.Text = "Unavailable"
                lblOPCstatus.ForeColor = Color.Red
            End If
            bOPCserverOK = True

            ' Licence type "APPLICATION" means the scheduler runs as a desktop process, which is
            ' simply started again. Otherwise it runs as the service MelneTix_Scheduler_Service,
            ' which is stopped if possible and then started.
            If bRunningApplication Then
                ' If Process.Start succeeds, the label keeps whatever text it had before. Only a
                ' failed start changes it, to "Unavailable".
                If findOtherInstanceByName("MelneTix_Scheduling_Application") Or findOtherInstanceByName("MelneTix_Scheduling_Application.exe") Then
                    lblSchedulerStatus.Text = "Running"
                    lblSchedulerStatus.ForeColor = Color.Green
                Else

                    '
                    '   Need to restart the scheduling application
                    '
                    Dim msg As String
                    Try
                        Process.Start("c:\Zonedial\Scheduler\MelneTix_Scheduling_Application.exe")
                    Catch excpt As Exception
                        msg = "ZoneDial Scheduling Application start FAILED " & DateTime.Now.ToString("F")
                        AddTextToList(msg, False)
                        lblSchedulerStatus.Text = "Unavailable"
                        lblSchedulerStatus.ForeColor = Color.Red
                    End Try
                End If
            Else
                ' Three spellings of the service's process name are tried before the service is
                ' treated as down.
                If findOtherInstanceByName("MelneTix Scheduling Service") Or findOtherInstanceByName("MelneTix Scheduling Service.exe") Or findOtherInstanceByName("MelneTix Scheduling Service.exe *32") Then
                    lblSchedulerStatus.Text = "Running"
                    lblSchedulerStatus.ForeColor = Color.Green
                Else

                    Dim sc As New System.ServiceProcess.ServiceController("MelneTix_Scheduler_Service")
                    Try

                        ' For a service that is already stopped, CanStop is False, so only Start
                        ' runs. Any exception from Stop or Start, such as one for a service that
                        ' cannot be found, leaves the label at "Unavailable".
                        If sc.CanStop Then
                            sc.Stop()
                        End If
                        sc.Start()   'take the service down and restart it
                        Dim msg As String
                        msg = "ZoneDial Scheduling Service restarted OK " & DateTime.Now.ToString("F")
                        AddTextToList(msg, False)
                        lblSchedulerStatus.Text = "Restarted"
                        lblSchedulerStatus.ForeColor = Color.Green
                    Catch excpt As Exception
                        Dim msg As String
                        msg = "ZoneDial Scheduling Service restart FAILED " & DateTime.Now.ToString("F")
                        AddTextToList(msg, False)
                        lblSchedulerStatus.Text = "Unavailable"
                        lblSchedulerStatus.ForeColor = Color.Red
                    End Try
                End If
            End If
            bZoneDialServiceOK = True

            '   start the WebLink module if it's available   

            If findOtherInstanceByName("WebLink") Or findOtherInstanceByName("WebLink.exe") Then
                lblWebLink.Text = "Running"
                lblWebLink.ForeColor = Color.Green
                cbMonitorWebLink.Enabled = True
            Else
                If IO.File.Exists("C:\Program Files\DorroTo\WebLink.exe") Then
                    cbMonitorWebLink.Enabled = True
                    lblWebLink.Text = "Not running"
                    lblWebLink.ForeColor = Color.Red
                    If cbMonitorWebLink.Checked Then
                        '
                        '   Need to restart the WebLink module
                        '
                        Dim msg As String
                        Try
                            ' The web link is started as the Windows service first. Any exception
                            ' from that Start is taken to mean the service is not installed, and
                            ' the executable is then launched directly. If that launch fails as
                            ' well, the outer Catch shows the failure.
                            Dim sc As New System.ServiceProcess.ServiceController("WebLinksvc")
                            Dim bServiceNotInstalled As Boolean = False
                            Try
                                sc.Start()
                                msg = "WebLink web server restarted OK " & DateTime.Now.ToString("F")
                                AddTextToList(msg, False)
                                lblWebLink.Text = "Restarted"
                                lblWebLink.ForeColor = Color.Green
                            Catch excpt As Exception
                                bServiceNotInstalled = True
                            End Try
                            If bServiceNotInstalled Then
                                Process.Start("C:\Program Files\DorroTo\WebLink.exe")
                                msg = "WebLink web server restarted OK " & DateTime.Now.ToString("F")
                                AddTextToList(msg, False)
                                lblWebLink.Text = "Restarted"
                                lblWebLink.ForeColor = Color.Green
                            End If
                        Catch excpt As Exception
                            msg = "WebLink web server restart FAILED " & DateTime.Now.ToString("F")
                            AddTextToList(msg, False)
                            lblWebLink.Text = "No resposne"
                            lblWebLink.ForeColor = Color.Red
                        End Try
                    End If
                    cbMonitorWebLink.Enabled = True
                Else
                    lblWebLink.Text = "Not installed"
                    cbMonitorWebLink.Enabled = False               ' this disables touching the cbMonitorWebLink control
                    lblWebLink.ForeColor = Color.Green
                End If
            End If

            '   start the ZoneDial modem if it's available - need to do this every cycle in case the modem needs to come back online
            If bUsingPhoneInterface Then
                ' The modem program is started only when neither spelling of its process name is
                ' found, and the result is shown in the modem status label.
                If findOtherInstanceByName("ZoneDial") + findOtherInstanceByName("ZoneDial.exe") = 0 Then
                    '
                    '   Need to restart the Modem module
                    '
                    Dim msg As String
                    Try
                        Process.Start("C:\Zonedial\Modem\ZoneDial.exe")
                        msg = "ZoneDial Modem restarted OK " & DateTime.Now.ToString("F")
                        AddTextToList(msg, False)
                        lblModemStatus.Text = "OK"
                        lblModemStatus.ForeColor = Color.Green
                    Catch excpt As Exception
                        msg = "ZoneDial modem restart FAILED " & DateTime.Now.ToString("F")
                        AddTextToList(msg, False)
                        lblModemStatus.Text = "Inactive"
                        lblModemStatus.ForeColor = Color.Red
                    End Try
                End If
            End If

            '
            '   Refresh the status line - 
            '   Read all the records whose status line has been updated since our last update
            '
            Dim dtEndDate As DateTime = Now.Date
            Dim sText As String

            ' A leftover tbl_Status_Temp is dropped if present. The error raised when it does not
            ' exist is swallowed on purpose.
            Try
                activeConn.Execute("DROP TABLE tbl_Status_Temp")
            Catch
            End Try

            ' Without this the first query would have no lower bound to start from. Setting it two
            ' hours back covers overrides run shortly before the window started.
            If bFirstTime Then
                dtLastUpdateTime = DateAdd(DateInterval.Hour, -2, DateTime.Now)
                bFirstTime = False
            End If

            ' Selects today's rows that either executed or went past MAX_RETRY_COUNT tries (more
            ' than 5, so 6 or more), stamped at or after dtLastUpdateTime. The time is written in
            ' 12-hour form with AM/PM so afternoon times still compare correctly.
            sSQL = "SELECT fEndTime, fEndDate, fOPCTagName, TZ.fName AS ZoneName, TZ.fZoneNumber, fDeviceAddress, " & _
                    " fInstanceNumber, fTimeDuration, fDurationMinutes, fObjectCode, fAttribute, fStartDate, fStartTime, " & _
                    " fSchedulerExecuteDate, fSchedulerExecuteTime, " & _
                    " fCallConfirmedTime, fCallConfirmedDate, fExecuteTryCount, TEO.fPK as fPK, " & _
                    " fExecuted, fType, rCurtailedRequest " & _
                    " FROM tbl_Executed_Overrides TEO INNER JOIN tbl_Zone TZ " & _
                    " ON TEO.rZone = TZ.fPK " & _
                    " WHERE (fExecuted = 1 OR fExecuteTryCount > " & MAX_RETRY_COUNT & ") AND " & _
                    " (fSchedulerExecuteDate = #" & dtEndDate & "# AND fSchedulerExecuteTime >= #" & Format(dtLastUpdateTime, "hh:mm:ss tt") & "#)"

            ' The query text already holds the old time, so any row stamped after this moment is
            ' picked up by the next tick's query.
            dtLastUpdateTime = Now()

            activeConn.Execute(sSQL)

            ' Rows are ordered by start date and start time, and where two rows start together the
            ' longer duration comes first.
            rsRecordSet = activeConn.Execute(sSQL & " ORDER BY fStartDate, fStartTime, fTimeDuration DESC, fDurationMinutes DESC")

            Do While Not rsRecordSet.EOF

                ' Both duration columns may be null and then count as 0.
                Dim iTimeDuration = 0
                If Not IsDBNull(rsRecordSet.Fields("fTimeDuration").Value) Then
                    iTimeDuration = rsRecordSet.Fields("fTimeDuration").Value
                End If
                Dim iDurationMinutes = 0
                If Not IsDBNull(rsRecordSet.Fields("fDurationMinutes").Value) Then
                    iDurationMinutes = rsRecordSet.Fields("fDurationMinutes").Value
                End If
                ' Total minutes are hours times 60 plus minutes. For example, fTimeDuration 2 and
                ' fDurationMinutes 30 give 150.
                Dim dDurationMins As Double = iTimeDuration * 60 + iDurationMinutes

                Dim dtStartDate2 As Date = rsRecordSet.Fields("fStartDate").Value
                Dim dtStartTime2 As Date = rsRecordSet.Fields("fStartTime").Value
                ' The date and the time come from separate columns and are joined to the minute,
                ' with seconds dropped, so that DateDiff counts whole minutes.
                Dim dtStart As Date = New Date(dtStartDate2.Year, dtStartDate2.Month, dtStartDate2.Day, dtStartTime2.Hour, dtStartTime2.Minute, 0)

                Dim dtExecuteDate As Date = rsRecordSet.Fields("fSchedulerExecuteDate").Value
                Dim dtExecuteTime As Date = rsRecordSet.Fields("fSchedulerExecuteTime").Value
                Dim dtExecute As Date = New Date(dtExecuteDate.Year, dtExecuteDate.Month, dtExecuteDate.Day, dtExecuteTime.Hour, dtExecuteTime.Minute, 0)
                ' Example: a start of 10:00 and an execute time of 10:20 give 20, so a 150-minute
                ' override is reported as 130. An override of 120 minutes executed 180 minutes
                ' after its start would give -60, and Math.Max below raises that to 1.
                Dim lDifferenceInMinutes As Long = DateDiff(DateInterval.Minute, dtStart, dtExecute)

                ' the scheduler clocks the override time from the time that the overlap is detected (det is the end of the previous override)
                ' while here we compute the time from the time the override started.  This difference will be returned to the scheduler
                ' to bring things back in sync...
                dDurationMins = Math.Max(1, dDurationMins - lDifferenceInMinutes)

                ' The execute time is shown as a 12-hour time with AM/PM, then month/day/two-digit
                ' year, and it prefixes every list line for this row.
                Dim sExecuteTime As String = Format(dtExecute, "hh:mm tt, MM/dd/yy")

                ' An executed row is counted as a success. Any other row got into the query
                ' through its try count.
                If rsRecordSet.Fields("fExecuted").Value = 1 Then
                    iSuccessfulOverrideCount += 1

                    Dim sTimeString As String = getTimeString(iTimeDuration, iDurationMinutes)

                    ' A curtailment line shows only the adjusted minutes. Other types also show
                    ' the requested duration and the original start time and date.
                    If rsRecordSet.Fields("fType").Value = CURTAIL_OVERRIDE Then
                        sText = "[" & sExecuteTime & "] " & "CURTAILED Zone #" & rsRecordSet.Fields("fZoneNumber").Value & " in " & getHoursMins(dDurationMins) & " (" & rsRecordSet.Fields("ZoneName").Value & ")."
                        AddTextToList(sText, False)
                    Else
                        sText = "[" & sExecuteTime & "] ACTIVATED Zone #" & rsRecordSet.Fields("fZoneNumber").Value & " - " & getHoursMins(dDurationMins) & " (" & rsRecordSet.Fields("ZoneName").Value & "). User requested " & sTimeString & " starting at " & rsRecordSet.Fields("fStartTime").Value & " on " & rsRecordSet.Fields("fStartDate").Value
                        AddTextToList(sText, False)
                    End If

                    ' Keys are joined with ", " and each is wrapped in single quotes. For example,
                    ' keys 7 and then 9 give "'7', '9'".
                    If iUpdateRecordCount = 0 Then
                        sUpdateRecordIDs = "'" & rsRecordSet.Fields("fPK").Value & "'"
                        iUpdateRecordCount += 1
                    Else
                        sUpdateRecordIDs = sUpdateRecordIDs & ", '" & rsRecordSet.Fields("fPK").Value & "'"
                        iUpdateRecordCount += 1
                    End If
                Else
                    ' When fExecuteTryCount is null it counts as 1.
                    iFailedOverrideCount += 1
                    Dim iExecuteTryCount As Integer = 1
                    If Not IsDBNull(rsRecordSet.Fields("fExecuteTryCount").Value) Then
                        iExecuteTryCount = rsRecordSet.Fields("fExecuteTryCount").Value
                    End If
                    ' A row with 5 or more tries is reported as an activation failure, and a lower
                    ' count as "try #n of 5". Both lines include the device fields joined with "
                    ' || ".
                    If iExecuteTryCount >= MAX_RETRY_COUNT Then
                        sText = "[" & sExecuteTime & "] ZONE ACTIVATION FAILURE - Zone #" & rsRecordSet.Fields("fZoneNumber").Value & " (" & rsRecordSet.Fields("ZoneName").Value & ")  " & _
                        "DUMP = " & rsRecordSet.Fields("fOPCTagName").Value & _
                        " || " & rsRecordSet.Fields("fDeviceAddress").Value & _
                        " || " & rsRecordSet.Fields("fInstanceNumber").Value & _
                        " || " & rsRecordSet.Fields("fTimeDuration").Value & _
                        " || " & rsRecordSet.Fields("fObjectCode").Value & _
                        " || " & rsRecordSet.Fields("fAttribute").Value & _
                        " || " & rsRecordSet.Fields("fPK").Value
                        AddTextToList(sText, False)
                    Else
                        sText = "[" & sExecuteTime & "] try #" & iExecuteTryCount & " of  " & MAX_RETRY_COUNT & " failed - Zone #" & rsRecordSet.Fields("fZoneNumber").Value & " (" & rsRecordSet.Fields("ZoneName").Value & ")  " & _
                            "DUMP = " & rsRecordSet.Fields("fOPCTagName").Value & _
                            " || " & rsRecordSet.Fields("fDeviceAddress").Value & _
                            " || " & rsRecordSet.Fields("fInstanceNumber").Value & _
                            " || " & rsRecordSet.Fields("fTimeDuration").Value & _
                            " || " & rsRecordSet.Fields("fObjectCode").Value & _
                            " || " & rsRecordSet.Fields("fAttribute").Value & _
                            " || " & rsRecordSet.Fields("fPK").Value
                        AddTextToList(sText, False)
                    End If

                End If

                rsRecordSet.MoveNext()
            Loop


            ' The summary uses both counts. Successes together with failures give "Comm OK",
            ' successes alone give "OK", and failures alone give "Failing". With no rows, the
            ' process-based text from earlier stays.
            If iSuccessfulOverrideCount > 0 Then
                If iFailedOverrideCount > 0 Then
                    lblOPCstatus.ForeColor = Color.DarkGoldenrod
                    lblOPCstatus.Text = "Comm OK"
                Else
                    lblOPCstatus.ForeColor = Color.Green
                    lblOPCstatus.Text = "OK"
                End If
            Else
                If iFailedOverrideCount > 0 Then
                    lblOPCstatus.ForeColor = Color.Red
                    lblOPCstatus.Text = "Failing"
                End If
            End If

            '   Pick up the last login date from the status table
            rsRecordSet = activeConn.Execute("SELECT * FROM tbl_Status")
            If Not rsRecordSet.EOF Then
                If Not IsDBNull(rsRecordSet.Fields("fLastLoginDate").Value) Then
                    Dim dt As Date = rsRecordSet.Fields("fLastLoginDate").Value
                    Dim tm As Date = rsRecordSet.Fields("fLastLoginTime").Value
                    ' This assumes fLastLoginTime is set whenever fLastLoginDate is. If it were
                    ' null, the conversion to Date would throw, the outer Catch would swallow it,
                    ' and Finally would show the remaining stages as "unknown".
                    Dim dtLoginDateTime As New DateTime(dt.Year, dt.Month, dt.Day, tm.Hour, tm.Minute, tm.Second)
                    ' A login before today shows month/day plus hour and minute. A login today
                    ' shows seconds too. The single "t" gives a one-letter lowercase a/p, so a
                    ' login today at 9:05:07 PM shows as "09:05:07p".
                    If dtLoginDateTime.Date < Now.Date Then
                        lblLastLogin.Text = dtLoginDateTime.Month & "/" & dtLoginDateTime.Day & " " & Format(dtLoginDateTime, "hh:mmt").ToLower
                    Else
                        lblLastLogin.Text = Format(dtLoginDateTime, "hh:mm:sst").ToLower
                    End If
                    lblLastLogin.ForeColor = Color.Green
                Else
                    lblLastLogin.Text = "unknown"
                    lblLastLogin.ForeColor = Color.DarkGoldenrod
                End If

                bLast_Login_OK = True

                '   Pick up the last scheduled transaction from the status table
                If Not IsDBNull(rsRecordSet.Fields("fSchedulerLastDate").Value) Then
                    Dim dt As Date = rsRecordSet.Fields("fSchedulerLastDate").Value
                    Dim tm As Date = rsRecordSet.Fields("fSchedulerLastTime").Value
                    Dim dtLastOverrideDateTime As New DateTime(dt.Year, dt.Month, dt.Day, tm.Hour, tm.Minute, tm.Second)
                    If dtLastOverrideDateTime.Date < Now.Date Then
                        ' Unlike the login label, this uses zero-padded month and day for earlier
                        ' dates.
                        lblLastTransaction.Text = Format(dtLastOverrideDateTime, "MM/dd hh:mmt").ToLower
                    Else
                        lblLastTransaction.Text = Format(dtLastOverrideDateTime, "hh:mm:sst").ToLower
                    End If

                    lblLastTransaction.ForeColor = Color.Green
                Else
                    lblLastTransaction.Text = "unknown"
                    lblLastTransaction.ForeColor = Color.DarkGoldenrod
                End If

                bLast_Transaction_OK = True
            Else
                ' If tbl_Status is empty, both labels show "unknown" in gold.
                lblLastLogin.Text = "unknown"
                lblLastLogin.ForeColor = Color.Gold
                lblLastTransaction.Text = "unknown"
                lblLastTransaction.ForeColor = Color.Gold
            End If


            '
            '   Get the websites to be monitored
            '
            rsRecordSet = activeConn.Execute("SELECT fWebURL, fLocalURL FROM tbl_Configuration")

            Dim sLocalWebsiteURL As String = ""

            If Not rsRecordSet.EOF Then
                rsRecordSet.MoveFirst()
                sWebSiteURL = rsRecordSet.Fields("fWebURL").Value
                If Not IsDBNull(rsRecordSet.Fields("fLocalURL").Value) Then sLocalWebsiteURL = rsRecordSet.Fields("fLocalURL").Value
            End If

            logStatus("Check web status")


            ' The configured public URL is tried first and the local one only if it fails. A
            ' non-empty device failure message replaces "OK" with that message, shown in coral.
            If isWebsiteResponding(sWebSiteURL) Then
                If sDeviceFailureMessage = "" Then
                    lblSiteStatus.ForeColor = Color.Green
                    lblSiteStatus.Text = "OK"
                Else
                    lblSiteStatus.ForeColor = Color.Coral
                    lblSiteStatus.Text = sDeviceFailureMessage
                End If

            Else
                ' An empty local URL makes the HTTP Open fail, and isWebsiteResponding then logs
                ' the error and returns False.
                If isWebsiteResponding(sLocalWebsiteURL) Then
                    If sDeviceFailureMessage = "" Then
                        lblSiteStatus.ForeColor = Color.Green
                        lblSiteStatus.Text = "OK"
                    Else
                        lblSiteStatus.ForeColor = Color.Coral
                        lblSiteStatus.Text = sDeviceFailureMessage
                    End If
                Else
                    lblSiteStatus.ForeColor = Color.Red
                    lblSiteStatus.Text = "N/A"

                End If
            End If
            logStatus("Web check complete")

            bWebsite_OK = True


        Catch ex As Exception
        Finally
            ' The Catch above swallows any exception, so the timer is always rearmed here. Unless
            ' the busy-retry path cleared bRefreshFast, the next tick comes one minute later.
            If bRefreshFast Then timerHeartbeat.Interval = ONE_MINUTE
            timerHeartbeat.Enabled = True
            ' Any nonzero ADO state, whether open or busy, leads to Close. The next tick therefore
            ' always reopens the connection through OpenDB_Connection.
            If activeConn.State Then
                activeConn.Close()
            End If
            lblLastRun.Text = "last run " & Format(DateTime.Now, "hh:mm:sst").ToLower

            ' These checks restore "unknown" for each stage whose flag was never set because an
            ' exception ended the pass early.
            If Not bLast_Transaction_OK Then
                lblLastTransaction.Text = "unknown"
                lblLastTransaction.ForeColor = Color.Gold
            End If
            If Not bZoneDialServiceOK Then
                lblSchedulerStatus.Text = "unknown"
                lblSchedulerStatus.ForeColor = Color.Gold
            End If
            If Not bOPCserverOK Then
                lblOPCstatus.ForeColor = Color.Red
                lblOPCstatus.Text = "unknown"
            End If
            If Not bLast_Login_OK Then
                lblLastLogin.Text = "unknown"
                lblLastLogin.ForeColor = Color.Gold
            End If
            If Not bDB_Connection_OK Then
                lblDBconnection.ForeColor = Color.Red
                lblDBconnection.Text = "unknown"
            End If
            If Not bWebsite_OK Then
                lblSiteStatus.ForeColor = Color.Red
                lblSiteStatus.Text = "unknown"
            End If
        End Try

    End Sub


    ''' <summary>
    ''' This makes a synchronous GET through the WinHTTP COM object, bound late, and returns True
    ''' only for HTTP status 200. Any other status gives False. An exception from Open or Send is
    ''' logged, and the function then returns the Boolean default False.
    ''' </summary>
    Public Function isWebsiteResponding(ByVal sWebURL As String) As Boolean

        logStatus("Create HTTP object")

        Dim ohttp As Object = CreateObject("WinHttp.WinHttpRequest.5.1")

        ' set the connection timeout value
        Dim iTimeout As Long = 3500

        '   added 02/08/2008
        ohttp.SetTimeouts(iTimeout, iTimeout, iTimeout, iTimeout)

        ' A URL that Open rejects and failures during Send are logged here, and those return False.
        Try
            ohttp.Open("GET", sWebURL, False)

            ' A browser-style User-Agent is sent with the request.
            ohttp.SetRequestHeader("User-Agent", "Mozilla/4.0 (compatible; MyApp 1.0; Windows NT 5.1)")
            logStatus("Send GET request to " & sWebURL)
            ohttp.Send()

            logStatus("Read GET status")
            If ohttp.Status = 200 Then
                isWebsiteResponding = True
            Else
                isWebsiteResponding = False
            End If
            ohttp = Nothing

        Catch ex As Exception
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
        End Try
    End Function

    Public Function isWebsiteActive(ByVal sWebURL As String, ByRef sWebStatusOverride As String) As Boolean

        Try

            logStatus("Create HTTP object")

            sWebStatusOverride = ""


        Catch ex As Exception
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
        End Try

    End Function

    '
    ' This function opens the DB if it is not already open
    '
    Public Function OpenDB_Connection() As String

        OpenDB_Connection = "no action"

        Try

            If activeConn.State = 0 Then
                activeConn.Mode = ConnectModeEnum.adModeShareDenyNone        'the adModeShareDenyNone is to match the automation controller
                DataSourceName = "c:\ZoneDial\DB\ZoneDial.mdb"
                ' This opens the fixed database file through the Jet 4.0 OLE DB provider. Engine
                ' Type=5 selects the Jet 4 database format.
                activeConn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataSourceName & ";Jet OLEDB:Engine Type=5;")
                OpenDB_Connection = "open"
            Else
                'We have already opened a connection.
                'Test the state of this connection.
                Select Case activeConn.State
                    Case 1 ' Connection is open
                        OpenDB_Connection = "open"
                    Case 2 ' Connecting
                        OpenDB_Connection = "retry"
                    Case 4 ' Executing a command
                        OpenDB_Connection = "retry"
                    Case 8 ' Fetching records
                        OpenDB_Connection = "retry"
                    Case 3
                End Select
            End If
        Catch ex As Exception
            ' Any failure while opening, such as a missing or locked file, gives "error", and the
            ' tick then shows the database as unavailable.
            OpenDB_Connection = "error"
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' FileClose(1) closes file number 1, which AddTextToList writes to for "." messages. Errors
    ''' are logged, and the Finally block always sets AppClosed and ends the process with End.
    ''' </summary>
    Public Sub ShutdownApplication()

        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Try
                FileClose(1)        ' close the log file if it's there
            Catch ex As Exception
                Try
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
                Catch excp As Exception
                End Try
            End Try

        Catch ex As Exception
        Finally

            AppClosed = True
            Windows.Forms.Cursor.Current = Cursors.Default
            End
        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' A 100 ms interval makes the next tick come almost at once. That tick then sets the
        ' interval back to a minute.
        timerHeartbeat.Interval = 100
        timerHeartbeat.Enabled = True
    End Sub

    ''' <summary>
    ''' The connection is closed if possible, and End in Finally stops the process even if Close
    ''' throws.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            activeConn.Close()
        Catch ex As Exception
        Finally
            End
        End Try
    End Sub
    ''' <summary>
    ''' When rawText is not given, the displayed text is also what goes to the log. A raw text of
    ''' exactly "." goes to file number 1 through Write instead of the dated log.
    ''' </summary>
    Private Sub AddTextToList(ByRef filteredTxt As String, ByVal bIsHeartbeatMessage As Boolean, Optional ByVal rawText As String = "")
        Try
            ' add the started notification
            If rawText = "" Then rawText = filteredTxt

            If rawText = "." Then
                Write(1, ".")
            Else
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & rawText & vbCrLf)
            End If


            ' Index 0 is the top of the list, so the newest message is always shown first.
            listMainWindow.Items.Insert(0, filteredTxt)
            '
            '   If this is a heartbeat from the web server process, this will record its
            '   position in the list so it can be updated with each call...
            '
            If bIsHeartbeatMessage Then
                curHeartBeatLineNumber = listMainWindow.Items.Count - 1
            End If

            ' After each insert the list is cut back to 100 entries, so it cannot grow without
            ' limit while the window runs.
            If listMainWindow.Items.Count > 100 Then listMainWindow.Items.RemoveAt(99)

            listMainWindow.Refresh()
        Catch ex As Exception
            ' Errors here are written to the log only, with line breaks, and never to the list, so
            ' a failing list does not cause more list writes.
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message & vbCrLf)
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString & vbCrLf)
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace & vbCrLf)
        End Try
    End Sub
    ''' <summary>
    ''' Writes pending scheduled overrides to PendingOverrides.log in the current working directory,
    ''' replacing any old file, and opens it in Notepad.
    ''' </summary>
    Private Sub btnPending_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPending.Click


        Dim sSQL As String
        Dim rsRecordset As ADODB.Recordset = Nothing
        Dim fpendingStream As StreamWriter = Nothing
        Dim sData As String = ""

        Windows.Forms.Cursor.Current = Cursors.WaitCursor


        Try

            OpenDB_Connection()

            Try
                ' A temporary table left from an earlier run is dropped first, or SELECT INTO
                ' would fail. The error for a table that does not exist ends with "_temp' does not
                ' exist." and is not logged, while any other error is.
                activeConn.Execute("DROP TABLE tbl_Prescheduled_temp")
                Sleep(500)
            Catch ex As Exception
                If Not ex.Message.EndsWith("_temp' does not exist.") Then
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
                End If
            End Try
            If IO.File.Exists("PendingOverrides.log") Then IO.File.Delete("PendingOverrides.log")

            fpendingStream = New System.IO.StreamWriter("PendingOverrides.log", False)

            ' The query takes every later date, plus today's overrides whose start time is at or
            ' after one minute from now. For example, at 14:30:20 today's cutoff is 14:31:20,
            ' written in the culture's long time format.
            Dim dtEndDate As Date = Now.Date

            Dim dtStartDate As Date = DateAdd("N", 1, DateTime.Now)

            ' this SQL looks at all the overrides scheduled for the future (NOW until the end of time)...
            sSQL = "SELECT fEndTime, fEndDate, fOPCTagName, TZ.fName AS ZoneName, TZ.fZoneNumber, fDeviceAddress, " & _
                    " fInstanceNumber, fTimeDuration, fDurationMinutes, fObjectCode, fAttribute, fStartDate, fStartTime, " & _
                    " fCallConfirmedTime, fCallConfirmedDate, fExecuteTryCount, fType, TEO.fPK as fPK " & _
                    " INTO tbl_Prescheduled_temp FROM tbl_Executed_Overrides TEO INNER JOIN tbl_Zone TZ ON TEO.rZone = TZ.fPK " & _
                    " WHERE fExecuted = 0 AND (fCancelled IS NULL OR fCancelled = 0) AND " & _
                    " (fExecuteTryCount IS NULL OR fExecuteTryCount <= " & MAX_RETRY_COUNT & ") AND " & _
                    " (fStartDate > #" & dtEndDate & "#  OR (fStartDate = #" & dtEndDate & "# " & _
                    " AND fStartTime >= #" & dtStartDate.ToString("T") & "#))" & _
                    " ORDER BY fStartDate, fStartTime"


            ' SELECT INTO builds tbl_Prescheduled_temp, and it is then read back in start order.
            activeConn.Execute(sSQL)

            rsRecordset = activeConn.Execute("SELECT * FROM tbl_Prescheduled_temp")

            Do While Not rsRecordset.EOF

                Dim iTimeDuration = 0
                If Not IsDBNull(rsRecordset.Fields("fTimeDuration").Value) Then
                    iTimeDuration = rsRecordset.Fields("fTimeDuration").Value
                End If
                Dim iDurationMinutes = 0
                If Not IsDBNull(rsRecordset.Fields("fDurationMinutes").Value) Then
                    iDurationMinutes = rsRecordset.Fields("fDurationMinutes").Value
                End If

                Dim dtStartDate2 As Date = rsRecordset.Fields("fStartDate").Value
                Dim dtStartTime2 As Date = rsRecordset.Fields("fStartTime").Value
                Dim dtStart As Date = New Date(dtStartDate2.Year, dtStartDate2.Month, dtStartDate2.Day, dtStartTime2.Hour, dtStartTime2.Minute, 0)


                Dim sTimeString As String = getTimeString(iTimeDuration, iDurationMinutes)

                ' Only scheduled overrides are written. Pending immediate and curtailment rows are
                ' read but skipped.
                If rsRecordset.Fields("fType").Value = SCHEDULED_OVERRIDE Then
                    sData = sTimeString & " on " & rsRecordset.Fields("fStartDate").Value & " at " & rsRecordset.Fields("fStartTime").Value & " for Zone #" & rsRecordset.Fields("fZoneNumber").Value & " (" & rsRecordset.Fields("ZoneName").Value & ")"
                    fpendingStream.WriteLine(sData)
                End If

                rsRecordset.MoveNext()
            Loop
            ' The stream is closed before Notepad opens so that all lines are flushed. The second
            ' Close in Finally does nothing to a closed StreamWriter. If the writer was never
            ' created, that Close throws on Nothing and the exception is logged.
            fpendingStream.Close()
            If System.IO.File.Exists("PendingOverrides.log") Then Process.Start("Notepad.exe", "PendingOverrides.log")
        Catch ex As Exception
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
        Finally
            Try ' close the export stream
                fpendingStream.Close()
            Catch ex As Exception
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
            End Try

            Try ' close the databases
                rsRecordset.Close()
            Catch ex As Exception
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
            End Try
            ' Delete the temporary table
            Try
                activeConn.Execute("DROP TABLE tbl_Prescheduled_temp")
            Catch ex As Exception
                If Not ex.Message.EndsWith("_temp' does not exist.") Then
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
                End If
            End Try
            If activeConn.State Then activeConn.Close()
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try

    End Sub


    ''' <summary>
    ''' This builds OverrideHistory.log in the working directory from executed, uncancelled
    ''' overrides with 5 or fewer tries, then opens it in Notepad.
    ''' </summary>
    Sub showHistory()
        Dim sSQL As String
        Dim rsRecordset As ADODB.Recordset = Nothing
        Dim fhistoryStream As StreamWriter = Nothing
        Dim sData As String = ""

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Try

            OpenDB_Connection()

            Try
                activeConn.Execute("DROP TABLE tbl_History_temp")
                Sleep(500)
            Catch ex As Exception
                If Not ex.Message.EndsWith("_temp' does not exist.") Then
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
                End If
            End Try


            If System.IO.File.Exists("OverrideHistory.log") Then System.IO.File.Delete("OverrideHistory.log")
            fhistoryStream = New System.IO.StreamWriter("OverrideHistory.log", False)

            ' Scheduled overrides are kept when their execute date is after the day nine days back
            ' and they ran before the current time, so with today as day D they span D-8 through
            ' now. Immediate overrides of any date are all included.
            Dim dtStartTime As Date = DateAdd(DateInterval.Day, -9, DateAndTime.Now.Date)
            Dim dtEndTime As DateTime = DateTime.Now
            Dim sEndTime As String = dtEndTime.ToString("T")

            '       and we read all of the history records
            sSQL = "SELECT fEndTime, fEndDate, fOPCTagName, TZ.fName AS ZoneName, TZ.fZoneNumber, fDeviceAddress, " & _
                   " fInstanceNumber, fTimeDuration, fDurationMinutes, fObjectCode, fAttribute, fSchedulerExecuteDate, " & _
                   " fSchedulerExecuteTime, fStartTime, fStartDate, " & _
                   " fCallConfirmedTime, fCallConfirmedDate, fExecuteTryCount, fType, TEO.fPK as fPK " & _
                   " INTO tbl_History_temp FROM tbl_Executed_Overrides TEO INNER JOIN tbl_Zone TZ " & _
                   " ON TEO.rZone = TZ.fPK " & _
                   " WHERE fExecuted = 1 AND (fCancelled IS NULL OR fCancelled = 0) AND " & _
                   " (fExecuteTryCount IS NULL OR fExecuteTryCount <= " & MAX_RETRY_COUNT & ") AND " & _
                   " ((fType = " & SCHEDULED_OVERRIDE & " AND (fSchedulerExecuteDate > #" & dtStartTime.ToString("d") & "# AND " & _
                                                           " ((fSchedulerExecuteDate < #" & dtEndTime.ToString("d") & "#) OR " & _
                                                              " (fSchedulerExecuteDate = #" & dtEndTime.ToString("d") & "# AND " & _
                                                                " fSchedulerExecuteTime < #" & sEndTime & "#)))) OR " & _
                           "fType = " & IMMEDIATE_OVERRIDE & ") " & _
                    " ORDER BY fStartDate DESC, fStartTime DESC"

            activeConn.Execute(sSQL)
            rsRecordset = activeConn.Execute("SELECT * FROM tbl_History_temp")


            Do While Not rsRecordset.EOF
                Dim iTimeDuration = 0
                If Not IsDBNull(rsRecordset.Fields("fTimeDuration").Value) Then
                    iTimeDuration = rsRecordset.Fields("fTimeDuration").Value
                End If
                Dim iDurationMinutes = 0
                If Not IsDBNull(rsRecordset.Fields("fDurationMinutes").Value) Then
                    iDurationMinutes = rsRecordset.Fields("fDurationMinutes").Value
                End If

                Dim sTimeString As String = getTimeString(iTimeDuration, iDurationMinutes)

                sData = sTimeString & " on " & rsRecordset.Fields("fSchedulerExecuteDate").Value & " at " & rsRecordset.Fields("fSchedulerExecuteTime").Value & " for Zone #" & rsRecordset.Fields("fZoneNumber").Value & " (" & rsRecordset.Fields("ZoneName").Value & ")"

                If rsRecordset.Fields("fType").Value = SCHEDULED_OVERRIDE Then
                    Dim dtExecuteDate As Date = rsRecordset.Fields("fSchedulerExecuteDate").Value
                    Dim dtExecuteTime As Date = rsRecordset.Fields("fSchedulerExecuteTime").Value
                    Dim dtExecute As Date = New Date(dtExecuteDate.Year, dtExecuteDate.Month, dtExecuteDate.Day, dtExecuteTime.Hour, dtExecuteTime.Minute, 0)

                    ' Scheduled lines show the scheduler's execute date and time, while immediate
                    ' lines show the requested start date and time.
                    sData = "SCHEDULED " & sTimeString & " on " & rsRecordset.Fields("fSchedulerExecuteDate").Value & _
                      " at " & rsRecordset.Fields("fSchedulerExecuteTime").Value & " for Zone #" & rsRecordset.Fields("fZoneNumber").Value & _
                      " (" & rsRecordset.Fields("ZoneName").Value & ")"
                Else
                    sData = "IMMEDIATE " & sTimeString & " on " & rsRecordset.Fields("fStartDate").Value & _
                       " at " & rsRecordset.Fields("fStartTime").Value & " for Zone #" & rsRecordset.Fields("fZoneNumber").Value & _
                      " (" & rsRecordset.Fields("ZoneName").Value & ")"

                End If
                fhistoryStream.WriteLine(sData)

                rsRecordset.MoveNext()
            Loop
            fhistoryStream.Close()
            If System.IO.File.Exists("OverrideHistory.log") Then
                Process.Start("Notepad.exe", "OverrideHistory.log")
            End If
        Catch ex As Exception
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
        Finally
            Try ' close the export stream
                fhistoryStream.Close()
            Catch ex As Exception
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
            End Try

            Try ' close the databases
                rsRecordset.Close()
            Catch ex As Exception
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
            End Try
            ' Delete the temporary table
            Try
                activeConn.Execute("DROP TABLE tbl_History_temp")
            Catch ex As Exception
                If Not ex.Message.EndsWith("_temp' does not exist.") Then
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
                End If
            End Try
            If activeConn.State Then activeConn.Close()
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try

    End Sub

    Private Sub btnHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHistory.Click
        showHistory()
    End Sub

    ''' <summary>
    ''' Exports overrides that never executed, were not cancelled, and reached the retry limit, then
    ''' opens FailureHistory.log in Notepad.
    ''' </summary>
    Private Sub btnFailed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFailed.Click

        Dim sSQL As String
        Dim ffailureStream As StreamWriter = Nothing

        showHourglassPointer()

        Try

            OpenDB_Connection()

            Try
                activeConn.Execute("DROP TABLE tbl_Failed_temp")
                Sleep(500)
            Catch ex As Exception
                If Not ex.Message.EndsWith("_temp' does not exist.") Then
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
                End If
            End Try

            If System.IO.File.Exists("FailureHistory.log") Then System.IO.File.Delete("FailureHistory.log")
            ffailureStream = New System.IO.StreamWriter("FailureHistory.log", False)

            '       and we read all of the history records
            sSQL = "SELECT fEndTime, fEndDate, fOPCTagName, TZ.fName AS ZoneName, TZ.fZoneNumber, fDeviceAddress, " & _
                    " fInstanceNumber, fTimeDuration, fDurationMinutes, fObjectCode, fAttribute, fSchedulerExecuteDate, " & _
                    " fSchedulerExecuteTime, fStartTime, fStartDate, " & _
                    " fCallConfirmedTime, fCallConfirmedDate, fExecuteTryCount, fType, TEO.fPK as fPK " & _
                    " INTO tbl_Failed_temp FROM tbl_Executed_Overrides TEO INNER JOIN tbl_Zone TZ " & _
                    " ON TEO.rZone = TZ.fPK " & _
                    " WHERE fExecuted = 0 AND (fCancelled IS NULL OR fCancelled = 0) AND " & _
                    " NOT (fExecuteTryCount IS NULL OR fExecuteTryCount < " & MAX_RETRY_COUNT & ") " & _
                    " ORDER BY fStartDate DESC, fStartTime DESC"


            ' showRequestHistory runs the SELECT INTO, writes the lines and drops the temporary
            ' table. This handler keeps ownership of the stream and of closing the connection.
            showRequestHistory(sSQL, "tbl_Failed_temp", ffailureStream)
            ffailureStream.Close()

            If System.IO.File.Exists("FailureHistory.log") Then
                Process.Start("Notepad.exe", "FailureHistory.log")

            End If
        Catch ex As Exception
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
        Finally
            Try ' close the export stream
                ffailureStream.Close()
            Catch ex As Exception
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
            End Try

            If activeConn.State Then activeConn.Close()
            showStandardPointer()
        End Try
    End Sub


    ''' <summary>
    ''' This runs the given SELECT INTO, reads every row of sTableName into theFile as "SCHEDULED"
    ''' or "IMMEDIATE" lines, and always closes the recordset and drops the table. The dropped-table
    ''' error is ignored only when the table name ends with "_temp", as in the shown caller.
    ''' </summary>
    Sub showRequestHistory(ByVal thisSQL As String, ByVal sTableName As String, ByRef theFile As StreamWriter)
        Dim rsRecordset As ADODB.Recordset = Nothing
        Dim sData As String = ""

        Try

            activeConn.Execute(thisSQL)
            rsRecordset = activeConn.Execute("SELECT * FROM " & sTableName)

            Do While Not rsRecordset.EOF
                Dim iTimeDuration = 0
                If Not IsDBNull(rsRecordset.Fields("fTimeDuration").Value) Then
                    iTimeDuration = rsRecordset.Fields("fTimeDuration").Value
                End If
                Dim iDurationMinutes = 0
                If Not IsDBNull(rsRecordset.Fields("fDurationMinutes").Value) Then
                    iDurationMinutes = rsRecordset.Fields("fDurationMinutes").Value
                End If

                Dim sTimeString As String = getTimeString(iTimeDuration, iDurationMinutes)

                sData = sTimeString & " on " & rsRecordset.Fields("fSchedulerExecuteDate").Value & " at " & rsRecordset.Fields("fSchedulerExecuteTime").Value & " for Zone #" & rsRecordset.Fields("fZoneNumber").Value & " (" & rsRecordset.Fields("ZoneName").Value & ")"

                If rsRecordset.Fields("fType").Value = SCHEDULED_OVERRIDE Then
                    Dim dtExecuteDate As Date = rsRecordset.Fields("fSchedulerExecuteDate").Value
                    Dim dtExecuteTime As Date = rsRecordset.Fields("fSchedulerExecuteTime").Value
                    Dim dtExecute As Date = New Date(dtExecuteDate.Year, dtExecuteDate.Month, dtExecuteDate.Day, dtExecuteTime.Hour, dtExecuteTime.Minute, 0)

                    sData = "SCHEDULED " & sTimeString & " on " & rsRecordset.Fields("fSchedulerExecuteDate").Value & _
                      " at " & rsRecordset.Fields("fSchedulerExecuteTime").Value & " for Zone #" & rsRecordset.Fields("fZoneNumber").Value & _
                      " (" & rsRecordset.Fields("ZoneName").Value & ")"

                Else
                    sData = "IMMEDIATE " & sTimeString & " on " & rsRecordset.Fields("fStartDate").Value & _
                       " at " & rsRecordset.Fields("fStartTime").Value & " for Zone #" & rsRecordset.Fields("fZoneNumber").Value & _
                      " (" & rsRecordset.Fields("ZoneName").Value & ")"
                End If
                theFile.WriteLine(sData)

                rsRecordset.MoveNext()
            Loop
        Catch ex As Exception
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
            IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
        Finally

            Try ' close the databases
                rsRecordset.Close()
            Catch ex As Exception
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
                IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
            End Try
            ' Delete the temporary table
            Try
                activeConn.Execute("DROP TABLE " & sTableName)
            Catch ex As Exception
                If Not ex.Message.EndsWith("_temp' does not exist.") Then
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.Message)
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString)
                    IO.File.AppendAllText(logFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.StackTrace)
                End If
            End Try
        End Try

    End Sub

    Private Sub picboxExpandCollapse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picboxExpandCollapse.Click
        ' A Tag of -1 means the window is at full height, and a click shrinks it to 50 pixels
        ' below the lowest optional control that is visible. Any other Tag value, including the
        ' one the form starts with, restores the 556-pixel height.
        If picboxExpandCollapse.Tag = -1 Then
            picboxExpandCollapse.Image = My.Resources.expand
            picboxExpandCollapse.Tag = 1
            If cbMonitorWebLink.Visible Or lblModem.Visible Then
                If cbMonitorWebLink.Visible Then
                    Height = cbMonitorWebLink.Bottom + 50
                Else
                    Height = lblModem.Bottom + 50
                End If
            Else
                Height = lblDBcon.Bottom + 50
            End If
        Else
            picboxExpandCollapse.Image = My.Resources.shrink1
            picboxExpandCollapse.Tag = -1
            Height = 556
        End If
    End Sub

    Private Sub picboxMinimize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picboxMinimize.Click
        WindowState = FormWindowState.Minimized
    End Sub
End Class
