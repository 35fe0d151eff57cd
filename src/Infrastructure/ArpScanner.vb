' Discovers devices on the machine's IPv4 subnets and returns their hardware addresses, formatted
' by FormatMac as colon-separated uppercase hex. GetArpTable walks each non-loopback IPv4 address
' of every interface that is up, and asks SendARP about only the first ten host addresses after
' the network base. ScanSubnet instead covers every host address between the network and broadcast
' addresses of a given subnet, pings them all concurrently and calls SendARP only for those that
' reply. Both turn addresses into host-order unsigned integers so ranges can be iterated, then
' back into network byte order for the call.
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Infrastructure

    ''' <summary>
    ''' Result of a single ARP entry validation.
    ''' </summary>
    Public Class ArpScanResult
        Public Property Ip As IPAddress
        Public Property Mac As String
    End Class

    ''' <summary>
    ''' Provides ARP table query and active IP scan capabilities
    ''' to discover local devices and their MAC addresses.
    ''' </summary>
    Public Class ArpScanner

        ' Windows API: SendARP
        <DllImport("iphlpapi.dll", EntryPoint:="SendARP", SetLastError:=True)>
        Public Shared Function SendARP(destIp As UInteger, srcIp As UInteger, macAddr As Byte(), ByRef macAddrLen As Integer) As Integer
        End Function

        ''' <summary>
        ''' Query the MAC addresses of the first addresses in each active IPv4 subnet
        ''' </summary>
        ''' <returns>Dictionary of discovered entries: IP -> MAC</returns>
        Public Shared Function GetArpTable() As Dictionary(Of IPAddress, String)
            ' Keyed by IPAddress, whose equality compares the address value, so a target reached
            ' through two interfaces keeps the first MAC found.
            Dim arpTable As New Dictionary(Of IPAddress, String)()

            ' Any exception ends the whole scan early, and the entries gathered so far are
            ' returned.
            Try
                ' Get all network interfaces
                Dim interfaces As NetworkInterface() = NetworkInterface.GetAllNetworkInterfaces()

                ' Each remaining IPv4, non-loopback unicast address with a known mask is scanned
                ' separately.
                For Each nic As NetworkInterface In interfaces
                    If nic.OperationalStatus <> OperationalStatus.Up Then
                        Continue For
                    End If

                    Dim ipProps As IPInterfaceProperties = nic.GetIPProperties()
                    For Each addrInfo As UnicastIPAddressInformation In ipProps.UnicastAddresses
                        If addrInfo.Address.AddressFamily <> AddressFamily.InterNetwork Then
                            Continue For
                        End If
                        If IPAddress.IsLoopback(addrInfo.Address) Then
                            Continue For
                        End If

                        Dim mask As IPAddress = addrInfo.IPv4Mask
                        If mask Is Nothing Then
                            Continue For
                        End If

                        ' Calculate network base address
                        Dim ipBytes As Byte() = addrInfo.Address.GetAddressBytes()
                        Dim maskBytes As Byte() = mask.GetAddressBytes()
                        Dim netBytes As Byte() = New Byte(3) {}

                        For i As Integer = 0 To 3
                            netBytes(i) = CByte(ipBytes(i) And maskBytes(i))
                        Next

                        Array.Reverse(netBytes)
                        Dim networkInt As UInteger = BitConverter.ToUInt32(netBytes, 0)
                        Array.Reverse(ipBytes)
                        Dim ipInt As UInteger = BitConverter.ToUInt32(ipBytes, 0)

                        ' Try to resolve ARP entries by querying MAC for each IP
                        ' in the subnet (limited to first 10 addresses for speed)
                        For i As UInteger = networkInt + 1UI To networkInt + 10UI
                            If i = ipInt Then
                                Continue For
                            End If

                            ' Convert IP back to address
                            Dim targetBytes As Byte() = BitConverter.GetBytes(i)
                            Array.Reverse(targetBytes)
                            Dim target As New IPAddress(targetBytes)

                            Dim macBuf(5) As Byte
                            Dim macLen As Integer = macBuf.Length
                            ' ToUInt32 on the network-order bytes gives the integer layout SendARP
                            ' takes as its destination; a source of 0 lets Windows choose the
                            ' interface. SendARP returns 0 on success and rewrites macLen to the
                            ' bytes written.
                            Dim result As Integer = SendARP(BitConverter.ToUInt32(target.GetAddressBytes(), 0), 0, macBuf, macLen)

                            ' A failure code or short result skips only this address; the loop
                            ' continues.
                            If result = 0 AndAlso macLen >= 6 Then
                                Dim macStr As String = FormatMac(macBuf)
                                If Not arpTable.ContainsKey(target) Then
                                    arpTable(target) = macStr
                                End If
                            End If
                        Next
                    Next
                Next
            Catch ex As Exception
                ' GetArpTable failed — return what we have so far
            End Try

            Return arpTable
        End Function

        Private Shared Function FormatMac(addr As Byte()) As String
            ' Fewer than six bytes yields an empty string rather than a partial address.
            If addr Is Nothing OrElse addr.Length < 6 Then
                Return String.Empty
            End If

            Dim sb As New StringBuilder(17)
            For i As Integer = 0 To 5
                If i > 0 Then
                    sb.Append(":"c)
                End If
                sb.Append(addr(i).ToString("X2"))
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Actively ping-sweep a subnet and follow up with ARP lookups
        ''' to discover devices. Uses Ping to populate the ARP cache.
        ''' </summary>
        ''' <param name="localIp">The local machine's IP address</param>
        ''' <param name="subnetMask">The subnet mask to derive the IP range</param>
        ''' <returns>List of discovered devices with IP and MAC</returns>
        Public Shared Async Function ScanSubnet(localIp As IPAddress, subnetMask As IPAddress) As Task(Of List(Of ArpScanResult))
            ' Filled from many ping tasks at once, so every Add is guarded by scanLock; order
            ' follows ping completion, not address order.
            Dim results As New List(Of ArpScanResult)()

            ' Derive IP range from local IP and subnet mask
            Dim ipBytes As Byte() = localIp.GetAddressBytes()
            Dim maskBytes As Byte() = subnetMask.GetAddressBytes()
            Dim netBytes As Byte() = New Byte(3) {}
            Dim broadcastBytes As Byte() = New Byte(3) {}

            For i As Integer = 0 To 3
                netBytes(i) = CByte(ipBytes(i) And maskBytes(i))
                broadcastBytes(i) = CByte((ipBytes(i) Or Not maskBytes(i)) And &HFF)
            Next

            Array.Reverse(netBytes)
            Dim netAddr As UInteger = BitConverter.ToUInt32(netBytes, 0)
            Array.Reverse(broadcastBytes)
            Dim broadcastAddr As UInteger = BitConverter.ToUInt32(broadcastBytes, 0)

            ' Use Ping to populate ARP cache
            Dim pingTasks As New List(Of Task)()
            Dim scanLock As New Object()

            ' Network and broadcast addresses are excluded, so a /24 yields .1 through .254, i.e.
            ' 254 targets less the local one; a task starts for each target with no cap on
            ' concurrency.
            For target As UInteger = netAddr + 1UI To broadcastAddr - 1UI Step 1UI
                ' Skip local IP
                Dim targetBytes As Byte() = BitConverter.GetBytes(target)
                Array.Reverse(targetBytes)
                Dim targetIp As New IPAddress(targetBytes)

                ' IPAddress.Equals compares values, so the local address matches even though
                ' targetIp is a new instance.
                If targetIp.Equals(localIp) Then
                    Continue For
                End If

                ' Ping async
                Dim capturedTargetIp As IPAddress = targetIp
                ' Each task works on its own capturedTargetIp, and its Ping is disposed when the
                ' task finishes.
                pingTasks.Add(Task.Run(Async Function()
                                           Using ping As New Ping()
                                               ' Exceptions are swallowed inside each task, so a
                                               ' failing ping drops only that address and
                                               ' Task.WhenAll does not throw for it.
                                               Try
                                                   ' Waits at most 500 ms; only hosts that answer the
                                                   ' echo go on to the SendARP lookup, so devices that
                                                   ' do not reply are never listed.
                                                   Dim reply As PingReply = Await ping.SendPingAsync(capturedTargetIp, 500)

                                                   If reply.Status = IPStatus.Success Then
                                                       ' After successful ping, query ARP cache for this IP's MAC
                                                       Dim macBuf(5) As Byte
                                                       Dim macLen As Integer = macBuf.Length
                                                       Dim arpResult As Integer = SendARP(BitConverter.ToUInt32(capturedTargetIp.GetAddressBytes(), 0), 0, macBuf, macLen)

                                                       If arpResult = 0 AndAlso macLen >= 6 Then
                                                           Dim macStr As String = FormatMac(macBuf)

                                                           SyncLock scanLock
                                                               results.Add(New ArpScanResult With {
                                                                   .Ip = capturedTargetIp,
                                                                   .Mac = macStr
                                                               })
                                                           End SyncLock
                                                       End If
                                                   End If
                                               Catch
                                               End Try
                                           End Using
                                       End Function))
            Next

            ' Wait for all pings to complete
            Await Task.WhenAll(pingTasks)
            ' Returned only after every task has finished, so nothing still writes to the list.
            Return results
        End Function

    End Class

End Namespace
