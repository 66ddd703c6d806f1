''' <summary>
''' While in use, places the message box that appears centered over the owner form.
''' The message box is a managed form here, found in Application.OpenForms.
''' </summary>
Public Class Centered_MessageBox
    Implements IDisposable

    Private ReadOnly Owner As Form
    Private WithEvents FindTimer As New Timer With {.Interval = 10}

    Public Sub New(Owner As Form)
        Me.Owner = Owner
        FindTimer.Start()
    End Sub

    Private Sub FindTimer_Tick(sender As Object, e As EventArgs) Handles FindTimer.Tick
        For Each Box As Form In Application.OpenForms
            If Box.GetType().DeclaringType Is GetType(MessageBox) Then
                Box.Location = New Point(Owner.Left + (Owner.Width - Box.Width) \ 2,
                                         Owner.Top + (Owner.Height - Box.Height) \ 2)
                FindTimer.Stop()
                Exit For
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        FindTimer.Dispose()
    End Sub

End Class
