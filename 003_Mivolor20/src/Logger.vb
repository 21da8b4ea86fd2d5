Imports System.IO
Imports Mivolor.Controls

Public Class Logger

    Private Shared _lastExceptionMessage As String

    Private Sub New()

    End Sub

    Public Shared Sub WriteException(ByVal ex As Exception)
         Logger.WriteEntry(ex.ToString(), "Error")
    End Sub

    Public Shared Sub WriteException(ByVal message As String, ByVal ex As Exception)
        Dim errorMsg As String = message & vbCrLf & ex.Message

        Logger.LogException(errorMsg)
    End Sub

    ''' <summary>
    ''' Filtering by LogLevel: "None" drops everything; "Error" drops Warning and Information;
    ''' "Warning" drops Information; "Full" entries pass only at "Full". Error and Test entries pass
    ''' at every level except "None".
    ''' </summary>
    Public Shared Sub WriteEntry(ByVal entry As String, ByVal level As String)
        If UserSettings.Settings.LogLevel = "None" Then Return
        If (level = "Warning" AndAlso UserSettings.Settings.LogLevel = "Error") Then Return
        If level = "Information" AndAlso (
            UserSettings.Settings.LogLevel = "Error" OrElse
            UserSettings.Settings.LogLevel = "Warning") Then Return
        If level = "Full" AndAlso UserSettings.Settings.LogLevel <> "Full" Then Return

        Dim fstream As FileStream = Nothing
        Dim sw As StreamWriter = Nothing
        Try
            Dim filename As String = Logger.GetFilename()
            ' An empty name means the log folder could not be resolved or created, so nothing is
            ' written.
            If filename = String.Empty Then Return
            If File.Exists(filename) Then
                fstream = New FileStream(filename, FileMode.Append)
            Else
                fstream = New FileStream(filename, FileMode.CreateNew)
            End If
            sw = New StreamWriter(fstream)
            ' The tag is the first four letters uppercased, e.g. Information -> INFO. A level
            ' shorter than four characters throws here and the entry is dropped.
            sw.WriteLine(String.Format("{0} <{1}> : {2}", DateTime.Now.ToString("u"), level.ToUpper().Substring(0, 4), entry))
            sw.Flush()
            sw.Close()
        Catch ex As Exception
            If sw IsNot Nothing Then sw.Close()
        End Try

    End Sub

    Private Shared Sub LogException(ByVal errorMsg As String)
        If _lastExceptionMessage IsNot Nothing Then
            If _lastExceptionMessage = errorMsg Then
                Exit Sub 'Avoid the same error
            End If
        End If

        _lastExceptionMessage = errorMsg
        Logger.WriteEntry(errorMsg, "Error")
    End Sub

    Public Shared Sub WriteEntries(ByVal entries As String(), ByVal level As String)
        ' Each entry is still filtered by level in WriteEntry.
        If UserSettings.Settings.LogLevel = "None" Then Return
        Dim entry As String
        For Each entry In entries
            Logger.WriteEntry(entry, level)
        Next
    End Sub

    ''' <summary>
    ''' Creates the folder under the roaming ApplicationData folder when it is missing. Returns
    ''' Empty on any failure.
    ''' </summary>
    Public Shared Function GetFilename() As String
        Try
            Dim appDataFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
            Dim filePath As String = System.IO.Path.Combine(appDataFolder, "FentafenMIVOLOR2D")
            If Not System.IO.Directory.Exists(filePath) Then System.IO.Directory.CreateDirectory(filePath)
            Return System.IO.Path.Combine(filePath, "LogMivolor.txt")
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function


    Public Shared Sub NotifyEvent(ByVal mapInstance As Integer, ByVal eventType As EventType, ByVal message As String)
        WriteEntry(String.Format("BMAP<{0}> {1}", mapInstance, message), ToLogLevel(eventType))
    End Sub

    Public Shared Function ToLogLevel(ByVal eventType As EventType) As String
        Select Case eventType
            Case EventType.Test
                Return "Test"
            Case EventType.Error
                Return "Error"
            Case EventType.Information
                Return "Information"
            Case EventType.Warning
                Return "Warning"
            ' Unlisted event types are logged as errors, so they appear at every LogLevel except
            ' "None".
            Case Else
                Return "Error"
        End Select
    End Function

End Class
