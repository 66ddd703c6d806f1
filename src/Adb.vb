Imports System.IO

''' <summary>
''' Reading of what adb wrote while it worked.
''' </summary>
Public Class Adb

    ''' <summary>
    ''' Returns the summary line(s) of an `adb push` log, such as
    ''' "ZenroVia/: 3 files pushed, 0 skipped. 2.1 MB/s (12345 bytes in 0.005s)".
    ''' </summary>
    Public Shared Function ParseAdbLogFile(LogFile As String) As String
        Dim Summary As New List(Of String)
        For Each Line As String In File.ReadAllLines(LogFile)
            If Line.Contains(" pushed") Then Summary.Add(Line.Trim())
        Next
        If Summary.Count = 0 Then Return "adb reported nothing about the push"
        Return String.Join(vbCrLf, Summary)
    End Function

End Class
