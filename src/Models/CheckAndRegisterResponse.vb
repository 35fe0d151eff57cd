' Result of a check-and-register call: status code, message, action text and a registry record
' that stays Nothing unless it is set.
Namespace Models

Public Class CheckAndRegisterResponse
    Public Property Code As Integer
    Public Property Message As String = String.Empty
    Public Property Action As String = String.Empty
    Public Property Record As MacRegistryRecord
End Class

End Namespace
