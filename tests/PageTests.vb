<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class PageTests
    Const MacA As String = "00:12:41:AA:00:0A"
    Const MacB As String = "00:12:41:AA:00:0B"

    Private Shared Function Search(page As Control, listName As String) As ListBox
        TestHost.Find(Of Button)(page, "btnSearch").PerformClick()
        Dim list = TestHost.Find(Of ListBox)(page, listName)
        Assert.IsTrue(TestHost.Pump(Function() list.Items.Count = 2))
        Return list
    End Function

    ' Opens the program's local log file, as LocalDb does.
    Private Shared Function OpenLog() As System.Data.SQLite.SQLiteConnection
        Dim conn = New System.Data.SQLite.SQLiteConnection($"Data Source={Path.Combine(TestHost.ConfigDir, "macprint.db")};Version=3;")
        conn.Open()
        Return conn
    End Function

    Private Shared Function PrintLogRows(mac As String) As Long
        Using conn = OpenLog()
            Using cmd = conn.CreateCommand()
                cmd.CommandText = "SELECT COUNT(*) FROM PrintLog WHERE MacAddress = @mac"
                cmd.Parameters.AddWithValue("@mac", mac)
                Return CLng(cmd.ExecuteScalar())
            End Using
        End Using
    End Function

    <Test>
    Public Sub SearchListsDevicesWithRtspAddressFromTemplate()
        TestHost.NewConfig()
        Using form As New MainForm()
            Dim page = TestHost.ShowPage(Of SingleDevicePage)(form)
            Dim d = DirectCast(Search(page, "deviceList").Items(1), DeviceInfo)
            Assert.AreEqual("192.168.1.11", d.IpAddress.ToString())
            Assert.AreEqual(MacB, d.MacAddress)
            Assert.AreEqual("V5.2", d.Model)
            Assert.AreEqual("192.168.1.11:34567", d.OnvifAddress)
            Assert.AreEqual("rtsp://admin:admin@192.168.1.11:554/live", d.RtspUrl)
            ' The credential boxes are not covered by the list.
            Dim list = TestHost.Find(Of ListBox)(page, "deviceList")
            Dim left = TestHost.Find(Of Panel)(page, "leftPanel")
            Dim boxes = left.Controls.OfType(Of TextBox)().Concat(left.Controls.OfType(Of Panel)().SelectMany(Function(p) p.Controls.OfType(Of TextBox)())).ToList()
            Assert.AreEqual(2, boxes.Count)
            For Each box In boxes
                Assert.IsFalse(list.RectangleToScreen(list.ClientRectangle).IntersectsWith(box.RectangleToScreen(box.ClientRectangle)))
            Next
        End Using
    End Sub

    <Test>
    Public Sub SearchWithBadConfigShowsErrorAndCanRetry()
        TestHost.NewConfig()
        File.WriteAllText(Path.Combine(TestHost.ConfigDir, "config.json"), "{")
        Using form As New MainForm()
            Dim page = TestHost.ShowPage(Of SingleDevicePage)(form)
            Dim search = TestHost.Find(Of Button)(page, "btnSearch")
            search.PerformClick()
            Assert.IsTrue(TestHost.Pump(Function() search.Enabled))
            StringAssert.StartsWith("❌ 搜索失败", TestHost.Find(Of Label)(page, "lblStatus").Text)
        End Using
    End Sub

    <Test>
    Public Sub SelectedDevicePlaysAndWrongPasswordFailsLogin()
        TestHost.NewConfig()
        Using form As New MainForm()
            Dim page = TestHost.ShowPage(Of SingleDevicePage)(form)
            Dim list = Search(page, "deviceList")
            ' The first device, selected by the search, takes the default admin/admin.
            Assert.IsTrue(TestHost.Pump(Function() TestHost.AppLog().Contains("192.168.1.10:34567") AndAlso TestHost.AppLog().Contains("视频播放成功")))
            TestHost.Boxes.Clear()
            list.SelectedIndex = 1
            Assert.IsTrue(TestHost.Pump(Function() TestHost.Boxes.Contains("登录失败")))
        End Using
    End Sub

    <Test>
    Public Sub ConfirmPrintsLabelAndLogsIt()
        Dim config = TestHost.NewConfig()
        Dim logged As Long
        Using printer As New ZplListener(config), form As New MainForm()
            Dim page = TestHost.ShowPage(Of SingleDevicePage)(form)
            Dim list = Search(page, "deviceList")
            logged = PrintLogRows(MacA)
            TestHost.Find(Of TextBox)(page, "txtSn").Text = "SN-A"
            TestHost.Find(Of Button)(page, "btnConfirm").PerformClick()
            Assert.IsTrue(TestHost.Pump(Function() printer.Labels.Count = 1))
            StringAssert.Contains("^FDMAC: " & MacA & "^FS", printer.Labels.First())
            StringAssert.Contains("^FDSN: SN-A^FS", printer.Labels.First())
            ' The date is printed below the 25-module QR code at y 80, 150 dots tall.
            Dim dateY = Text.RegularExpressions.Regex.Match(printer.Labels.First(), "\^FO50,(\d+)\^FD\d{4}-\d\d-\d\d\^FS").Groups(1).Value
            Assert.GreaterOrEqual(CInt(dateY), 230)
            Dim status = TestHost.Find(Of Label)(page, "lblStatus")
            Assert.IsTrue(TestHost.Pump(Function() status.Text = "✅ 已打印: " & MacA))
            ' While another program holds the local log locked, confirm reports the error and can be retried.
            Using lockConn = OpenLog()
                Using cmd = lockConn.CreateCommand()
                    cmd.CommandText = "BEGIN EXCLUSIVE"
                    cmd.ExecuteNonQuery()
                End Using
                list.SelectedIndex = 0
                Dim confirm = TestHost.Find(Of Button)(page, "btnConfirm")
                confirm.PerformClick()
                Assert.IsTrue(TestHost.Pump(Function() status.Text.StartsWith("❌ 打印失败") AndAlso confirm.Enabled, 45000))
            End Using
        End Using
        Assert.AreEqual(logged + 1, PrintLogRows(MacA))
    End Sub

    <Test>
    Public Sub BatchPrintSkipsRejectedMacAndPrintsTheRest()
        Dim config = TestHost.NewConfig()
        ' B's MAC is already registered to another unit.
        Dim db As New DatabaseService(config)
        Task.Run(Function() db.CheckAndRegisterAsync(New CheckAndRegisterRequest With {.MacAddress = MacB, .Sn = "SN-OTHER"})).Wait()
        Using printer As New ZplListener(config), form As New MainForm()
            Dim page = TestHost.ShowPage(Of BatchDevicePage)(form)
            Dim list = DirectCast(Search(page, "checkedList"), CheckedListBox)
            TestHost.Find(Of Button)(page, "btnSelectAll").PerformClick()
            TestHost.Boxes.Clear()
            TestHost.Find(Of Button)(page, "btnBatchPrint").PerformClick()
            Dim status = TestHost.Find(Of Label)(page, "lblStatus")
            Assert.IsTrue(TestHost.Pump(Function() status.Text.StartsWith("批量打印完成")))
            Assert.AreEqual("批量打印完成: 成功1张, 跳过1台", status.Text)
            CollectionAssert.Contains(TestHost.Boxes, "跳过异常设备")
            Assert.AreEqual(CheckState.Indeterminate, list.GetItemCheckState(1))
            Assert.IsTrue(TestHost.Pump(Function() printer.Labels.Count = 1))
            StringAssert.Contains(MacA, printer.Labels.First())
            ' With the printer gone, the same batch counts no printed label.
            printer.Dispose()
            status.Text = ""
            TestHost.Find(Of Button)(page, "btnBatchPrint").PerformClick()
            Assert.IsTrue(TestHost.Pump(Function() status.Text.StartsWith("批量打印完成")))
            Assert.AreEqual("批量打印完成: 成功0张, 跳过1台", status.Text)
        End Using
    End Sub
End Class
