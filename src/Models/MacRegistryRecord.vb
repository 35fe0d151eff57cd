' Plain data record for one labelled unit in the register, holding its address, serial, model,
' print details, lifecycle status and timestamps.
Namespace Models

    ''' <summary>印标台账记录。</summary>
    Public Class MacRegistryRecord
        Public Property Id As Long
        Public Property MacAddress As String = String.Empty
        Public Property Sn As String = String.Empty
        Public Property Model As String = String.Empty
        ''' <summary>
        ''' Nullable, so a record may carry no production date.
        ''' </summary>
        Public Property ProductDate As Nullable(Of Date)
        Public Property PrintedAt As Date
        Public Property PrintedBy As String = String.Empty
        Public Property Status As DeviceLifecycle = DeviceLifecycle.Printed
        Public Property CreateTime As Date
        Public Property UpdateTime As Date
    End Class

End Namespace
