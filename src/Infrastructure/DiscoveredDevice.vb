' Plain holders: one for a discovery reply's XAddrs, Types and Scopes strings, one for a MAC,
' serial and model triple whose values start as Nothing.
Namespace Infrastructure

Public Class DiscoveredDevice
    Public Property XAddrs As String = String.Empty
    Public Property Types As String = String.Empty
    Public Property Scopes As String = String.Empty
End Class

Public Class DeviceInfoTuple
    Public Property Mac As String
    Public Property Sn As String
    Public Property Model As String
End Class

End Namespace
