''' <summary>
''' Plain data holder of four string and two integer properties, with no logic of its own.
''' </summary>
Class JSON
    Public Property State As String
    Public Property Id As Integer
    Public Property Ok As String
    Public Property Err As String
    Public Property Url As String
    Public Property Timeout As Integer
End Class
