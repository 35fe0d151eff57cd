' Keeps a SQLite file, macprint.db, in a MacPrintTool folder under the user's application data
' directory, holding one connection open from construction until Dispose. The constructor creates
' the folder, opens the file and runs Initialize, so every other method can assume both tables
' exist. PrintLog is an append-only history of prints. LocalMacCache holds at most one row per
' MAC; AddMacCache overwrites it and IsMacCached queries it.
Imports System.Data.SQLite
Imports System.IO
Imports PLCMacPrintTool.Models

Namespace Infrastructure

    ''' <summary>
    ''' Manages the local SQLite database for print logs and MAC cache.
    ''' </summary>
    Public Class LocalDb
        Implements IDisposable

        ''' <summary>
        ''' Opened once in the constructor and reused by every command until Dispose closes it.
        ''' </summary>
        Private ReadOnly _conn As SQLiteConnection

        Public Sub New()
            Dim dbDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "MacPrintTool")
            Directory.CreateDirectory(dbDir)

            Dim dbPath As String = Path.Combine(dbDir, "macprint.db")
            _conn = New SQLiteConnection($"Data Source={dbPath};Version=3;")
            _conn.Open()
            Initialize()
        End Sub

        Private Sub Initialize()
            Using cmd As SQLiteCommand = _conn.CreateCommand()
                ' IF NOT EXISTS makes this a no-op on an existing file; both statements run in a
                ' single ExecuteNonQuery call.
                cmd.CommandText = "CREATE TABLE IF NOT EXISTS PrintLog (" &
                    "    Id INTEGER PRIMARY KEY AUTOINCREMENT, " &
                    "    MacAddress TEXT NOT NULL, " &
                    "    Sn TEXT, " &
                    "    Model TEXT, " &
                    "    Operator TEXT, " &
                    "    PrintedAt TEXT NOT NULL, " &
                    "    CloudAction TEXT " &
                    "); " &
                    "CREATE TABLE IF NOT EXISTS LocalMacCache (" &
                    "    MacAddress TEXT PRIMARY KEY, " &
                    "    Sn TEXT, " &
                    "    CheckedAt TEXT NOT NULL " &
                    ");"
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>
        ''' Add a print log entry.
        ''' </summary>
        Public Sub AddPrintLog(device As DeviceInfo, op As String, cloudAction As String)
            Using cmd As SQLiteCommand = _conn.CreateCommand()
                cmd.CommandText = "INSERT INTO PrintLog (MacAddress, Sn, Model, Operator, PrintedAt, CloudAction) " &
                                  "VALUES (@mac, @sn, @model, @op, @time, @action)"
                cmd.Parameters.AddWithValue("@mac", device.MacAddress)
                ' A missing serial or model is stored as an empty string rather than NULL.
                cmd.Parameters.AddWithValue("@sn", If(device.Sn, ""))
                cmd.Parameters.AddWithValue("@model", If(device.Model, ""))
                cmd.Parameters.AddWithValue("@op", op)
                ' Local time in a fixed-width format, so sorting PrintedAt as text gives
                ' chronological order.
                cmd.Parameters.AddWithValue("@time", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
                cmd.Parameters.AddWithValue("@action", cloudAction)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>
        ''' Check if a MAC is already in the local cache.
        ''' </summary>
        Public Function IsMacCached(mac As String) As Boolean
            Using cmd As SQLiteCommand = _conn.CreateCommand()
                ' SQLite's default text comparison is case-sensitive. The MAC must match its
                ' stored form exactly, e.g. uppercase with colons as FormatMac produces.
                cmd.CommandText = "SELECT COUNT(*) FROM LocalMacCache WHERE MacAddress = @mac"
                cmd.Parameters.AddWithValue("@mac", mac)
                Dim count As Integer = Convert.ToInt32(cmd.ExecuteScalar())
                Return count > 0
            End Using
        End Function

        ''' <summary>
        ''' Add a MAC to the local cache.
        ''' </summary>
        Public Sub AddMacCache(mac As String, sn As String)
            Using cmd As SQLiteCommand = _conn.CreateCommand()
                ' MacAddress is the primary key, so a repeated MAC replaces its row and refreshes
                ' Sn and CheckedAt instead of failing.
                cmd.CommandText = "INSERT OR REPLACE INTO LocalMacCache (MacAddress, Sn, CheckedAt) " &
                                  "VALUES (@mac, @sn, @time)"
                cmd.Parameters.AddWithValue("@mac", mac)
                cmd.Parameters.AddWithValue("@sn", If(sn, ""))
                cmd.Parameters.AddWithValue("@time", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If _conn IsNot Nothing Then
                _conn.Close()
                _conn.Dispose()
            End If
        End Sub
    End Class

End Namespace
