' Holds the discovered devices and a cursor for working through them one at a time. SetDevices
' replaces the list and puts the cursor on the first entry, SelectDevice and SelectNext move the
' cursor, and UpdateDevice edits an entry in place. DeviceListChanged fires when the contents
' change and CurrentDeviceChanged when the cursor may have moved, so listeners reread Devices and
' CurrentDevice.
Imports PLCMacPrintTool.Models

Namespace Services
''' <summary>
''' 设备集合管理器
''' 负责：当前设备推进、状态变更通知
''' </summary>
Public Class DeviceManager
    Private ReadOnly _devices As New List(Of DeviceInfo)
    ''' <summary>
    ''' This is -1 exactly when the list is empty, initially and after SetDevices with no devices or
    ''' after Reset.
    ''' </summary>
    Private _currentIndex As Integer = -1

    Public Event CurrentDeviceChanged As Action
    Public Event DeviceListChanged As Action

    Public ReadOnly Property Devices As IReadOnlyList(Of DeviceInfo)
        Get
            ' The wrapper is a live read-only view of the internal list, so it reflects later
            ' SetDevices or Reset calls.
            Return _devices.AsReadOnly()
        End Get
    End Property

    Public ReadOnly Property CurrentDevice As DeviceInfo
        Get
            If _currentIndex >= 0 AndAlso _currentIndex < _devices.Count Then
                Return _devices(_currentIndex)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property CurrentIndex As Integer
        Get
            Return _currentIndex
        End Get
    End Property

    Public Sub SetDevices(devices As List(Of DeviceInfo))
        _devices.Clear()
        _devices.AddRange(devices)
        _currentIndex = If(_devices.Count > 0, 0, -1)
        RaiseEvent DeviceListChanged()
        ' Both events fire even for an empty list, so listeners can clear their display.
        RaiseEvent CurrentDeviceChanged()
    End Sub

    ''' <summary>
    ''' 手动选择指定索引的设备
    ''' </summary>
    Public Sub SelectDevice(index As Integer)
        If index >= 0 AndAlso index < _devices.Count Then
            _currentIndex = index
            RaiseEvent CurrentDeviceChanged()
        End If
    End Sub

    ''' <summary>
    ''' 推进到下一台设备（用于签收完成后的自动下一台）
    ''' </summary>
    Public Sub SelectNext()
        ' Stops at the last device without wrapping; on an empty list Count - 1 is -1, so nothing
        ' happens.
        If _currentIndex < _devices.Count - 1 Then
            _currentIndex += 1
            RaiseEvent CurrentDeviceChanged()
        End If
    End Sub

    Public Sub UpdateDevice(index As Integer, update As Action(Of DeviceInfo))
        If index >= 0 AndAlso index < _devices.Count Then
            update(_devices(index))
            ' Only DeviceListChanged fires, even when index is the current device.
            RaiseEvent DeviceListChanged()
        End If
    End Sub

    Public Sub NotifyDeviceListChanged()
        RaiseEvent DeviceListChanged()
    End Sub

    Public Function GetPendingDevices() As List(Of DeviceInfo)
        ' Every device except a Rejected one counts as pending.
        Return _devices.Where(Function(d) Not d.CheckResult = CheckResult.Rejected).ToList()
    End Function

    Public Sub Reset()
        _devices.Clear()
        _currentIndex = -1
        RaiseEvent DeviceListChanged()
        RaiseEvent CurrentDeviceChanged()
    End Sub
End Class
End Namespace
