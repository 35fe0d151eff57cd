' The states a device, a MAC check, a registry row and a printer channel can be in.
Namespace Models

''' <summary>Whether a device answered the LAN search.</summary>
Public Enum DeviceStatus
    Unknown
    Online
End Enum

''' <summary>Outcome of the MAC registry check; only Rejected blocks printing.</summary>
Public Enum CheckResult
    Unknown
    Allowed
    Rejected
End Enum

''' <summary>Stored as DeviceMacRegistry.Status (TINYINT); new rows are written with 0.</summary>
Public Enum DeviceLifecycle
    Printed = 0
End Enum

''' <summary>How a label reaches the printer; the setup dialog stores its list index.</summary>
Public Enum PrinterType
    Windows = 0
    ZplTcp = 1
End Enum

End Namespace
