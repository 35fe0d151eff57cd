' Shows one device's live video through the camera SDK: Play gives the SDK the device's LAN
' credentials, logs in with the user handle and starts real-time play into this control's own
' window, keeping the play handle; Stop ends that play. Login and play results come back through
' MainForm.SDKCallback (12001, 12002), which shows failures.
Namespace Controls

Public Class VideoPlayer
    Inherits Control

    Private _hUser As Integer
    ''' <summary>Zero when nothing plays.</summary>
    Private _playHandle As Integer

    Public Sub SetUserHandle(hUser As Integer)
        _hUser = hUser
    End Sub

    ''' <summary>
    ''' devId is the device's "ip:port" text, the same one that DevLogout later takes.
    ''' </summary>
    Public Sub Play(devId As String, user As String, pass As String)
        [Stop]()
        Infrastructure.XCloudSDK.XCloudSDK_Device_SetLocalUserNameAndPwd(devId, user, pass)
        Infrastructure.XCloudSDK.XCloudSDK_Device_DevLogin(_hUser, devId, 0)
        _playHandle = Infrastructure.XCloudSDK.XCloudSDK_Device_MediaRealPlay(_hUser, devId, 0, 0, Handle, 0, "")
    End Sub

    Public Sub [Stop]()
        If _playHandle > 0 Then Infrastructure.XCloudSDK.XCloudSDK_Device_StopMediaPlay(_playHandle)
        _playHandle = 0
    End Sub
End Class
End Namespace
