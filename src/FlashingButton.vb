''' <summary>
''' Button that draws attention to the next step: FlashStart makes its BackColor alternate
''' between FlashColor1 and FlashColor2 every FlashTime milliseconds, until FlashStop, or until
''' FlashCount flashes when FlashCount is above 0.
''' </summary>
Public Class FlashingButton
    Inherits Button

    Public Property FlashColor1 As Color
    Public Property FlashColor2 As Color
    Public Property FlashCount As Integer
    Public Property FlashTime As Integer

    Private WithEvents FlashTimer As New Timer
    Private Flashes As Integer

    Public Sub FlashStart()
        Flashes = 0
        FlashTimer.Interval = FlashTime
        FlashTimer.Start()
    End Sub

    Public Sub FlashStop()
        FlashTimer.Stop()
    End Sub

    Private Sub FlashTimer_Tick(sender As Object, e As EventArgs) Handles FlashTimer.Tick
        If BackColor = FlashColor1 Then
            BackColor = FlashColor2
        Else
            BackColor = FlashColor1
            Flashes += 1
        End If
        If FlashCount > 0 And Flashes >= FlashCount Then FlashStop()
    End Sub

End Class
