' Carries one device's MAC, serial, model and operator name for a check-and-register call, with
' every field defaulting to an empty string.
Namespace Models

Public Class CheckAndRegisterRequest
    Public Property MacAddress As String = String.Empty
    Public Property Sn As String = String.Empty
    Public Property Model As String = String.Empty
    Public Property PrintedBy As String = String.Empty
End Class

End Namespace
