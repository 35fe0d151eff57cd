' Shared set-up for the tests: a private config folder, the SDK stand-in's device file, the local
' MariaDB connection, a message pump for the forms and a closer for the message boxes they show.

<SetUpFixture>
Public Class TestHost
    Public Shared ReadOnly ConnectionString As String =
        If(Environment.GetEnvironmentVariable("MACPRINT_TEST_DB"),
           "server=localhost;database=ipc_device_information;charset=utf8;uid=macprint;pwd=macprint")
    Public Shared ConfigDir As String
    ''' <summary>Captions of the message boxes closed so far.</summary>
    Public Shared ReadOnly Boxes As New List(Of String)()
    Private Shared _closer As Timer

    <OneTimeSetUp>
    Public Sub SetUp()
        Dim root = Path.Combine(Path.GetTempPath(), "macprint-tests-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", root)
        ConfigDir = Path.Combine(root, "MacPrintTool")
        ' Two cameras at 192.168.1.10 and .11; the second answers to password 123456 only.
        Dim devices = Path.Combine(root, "devices.json")
        Directory.CreateDirectory(root)
        File.WriteAllText(devices, "[" &
            "{""SN"":""SN-A"",""Version"":""V5.1"",""HostIP"":""0A01A8C0"",""TCPPort"":34567,""MAC"":""00:12:41:aa:00:0a"",""DeviceType"":1,""Password"":""admin""}," &
            "{""SN"":""SN-B"",""Version"":""V5.2"",""HostIP"":""0x0B01A8C0"",""MAC"":""00:12:41:AA:00:0B"",""DeviceType"":1,""Password"":""123456""}]")
        Environment.SetEnvironmentVariable("XCLOUDSDK_DEVICES", devices)
    End Sub

    ''' <summary>Saves a fresh configuration pointing at the local MariaDB and returns it.</summary>
    Public Shared Function NewConfig() As ConfigService
        Dim path As String = System.IO.Path.Combine(ConfigDir, "config.json")
        If File.Exists(path) Then File.Delete(path)
        Dim config As New ConfigService()
        Dim c = config.Load()
        c.Database.ConnectionString = ConnectionString
        c.Rtsp.UrlTemplate = "rtsp://{user}:{pass}@{ip}:554/live"
        config.Save(c)
        Return config
    End Function

    ''' <summary>
    ''' Runs the message loop until the condition holds; message boxes opened meanwhile are closed
    ''' and their captions kept in Boxes.
    ''' </summary>
    Public Shared Function Pump(condition As Func(Of Boolean), Optional timeoutMs As Integer = 8000) As Boolean
        If _closer Is Nothing Then
            _closer = New Timer With {.Interval = 50}
            AddHandler _closer.Tick, Sub()
                                          For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                              If f.GetType().Name = "MessageBoxForm" Then
                                                  Boxes.Add(f.Text)
                                                  f.Close()
                                              End If
                                          Next
                                      End Sub
            _closer.Start()
        End If
        Dim until = DateTime.Now.AddMilliseconds(timeoutMs)
        While Not condition() AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Return condition()
    End Function

    Public Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        Return DirectCast(parent.Controls.Find(name, True).First(), T)
    End Function

    ''' <summary>Shows the program's main window and returns its page of the given type.</summary>
    Public Shared Function ShowPage(Of T As Control)(form As MainForm) As T
        form.Show()
        Dim tabs = Find(Of TabControl)(form, "tabControl")
        Dim page = tabs.TabPages.Cast(Of TabPage)().SelectMany(Function(p) p.Controls.OfType(Of T)()).First()
        tabs.SelectedTab = DirectCast(page.Parent, TabPage)
        Return page
    End Function

    Public Shared Function AppLog() As String
        Return File.ReadAllText(Path.Combine(ConfigDir, "app.log"))
    End Function
End Class

''' <summary>
''' Stands for a ZPL label printer on localhost: keeps the text of each connection it accepts and
''' points the given configuration's printer at itself.
''' </summary>
Public Class ZplListener
    Implements IDisposable
    Private ReadOnly _listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
    Public ReadOnly Labels As New Concurrent.ConcurrentQueue(Of String)()

    Public Sub New(config As ConfigService)
        _listener.Start()
        Dim p = config.Load().Printer
        p.Type = PrinterType.ZplTcp
        p.Ip = "127.0.0.1"
        p.Port = Port
        config.Save(config.Load())
        Task.Run(Sub()
                     Try
                         While True
                             Using client = _listener.AcceptTcpClient(), reader As New StreamReader(client.GetStream())
                                 Labels.Enqueue(reader.ReadToEnd())
                             End Using
                         End While
                     Catch
                     End Try
                 End Sub)
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return DirectCast(_listener.LocalEndpoint, Net.IPEndPoint).Port
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Stop()
    End Sub
End Class
