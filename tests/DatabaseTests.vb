<TestFixture>
Public Class DatabaseTests
    ''' <summary>A MAC of its own for each test run, so that rows from earlier runs don't match.</summary>
    Public Shared Function NewMac() As String
        Return String.Join(":", Guid.NewGuid().ToByteArray().Take(6).Select(Function(b) b.ToString("X2")))
    End Function

    <Test>
    Public Async Function TestConnectionAnswersForGoodAndBadConnectionStrings() As Task
        Dim config = TestHost.NewConfig()
        Dim db As New DatabaseService(config)
        Assert.IsTrue(Await db.TestConnectionAsync())
        config.Load().Database.ConnectionString = "server=127.0.0.1;port=1;database=none;uid=nobody;pwd=x"
        Assert.IsFalse(Await db.TestConnectionAsync())
        Assert.IsFalse(db.Connected)
    End Function

    <Test>
    Public Async Function ValidatorRegistersNewMacAllowsSameSnAndRejectsOtherSn() As Task
        Dim config = TestHost.NewConfig()
        Using localDb As New LocalDb()
            Dim validator As New MacValidator(New DatabaseService(config), localDb, config)
            Dim mac = NewMac()
            Dim first As New DeviceInfo With {.MacAddress = mac, .Sn = "SN-1", .Model = "V5"}
            Assert.AreEqual(CheckResult.Allowed, Await validator.CheckAsync(first, "tester"))
            Assert.AreEqual("新设备注册成功", first.CheckMessage)
            Assert.IsTrue(localDb.IsMacCached(mac))

            Dim again As New DeviceInfo With {.MacAddress = mac.ToLowerInvariant(), .Sn = "SN-1"}
            Assert.AreEqual(CheckResult.Allowed, Await validator.CheckAsync(again, "tester"))
            Assert.AreEqual("MAC匹配已存在", again.CheckMessage)

            Dim other As New DeviceInfo With {.MacAddress = mac, .Sn = "SN-2"}
            Assert.AreEqual(CheckResult.Rejected, Await validator.CheckAsync(other, "tester"))
            Assert.AreEqual(CheckResult.Rejected, other.CheckResult)
            StringAssert.Contains("SN(SN-1)", other.CheckMessage)
        End Using
    End Function

    <Test>
    Public Async Function ValidatorAllowsOfflineWhenDatabaseIsDisabledOrUnreachable() As Task
        Dim config = TestHost.NewConfig()
        Using localDb As New LocalDb()
            Dim validator As New MacValidator(New DatabaseService(config), localDb, config)
            For Each conn In {"", "server=127.0.0.1;port=1;database=none;uid=nobody;pwd=x"}
                config.Load().Database.ConnectionString = conn
                Dim d As New DeviceInfo With {.MacAddress = NewMac(), .Sn = "SN-1"}
                Assert.AreEqual(CheckResult.Allowed, Await validator.CheckAsync(d, "tester"))
                StringAssert.StartsWith("离线模式", d.CheckMessage)
            Next
        End Using
    End Function
End Class
