' Main window that builds the shared services once, starts the native camera SDK, and hosts the
' single-device and batch scanning pages, which both receive those services. Order matters.
' Services come first. Then InitSDK reads or creates Config.ini, initialises the SDK and registers
' SDKCallback, which yields the user handle that goes to discovery and later to the pages. The SDK
' sends search results back through SDKCallback, which passes them to the discovery service and
' posts login or preview failures to the UI. A startup background task and a 30-second timer keep
' the database status label current, and closing tears down devices, local storage and the SDK in
' a fixed order.
Imports PLCMacPrintTool.Infrastructure
Imports PLCMacPrintTool.Models
Imports PLCMacPrintTool.Forms
Imports PLCMacPrintTool.Services

Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' The two scanning pages; OnPrinterClick refreshes their printer labels after a confirmed
    ''' printer setup.
    ''' </summary>
    Friend _singlePage As SingleDevicePage
    Friend _batchPage As BatchDevicePage

    ' 配置（只在 MainForm 加载）
    Private ReadOnly _config As ConfigService
    ''' <summary>
    ''' Each service is created once here and handed to both pages by reference; MacValidator takes
    ''' both DatabaseService and LocalDb, so those are built before it.
    ''' </summary>
    Private ReadOnly _deviceManager As DeviceManager
    Private ReadOnly _discovery As DeviceDiscoveryService
    Private ReadOnly _db As DatabaseService
    Private ReadOnly _localDb As LocalDb
    Private ReadOnly _macValidator As MacValidator
    Private ReadOnly _printService As LabelPrintService

    ' 定时刷新
    Private WithEvents _connectionTimer As Timer

    ' SDK用户句柄
    Private _hUser As Integer
    ''' <summary>
    ''' Kept in a field so the delegate handed to native code is not garbage-collected while the SDK
    ''' can still call it.
    ''' </summary>
    Private _mainCallback As XCloudSDK.PXSDK_MessageCallBack

    ' 关闭标志
    Private _isClosing As Boolean = False

    ''' <summary>
    ''' InitSDK runs before the pages are created because SetUserHandle passes on the handle it fills
    ''' in; if InitSDK returns early, _hUser is still 0 or holds the negative registration code.
    ''' </summary>
    Public Sub New()
        Me.Text = "MAC地址发现与标签打印工具 v2.0"
        Me.Size = New Size(1600, 900)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath)
        Me.MinimumSize = New Size(1280, 720)

        _config = New ConfigService()
        _localDb = New LocalDb()
        _deviceManager = New DeviceManager()
        _discovery = New DeviceDiscoveryService(_config)
        _db = New DatabaseService(_config)
        _macValidator = New MacValidator(_db, _localDb, _config)
        _printService = New LabelPrintService(_config)

        ' 初始化SDK（包含配置文件修正逻辑）
        InitSDK()

        InitializeComponent()

        ' 绑定事件（仅在此处注册）
        AddHandler btnSettings.Click, AddressOf OnSettingsClick
        AddHandler btnPrinter.Click, AddressOf OnPrinterClick
        AddHandler btnAbout.Click, AddressOf OnAboutClick

        ' 创建扫描页面
        _singlePage = New SingleDevicePage(_discovery, _deviceManager, _macValidator, _printService, _localDb, _config)
        _singlePage.SetUserHandle(_hUser)
        Dim tabPage = New TabPage("单设备模式")
        tabPage.Controls.Add(_singlePage)
        tabControl.TabPages.Add(tabPage)

        _batchPage = New BatchDevicePage(_discovery, _deviceManager, _macValidator, _printService, _localDb, _config)
        _batchPage.SetUserHandle(_hUser)
        Dim batchTab = New TabPage("批量模式")
        batchTab.Controls.Add(_batchPage)
        tabControl.TabPages.Add(batchTab)

        ' 定时刷新连接状态
        _connectionTimer = New Timer With {.Interval = 30000}
        ' Fires every 30000 ms; the first status check comes from the background task below, not
        ' from the timer.
        _connectionTimer.Start()

        ' 异步初始化
        Task.Run(Async Function()
                     ' The test runs on a pool thread, so the label update is posted to the UI
                     ' thread with BeginInvoke.
                     Dim ok As Boolean = Await _db.TestConnectionAsync()
                     Me.BeginInvoke(Sub() lblDbStatus.Text = If(ok, "数据库: 已连接", "数据库: 离线"))
                 End Function)
    End Sub

    ''' <summary>
    ''' The pages' printer labels are refreshed only when the dialog returns OK, so a cancelled setup
    ''' leaves them as they were.
    ''' </summary>
    Private Sub OnPrinterClick(ByVal sender As Object, ByVal e As EventArgs)
        Using form As New PrinterSetupForm(_config)
            If form.ShowDialog() = DialogResult.OK Then
                _singlePage.RefreshPrinterLabel()
                _batchPage.RefreshPrinterLabel()
            End If
        End Using

    End Sub

    ' 设置按钮事件（需输入密码）
    Private Sub OnSettingsClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim pwd As String = InputBox("请输入管理密码：", "验证身份")
        ' Any answer other than the expected text stops here, before SettingsForm is opened.
        If pwd <> "<ADMIN_PASSWORD>" Then
            MessageBox.Show("密码错误，无法进入设置", "验证失败", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        ' The dialog result is not checked, and unlike the printer dialog nothing on the pages is
        ' refreshed afterwards.
        Using form As New SettingsForm(_config)
            form.ShowDialog()
        End Using
    End Sub

    Private Sub OnAboutClick(ByVal sender As Object, ByVal e As EventArgs)
        MessageBox.Show("MAC地址发现与标签打印工具 v2.0" & vbCrLf & "用于IPC设备MAC标签打印", "关于", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Every failure step logs, shows a message box and returns, leaving the discovery service
    ''' without a handle.
    ''' </summary>
    Private Sub InitSDK()
        Logger.Info("===== 程序启动，开始初始化 SDK =====")

        ' 默认配置
        Dim defaultConfig As String = "{""LogLevel"":8,""TempPath"":"""",""ConfigPath"":"""",""PlatUUID"":"""",""PlatAppKey"":"""",""PlatAppSecret"":"""",""PlatMovedCard"":0,""ServerIP"":"""",""ServerPort"":34567,""InitType"":0}"

        ' 优先使用已存在的配置文件
        Dim iniPath As String = System.IO.Path.Combine(Application.StartupPath, "Config.ini")

        If System.IO.File.Exists(iniPath) Then
            Dim iniContent As String = System.IO.File.ReadAllText(iniPath)
            ' Only a surface check: a file ending in "}" followed by a newline fails it, so the
            ' built-in default is used and the file is left untouched.
            If iniContent.StartsWith("{") AndAlso iniContent.EndsWith("}") Then
                defaultConfig = iniContent
                Logger.Info(String.Format("读取 Config.ini: {0}", iniContent))
            End If
        Else
            System.IO.File.WriteAllText(iniPath, defaultConfig)
            Logger.Info(String.Format("创建默认 Config.ini: {0}", defaultConfig))
        End If

        ' 创建目录
        System.IO.Directory.CreateDirectory(System.IO.Path.Combine(Application.StartupPath, "Download"))
        System.IO.Directory.CreateDirectory(System.IO.Path.Combine(Application.StartupPath, "Record"))

        Logger.Info(String.Format("XCloudSDK_Init 参数: {0}", defaultConfig))
        Dim initResult As Integer = XCloudSDK.XCloudSDK_Init(defaultConfig)
        Logger.Info(String.Format("XCloudSDK_Init 返回: {0}", initResult))

        ' Only negative results count as failure; zero and positive values go on to callback
        ' registration.
        If initResult < 0 Then
            Logger.Error(String.Format("SDK 初始化失败: {0}", initResult))
            MessageBox.Show(String.Format("SDK 初始化失败: {0}", initResult), "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        _mainCallback = New XCloudSDK.PXSDK_MessageCallBack(AddressOf SDKCallback)
        _hUser = XCloudSDK.XCloudSDK_RegisterCallback(_mainCallback, IntPtr.Zero)
        Logger.Info(String.Format("XCloudSDK_RegisterCallback 返回 hUser={0}", _hUser))

        If _hUser < 0 Then
            Logger.Error(String.Format("SDK 注册回调失败: {0}", _hUser))
            MessageBox.Show(String.Format("SDK 注册回调失败: {0}", _hUser), "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ' Discovery gets the handle only after registration returned a non-negative value.
        _discovery.SetUserHandle(_hUser)

        ' Set render mode to GDI
        XCloudSDK.XSDK_SetSDKIntAttr(60005, 3)

        Logger.Info("SDK 初始化完成，渲染方式=GDI")
    End Sub

    ''' <summary>
    ''' Each message ID is checked in its own If and the function always returns 0. Message boxes
    ''' are posted with BeginInvoke rather than shown inline, so the SDK's call returns without
    ''' waiting for the user.
    ''' </summary>
    Private Function SDKCallback(ByVal hObject As Integer, ByVal nMsgId As Integer, ByVal nParam1 As Integer, ByVal nParam2 As Integer, ByVal nParam3 As Integer, ByVal szString As String, ByVal pObject As IntPtr, ByVal lParam As Long, ByVal nSeq As Integer, ByVal pUserData As IntPtr, ByVal pMsg As IntPtr) As Integer
        Logger.Info(String.Format("SDK回调: MsgId={0} P1={1} P2={2} P3={3} Seq={4} Str={5}", nMsgId, nParam1, nParam2, nParam3, nSeq, szString))

        If nMsgId = 13001 Then
            Logger.Info(String.Format("搜索设备回调: nParam1={0} (设备数量)", nParam1))
            ' A non-negative nParam1 passes the result string on; a negative one passes Nothing,
            ' so discovery still hears that the search ended.
            If nParam1 >= 0 Then
                _discovery.OnSearchDevicesResult(szString)
            Else
                Logger.Warn(String.Format("搜索设备失败: {0}", nParam1))
                _discovery.OnSearchDevicesResult(Nothing)
            End If
        End If

        If nMsgId = 12001 Then
            Logger.Info(String.Format("设备登录回调: nParam1={0} (>=0成功,<0失败)", nParam1))
            ' Only failed logins reach the user; successful ones are just logged.
            If nParam1 < 0 Then
                Logger.Error(String.Format("设备登录失败: 错误码={0}", nParam1))
                BeginInvoke(Sub()
                                MessageBox.Show(String.Format("设备登录失败 (错误码: {0})", nParam1) & vbCrLf & "请检查账号密码是否正确", "登录失败", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End Sub)
            End If
        End If

        If nMsgId = 12500 Then
            Logger.Info(String.Format("设备状态变化: nParam1={0}", nParam1))
        End If

        If nMsgId = 12002 Then
            Logger.Info(String.Format("实时预览回调: nParam1={0} (>=0成功,<0失败)", nParam1))
            If nParam1 < 0 Then
                Logger.Error(String.Format("视频播放失败: 错误码={0}", nParam1))
                BeginInvoke(Sub()
                                MessageBox.Show(String.Format("视频播放失败 (错误码: {0})", nParam1) & vbCrLf & "请确认设备已登录且支持实时预览", "播放失败", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End Sub)
            Else
                Logger.Info("视频播放成功，画面开始渲染")
            End If
        End If

        If nMsgId = 13002 Then
            Logger.Info(String.Format("媒体状态变化: nParam1={0}", nParam1))
            ' 視頻丟失等情況由使用者查看設備狀態，這裡不彈窗
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Await resumes on the UI thread, so the label can be set directly here; a test slower than 30
    ''' s can overlap the next tick.
    ''' </summary>
    Private Async Sub OnConnectionTimerTick(ByVal sender As Object, ByVal e As EventArgs) Handles _connectionTimer.Tick
        Dim result As Boolean = Await _db.TestConnectionAsync()

        lblDbStatus.Text = If(result, "数据库: 已连接", "数据库: 离线")
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' A second closing event returns at once, without calling MyBase.OnFormClosing.
        If _isClosing Then Return
        _isClosing = True

        Logger.Info("===== 程序关闭 =====")

        ' Each teardown step has its own Try, so a failure is logged and the later steps still
        ' run, in this order: device logout, LocalDb, callback unregister, SDK uninit.
        Try
            For Each device In _deviceManager.Devices
                ' Devices with no OnvifAddress are skipped, because that address is the only value
                ' passed to logout.
                If Not String.IsNullOrEmpty(device.OnvifAddress) Then
                    XCloudSDK.XCloudSDK_Device_DevLogout(device.OnvifAddress)
                End If
            Next
        Catch ex As Exception
            Logger.Error(String.Format("DevLogout 异常: {0}", ex.Message))
        End Try

        Try
            _localDb.Dispose()
        Catch ex As Exception
            Logger.Error(String.Format("LocalDb.Dispose 异常: {0}", ex.Message))
        End Try

        Try
            XCloudSDK.XCloudSDK_UnRegister()
        Catch ex As Exception
            Logger.Error(String.Format("UnRegister 异常: {0}", ex.Message))
        End Try

        Try
            XCloudSDK.XCloudSDK_UnInit()
        Catch ex As Exception
            Logger.Error(String.Format("UnInit 异常: {0}", ex.Message))
        End Try

        MyBase.OnFormClosing(e)
    End Sub
End Class
