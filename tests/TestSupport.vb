Imports System.Globalization
Imports System.IO
Imports System.Reflection

' The tests change the working folder, so none of them run in parallel.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test runs in a new working folder, where the window's Windows paths are plain file names,
''' on a database made from the schema that ships with the program. The licence check refuses
''' here, so the tests start behind it: they create the window without showing it and call its
''' handlers.
''' </summary>
Public Module TestSupport
    Public Const DB_FILE As String = "c:\ZoneDial\DB\ZoneDial.mdb"
    Public Const SCHEDULED As Integer = 0, IMMEDIATE As Integer = 1, CURTAIL As Integer = 2
    Public Const ZONE_ROW As String = "INSERT INTO tbl_Zone (fPK, fName, fZoneNumber) VALUES (1, 'Gym', 7)"

    Public ReadOnly Property LogFile As String
        Get
            Return "c:\ZoneDial\Logs\Status_Window" & Format(Now, "_MM_dd_yyyy") & ".log"
        End Get
    End Property

    Public Sub UseNewWorkingFolder()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "zonedial-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Environment.CurrentDirectory = folder
    End Sub

    Public Sub CreateDatabase(ParamArray statements As String())
        File.WriteAllBytes(DB_FILE, New Byte() {})
        RunSql(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ZoneDial.sql")))
        RunSql(statements)
    End Sub

    Public Sub RunSql(ParamArray statements As String())
        Dim conn As New ADODB.Connection
        conn.Open("Data Source=" & DB_FILE)
        For Each statement As String In statements
            conn.Execute(statement)
        Next
        conn.Close()
    End Sub

    ''' <summary>A date as the database stores it.</summary>
    Public Function Stored(ByVal value As Date) As String
        Return "'" & value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
    End Function

    ''' <summary>A time alone, as Jet keeps it.</summary>
    Public Function TimeOnly(ByVal value As Date) As Date
        Return New Date(1899, 12, 30).Add(value.TimeOfDay)
    End Function

    ''' <summary>An override of 1 hour 30 minutes for zone #7 (Gym).</summary>
    Public Function OverrideRow(ByVal pk As Integer, ByVal type As Integer, ByVal executed As Integer, ByVal tries As String,
                                ByVal start As Date, ByVal executeAt As Date, Optional ByVal cancelled As String = "NULL") As String
        Return "INSERT INTO tbl_Executed_Overrides (fPK, rZone, fType, fExecuted, fCancelled, fExecuteTryCount, fTimeDuration, " &
               "fDurationMinutes, fStartDate, fStartTime, fSchedulerExecuteDate, fSchedulerExecuteTime, fOPCTagName, " &
               "fDeviceAddress, fInstanceNumber, fObjectCode, fAttribute) VALUES (" & pk & ", 1, " & type & ", " & executed &
               ", " & cancelled & ", " & tries & ", 1, 30, " & Stored(start.Date) & ", " & Stored(TimeOnly(start)) & ", " &
               Stored(executeAt.Date) & ", " & Stored(TimeOnly(executeAt)) & ", 'ZD_TAG', '1200', 3, 5, 85)"
    End Function

    ''' <summary>The window as Main_Load leaves it behind the licence check.</summary>
    Public Function NewWindow() As Main
        Return New Main() With {.logFileName = LogFile}
    End Function

    Public Sub RunHandler(ByVal window As Main, ByVal handlerName As String, Optional ByVal e As EventArgs = Nothing)
        GetType(Main).GetMethod(handlerName, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(window, New Object() {window, If(e, EventArgs.Empty)})
    End Sub

    Public Sub SetField(ByVal window As Main, ByVal fieldName As String, ByVal value As Object)
        GetType(Main).GetField(fieldName, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(window, value)
    End Sub

    ''' <summary>Runs a heartbeat that reads back to midnight, so that the tests pass at any hour.</summary>
    Public Sub Tick(ByVal window As Main)
        SetField(window, "bFirstTime", False)
        SetField(window, "dtLastUpdateTime", Now.Date)
        RunHandler(window, "timerHeartbeat_Tick")
    End Sub

    Public Function LabelText(ByVal window As Main, ByVal labelName As String) As String
        Return window.Controls(labelName).Text
    End Function

    Public Function EventLog(ByVal window As Main) As List(Of String)
        Return window.listMainWindow.Items.Cast(Of String)().ToList()
    End Function
End Module
