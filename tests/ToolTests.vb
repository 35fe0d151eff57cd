<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ToolTests
    <Test>
    Public Sub InvalidPrinterSettingsAreRefusedWithoutPrinting()
        Dim config = TestHost.NewConfig()
        Using printer As New ZplListener(config)
            config.Load().Printer.Ip = " "
            Assert.IsFalse(New LabelPrintService(config).Print(New DeviceInfo With {.MacAddress = "00:12:41:AA:00:0A"}))
            config.Load().Printer.Type = PrinterType.Windows
            config.Load().Printer.PrinterName = ""
            Assert.IsFalse(New LabelPrintService(config).Print(New DeviceInfo With {.MacAddress = "00:12:41:AA:00:0A"}))
            Threading.Thread.Sleep(200)
            Assert.AreEqual(0, printer.Labels.Count)
        End Using
    End Sub

    <Test>
    Public Sub PrinterSetupTestPrintsSampleAndOkSaves()
        Dim config = TestHost.NewConfig()
        Using printer As New ZplListener(config), form As New PrinterSetupForm(config)
            form.Show()
            TestHost.Find(Of NumericUpDown)(form, "numPort").Value = printer.Port
            TestHost.Find(Of Button)(form, "btnTest").PerformClick()
            Assert.IsTrue(TestHost.Pump(Function() printer.Labels.Count = 1))
            StringAssert.Contains("^FDSN: TEST-001^FS", printer.Labels.First())
            TestHost.Find(Of ComboBox)(form, "cmbType").SelectedIndex = 0
            TestHost.Find(Of Button)(form, "btnOk").PerformClick()
        End Using
        Assert.AreEqual(PrinterType.Windows, New ConfigService().Load().Printer.Type)
    End Sub

    <Test>
    Public Sub SettingsTestsConnectionAndOkSaves()
        Dim config = TestHost.NewConfig()
        Using form As New SettingsForm(config)
            form.Show()
            Dim conn = TestHost.Find(Of TextBox)(form, "txtConnString")
            Dim status = TestHost.Find(Of Label)(form, "lblConnStatus")
            For Each connText In {"", "server=127.0.0.1;port=1;uid=x", "port=notanumber"}
                conn.Text = connText
                status.Text = ""
                TestHost.Find(Of Button)(form, "btnTestConn").PerformClick()
                Assert.IsTrue(TestHost.Pump(Function() status.Text.StartsWith("❌")), connText)
            Next
            conn.Text = TestHost.ConnectionString
            TestHost.Find(Of Button)(form, "btnTestConn").PerformClick()
            Assert.IsTrue(TestHost.Pump(Function() status.Text = "✅ 连接成功"))
            TestHost.Find(Of TextBox)(form, "txtOperator").Text = "line-2"
            TestHost.Find(Of Button)(form, "btnOk").PerformClick()
        End Using
        Assert.AreEqual("line-2", New ConfigService().Load().App.LastOperator)
    End Sub

    <Test>
    Public Async Function ArpScanFindsKnownNeighbour() As Task
        ' A camera stand-in at 10.77.0.5 (MAC 02:00:0a:4d:00:05) behind 10.77.0.1/24, set up by .ci/run.
        Dim found = Await ArpScanner.ScanSubnet(Net.IPAddress.Parse("10.77.0.1"), Net.IPAddress.Parse("255.255.255.0"))
        Assert.AreEqual("02:00:0A:4D:00:05", found.Single(Function(r) r.Ip.ToString() = "10.77.0.5").Mac)
        Assert.AreEqual("02:00:0A:4D:00:05", ArpScanner.GetArpTable()(Net.IPAddress.Parse("10.77.0.5")))
    End Function
End Class
