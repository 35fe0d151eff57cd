' Exposes the native XCloudSDK.dll camera SDK to .NET through DllImport stubs covering SDK setup
' and message callback registration, integer and string attributes on the SDK and on device
' objects, LAN search, login and configuration, live and recorded playback, local recording and
' snapshots, time sync and AI listening. Each member is a Shared declaration with an empty body,
' and the runtime binds it to the DLL export of the same name. No CharSet or CallingConvention is
' given, so String arguments go across as ANSI text and calls use the platform default convention.
' Device-level calls identify the device by an ID string, while the playback controls take a play
' handle instead. Most requests carry an nSeq value, and the callback delegate has an nSeq
' parameter too.
Imports System.Runtime.InteropServices
Imports System

Namespace Infrastructure
''' <summary>
''' Has no fields or instance members, so callers invoke the Shared functions through the class name
''' and any state lives inside the native library.
''' </summary>
Public Class XCloudSDK

    ' 具体的接口函数，可根据实际需求选用

    Public Delegate Function PXSDK_MessageCallBack(ByVal hObject As Integer, ByVal nMsgId As Integer, ByVal nParam1 As Integer, ByVal nParam2 As Integer, ByVal nParam3 As Integer, ByVal szString As String, ByVal pObject As IntPtr, ByVal lParam As Long, ByVal nSeq As Integer, ByVal pUserData As IntPtr, ByVal pMsg As IntPtr) As Integer

#Region "Common"
    ''' <summary>
    ''' Nothing here turns a failing status into an exception, so callers must check the returned
    ''' Integer themselves; a missing DLL or export only shows up as DllNotFoundException or
    ''' EntryPointNotFoundException on the first call.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Init(ByVal sJsonParam As String) As Integer    '初始化
    End Function

    <DllImport("XCloudSDK.dll")>
    Public Shared Sub XCloudSDK_UnInit()    '释放资源
    End Sub

    ''' <summary>
    ''' The runtime hands the native side a function pointer built from this delegate. The caller
    ''' therefore has to keep a reference to the same delegate instance until UnRegister, or the
    ''' garbage collector may reclaim it while the SDK still calls it. Because messages can arrive
    ''' on SDK threads, Windows Forms controls may only be updated from them through Invoke or
    ''' BeginInvoke.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_RegisterCallback(ByVal pMsgCallback As PXSDK_MessageCallBack, ByVal pUserData As IntPtr) As Integer    '注册回调函数,多线程
    End Function

    ''' <summary>
    ''' Call this before dropping the delegate reference kept for RegisterCallback, so the SDK stops
    ''' using that pointer first.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Sub XCloudSDK_UnRegister()    '取消回调函数注册，取消后不能再收到消息推送
    End Sub

    ''' <summary>
    ''' The Set/Get attribute functions come in two scopes: these act on the SDK as a whole, and the
    ''' Obj variants below act on one object given by hObject.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XSDK_SetSDKIntAttr(ByVal nAttrKey As Integer, ByVal nValue As Integer) As Integer    '设置难点sdk 整型属性
    End Function

    <DllImport("XCloudSDK.dll")>
    Public Shared Function XSDK_GetSDKIntAttr(ByVal nAttrKey As Integer, ByVal nDefaultValue As Integer) As Integer    '获取难点sdk 整型属性
    End Function

    <DllImport("XCloudSDK.dll")>
    Public Shared Function XSDK_SetSDKStrAttr(ByVal nAttrKey As Integer, ByVal sValue As String) As Integer    '设置难点sdk 字符串属性
    End Function

    '返回值为IntPtr：这个接口返回SDK内部临时内存的指针，由SDK持有，调用方用Marshal.PtrToStringAnsi复制，不可释放
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XSDK_GetSDKStrAttr(ByVal nAttrKey As Integer, ByVal pResult As IntPtr, ByVal nMaxSize As Integer) As IntPtr    '获取难点sdk 字符串属性
    End Function

    <DllImport("XCloudSDK.dll")>
    Public Shared Function XSDK_SetObjIntAttr(ByVal hObject As Integer, ByVal nAttrKey As Integer, ByVal nValue As Integer) As Integer    '设置难点设备实例 整型属性
    End Function

    <DllImport("XCloudSDK.dll")>
    Public Shared Function XSDK_GetObjIntAttr(ByVal hObject As Integer, ByVal nAttrKey As Integer, ByVal nDefaultValue As Integer) As Integer    '获取难点设备实例 整型属性
    End Function

    <DllImport("XCloudSDK.dll")>
    Public Shared Function XSDK_SetObjStrAttr(ByVal hObject As Integer, ByVal nAttrKey As Integer, ByVal sValue As String) As Integer    '设置难点设备实例 字符串属性
    End Function

    <DllImport("XCloudSDK.dll")>
    Public Shared Function XSDK_GetObjStrAttr(ByVal hObject As Integer, ByVal nAttrKey As Integer, ByVal pResult As IntPtr, ByVal nMaxSize As Integer) As IntPtr  '获取难点设备实例 字符串属性（同上，指针由SDK持有）
    End Function
