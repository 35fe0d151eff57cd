' Builds a printed label for one DeviceInfo showing its formatted MAC, its serial number when
' present, a QR code of the raw MAC and the current date. Print is the single entry point: it
' reads the printer settings through ConfigService, rejects invalid settings, and sends the device
' down one of two paths. The ZPL path builds a command string with GenerateZpl and writes it over
' a TCP socket; the driver path draws the same items with GDI+ through a PrintDocument. Both paths
' report failure by returning False instead of throwing.
Imports System.Drawing.Printing
Imports PLCMacPrintTool.Models

Namespace Services
''' <summary>
''' 标签打印服务：支持 ZPL TCP 直连 和 Windows 打印机驱动 两种方式
''' </summary>
Public Class LabelPrintService

    Private ReadOnly _config As ConfigService

    Public Sub New(config As ConfigService)
        _config = config
    End Sub

    ''' <summary>
    ''' 打印标签
    ''' </summary>
    ''' <returns>是否打印成功。失败时不抛异常。</returns>
    Public Function Print(device As DeviceInfo) As Boolean
        ' Settings are fetched through Load on every call, and any printer type other than ZplTcp
        ' falls through to the Windows driver path.
        Dim cfg = _config.Load().Printer
        If Not cfg.IsValid Then Return False

        Select Case cfg.Type
            Case PrinterType.ZplTcp
                Return PrintZplTcp(device, cfg)
            Case Else
                Return PrintWindowsDriver(device, cfg)
        End Select
    End Function

    ''' <summary>
    ''' ZPL 直连：TCP 发送指令到打印机端口
    ''' </summary>
    Private Function PrintZplTcp(device As DeviceInfo, cfg As PrintConfig) As Boolean
        Try
            Dim zpl = GenerateZpl(device)
            Dim data = System.Text.Encoding.UTF8.GetBytes(zpl)

            ' Connect blocks until the printer accepts or refuses, the nested Using blocks close
            ' the stream and socket after the flush, and any socket error lands in the Catch as
            ' False.
            Using client As New System.Net.Sockets.TcpClient()
                client.Connect(cfg.Ip, cfg.Port)
                Using stream = client.GetStream()
                    stream.Write(data, 0, data.Length)
                    stream.Flush()
                End Using
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Windows 打印机驱动打印（支持热敏/普通纸）
    ''' </summary>
    Private Function PrintWindowsDriver(device As DeviceInfo, cfg As PrintConfig) As Boolean
        Try
            Dim pd As New PrintDocument()
            ' PaperSize expects hundredths of an inch, so millimetres are divided by 25.4 and
            ' scaled by 100; a 50 mm width gives 196.85, which CInt rounds to 197.
            pd.PrinterSettings.PrinterName = cfg.PrinterName

            ' 设置纸张尺寸（mm → 1/100 inch for PaperSize）
            pd.DefaultPageSettings.PaperSize = New PaperSize(
                "Label",
                CInt(cfg.PaperWidthMm / 25.4 * 100),
                CInt(cfg.PaperHeightMm / 25.4 * 100))

            ' Draws one page downward from y = 10: MAC at 10, SN at 35 when present, the 80x80 QR
            ' code at 55 (35 without SN), then the date 85 lower at 140 or 120.
            AddHandler pd.PrintPage, Sub(sender, e)
                                         Dim g = e.Graphics
                                         Dim smallFont As New Font("Consolas", 10)
                                         Dim boldFont As New Font("Consolas", 12, FontStyle.Bold)
                                         Dim y As Single = 10

                                         ' MAC 文本
                                         g.DrawString($"MAC: {device.MacFormatted}", boldFont, Brushes.Black, 10, y)
                                         y += 25

                                         ' SN（如果有）
                                         If Not String.IsNullOrEmpty(device.Sn) Then
                                             g.DrawString($"SN: {device.Sn}", smallFont, Brushes.Black, 10, y)
                                             y += 20
                                         End If

                                         ' 二维码（QR Code）—— 使用 ZXing.Net 生成
                                         Dim writer As New ZXing.BarcodeWriter With {
                                             .Format = ZXing.BarcodeFormat.QR_CODE,
                                             .Options = New ZXing.QrCode.QrCodeEncodingOptions With {.Width = 80, .Height = 80, .Margin = 1}
                                         }
                                         Using bmp = writer.Write(device.MacAddress)
                                             g.DrawImage(bmp, 10, y, 80, 80)
                                         End Using
                                         y += 85

                                         ' 日期
                                         g.DrawString(System.DateTime.Now.ToString("yyyy-MM-dd"), smallFont, Brushes.Gray, 10, y)
                                         smallFont.Dispose()
                                         boldFont.Dispose()
                                     End Sub
            ' Print runs the PrintPage handler once; driver errors such as an unknown printer name
            ' are caught and returned as False.
            pd.Print()
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 生成 ZPL II 指令（用于 ZPL TCP 直连）
    ''' 简单模板：MAC 地址 + QR 码
    ''' </summary>
    Private Shared Function GenerateZpl(device As DeviceInfo) As String
        Dim mac = device.MacFormatted
        Dim macRaw = device.MacAddress

        ' Template coordinates are printer dots; only the SN line is optional, so the QR code and
        ' date keep fixed positions either way. A 17-character MAC needs a 25-module QR code, 150
        ' dots tall at magnification 6, so the date goes below it at 240.
        Dim sb As New System.Text.StringBuilder()
        sb.AppendLine("^XA")                       ' 开始标签
        sb.AppendLine("^CF0,20")                   ' 字体大小
        sb.AppendLine($"^FO50,20^FDMAC: {mac}^FS") ' MAC 打印在 (50,20)

        If Not String.IsNullOrEmpty(device.Sn) Then
            sb.AppendLine($"^FO50,50^FDSN: {device.Sn}^FS")
        End If

        ' ^BQN,2,6 selects a normal-orientation model 2 QR code at magnification 6, and the QA,
        ' data prefix sets error-correction level Q with automatic input mode.
        sb.AppendLine($"^FO50,80^BQN,2,6^FDQA,{macRaw}^FS") ' QR 码
        sb.AppendLine($"^FO50,240^FD{Date.Now:yyyy-MM-dd}^FS")
        sb.AppendLine("^XZ")                       ' 结束标签

        Return sb.ToString()
    End Function

End Class
End Namespace
