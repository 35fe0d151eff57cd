' Checks a device's network address against a MySQL registry table and decides whether to register
' it, accept a repeat print, or reject it. CheckAndRegisterAsync reads the configuration, opens
' its own connection, normalises the input, looks up the address, then inserts a row or compares
' serial numbers. BatchCheckAsync runs that check once per request, in sequence. Connected and
' LastError are shared state, written by CheckAndRegisterAsync and by TestConnectionAsync's
' connection attempts. A disabled database or any exception yields Code 0, so printing proceeds
' offline.
Imports System.Data.Common
Imports MySql.Data.MySqlClient
Imports PLCMacPrintTool.Models

Namespace Services
    ''' <summary>数据库服务: MAC地址注册与校验</summary>
    Public Class DatabaseService
        Private ReadOnly _config As ConfigService

        ''' <summary>数据库是否连接正常</summary>
        Public Property Connected As Boolean

        ''' <summary>最后一条错误信息</summary>
        Public Property LastError As String

        Public Sub New(config As ConfigService)
            _config = config
        End Sub

        ''' <summary>
        ''' 检查MAC地址并处理注册逻辑
        ''' - MAC不存在 → 自动注册新记录
        ''' - MAC存在且SN匹配 → 允许重复打印
        ''' - MAC存在但SN不同 → 拒绝(防止同MAC不同设备)
        ''' </summary>
        Public Async Function CheckAndRegisterAsync(request As CheckAndRegisterRequest) As Task(Of CheckAndRegisterResponse)
            ' The defaults are Code 0 and Action "created", so the offline paths below report
            ' success with Action "created" unless they overwrite it.
            Dim response As New CheckAndRegisterResponse() With {.Code = 0, .Action = "created"}

            Dim config = _config.Load()
            If Not config.Database.Enabled Then
                Connected = False
                LastError = "数据库未配置"
                response.Message = "离线模式: 数据库未配置"
                Return response
            End If

            Try
                Using conn As New MySqlConnection(config.Database.ConnectionString)
                    Await conn.OpenAsync()
                    Connected = True
                    LastError = Nothing

                    ' A null address becomes "", and " aa:bb " becomes "AA:BB". Because stored
                    ' addresses are inserted in this uppercase form, the equality lookup matches
                    ' regardless of input case. The serial is trimmed but keeps its case.
                    Dim mac = If(request.MacAddress IsNot Nothing, request.MacAddress.Trim().ToUpperInvariant(), "")
                    Dim sn = If(request.Sn IsNot Nothing, request.Sn.Trim(), "")

                    ' Step 1: 查询MAC是否已存在
                    Using cmd As New MySqlCommand("SELECT Id, MacAddress, Sn, Model, PrintedAt FROM DeviceMacRegistry WHERE MacAddress = @mac LIMIT 1", conn)
                        cmd.Parameters.AddWithValue("@mac", mac)
                        Dim existing As MacRegistryRecord = Nothing
                        Using reader = Await cmd.ExecuteReaderAsync()
                            If Await reader.ReadAsync() Then
                                ' Only Model is checked for NULL. A NULL in Id, MacAddress, Sn or
                                ' PrintedAt makes the getter throw, which lands in the offline
                                ' catch branch.
                                existing = New MacRegistryRecord() With {
                                        .Id = reader.GetInt64(0),
                                        .MacAddress = reader.GetString(1),
                                        .Sn = reader.GetString(2),
                                        .Model = If(reader.IsDBNull(3), "", reader.GetString(3)),
                                        .PrintedAt = reader.GetDateTime(4)
                                    }
                            End If
                        End Using

                        ' Step 2: MAC不存在 → INSERT
                        If existing Is Nothing Then
                            ' PrintedAt, CreateTime and UpdateTime all take the server clock
                            ' through NOW(), and each new row starts with Status 0.
                            Using insertCmd As New MySqlCommand("INSERT INTO DeviceMacRegistry (MacAddress, Sn, Model, PrintedBy, PrintedAt, CreateTime, UpdateTime, Status) VALUES (@mac, @sn, @model, @op, NOW(), NOW(), NOW(), 0)", conn)
                                insertCmd.Parameters.AddWithValue("@mac", mac)
                                insertCmd.Parameters.AddWithValue("@sn", sn)
                                insertCmd.Parameters.AddWithValue("@model", If(request.Model, ""))
                                insertCmd.Parameters.AddWithValue("@op", If(request.PrintedBy, ""))
                                Await insertCmd.ExecuteNonQueryAsync()
                            End Using
                            response.Code = 0
                            response.Action = "created"
                            response.Message = "新设备注册成功"
                        ElseIf String.Equals(existing.Sn, sn, StringComparison.OrdinalIgnoreCase) Then
                            response.Code = 0
                            response.Action = "matched"
                            response.Message = "MAC匹配已存在"
                        Else
                            ' Code 1 is the only non-zero code this method returns, making this
                            ' the single path that blocks printing.
                            response.Code = 1
                            response.Action = "rejected"
                            response.Message = $"MAC重复: 数据库SN({existing.Sn})与设备SN({sn})不匹配"
                        End If

                        ' For a newly created device this stays Nothing, because the inserted row
                        ' is not read back.
                        response.Record = existing
                    End Using
                End Using
            Catch ex As Exception
                ' Connection, query and insert errors all arrive here. Code is forced to 0 so the
                ' caller treats the device as printable.
                Connected = False
                LastError = ex.Message
                response.Code = 0
                response.Message = $"离线模式: {ex.Message}"
            End Try

            Return response
        End Function

        ''' <summary>批量检查</summary>
        Public Async Function BatchCheckAsync(requests As List(Of CheckAndRegisterRequest)) As Task(Of List(Of DeviceCheckResult))
            Dim results As New List(Of DeviceCheckResult)
            ' Checks run one at a time, each on its own connection, and results keep the request
            ' order. The raw, un-normalised address is copied into each result.
            For Each req In requests
                Dim result = Await CheckAndRegisterAsync(req)
                results.Add(New DeviceCheckResult() With {
                    .MacAddress = req.MacAddress,
                    .Code = result.Code,
                    .Message = result.Message,
                    .Action = result.Action
                })
            Next
            Return results
        End Function

        ''' <summary>测试数据库连接</summary>
        Public Async Function TestConnectionAsync() As Task(Of Boolean)
            Dim config = _config.Load()
            ' A disabled database returns False without touching Connected or LastError.
            If Not config.Database.Enabled Then Return False

            Try
                Using conn As New MySqlConnection(config.Database.ConnectionString)
                    Await conn.OpenAsync()
                    Connected = True
                    LastError = Nothing
                    Return True
                End Using
            Catch ex As Exception
                Connected = False
                LastError = ex.Message
                Return False
            End Try
        End Function
    End Class
End Namespace
