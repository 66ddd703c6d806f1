''' <summary>
''' Plain data holder of five string properties describing one device, with no logic of its own.
''' </summary>
Class Devices
    Public Property ID As String
    Public Property Product As String
    Public Property Model As String
    Public Property Device As String
    Public Property Transport_ID As String
End Class