#End Region

#Region "局域网调用接口"
    ''' <summary>
    ''' sDevId must be the same text later passed to DevLogin, DevLogout and DeleteDevsInfo, since
    ''' all of these identify the device only by that string.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_SetLocalUserNameAndPwd(ByVal sDevId As String, ByVal sUser As String, ByVal sPwd As String) As Integer    '设置局域网用户名和密码，为用户添加设备（搜索到设备，先缓存这个设备内置的账号密码，在执行“添加设备”时，自动进行账号的修改）
    End Function

    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_DeleteDevsInfo(ByVal sDevId As String) As Integer    '删除设备缓存信息
    End Function

    ''' <summary>
    ''' Unlike DevLogout, login also needs the user handle hUser.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_DevLogin(ByVal hUser As Integer, ByVal sDevId As String, ByVal nSeq As Integer) As Integer    '局域网登录接口，登出后，被删除的设备必须先调用该接口才能继续使用（断线登录或者重连后在搜索登录会话）
    End Function

    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_DevLogout(ByVal sDevId As String) As Integer    '会话登出
    End Function

    ''' <summary>
    ''' Its only result is an Integer, so the list of found devices cannot come back from this call
    ''' itself.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_SearchDevices(ByVal hUser As Integer, ByVal nTimeout As Integer, ByVal nSeq As Integer) As Integer    ' 设备搜索
    End Function
    ''' <summary>
    ''' 兼容旧版 @c XCloudSDK_Device_DevGetConfig 接口，接口会通过@c pConfig (以JSON格式返回结果) 返回 XMConfig 定义的配置结构体内容。
    '''  设备配置获取功能，通过 commandName 区分不同配置
    ''' </summary>
    ''' <param name="hUser">用户句柄，从@c XCloudSDK_CreateUser 接口获得</param>
    ''' <param name="szDevId">设备id</param>
    ''' <param name="szCommandName">查询配置名称，参考 @ref CONFIGITEM 定义的常量。</param>
    ''' <param name="nCommand">配置编号，同一命令可以分多个块，得到不同编号的多个结构体，从 0 开始。</param>
    ''' <param name="nTimeout">超时设置</param>
    ''' <param name="nSeq">其他数据标记</param>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_DevGetSysConfig(ByVal hUser As Integer, ByVal szDevId As String, ByVal szCommandName As String, ByVal nCommand As Integer, ByVal nTimeout As Integer, ByVal nSeq As Integer) As Integer
    End Function

    ''' <summary>
    ''' 兼容旧版 @c XCloudSDK_Device_DevSetConfig 接口，接口会通过@c pConfig 中用户传入的JSON格式结果进行解析和输出，再通过 @c pConfig 传入要设置的配置的JSON格式结果。
    ''' 设备配置设置功能，通过 @c szCommandName 参数区分不同配置
    ''' </summary>
    ''' <param name="hUser">用户句柄，从@c XCloudSDK_CreateUser 接口获得</param>
    ''' <param name="szDevId">设备ID</param>
    ''' <param name="szCommandName">查询配置名称，参考 @ref CONFIGITEM 定义的常量。</param>
    ''' <param name="pConfig">具体配置的JSON结构字符串，根据不同的 szCommand 由客户端确定。</param>
    ''' <param name="nCommand">配置编号，同一命令可以分多个块，得到不同编号的多个结构体，从 0 开始。</param>
    ''' <param name="nTimeout">超时时间，单位毫秒</param>
    ''' <param name="nSeq">序列号，</param>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_DevSetSysConfig(ByVal hUser As Integer, ByVal szDevId As String, ByVal szCommandName As String, ByVal pConfig As String, ByVal nCommand As Integer, ByVal nTimeout As Integer, ByVal nSeq As Integer) As Integer
    End Function

    ''' <summary>
    ''' 兼容旧版 @c XCloudSDK_Device_DevGetConfig 接口，接口会通过@c pConfig (以JSON格式返回结果) 返回 XMConfig 定义的配置结构体内容。
    '''  设备配置获取功能，通过 commandName 区分不同配置
    ''' </summary>
    ''' <param name="hUser">用户句柄，从@c XCloudSDK_CreateUser 接口获得</param>
    ''' <param name="szDevId">设备id</param>
    ''' <param name="nChannel">通道号 默认填0</param>
    ''' <param name="szCommandName">查询配置名称，参考 @ref CONFIGITEM 定义的常量。</param>
    ''' <param name="nCommand">配置编号，同一命令可以分多个块，得到不同编号的多个结构体，从 0 开始。</param>
    ''' <param name="nTimeout">超时设置</param>
    ''' <param name="nSeq">其他数据标记</param>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_DevGetChnConfig(ByVal hUser As Integer, ByVal szDevId As String, ByVal nChannel As Integer, ByVal szCommandName As String, ByVal nCommand As Integer, ByVal nTimeout As Integer, ByVal nSeq As Integer) As Integer
    End Function

    ''' <summary>
    ''' 兼容旧版 @c XCloudSDK_Device_DevSetConfig 接口，接口会通过@c pConfig 中用户传入的JSON格式结果进行解析和输出，再通过 @c pConfig 传入要设置的配置的JSON格式结果。
    ''' 设备配置设置功能，通过 @c szCommandName 参数区分不同配置
    ''' </summary>
    ''' <param name="hUser">用户句柄，从@c XCloudSDK_CreateUser 接口获得</param>
    ''' <param name="szDevId">设备ID</param>
    ''' <param name="nChannel">通道号 默认填0</param>
    ''' <param name="szCommandName">查询配置名称，参考 @ref CONFIGITEM 定义的常量。</param>
    ''' <param name="pConfig">具体配置的JSON结构字符串，根据不同的 szCommand 由客户端确定。</param>
    ''' <param name="nCommand">配置编号，同一命令可以分多个块，得到不同编号的多个结构体，从 0 开始。</param>
    ''' <param name="nTimeout">超时时间，单位毫秒</param>
    ''' <param name="nSeq">序列号，</param>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_DevSetChnConfig(ByVal hUser As Integer, ByVal szDevId As String, ByVal nChannel As Integer, ByVal szCommandName As String, ByVal pConfig As String, ByVal nCommand As Integer, ByVal nTimeout As Integer, ByVal nSeq As Integer) As Integer
    End Function


    ''' <summary>
    ''' hWnd is the native window handle to render into, such as Control.Handle of a Windows Forms
    ''' control; nChannel and nStreamType pick the stream and szParam carries extra options as JSON
    ''' text.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_MediaRealPlay(ByVal hUser As Integer, ByVal sDevId As String, ByVal nChannel As Integer, ByVal nStreamType As Integer, ByVal hWnd As IntPtr, ByVal nSeq As Integer, ByVal szParam As String) As Integer    ' 实时画面播放,参数传入json方案
    End Function

    ''' <summary>
    ''' Works on a play handle and returns nothing, so a stop cannot report failure.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Sub XCloudSDK_Device_StopMediaPlay(ByVal nPlayHandle As Integer)    '停止实时画面和录像回放播放
    End Sub

    ''' <summary>
    ''' bPause is marshaled as a 4-byte Win32 BOOL, which is the default for Boolean in P/Invoke.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_MediaPause(ByVal nPlayHandle As Integer, ByVal bPause As Boolean) As Integer    '暂停和继续实时画面与录像播放
    End Function

    ''' <summary>
    ''' Addressed by device ID, channel and stream type rather than by a play handle.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_MakeKeyFrame(ByVal szDevId As String, ByVal nChannel As Integer, ByVal nStreamType As Integer) As Integer    ' 请求关键帧
    End Function

    ''' <summary>
    ''' sFileName is a local path sent as ANSI text, so characters outside the system code page
    ''' cannot pass through intact. Compare DevSnap, which is addressed by device and channel
    ''' instead of a play handle.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Play_MediaSnapImage(ByVal nPlayHandle As Integer, ByVal sFileName As String) As Integer    '图像抓图，保存图片
    End Function

    ''' <summary>
    ''' StartRecord and StopRecord take the same play handle, so each recording is tied to one open
    ''' playback.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Play_StartRecord(ByVal nPlayHandle As Integer, ByVal szFileName As String) As Integer    ' 开始音视频流录制
    End Function

    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Play_StopRecord(ByVal nPlayHandle As Integer) As Integer    ' 停止音视频流录制
    End Function

    ''' <summary>
    ''' nVolume is passed through unchanged; no range is checked on this side.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Play_PlaySound(ByVal nPlayHandle As Integer, ByVal nVolume As Integer, ByVal nSeq As Integer) As Integer    ' 发送对讲申请（目前为语音播放）
    End Function

    ''' <summary>
    ''' The File and ByTime search variants share one signature, and all search criteria travel in
    ''' the sParam string.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_FindRecordFile(ByVal hUser As Integer, ByVal sDevId As String, ByVal sParam As String, ByVal nSeq As Integer) As Integer    ' 按文件查找录像文件
    End Function

    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_FindRecordFileByTime(ByVal hUser As Integer, ByVal sDevId As String, ByVal sParam As String, ByVal nSeq As Integer) As Integer    '  按时间查找录像
    End Function

    ''' <summary>
    ''' Record playback takes the same kind of sParam criteria as the searches, plus an hWnd target,
    ''' and has no channel argument of its own.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_MediaRecordPlay(ByVal hUser As Integer, ByVal sDevId As String, ByVal sParam As String, ByVal hWnd As IntPtr, ByVal nSeq As Integer) As Integer    '  按文件回放录像
    End Function

    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_MediaRecordPlayByTime(ByVal hUser As Integer, ByVal sDevId As String, ByVal sParam As String, ByVal hWnd As IntPtr, ByVal nSeq As Integer) As Integer    ' 按时间回放录像
    End Function

    ''' <summary>
    ''' Downloads take no window handle and no separate file path, so whatever describes the
    ''' download goes in sParam.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_MediaRecordDownload(ByVal hUser As Integer, ByVal sDevId As String, ByVal sParam As String, ByVal nSeq As Integer) As Integer    '  按文件下载录像
    End Function

    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_MediaRecordDownloadByTime(ByVal hUser As Integer, ByVal sDevId As String, ByVal sParam As String, ByVal nSeq As Integer) As Integer    ' 按时间下载录像
    End Function

    ''' <summary>
    ''' szSysTime passes the time as text, so its format is set by the SDK rather than by a .NET
    ''' type.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_DevSynTime(ByVal hUser As Integer, ByVal szDevId As String, ByVal szSysTime As String, ByVal nSeq As Integer) As Integer    '设备时间同步接口
    End Function

    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_DevSnap(ByVal hUser As Integer, ByVal szDevId As String, ByVal nChannel As Integer, ByVal sParam As String, ByVal nSeq As Integer) As Integer    '设备抓图接口
    End Function

    ''' <summary>
    ''' Starts listening with request JSON and a timeout; StopAIListen below ends it by a listen
    ''' handle and returns no status.
    ''' </summary>
    <DllImport("XCloudSDK.dll")>
    Public Shared Function XCloudSDK_Device_StartAIListen(ByVal hUser As Integer, ByVal szDevId As String, ByVal szReqJson As String, ByVal nTimeout As Integer, ByVal nSeq As Integer) As Integer
    End Function

    <DllImport("XCloudSDK.dll")>
    Public Shared Sub XCloudSDK_Device_StopAIListen(ByVal nListenHandle As Integer)
    End Sub

#End Region


End Class
End Namespace
