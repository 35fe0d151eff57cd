' Runs one device search through the XCloud SDK and turns its results into a deduplicated, sorted
' list of DeviceInfo. DiscoverAsync needs the user handle set beforehand through SetUserHandle. It
' resets the shared result bag and TaskCompletionSource, starts the SDK search and awaits that
' source. The reply arrives separately through OnSearchDevicesResult, which parses the JSON with
' ParseDeviceJson and ParseHexIp, fills the bag and completes the source. DiscoverAsync then
' assigns ONVIF and RTSP addresses and removes duplicates.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports PLCMacPrintTool.Infrastructure
Imports System.Collections.Concurrent
Imports System.Threading.Tasks
Imports PLCMacPrintTool.Models

Namespace Services
''' <summary>
''' 设备发现服务：RPC 同步主动搜索
''' 基于同步 RPC SearchDevices（回调返回 JSON 数组）
''' </summary>
Public Class DeviceDiscoveryService

    Private ReadOnly _config As ConfigService
    ''' <summary>
    ''' Zero or negative means no handle is set, and DiscoverAsync then returns an empty list
    ''' without searching.
    ''' </summary>
    Private _hUser As Integer

    ' 搜索结果收集（signature 触发 + reply 等待）
    Private _foundDevices As New ConcurrentBag(Of DeviceInfo)
    ''' <summary>
    ''' Recreated for each search and completed by OnSearchDevicesResult to release the wait in
    ''' DiscoverAsync.
    ''' </summary>
    Private _searchTcs As TaskCompletionSource(Of Boolean)

    Public Sub New(config As ConfigService)
        _config = config
    End Sub

    ''' <summary>
    ''' 由 MainForm 在 SDK 初始化后调用，缓存用户句柄
    ''' </summary>
    Public Sub SetUserHandle(hUser As Integer)
        _hUser = hUser
    End Sub

    ''' <summary>
    ''' 异步搜索设备
    ''' 1. 发起 SearchDevices 获取设备列表
    ''' 2. 按 MAC（无 MAC 时按 IP）去重并生成 RTSP 地址
    ''' </summary>
    Public Async Function DiscoverAsync(username As String, password As String) As Task(Of List(Of DeviceInfo))
        Dim allDevices = New Dictionary(Of String, DeviceInfo)  ' key = MAC（已连接的设备）
        Dim config = _config.Load()

        If _hUser <= 0 Then
            Logger.Warn("搜索跳过: _hUser <= 0，SDK 未初始化")
            Return allDevices.Values.ToList()
        End If

        ' ============ Step 0: RPC 同步搜索 ============
        _foundDevices = New ConcurrentBag(Of DeviceInfo)()
        _searchTcs = New TaskCompletionSource(Of Boolean)()

        Logger.Info($"发起设备搜索: timeout=3000ms, user={username}")
        XCloudSDK.XCloudSDK_Device_SearchDevices(_hUser, 3000, 0)

        ' 等待 signature 回调处理完成（最多 5 秒）
        Await Task.WhenAny(_searchTcs.Task, Task.Delay(5000))
        Logger.Info($"搜索完成: 找到 {_foundDevices.Count} 台设备")

        For Each d In _foundDevices
            Try
                Logger.Info($"处理设备: IP={d.IpAddress} MAC={d.MacAddress} SN={d.Sn}")

                ' 设置 ONVIF 地址（ONVIF 发现不可用，跳过）
                d.OnvifAddress = $"{d.IpAddress}:34567"
                d.RtspUrl = OnvifDiscovery.BuildRtspUrl(d.IpAddress.ToString(), username, password, config.Rtsp.UrlTemplate)

                ' 加入最终设备列表（MAC 已在 ParseDeviceJson 中获取）
                Dim dedupKey = If(Not String.IsNullOrEmpty(d.MacAddress), d.MacAddress.ToUpperInvariant(), d.IpAddress.ToString())
                If Not allDevices.ContainsKey(dedupKey) Then
                    allDevices(dedupKey) = d
                End If

            Catch ex As Exception
                Logger.Error($"处理设备异常: {ex.Message}")
            End Try
        Next

        Logger.Info($"最终设备列表: {allDevices.Count} 台")
        Return allDevices.Values.OrderBy(Function(d) d.IpAddress.ToString()).ToList()
    End Function

    ' ============================================================
    '  RPC 同步搜索：接收 SDK 回调推送的 JSON 数据
    ' ============================================================

    ''' <summary>
    ''' SDK 回调 Signature=SearchDevices 时由 MainForm.SDKCallback 调用，传入搜索结果 JSON 数组。
    ''' 格式：[{"SN","Version","Type","HostIP","TCPPort","HttpPort","MAC","DeviceType","Name"}, ...]
    ''' </summary>
    Public Sub OnSearchDevicesResult(json As String)
        ' Empty input still completes the wait, so DiscoverAsync resumes with no devices instead
        ' of sitting out the full 5 seconds.
        If String.IsNullOrWhiteSpace(json) Then
            _searchTcs?.TrySetResult(True)
            Return
        End If

        ' A single JSON object makes JArray.Parse throw, so the Catch retries the input as one
        ' JObject and ignores it if that also fails; devices added before a mid-array failure stay
        ' in the bag.
        Try
            Dim arr = JArray.Parse(json)
            For Each item As JObject In arr
                Dim d = ParseDeviceJson(item)
                If d IsNot Nothing Then
                    _foundDevices.Add(d)
                End If
            Next
        Catch
            ' 也尝试作为单个对象解析
            Try
                Dim item = JObject.Parse(json)
                Dim d = ParseDeviceJson(item)
                If d IsNot Nothing Then
                    _foundDevices.Add(d)
                End If
            Catch
            End Try
        End Try

        ' Reached for every non-empty input, parsed or not, so each callback releases the waiting
        ' search.
        _searchTcs?.TrySetResult(True)
    End Sub

    ''' <summary>
    ''' Missing string fields become empty strings; a record with no parseable HostIP, or any
    ''' conversion error, yields Nothing, so only devices with an IP reach the bag.
    ''' </summary>
    Private Shared Function ParseDeviceJson(item As JObject) As DeviceInfo
        Try
            Dim macStr = If(item.Value(Of String)("MAC"), "")
            Dim snStr = If(item.Value(Of String)("SN"), "")
            Dim hostIp = If(item.Value(Of String)("HostIP"), "")
            Dim tcpPort = item.Value(Of Integer?)("TCPPort")
            Dim version = If(item.Value(Of String)("Version"), "")
            Dim devType = item.Value(Of Integer)("DeviceType")

            If String.IsNullOrEmpty(hostIp) Then Return Nothing
            Dim ip = ParseHexIp(hostIp)
            If ip Is Nothing Then Return Nothing
            If Not tcpPort.GetValueOrDefault > 0 Then tcpPort = 34567

            Return New DeviceInfo With {
                .IpAddress = ip,
                .MacAddress = macStr.ToUpperInvariant(),
                .Sn = snStr,
                .Model = version,
                .Status = DeviceStatus.Online
            }
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 解析 SDK 返回的十六进制 IP 为点分十进制
    ''' 低字节在前：0xDD215AC0 → bytes[0xC0,0x5A,0x21,0xDD] → "192.90.33.221"
    ''' </summary>
    Private Shared Function ParseHexIp(hexStr As String) As System.Net.IPAddress
        Try
            hexStr = hexStr.Trim()
            If hexStr.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then hexStr = hexStr.Substring(2)
            ' Convert.ToUInt32 rejects non-hex text and values wider than 32 bits, which the Catch
            ' turns into Nothing. The lowest byte becomes the first octet, so 0101A8C0 gives C0,
            ' A8, 01, 01, which is 192.168.1.1.
            Dim ipUint = Convert.ToUInt32(hexStr, 16)
            Dim bytesBE As Byte() = {
                CByte(ipUint And &HFFUL),
                CByte((ipUint >> 8) And &HFFUL),
                CByte((ipUint >> 16) And &HFFUL),
                CByte((ipUint >> 24) And &HFFUL)
            }
            Return New System.Net.IPAddress(bytesBE)
        Catch
            Return Nothing
        End Try
    End Function

End Class
End Namespace
