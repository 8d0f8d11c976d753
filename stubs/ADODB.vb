' Stand-in for ADO (ADODB) with the Jet provider: just the members the status window calls,
' handing on to SQLite through Mono.Data.Sqlite. The file that the connection string's Data
' Source names is the SQLite database. The Jet SQL that the window sends is translated here:
' #...# date and time literals and SELECT ... INTO. Dates are stored as text
' 'yyyy-MM-dd HH:mm:ss' (a time alone falls on 30 Dec 1899, as in Jet) and read back as Date.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace ADODB

    Public Enum ConnectModeEnum
        adModeShareDenyNone = 16
    End Enum

    Public Class Connection
        Private Const STORED_DATE_FORMAT As String = "yyyy-MM-dd HH:mm:ss"
        Private sqliteConn As SqliteConnection

        Public Property Mode As ConnectModeEnum

        ''' <summary>1 while open, 0 when closed.</summary>
        Public ReadOnly Property State As Integer
            Get
                Return If(sqliteConn Is Nothing, 0, 1)
            End Get
        End Property

        ''' <summary>Opens the SQLite file named by Data Source. A missing file fails, as with Jet.</summary>
        Public Sub Open(ByVal connectionString As String)
            Dim dataSource As String = Regex.Match(connectionString, "Data Source=([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value
            Dim newConn As New SqliteConnection("Data Source=" & dataSource & ";FailIfMissing=True")
            newConn.Open()
            sqliteConn = newConn
        End Sub

        Public Sub Close()
            If sqliteConn IsNot Nothing Then sqliteConn.Dispose()
            sqliteConn = Nothing
        End Sub

        ''' <summary>Runs any statement and returns its rows.</summary>
        Public Function Execute(ByVal commandText As String) As Recordset
            Using command As New SqliteCommand(TranslateJetSql(commandText), sqliteConn)
                Try
                    Using reader As SqliteDataReader = command.ExecuteReader()
                        Return New Recordset(reader)
                    End Using
                Catch ex As SqliteException
                    Dim drop As Match = Regex.Match(commandText, "^\s*DROP\s+TABLE\s+(\w+)", RegexOptions.IgnoreCase)
                    If drop.Success AndAlso ex.Message.Contains("no such table") Then
                        Throw New Exception("Table '" & drop.Groups(1).Value & "' does not exist.", ex)
                    End If
                    Throw
                End Try
            End Using
        End Function

        Private Shared Function TranslateJetSql(ByVal jetSql As String) As String
            Dim sql As String = Regex.Replace(jetSql, "#([^#]*)#", Function(m) "'" & ParseJetDate(m.Groups(1).Value).ToString(STORED_DATE_FORMAT, CultureInfo.InvariantCulture) & "'")
            Return Regex.Replace(sql, "^\s*SELECT\s+(.*?)\s+INTO\s+(\w+)\s+FROM\s", "CREATE TABLE $2 AS SELECT $1 FROM ", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        End Function

        ''' <summary>Reads a Jet literal in US order whatever the locale; a time alone falls on 30 Dec 1899.</summary>
        Private Shared Function ParseJetDate(ByVal literal As String) As Date
            Dim value As Date = Date.Parse(literal.Trim(), CultureInfo.InvariantCulture, DateTimeStyles.NoCurrentDateDefault)
            If value.Date = Date.MinValue Then value = New Date(1899, 12, 30).Add(value.TimeOfDay)
            Return value
        End Function

        Friend Shared Function ReadStoredValue(ByVal value As Object) As Object
            Dim text As String = TryCast(value, String)
            Dim stored As Date
            If text IsNot Nothing AndAlso Date.TryParseExact(text, STORED_DATE_FORMAT, CultureInfo.InvariantCulture, DateTimeStyles.None, stored) Then Return stored
            Return value
        End Function
    End Class

    Public Class Recordset
        Private ReadOnly columnNames As New List(Of String)
        Private ReadOnly rows As New List(Of Object())
        Private position As Integer = 0

        Friend Sub New(ByVal reader As SqliteDataReader)
            For i As Integer = 0 To reader.FieldCount - 1
                columnNames.Add(reader.GetName(i))
            Next
            Do While reader.Read()
                Dim row(reader.FieldCount - 1) As Object
                For i As Integer = 0 To reader.FieldCount - 1
                    row(i) = Connection.ReadStoredValue(reader.GetValue(i))
                Next
                rows.Add(row)
            Loop
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return position >= rows.Count
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(columnNames, rows(position))
            End Get
        End Property

        Public Sub MoveNext()
            position += 1
        End Sub

        Public Sub MoveFirst()
            position = 0
        End Sub

        Public Sub Close()
            rows.Clear()
        End Sub
    End Class

    Public Class Fields
        Private ReadOnly columnNames As List(Of String)
        Private ReadOnly row As Object()

        Friend Sub New(ByVal columnNames As List(Of String), ByVal row As Object())
            Me.columnNames = columnNames
            Me.row = row
        End Sub

        ''' <summary>Finds a column whatever its case.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As Field
            Get
                Dim index As Integer = columnNames.FindIndex(Function(c) String.Equals(c, name, StringComparison.OrdinalIgnoreCase))
                If index < 0 Then Throw New ArgumentException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                Return New Field(row(index))
            End Get
        End Property
    End Class

    Public Class Field
        Private ReadOnly fieldValue As Object

        Friend Sub New(ByVal value As Object)
            fieldValue = value
        End Sub

        ''' <summary>DBNull for NULL.</summary>
        Public ReadOnly Property Value As Object
            Get
                Return fieldValue
            End Get
        End Property
    End Class

End Namespace
