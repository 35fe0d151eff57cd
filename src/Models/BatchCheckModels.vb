' Batch form of check-and-register: the request lists per-device requests, and the response lists
' per-device results keyed by MAC address, without registry records.
Namespace Models

Public Class BatchCheckRequest
    Public Property Devices As New List(Of CheckAndRegisterRequest)()
End Class

Public Class BatchCheckResponse
    Public Property Results As New List(Of DeviceCheckResult)()
End Class

Public Class DeviceCheckResult
    Public Property MacAddress As String = String.Empty
    Public Property Code As Integer
    Public Property Message As String = String.Empty
    Public Property Action As String = String.Empty
End Class

End Namespace
