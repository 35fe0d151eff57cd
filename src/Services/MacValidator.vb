' Checks a device's MAC against the registry before its label is printed. The registry answer
' (DatabaseService.CheckAndRegisterAsync) is copied onto the device, and every allowed MAC is kept
' in the local cache.
Namespace Services

Public Class MacValidator
    Private ReadOnly _db As DatabaseService
    Private ReadOnly _localDb As Infrastructure.LocalDb

    Public Sub New(db As DatabaseService, localDb As Infrastructure.LocalDb, config As ConfigService)
        _db = db
        _localDb = localDb
    End Sub

    ''' <summary>
    ''' Code 1 is the registry's only rejecting code; every other answer, the offline Code 0
    ''' included, allows printing.
    ''' </summary>
    Public Async Function CheckAsync(d As Models.DeviceInfo, [operator] As String) As Task(Of Models.CheckResult)
        Dim request As New Models.CheckAndRegisterRequest With {
            .MacAddress = d.MacAddress,
            .Sn = d.Sn,
            .Model = d.Model,
            .PrintedBy = [operator]
        }
        Dim response = Await _db.CheckAndRegisterAsync(request)

        d.CheckResult = If(response.Code = 1, Models.CheckResult.Rejected, Models.CheckResult.Allowed)
        d.CheckMessage = response.Message
        If d.CheckResult = Models.CheckResult.Allowed Then
            Infrastructure.Logger.Info($"MAC 校验通过: {d.MacAddress} 本地已缓存={_localDb.IsMacCached(d.MacAddress)}")
            _localDb.AddMacCache(d.MacAddress, d.Sn)
        End If
        Return d.CheckResult
    End Function
End Class
End Namespace
