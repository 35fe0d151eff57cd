' Keeps the app's settings as indented UTF-8 JSON in a fixed folder under the user's roaming
' application data, with one in-memory copy that Load fills and Save replaces.
Imports System.IO
Imports System.Text
Imports Newtonsoft.Json
Imports PLCMacPrintTool.Models

Namespace Services

    ''' <summary>本地 JSON 配置读写。</summary>
    Public Class ConfigService
        Private ReadOnly _configPath As String
        Private _cached As AppConfig

        ''' <summary>
        ''' 初始化配置文件路径并确保目录存在。
        ''' </summary>
        Public Sub New()
            Dim appData As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            Dim folder As String = Path.Combine(appData, "MacPrintTool")
            Directory.CreateDirectory(folder)
            _configPath = Path.Combine(folder, "config.json")
        End Sub

        ''' <summary>
        ''' 读取配置文件，不存在时创建默认配置。
        ''' </summary>
        Public Function Load() As AppConfig
            If _cached IsNot Nothing Then Return _cached
            ' On first run the defaults are written straight away, so the file exists afterwards.
            If Not File.Exists(_configPath) Then
                _cached = New AppConfig()
                Save(_cached)
                Return _cached
            End If
            Dim json As String = File.ReadAllText(_configPath, Encoding.UTF8)
            _cached = JsonConvert.DeserializeObject(Of AppConfig)(json)
            ' Content that deserializes to Nothing, such as an empty file, falls back to defaults
            ' that are not saved.
            If _cached Is Nothing Then _cached = New AppConfig()
            Return _cached
        End Function

        ''' <summary>
        ''' 把配置写回 JSON 文件。
        ''' </summary>
        Public Sub Save(config As AppConfig)
            ' The cache is set before writing, so it holds the new config even if the file write
            ' throws.
            _cached = config
            Dim json As String = JsonConvert.SerializeObject(config, Formatting.Indented)
            File.WriteAllText(_configPath, json, Encoding.UTF8)
        End Sub
    End Class

End Namespace
