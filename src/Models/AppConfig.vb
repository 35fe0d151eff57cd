' Groups the tool's settings into database, printer, RTSP and application sections, each created
' with defaults so that no section is Nothing after construction.
Namespace Models

Public Class AppConfig
    Public Property Database As New DatabaseConfig()
    Public Property Printer As New PrintConfig()
    Public Property Rtsp As New RtspConfig()
    Public Property App As New AppSettings()
End Class

Public Class DatabaseConfig
    Public Property ConnectionString As String = "server=10.8.8.208;database=ipc_device_information;charset=utf8;uid=<db_user>;pwd=<db_password>;port=16036"
    ''' <summary>
    ''' Database use is switched off by leaving ConnectionString blank or whitespace; there is no
    ''' separate flag.
    ''' </summary>
    Public ReadOnly Property Enabled As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(ConnectionString)
        End Get
    End Property
End Class

Public Class RtspConfig
    Public Property Username As String = "admin"
    Public Property Password As String = "admin"
    ''' <summary>
    ''' The {user}, {pass} and {ip} placeholders must be replaced by the caller, because this class
    ''' does no substitution.
    ''' </summary>
    Public Property UrlTemplate As String = "rtsp://{user}:{pass}@{ip}:554/h264/ch1/main/av_stream"
End Class

Public Class AppSettings
    Public Property Language As String = "zh-CN"
    Public Property LastOperator As String = String.Empty
    Public Property AutoSwitchNext As Boolean = True
End Class

End Namespace
