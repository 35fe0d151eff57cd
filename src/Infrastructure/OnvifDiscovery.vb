' Builds a device's RTSP address from the configured template (AppConfig's Rtsp.UrlTemplate).
Namespace Infrastructure

Public Class OnvifDiscovery

    ''' <summary>
    ''' Replaces the {ip}, {user} and {pass} placeholders of the template; other text is kept.
    ''' </summary>
    Public Shared Function BuildRtspUrl(ip As String, user As String, pass As String, template As String) As String
        Return template.Replace("{ip}", ip).Replace("{user}", user).Replace("{pass}", pass)
    End Function

End Class
End Namespace
