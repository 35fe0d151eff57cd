' Holds one camera's address, identity, firmware and check outcome; ToString returns DisplayText,
' so list controls show that text directly.
Imports System.Net

Namespace Models

Partial Public Class DeviceInfo
    Public Property FirmwareVersion As String = String.Empty
    Public Property Manufacturer As String = String.Empty
    Public Property Status As DeviceStatus = DeviceStatus.Unknown
    Public Property CheckResult As CheckResult = CheckResult.Unknown
    Public Property CheckMessage As String = String.Empty
    Public Property OnvifAddress As String = String.Empty
    Public Property RtspUrl As String = String.Empty
    Private _displayText As String
    Public ReadOnly Property MacFormatted As String
        Get
            ' Invariant uppercasing keeps the result independent of culture: "aa:bb:cc" becomes
            ' "AA:BB:CC" and separators stay as stored.
            Return If(String.IsNullOrEmpty(MacAddress), String.Empty, MacAddress.ToUpperInvariant())
        End Get
    End Property
    Public Property DisplayText As String
        Get
            Return If(String.IsNullOrEmpty(_displayText),
                      $"{IpAddress}  {MacFormatted}  {Model}".Trim(), _displayText)
        End Get
        Set(value As String)
            _displayText = value
        End Set
    End Property
    Public Overrides Function ToString() As String
        Return DisplayText
    End Function
End Class

End Namespace
