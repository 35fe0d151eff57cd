' Edits the printer section of the shared configuration. The constructor lists the installed
' printers, wires the handlers and fills the controls from the stored settings. A test print
' writes the form's values into the loaded configuration, prints a sample device and then puts the
' old values back without saving. OK copies the same values into a freshly loaded configuration
' and saves it.
Imports System.Drawing.Printing
Imports PLCMacPrintTool.Models
Imports PLCMacPrintTool.Services

Namespace Forms
Public Class PrinterSetupForm
    Private ReadOnly _config As ConfigService

    Public Sub New(config As ConfigService)
        _config = config
        InitializeComponent()

        For Each printer As String In PrinterSettings.InstalledPrinters
            cmbPrinters.Items.Add(printer)
        Next

        ' Handlers are attached before LoadConfig, so setting cmbType there already updates the IP
        ' and port fields.
        AddHandler cmbType.SelectedIndexChanged, Sub() ToggleZplFields()
        AddHandler btnTest.Click, AddressOf OnTest
        AddHandler btnOk.Click, AddressOf OnOk

        LoadConfig()
        ' Called again so the enabled state matches the selection even if the index did not
        ' change.
        ToggleZplFields()
    End Sub

    Private Sub ToggleZplFields()
        ' Index 1 is the ZPL TCP/IP entry; any other index, including -1, counts as driver
        ' printing.
        Dim isZpl As Boolean = (cmbType.SelectedIndex = 1)
        txtIp.Enabled = isZpl
        numPort.Enabled = isZpl
    End Sub

    Private Sub LoadConfig()
        Dim p As PrintConfig = _config.Load().Printer

        ' A saved printer that is no longer installed falls back to the first listed one; with no
        ' printers nothing is selected and SaveConfig stores "".
        If Not String.IsNullOrEmpty(p.PrinterName) AndAlso cmbPrinters.Items.Contains(p.PrinterName) Then
            cmbPrinters.SelectedItem = p.PrinterName
        ElseIf cmbPrinters.Items.Count > 0 Then
            cmbPrinters.SelectedIndex = 0
        End If

        cmbType.SelectedIndex = If(p.Type = PrinterType.ZplTcp, 1, 0)
        txtIp.Text = If(String.IsNullOrEmpty(p.Ip), "192.168.1.200", p.Ip)
        ' Zero means unset, so the defaults 9100, 40 and 20 are used; a stored value outside a
        ' control's Minimum–Maximum raises ArgumentOutOfRangeException.
        numPort.Value = If(p.Port = 0, 9100, p.Port)
        numWidth.Value = If(p.PaperWidthMm = 0, 40, p.PaperWidthMm)
        numHeight.Value = If(p.PaperHeightMm = 0, 20, p.PaperHeightMm)
    End Sub

    Private Sub OnTest(sender As Object, e As EventArgs)
        Dim config As AppConfig = _config.Load()
        ' Copies the stored printer fields so they can be written back after the test print.
        Dim backupPrinter As New PrintConfig With {
            .PrinterName = config.Printer.PrinterName,
            .Type = config.Printer.Type,
            .Ip = config.Printer.Ip,
            .Port = config.Printer.Port,
            .PaperWidthMm = config.Printer.PaperWidthMm,
            .PaperHeightMm = config.Printer.PaperHeightMm
        }

        config.Printer.PrinterName = If(cmbPrinters.SelectedItem?.ToString(), "")
        config.Printer.Type = If(cmbType.SelectedIndex = 1, PrinterType.ZplTcp, PrinterType.Windows)
        config.Printer.Ip = txtIp.Text.Trim()
        config.Printer.Port = CInt(numPort.Value)
        config.Printer.PaperWidthMm = CInt(numWidth.Value)
        config.Printer.PaperHeightMm = CInt(numHeight.Value)

        Dim svc As New LabelPrintService(_config)
        Dim device As New DeviceInfo With {.MacAddress = "AA:BB:CC:DD:EE:FF", .Sn = "TEST-001"}
        Dim ok As Boolean = svc.Print(device)

        config.Printer.PrinterName = backupPrinter.PrinterName
        config.Printer.Type = backupPrinter.Type
        config.Printer.Ip = backupPrinter.Ip
        config.Printer.Port = backupPrinter.Port
        config.Printer.PaperWidthMm = backupPrinter.PaperWidthMm
        config.Printer.PaperHeightMm = backupPrinter.PaperHeightMm

        MessageBox.Show(If(ok, "测试打印已发送", "打印失败"), "测试结果")
    End Sub

    Private Sub OnOk(sender As Object, e As EventArgs)
        SaveConfig()
        ' Setting DialogResult closes the modal dialog and reports OK to the caller.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub SaveConfig()
        Dim config As AppConfig = _config.Load()
        config.Printer.PrinterName = If(cmbPrinters.SelectedItem?.ToString(), "")
        config.Printer.Type = If(cmbType.SelectedIndex = 1, PrinterType.ZplTcp, PrinterType.Windows)
        config.Printer.Ip = txtIp.Text.Trim()
        config.Printer.Port = CInt(numPort.Value)
        config.Printer.PaperWidthMm = CInt(numWidth.Value)
        config.Printer.PaperHeightMm = CInt(numHeight.Value)
        _config.Save(config)
    End Sub
End Class
End Namespace
