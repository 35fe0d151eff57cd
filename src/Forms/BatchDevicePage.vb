' Finds devices, checks the selected ones against the validation service, prints labels for those
' that pass and plays their video in a horizontally scrolling two-row strip. The constructor
' stores the injected services, then builds the designer controls, then replaces the designer grid
' with a scroll panel and wires events, and that order is required because both later steps use
' designer controls. A search fills the checked list and hands the same list to the device
' manager. A batch print validates the checked devices one at a time, marks the rejected ones,
' prints and logs the rest, and then rebuilds the preview strip from the devices that passed.
Imports PLCMacPrintTool.Controls
Imports PLCMacPrintTool.Infrastructure
Imports PLCMacPrintTool.Models
Imports PLCMacPrintTool.Services

Namespace Forms
Partial Public Class BatchDevicePage
    Inherits UserControl

    Private ReadOnly _discovery As DeviceDiscoveryService
    Private ReadOnly _deviceManager As DeviceManager
    Private ReadOnly _macValidator As MacValidator
    Private ReadOnly _printService As LabelPrintService
    Private ReadOnly _localDb As LocalDb
    Private ReadOnly _config As ConfigService
    ''' <summary>
    ''' Login handle given to every video player created after it is set; players that already exist
    ''' keep the value they were given.
    ''' </summary>
    Private _hUser As Integer

    Public Sub SetUserHandle(hUser As Integer)
        _hUser = hUser
    End Sub

    Private _txtUser As TextBox
    Private _txtPass As TextBox
    Private _scrollPanel As Panel
    Private _innerContainer As Panel
    ''' <summary>
    ''' Every player currently on the strip, kept so that the next rebuild can stop them before
    ''' their controls are removed.
    ''' </summary>
    Private _allPlayers As New List(Of VideoPlayer)()

    Public Sub New(discovery As DeviceDiscoveryService,
                   deviceManager As DeviceManager,
                   macValidator As MacValidator,
                   printService As LabelPrintService,
                   localDb As LocalDb,
                   config As ConfigService)
        _discovery = discovery
        _deviceManager = deviceManager
        _macValidator = macValidator
        _printService = printService
        _localDb = localDb
        _config = config
        InitializeComponent()
        BuildScrollLayout()
        BindEvents()
    End Sub

    ''' <summary>
    ''' The credential boxes go into the top panel beside the buttons, and both searching and
    ''' preview playback read them.
    ''' </summary>
    Private Sub BuildScrollLayout()
        _txtUser = New TextBox() With {
            .Location = New Point(380, 8), .Width = 100,
            .Font = New Font("Microsoft YaHei", 9), .Text = "admin"
        }
        _txtPass = New TextBox() With {
            .Location = New Point(485, 8), .Width = 100,
            .Font = New Font("Microsoft YaHei", 9), .Text = "admin", .UseSystemPasswordChar = True
        }
        topPanel.Controls.Add(_txtUser)
        topPanel.Controls.Add(_txtPass)

        ' The inner container gets no docking and is sized by hand in StartScrollPreviews, so the
        ' scroll panel's AutoScroll can show scrollbars once it outgrows the visible area.
        _innerContainer = New Panel() With {.BackColor = Color.Black, .Location = New Point(0, 0)}
        _scrollPanel = New Panel() With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.Black}
        _scrollPanel.Controls.Add(_innerContainer)
        ' Removes the designer's 2x2 table so that only the scroll panel fills the right side.
        gridPanel.Controls.Clear()
        gridPanel.Controls.Add(_scrollPanel)
    End Sub

    Private Sub BindEvents()
        AddHandler btnSearch.Click, Async Sub() Await OnSearchAsync()
        AddHandler btnSelectAll.Click, AddressOf OnSelectAll
        AddHandler btnBatchPrint.Click, Async Sub() Await OnBatchPrintAsync()
        AddHandler _deviceManager.DeviceListChanged, AddressOf MarkRejectedDevices
    End Sub

    Private Sub OnSelectAll()
        ' Toggles the whole list: if every item is checked it unchecks all, otherwise it checks
        ' all. An empty list counts as all checked (0 = 0).
        Dim allChecked = (checkedList.CheckedItems.Count = checkedList.Items.Count)
        For i = 0 To checkedList.Items.Count - 1
            checkedList.SetItemChecked(i, Not allChecked)
        Next
        btnSelectAll.Text = If(allChecked, "☐ 全选", "☑ 全选")
    End Sub

    Private Sub StartScrollPreviews(devices As List(Of DeviceInfo))
        Logger.Info($"===== 批量播放: {devices.Count} 台, hUser={_hUser} =====")

        ' 停旧播放
        For Each p In _allPlayers
            ' Stops playback before the players are disposed below, so no old stream keeps
            ' running.
            p.Stop()
        Next
        ' The old players and captions, and the captions' fonts, are released with the strip.
        For Each c In _innerContainer.Controls.Cast(Of Control)().ToList()
            If TypeOf c Is Label Then c.Font.Dispose()
            c.Dispose()
        Next
        _innerContainer.Controls.Clear()
        _allPlayers.Clear()

        Dim user = _txtUser.Text.Trim()
        Dim pass = _txtPass.Text

        ' 每台设备的面板尺寸
        Dim playerWidth = 420
        Dim playerHeight = 260
        Dim playerMargin = 6
        Dim labelHeight = 24
        ' 两行布局
        Dim totalRows As Integer = CInt(Math.Ceiling(devices.Count / 2.0))
        _innerContainer.Width = totalRows * (playerWidth + playerMargin) + playerMargin
        _innerContainer.Height = 2 * (playerHeight + playerMargin) + playerMargin

        Dim playerList As New List(Of VideoPlayer)()
        Dim devIds As New List(Of String)()

        For idx = 0 To devices.Count - 1
            Dim device = devices(idx)
            ' Column-major placement: idx 0 goes to (col 0, row 0), idx 1 to (col 0, row 1) and
            ' idx 2 to (col 1, row 0).
            Dim col = idx \ 2
            Dim row = idx Mod 2

            Dim px = playerMargin + col * (playerWidth + playerMargin)
            Dim py = playerMargin + row * (playerHeight + playerMargin)

            Dim ipLabel = New Label() With {
                .Text = $"[{idx + 1}] {device.IpAddress}",
                .ForeColor = Color.White, .BackColor = Color.Transparent,
                .Font = New Font("Consolas", 10, FontStyle.Bold), .AutoSize = True,
                .Location = New Point(px, py)
            }
            _innerContainer.Controls.Add(ipLabel)

            ' The video area starts below the 24-pixel caption band, which leaves 236 pixels of
            ' height for the picture.
            Dim pv = New VideoPlayer() With {
                    .Location = New Point(px, py + labelHeight),
                    .Size = New Size(playerWidth, playerHeight - labelHeight)
                }
            pv.SetUserHandle(_hUser)
            _innerContainer.Controls.Add(pv)
            _allPlayers.Add(pv)

            ' A device without an ONVIF address still gets an empty player slot but is never
            ' played, which keeps the numbering and positions aligned with the device list.
            If Not String.IsNullOrEmpty(device.OnvifAddress) Then
                playerList.Add(pv)
                devIds.Add(device.OnvifAddress)
            End If

        Next

        ' Forces the window handles to be created before any Play call runs.
        _innerContainer.CreateControl()
        _scrollPanel.CreateControl()

        ' Play is deferred to the message loop so it runs after the new controls are laid out. The
        ' credentials were read earlier, so later edits to the boxes do not affect this batch.
        BeginInvoke(Sub()
                        Logger.Info($"开始播放 {playerList.Count} 路视频...")
                        For i = 0 To playerList.Count - 1
                            Logger.Info($"播放: devId={devIds(i)}")
                            playerList(i).Play(devIds(i), user, pass)
                        Next
                    End Sub)
        _scrollPanel.AutoScrollPosition = New Point(0, 0)
    End Sub

    ''' <summary>
    ''' Each rejected device is set to the indeterminate check state; this runs both when the device
    ''' manager raises its change event and right after batch validation.
    ''' </summary>
    Private Sub MarkRejectedDevices()
        ' 校验失败的设备设为不确定勾选状态
        For i = 0 To checkedList.Items.Count - 1
            Dim item = TryCast(checkedList.Items(i), DeviceInfo)
            If item Is Nothing Then Continue For
            If item.CheckResult = CheckResult.Rejected Then
                checkedList.SetItemCheckState(i, CheckState.Indeterminate)
            End If
        Next
    End Sub

    Public Sub RefreshPrinterLabel()
        ' Reloads the configuration on every call, so the button reflects the printer setting
        ' saved most recently.
        Dim cfg = _config.Load()
        btnBatchPrint.Text = $"🖨 批量打印 ({If(cfg.Printer.IsValid, cfg.Printer.PrinterName, "未设置")})"
    End Sub


    Private Async Function OnSearchAsync() As Task
        btnSearch.Enabled = False
        lblStatus.Text = "正在搜索设备..."
        ' Clears the old results before awaiting discovery, so the list stays empty while the
        ' search runs.
        checkedList.Items.Clear()

        Dim user = _txtUser.Text.Trim()
        Dim pass = _txtPass.Text
        Logger.Info("===== 批量模式搜索 =====")
        ' A failed search is shown in the status line and the button is enabled again.
        Try
            Dim devices = Await _discovery.DiscoverAsync(user, pass)
            _deviceManager.SetDevices(devices)

            For i = 0 To devices.Count - 1
                Dim d = devices(i)
                ' The numbering starts at 1, matching the [n] captions in the preview strip.
                d.DisplayText = $"[{i + 1}] {d.IpAddress}  {d.MacFormatted}"
                checkedList.Items.Add(d, False)
            Next

            btnBatchPrint.Enabled = (devices.Count > 0)
            lblStatus.Text = $"发现 {devices.Count} 台设备"
        Catch ex As Exception
            Logger.Error($"批量搜索异常: {ex.Message}")
            lblStatus.Text = $"❌ 搜索失败: {ex.Message}"
        End Try
        btnSearch.Enabled = True
    End Function

    Private Async Function OnBatchPrintAsync() As Task
        If checkedList.CheckedItems.Count = 0 Then
            MessageBox.Show("请至少选择一台设备", "提示")
            Return
        End If

        btnBatchPrint.Enabled = False
        lblStatus.Text = "正在批量校验..."

        Try
            Dim checked = checkedList.CheckedItems.Cast(Of DeviceInfo).ToList()

            ' ── 逐个接口校验 ──
            Dim rejected As New List(Of DeviceInfo)()
            Dim allowed As New List(Of DeviceInfo)()

            For Each d In checked
                ' Devices are validated one after another, each awaited in turn. Any result other than
                ' Allowed counts as rejected and marks the device.
                Dim cr = Await _macValidator.CheckAsync(d, Environment.UserName)
                If cr = CheckResult.Allowed Then
                    allowed.Add(d)
                Else
                    rejected.Add(d)
                    d.CheckResult = CheckResult.Rejected
                End If
            Next

            MarkRejectedDevices()

            ' ── 跳过弹窗 ──
            If rejected.Count > 0 Then
                Dim skipMsg = $"以下 {rejected.Count} 台设备校验失败，已跳过:" & vbCrLf & String.Join(vbCrLf, rejected.Select(Function(d) $"  {d.IpAddress}  {d.MacFormatted} - {d.CheckMessage}"))
                MessageBox.Show(skipMsg, "跳过异常设备", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            lblStatus.Text = $"正在打印 {allowed.Count} 张标签..."
            Dim printedCount = 0
            For Each d In allowed
                ' A print log entry is written only when printing succeeds, but the preview below
                ' still includes every allowed device, whether or not its label printed.
                Dim success = _printService.Print(d)
                If success Then
                    _localDb.AddPrintLog(d, Environment.UserName, d.CheckMessage)
                    printedCount += 1
                End If
            Next

            StartScrollPreviews(allowed)

            ' ── 完成 ──
            lblStatus.Text = $"批量打印完成: 成功{printedCount}张, 跳过{rejected.Count}台"
        Catch ex As Exception
            ' A validation, print or log error is shown, and batch print is enabled again below.
            Logger.Error($"批量打印异常: {ex.Message}")
            lblStatus.Text = $"❌ 批量打印失败: {ex.Message}"
        End Try
        btnBatchPrint.Enabled = True
    End Function

End Class
End Namespace
