' Loads saved settings into the controls when the form is built, writes them back when OK is
' clicked, and can test a MySQL connection string without saving it. The ConfigService is the only
' store. SaveConfig reloads the current config and overwrites just the fields this form edits, so
' other values in that object are kept. Cancel closes the dialog through the designer's
' DialogResult.Cancel and saves nothing.
Imports PLCMacPrintTool.Services
Imports PLCMacPrintTool.Models
Imports MySql.Data.MySqlClient

Namespace Forms
Public Class SettingsForm
    Private ReadOnly _config As ConfigService

    ''' <summary>
    ''' _config must be set before LoadConfig runs, and InitializeComponent must run before any
    ''' control text is assigned.
    ''' </summary>
    Public Sub New(config As ConfigService)
        _config = config
        InitializeComponent()

        lblDbNote.Text = "说明:" & vbCrLf &
            "程序直接连接MySQL数据库(ipc_device_information)，通过 DeviceMacRegistry 表查重和注册。" & vbCrLf &
            "建表SQL:" & vbCrLf &
            "CREATE TABLE DeviceMacRegistry (" & vbCrLf &
            "  Id BIGINT AUTO_INCREMENT PRIMARY KEY," & vbCrLf &
            "  MacAddress VARCHAR(17) NOT NULL UNIQUE," & vbCrLf &
            "  Sn VARCHAR(64) NOT NULL DEFAULT ''," & vbCrLf &
            "  Model VARCHAR(64) DEFAULT ''," & vbCrLf &
            "  PrintedBy VARCHAR(64) DEFAULT ''," & vbCrLf &
            "  PrintedAt DATETIME," & vbCrLf &
            "  Status TINYINT DEFAULT 0," & vbCrLf &
            "  CreateTime DATETIME," & vbCrLf &
            "  UpdateTime DATETIME" & vbCrLf &
            ") ENGINE=InnoDB DEFAULT CHARSET=utf8;"

        lblRtspTplNote.Text = "可用变量: {user} {pass} {ip}" & vbCrLf &
            "例如: rtsp://{user}:{pass}@{ip}:554/h264/ch1/main/av_stream"

        ' These starting values are replaced when LoadConfig runs at the end of the constructor.
        txtConnString.Text = "server=10.8.8.208;database=ipc_device_information;charset=utf8;uid=dbuser;pwd=<db-password>;port=16036"
        txtRtspUser.Text = "admin"
        txtRtspPass.Text = "<rtsp-password>"

        ' Errors never escape this async lambda, because OnTestConnAsync catches every exception
        ' itself.
        AddHandler btnTestConn.Click, Async Sub() Await OnTestConnAsync()
        AddHandler btnOk.Click, AddressOf OnOk
        LoadConfig()
    End Sub

    ''' <summary>
    ''' SaveConfig runs first, so the caller reads saved values once the dialog returns OK. If Save
    ''' throws, the dialog stays open.
    ''' </summary>
    Private Sub OnOk(sender As Object, e As EventArgs)
        SaveConfig()
        DialogResult = DialogResult.OK
    End Sub

    Private Sub LoadConfig()
        Dim c = _config.Load()
        txtConnString.Text = c.Database.ConnectionString
        txtRtspUser.Text = c.Rtsp.Username
        txtRtspPass.Text = c.Rtsp.Password
        txtRtspTemplate.Text = c.Rtsp.UrlTemplate
        txtOperator.Text = c.App.LastOperator
        chkAutoSwitch.Checked = c.App.AutoSwitchNext
    End Sub

    Private Sub SaveConfig()
        Dim c = _config.Load()
        c.Database.ConnectionString = txtConnString.Text.Trim()
        c.Rtsp.Username = txtRtspUser.Text.Trim()
        ' The password is not trimmed, so leading and trailing spaces are kept.
        c.Rtsp.Password = txtRtspPass.Text
        c.Rtsp.UrlTemplate = txtRtspTemplate.Text.Trim()
        c.App.LastOperator = txtOperator.Text.Trim()
        c.App.AutoSwitchNext = chkAutoSwitch.Checked
        _config.Save(c)
    End Sub

    ''' <summary>
    ''' The button is disabled so tests cannot overlap, and Finally re-enables it on both success
    ''' and failure. The test uses the typed text, not the saved value.
    ''' </summary>
    Private Async Function OnTestConnAsync() As Task
        btnTestConn.Enabled = False
        lblConnStatus.Text = "测试中..."
        lblConnStatus.ForeColor = Color.Gray
        Try
            Using conn As New MySqlConnection(txtConnString.Text.Trim())
                Await conn.OpenAsync()
                lblConnStatus.Text = "✅ 连接成功"
                lblConnStatus.ForeColor = Color.Green
            End Using
        Catch ex As Exception
            ' This also catches a malformed connection string, which the MySqlConnection
            ' constructor throws on.
            lblConnStatus.Text = $"❌ {ex.Message}"
            lblConnStatus.ForeColor = Color.Red
        Finally
            btnTestConn.Enabled = True
        End Try
    End Function
End Class
End Namespace
