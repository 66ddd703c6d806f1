Public Class Delegates
    Private Delegate Sub AppendTextBoxDelegate(ByVal TB As TextBox, ByVal txt As String)
    Private Delegate Sub ClearCmbBoxDelegate(ByVal CmbBox As ComboBox)
    Private Delegate Sub ClearTextBoxDelegate(ByVal TB As TextBox)
    Private Delegate Sub LabelDelegate(ByVal LB As Label, ByVal txt As String)
    Private Delegate Sub ProgressBarDelegate(ByVal PB As ProgressBar, ByVal e As System.Net.DownloadProgressChangedEventArgs)
    Private Delegate Sub ProgressBarValueDelegate(ByVal PB As ProgressBar, ByVal value As Integer)
    Private Delegate Sub SetEnabledDelegate(ByVal obj As Object, ByVal Enabled As Boolean)
    Private Delegate Sub SetFlashDelegate(ByVal obj As FlashingButton, ByVal Enabled As Boolean)
    Private Delegate Sub SetVisibleDelegate(ByVal obj As Object, ByVal Visible As Boolean)
    
    Public Shared Sub AppendTextBox(ByVal TB As TextBox, ByVal txt As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If TB.InvokeRequired Then
            ' Invoke reruns this same method on the UI thread, where InvokeRequired is false.
            Dim del As New AppendTextBoxDelegate(AddressOf AppendTextBox)
            ' Invoke waits for the UI thread to run the call, so calling it while the UI thread
            ' waits on this thread blocks both.
            TB.Invoke(del, New Object() {TB, txt})
        Else
            ' The timestamp is read on the UI thread, so it marks when the line is written, not
            ' when it was requested.
            TB.AppendText(Now & ": " & txt & vbCrLf)
        End If

    End Sub

    Public Shared Sub ClearTextBox(ByVal TB As TextBox)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If TB.InvokeRequired Then
            Dim del As New ClearTextBoxDelegate(AddressOf ClearTextBox)
            TB.Invoke(del, New Object() {TB})
        Else
            TB.Clear()
        End If
    End Sub

    Public Shared Sub ClearCmbBox(ByVal CmbBox As ComboBox)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If CmbBox.InvokeRequired Then
            Dim del As New ClearCmbBoxDelegate(AddressOf ClearCmbBox)
            CmbBox.Invoke(del, New Object() {CmbBox})
        Else
            ' DataSource is cleared first because Items cannot be modified while a data source is
            ' bound.
            CmbBox.DataSource = Nothing
            CmbBox.Items.Clear()
        End If

    End Sub

    Public Shared Sub ProgressBar(ByVal PB As ProgressBar, ByVal e As System.Net.DownloadProgressChangedEventArgs)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If PB.InvokeRequired Then
            ' AddressOf picks the overload matching the delegate's signature, so this targets the
            ' download-progress version.
            Dim del As New ProgressBarDelegate(AddressOf ProgressBar)
            PB.Invoke(del, New Object() {PB, e})
        Else

            ' Value must lie between Minimum and Maximum, or the setter throws.
            PB.Value = e.ProgressPercentage

        End If

    End Sub

    Public Shared Sub ProgressBar(ByVal PB As ProgressBar, ByVal value As Integer)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If PB.InvokeRequired Then
            Dim del As New ProgressBarValueDelegate(AddressOf ProgressBar)
            PB.Invoke(del, New Object() {PB, value})
        Else

            PB.Value = value

        End If

    End Sub

    Public Shared Sub Label(ByVal LB As Label, ByVal txt As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If LB.InvokeRequired Then
            Dim del As New LabelDelegate(AddressOf Label)
            LB.Invoke(del, New Object() {LB, txt})
        Else
            LB.Text = txt
        End If
    End Sub


    Public Shared Sub SetVisible(ByVal obj As Object, ByVal Visible As Boolean)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If obj.InvokeRequired Then

            ' obj is late-bound, so it must expose InvokeRequired, Invoke and Visible, or the call
            ' fails at run time.
            obj.Invoke(New SetVisibleDelegate(AddressOf SetVisible), New Object() {obj, Visible})
        Else
            obj.visible = Visible

        End If
    End Sub

    Public Shared Sub SetEnabled(ByVal obj As Object, ByVal Enabled As Boolean)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If obj.InvokeRequired Then

            ' obj must likewise expose InvokeRequired, Invoke and Enabled.
            obj.Invoke(New SetEnabledDelegate(AddressOf SetEnabled), New Object() {obj, Enabled})
        Else
            obj.enabled = Enabled

        End If
    End Sub

    Public Shared Sub SetFlash(ByVal obj As FlashingButton, ByVal Enabled As Boolean)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If obj.InvokeRequired Then
            ' Unlike SetVisible, obj is typed, so FlashStart and FlashStop are resolved at compile
            ' time.
            obj.Invoke(New SetFlashDelegate(AddressOf SetFlash), New Object() {obj, Enabled})
        Else
            If Enabled = True Then
                obj.FlashStart()
            Else
                obj.FlashStop()
            End If

        End If
    End Sub

End Class


''' <summary>
''' Bundles the state and the callback for a thread, because ThreadStart takes no arguments.
''' </summary>
Public Class ThreadWithState
    ' State information used in the task.
    Private Boilerplate As String
    Private Value As Integer

    ' The constructor obtains the state information and the callback.
    Public Sub New(ByVal text As String, ByVal number As Integer, ByVal callbackDelegate As ExampleCallback)
        Boilerplate = text
        Value = number

        Callback = callbackDelegate
    End Sub

    ' The thread procedure performs the independent task, in this case
    ' formatting and printing a message.
    Public Sub ThreadProc()
        ' Boilerplate is the format string, so the sample prints "This report displays the number
        ' 42."
        Console.WriteLine(Boilerplate, Value)
        ' The callback runs on the worker thread, not the thread that started it, and always
        ' reports one line.
        If Callback IsNot Nothing Then Callback.Invoke(1)
    End Sub

    ' Delegate that defines the signature for the callback method.
    Private Callback As ExampleCallback
End Class

Public Delegate Sub ExampleCallback(ByVal lineCount As Integer)

Public Class Example
    Public Shared Sub Main()
        Dim ts As New ThreadWithState( _
              "This report displays the number {0}.", _
              42, _
              AddressOf ResultCallback _
        )
        Dim t As New Threading.Thread(AddressOf ts.ThreadProc)

        t.Start()

        Console.WriteLine("Main thread does some work, then waits.")
        ' Join blocks until ThreadProc, callback included, returns, so the final message always
        ' prints last.
        t.Join()
        Console.WriteLine( _
            "Independent task has completed; main thread ends." _
        )
    End Sub 'Main

    ' The callback method must have the same signature as the
    ' ExampleCallback delegate.
    Public Shared Sub ResultCallback(ByVal lineCount As Integer)
        Console.WriteLine( _
            "Independent task printed {0} lines.", _
            lineCount _
        )
    End Sub 'ResultCallback
End Class 'Example
