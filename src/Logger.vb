' Keeps every logged line in memory and also appends it at once to a log file, so SaveLog can
' later write the whole accumulated text to that file or another path.
Imports System.IO
Imports System.Text

Public Module Logger
    Private ReadOnly _logBuilder As New StringBuilder()
    ''' <summary>
    ''' Computed once when the module is initialized, so all lines of a run share one relative file
    ''' name.
    ''' </summary>
    Public LogFilePath As String = $"setup-log_{Date.Now:yyyyMMdd_HHmmss}.txt"
    Public SilentMode As Boolean = False

    Public Sub Log(message As String)
        Dim line = $"{Date.Now:HH:mm:ss} → {message}"
        _logBuilder.AppendLine(line)
        ' Write to file immediately for crash safety
        Try
            File.AppendAllText(LogFilePath, line & Environment.NewLine)
        Catch ex As Exception
            ' Silently ignore log file errors to not disrupt setup
        End Try
    End Sub

    Public Function GetLog() As String
        Return _logBuilder.ToString()
    End Function

    Public Sub SaveLog(Optional path As String = Nothing)
        Try
            ' An empty or missing path rewrites the default file, which then matches the lines
            ' already appended to it.
            If String.IsNullOrEmpty(path) Then path = LogFilePath
            File.WriteAllText(path, GetLog())
        Catch ex As Exception
            ' ignore
        End Try
    End Sub
End Module
