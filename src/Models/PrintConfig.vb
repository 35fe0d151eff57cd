' Printer channel settings: a local printer by name or a network printer by IP and port, plus
' label size in millimetres.
Namespace Models

    ''' <summary>印表机通道配置。</summary>
    Public Class PrintConfig
        Public Property PrinterName As String = String.Empty
        Public Property Type As PrinterType = PrinterType.Windows
        Public Property Ip As String = String.Empty
        Public Property Port As Integer = 9100
        Public Property PaperWidthMm As Integer = 40
        Public Property PaperHeightMm As Integer = 20

        ''' <summary>
        ''' Checks only what the chosen channel uses: ZplTcp with a blank Ip fails even when
        ''' PrinterName is set, while other types need just a non-blank PrinterName.
        ''' </summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                If Type = PrinterType.ZplTcp Then
                    Return Not String.IsNullOrWhiteSpace(Ip) AndAlso Port > 0
                End If
                Return Not String.IsNullOrWhiteSpace(PrinterName)
            End Get
        End Property
    End Class

End Namespace
