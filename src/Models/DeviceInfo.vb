' Holds one discovered or manually entered device as a bindable object. Each of the five property
' setters stores its backing field and raises PropertyChanged only when the new value differs, so
' a bound grid refreshes just the changed column. The shared OnPropertyChanged helper lets the
' compiler supply the calling property's name.
Imports System.ComponentModel
Imports System.Net

Namespace Models

    ''' <summary>
    ''' Represents a device discovered via ARP scan or manual MAC input.
    ''' </summary>
    Partial Public Class DeviceInfo
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler _
            Implements INotifyPropertyChanged.PropertyChanged

        Private _macAddress As String = String.Empty
        Private _sn As String = String.Empty
        Private _model As String = String.Empty
        Private _ip As IPAddress = IPAddress.None
        Private _isBound As Boolean

        ''' <summary>MAC address, e.g. "AA:BB:CC:DD:EE:FF"</summary>
        Public Property MacAddress As String
            Get
                Return _macAddress
            End Get
            Set(value As String)
                ' VB string comparison treats Nothing and an empty string as equal, so changing
                ' from Nothing to "" raises no event.
                If _macAddress <> value Then
                    _macAddress = value
                    OnPropertyChanged()
                End If
            End Set
        End Property

        ''' <summary>Device serial number (from cloud query); shown in DataGridView SN column</summary>
        Public Property Sn As String
            Get
                Return _sn
            End Get
            Set(value As String)
                If _sn <> value Then
                    _sn = value
                    OnPropertyChanged()
                End If
            End Set
        End Property

        ''' <summary>Device model string (from cloud query)</summary>
        Public Property Model As String
            Get
                Return _model
            End Get
            Set(value As String)
                If _model <> value Then
                    _model = value
                    OnPropertyChanged()
                End If
            End Set
        End Property

        ''' <summary>IP address discovered via ARP</summary>
        Public Property IpAddress As IPAddress
            Get
                Return _ip
            End Get
            Set(value As IPAddress)
                ' Compares references, not addresses: assigning a new IPAddress instance with the
                ' same value still raises the event, while reassigning the same instance does not.
                If _ip IsNot value Then
                    _ip = value
                    OnPropertyChanged()
                End If
            End Set
        End Property

        ''' <summary>Whether the device is bound to a production line</summary>
        Public Property IsBound As Boolean
            Get
                Return _isBound
            End Get
            Set(value As Boolean)
                If _isBound <> value Then
                    _isBound = value
                    OnPropertyChanged()
                End If
            End Set
        End Property

        ''' <summary>
        ''' CallerMemberName fills propertyName with the calling setter's name, e.g. "Sn", so
        ''' setters pass nothing; subscribers run synchronously on the setter's thread.
        ''' </summary>
        Private Sub OnPropertyChanged(<Runtime.CompilerServices.CallerMemberName> Optional propertyName As String = Nothing)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

End Namespace
