' Appends timestamped, levelled lines to app.log in a MacPrintTool folder under the user's
' application data directory, and echoes each line to the debug output. The module constructor
' runs once before first use to create the folder and fix the path. Info, Warn and Error all pass
' through Write.
Imports System.IO

Namespace Infrastructure

    ''' <summary>
    ''' Simple file-based logger. Outputs to %APPDATA%\MacPrintTool\app.log
    ''' </summary>
    Public Module Logger

        Private ReadOnly _logPath As String
        Private ReadOnly _lockObj As New Object()

        Sub New()
            Dim dir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "MacPrintTool")
            Directory.CreateDirectory(dir)
            _logPath = Path.Combine(dir, "app.log")
        End Sub

        Public Sub Info(message As String)
            Write("INFO", message)
        End Sub

        Public Sub Warn(message As String)
            Write("WARN", message)
        End Sub

        Public Sub [Error](message As String)
            Write("ERROR", message)
        End Sub

        Private Sub Write(level As String, message As String)
            Dim line As String = $"{DateTime.Now:yyyy-MM-dd HH:mm:ss.fff} [{level}] {message}"
            Debug.WriteLine(line)
            Try
                ' The lock serializes appends from different threads in this process; any I/O
                ' failure is dropped, so logging never throws to the caller.
                SyncLock _lockObj
                    File.AppendAllText(_logPath, line & vbCrLf)
                End SyncLock
            Catch
                ' Silently ignore log write failures
            End Try
        End Sub

    End Module

End Namespace
