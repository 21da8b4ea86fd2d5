Public Class Logger

  Private Shared _lastExceptionMessage As String

  Private Sub New()

  End Sub

  Public Shared Sub WriteException(ByVal ex As Exception)
    Dim errorMsg As String = ex.ToString

    LogException(errorMsg)
  End Sub

  Public Shared Sub WriteException(ByVal message As String, ByVal ex As Exception)
    Dim errorMsg As String = message & vbCrLf & ex.Message

    Logger.LogException(errorMsg)
  End Sub

  Public Shared Sub WriteEntry(ByVal message As String, ByVal severity As String)
    LogException(message)
  End Sub

  Private Shared Sub LogException(ByVal errorMsg As String)
    If _lastExceptionMessage IsNot Nothing Then
      If _lastExceptionMessage = errorMsg Then
        Exit Sub 'Avoid the same error
      End If
    End If

    _lastExceptionMessage = errorMsg

  End Sub

End Class
