' Drives one device at a time from discovery to a printed label. A search fills the list and hands
' the same result to the device manager. Picking a row tells the manager to select that index, and
' its CurrentDeviceChanged event refreshes the details and starts video. Confirm copies the typed
' serial onto the current device, awaits MAC validation, prints unless the result is Rejected,
' logs the print locally, and can advance to the next index. List rows and manager devices must
' keep the same order, since rows are matched to devices by index.
Imports PLCMacPrintTool.Models
Imports PLCMacPrintTool.Services
Imports PLCMacPrintTool.Controls
Imports PLCMacPrintTool.Infrastructure

Namespace Forms
Public Class SingleDevicePage
    Inherits UserControl

    Private ReadOnly _discovery As DeviceDiscoveryService
    Private ReadOnly _deviceManager As DeviceManager
    Private ReadOnly _macValidator As MacValidator
    Private ReadOnly _printService As LabelPrintService
    Private ReadOnly _localDb As LocalDb
    Private ReadOnly _config As ConfigService

    Private _videoPlayer As VideoPlayer
    Private _txtUser As TextBox
    Private _txtPass As TextBox
    Private _hUser As Integer

    ''' <summary>
    ''' Keeps the handle and passes it to the embedded player, which the constructor always creates,
    ''' so this can be called any time after construction.
    ''' </summary>
    Public Sub SetUserHandle(ByVal hUser As Integer)
        _hUser = hUser
        _videoPlayer.SetUserHandle(hUser)
    End Sub


    Public Sub New(ByVal discovery As DeviceDiscoveryService, ByVal deviceManager As DeviceManager, ByVal macValidator As MacValidator, ByVal printService As LabelPrintService, ByVal localDb As LocalDb, ByVal config As ConfigService)
        _discovery = discovery
        _deviceManager = deviceManager
        _macValidator = macValidator
        _printService = printService
        _localDb = localDb
        _config = config

        InitializeComponent()

        ' 嵌入 VideoPlayer 到视频面板
        _videoPlayer = New VideoPlayer() With {.Dock = DockStyle.Fill}
        videoPanel.Controls.Add(_videoPlayer)

        ' 设备列表显示 DisplayText
        deviceList.DisplayMember = "DisplayText"

        ' 在左侧面板添加用户名/密码输入框
        _txtUser = New TextBox() With {
            .Location = New Point(10, 6),
            .Width = 130,
            .Font = New Font("Microsoft YaHei", 9),
            .Text = "admin"
        }
        ' The credentials are read again at each search and each video start, so edits apply to
        ' the next search or selection.
        _txtPass = New TextBox() With {
            .Location = New Point(145, 6),
            .Width = 130,
            .Font = New Font("Microsoft YaHei", 9),
            .Text = "admin",
            .UseSystemPasswordChar = True
        }
        ' The boxes sit in a strip docked between the search button and the fill-docked list, so
        ' the list does not cover them.
        Dim credPanel As New Panel() With {.Dock = DockStyle.Top, .Height = 34}
        credPanel.Controls.Add(_txtUser)
        credPanel.Controls.Add(_txtPass)
        leftPanel.Controls.Add(credPanel)
        leftPanel.Controls.SetChildIndex(credPanel, 1)

        BindEvents()
    End Sub

    Private Sub BindEvents()
        AddHandler btnSearch.Click, Async Sub() Await OnSearchAsync()
        ' The row index goes straight to the manager; this holds only because OnSearchAsync fills
        ' both from the same list in the same order.
        AddHandler deviceList.SelectedIndexChanged, Sub()
                                                       If deviceList.SelectedIndex >= 0 Then
                                                           _deviceManager.SelectDevice(deviceList.SelectedIndex)
                                                       End If
                                                   End Sub
        AddHandler _deviceManager.CurrentDeviceChanged, AddressOf OnCurrentDeviceChanged
        AddHandler btnConfirm.Click, Async Sub() Await OnConfirmAsync()
        AddHandler btnScanSn.Click, Sub()
                                         ' 扫码枪输入到 txtSn：聚焦并全选
                                         txtSn.Focus()
                                         txtSn.SelectAll()
                                     End Sub
    End Sub

    Private Sub OnCurrentDeviceChanged()
        Dim d = _deviceManager.CurrentDevice
        ' With no current device, confirm is disabled and video stops, but the labels still show
        ' the last device.
        If d Is Nothing Then
            btnConfirm.Enabled = False
            _videoPlayer.Stop()
            Return
        End If

        lblIp.Text = $"IP: {d.IpAddress}"
        lblMac.Text = $"MAC: {d.MacFormatted}"
        lblModel.Text = $"型号: {d.Model}"
        txtSn.Text = d.Sn

        ' The printer name is reread from config on every selection, so a changed printer shows at
        ' the next pick; RefreshPrinterLabel does the same on demand.
        Dim cfg = _config.Load()
        lblPrinter.Text = $"打印机: {cfg.Printer.PrinterName}"

        ' 自动播放视频
        If Not String.IsNullOrEmpty(d.OnvifAddress) Then
            Logger.Info("===== 点选设备播放 =====")
            Logger.Info($"设备: IP={d.IpAddress} MAC={d.MacFormatted} SN={d.Sn}")
            Logger.Info($"devId={d.OnvifAddress} user={_txtUser.Text.Trim()} pwd=***")
            _videoPlayer.Play(d.OnvifAddress, _txtUser.Text.Trim(), _txtPass.Text)
        End If

        btnConfirm.Enabled = True
        ' Red marks a device the validator last rejected; any other result keeps the default blue.
        btnConfirm.BackColor = If(d.CheckResult = CheckResult.Rejected, Color.Red, Color.DodgerBlue)
    End Sub

    Public Sub RefreshPrinterLabel()
        Dim cfg = _config.Load()
        lblPrinter.Text = $"打印机: {cfg.Printer.PrinterName}"
    End Sub

    Private Async Function OnSearchAsync() As Task
        ' Disabling the button stops a second search from starting while the first is awaited.
        btnSearch.Enabled = False
        lblStatus.Text = "正在搜索设备..."
        deviceList.Items.Clear()

        Dim user = _txtUser.Text.Trim()
        Dim pass = _txtPass.Text

        Logger.Info("===== 搜索设备 =====")
        Logger.Info($"参数: user={user} pwd=***")

        ' A failed search is shown in the status line and the button is enabled again.
        Try
            Dim found = Await _discovery.DiscoverAsync(user, pass)
            _deviceManager.SetDevices(found)
            For Each d In found
                deviceList.Items.Add(d)
            Next

            lblStatus.Text = $"发现 {found.Count} 台设备"
        Catch ex As Exception
            Logger.Error($"搜索异常: {ex.Message}")
            lblStatus.Text = $"❌ 搜索失败: {ex.Message}"
        End Try
        btnSearch.Enabled = True
    End Function

    Private Async Function OnConfirmAsync() As Task
        Dim d = _deviceManager.CurrentDevice
        If d Is Nothing Then Return

        btnConfirm.Enabled = False
        Try
            lblStatus.Text = "正在校验MAC..."

            ' The text box value replaces the serial set during discovery, so a scanned code wins.
            d.Sn = txtSn.Text.Trim()

            ' Only Rejected blocks printing. After a rejection, confirm is enabled again so the
            ' operator can rescan and retry.
            Dim result = Await _macValidator.CheckAsync(d, Environment.UserName)
            If result = CheckResult.Rejected Then
                MessageBox.Show($"校验失败: {d.CheckMessage}", "禁止打印",
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                btnConfirm.Enabled = True
                lblStatus.Text = d.CheckMessage
                _deviceManager.NotifyDeviceListChanged()
                Return
            End If

            ' 打印
            Dim printed = _printService.Print(d)
            If printed Then
                ' A print log is written only after a successful print, with the validator's message.
                _localDb.AddPrintLog(d, Environment.UserName, d.CheckMessage)
                lblStatus.Text = $"✅ 已打印: {d.MacFormatted}"
                _deviceManager.NotifyDeviceListChanged()

                ' 自动跳到下一个
                If _config.Load().App.AutoSwitchNext Then
                    ' Example: at index 2 of 5 devices, index 3 is selected in the manager and the
                    ' list. At index 4, 5 is not below 5, so the selection stays. Setting
                    ' SelectedIndex raises SelectedIndexChanged, which selects the same index in the
                    ' manager again.
                    Dim nextIdx = _deviceManager.CurrentIndex + 1
                    If nextIdx < _deviceManager.Devices.Count Then
                        _deviceManager.SelectDevice(nextIdx)
                        If nextIdx < deviceList.Items.Count Then
                            deviceList.SelectedIndex = nextIdx
                        End If
                    End If
                End If
            Else
                MessageBox.Show("打印失败，请检查打印机设置", "打印错误",
                    MessageBoxButtons.OK, MessageBoxIcon.Hand)
                lblStatus.Text = "❌ 打印失败"
            End If
        Catch ex As Exception
            ' A validation, print or log error is shown, and confirm is enabled again below.
            Logger.Error($"打印异常: {ex.Message}")
            lblStatus.Text = $"❌ 打印失败: {ex.Message}"
        End Try

        ' Confirm is enabled again after either print outcome or an error, so a failed print can be
        ' retried at once.
        btnConfirm.Enabled = True
    End Function
End Class
End Namespace
