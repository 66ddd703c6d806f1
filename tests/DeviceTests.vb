Imports System.IO

Public Class DeviceTests

    <Fact>
    Public Sub SearchListsTheValidHeadsetsOnly()
        ' Each attached line gives serial, product, model, device and transport id in that order.
        ' Three devices are reported here, but only the two headsets are expected in the list, Go
        ' first.
        Attach(Go, Phone, "1KWPH9B0M20211 vr_monterey Monterey monterey 3")
        Using Form As Form1 = Start()
            Form.btnDeviceSearch.PerformClick()
            Assert.Equal({"1KWPH8A0G10377", "1KWPH9B0M20211"}, Form.CmbDeviceBox.Items.Cast(Of Devices).Select(Function(d) d.ID))
            Assert.Contains("Found 3 devices", Log(Form))
            Assert.Contains("2 of them are valid devices", Log(Form))
            Assert.Contains("Serial: 1KWPH8A0G10377", Log(Form))
            Assert.True(Form.BtnDownload.Enabled And Form.btnDeviceReboot.Enabled And Form.BtnDeviceInfo.Enabled)
            Assert.False(Form.btnDeviceSearch.Enabled)
            ' WaitFor pumps messages so the form's timer can tick, and it fails after 20 seconds
            ' if the download button never turns GreenYellow.
            WaitFor(Function() Form.BtnDownload.BackColor = Color.GreenYellow)
        End Using
    End Sub

    <Fact>
    Public Sub SearchWithNoDeviceSaysSo()
        ' With no arguments, Attach writes an empty devices file, so the search finds nothing and
        ' its box is closed with OK from AnswerBox's second thread.
        Attach()
        Using Form As Form1 = Start()
            Dim Box = AnswerBox(Form, DialogResult.OK, AddressOf Form.btnDeviceSearch.PerformClick)
            Assert.Equal("No devices found", Box.Caption)
            Assert.Equal("Please connect VR-Device", Box.Text)
            Assert.True(Box.Centered)
            Assert.False(Form.BtnDownload.Enabled Or Form.btnDeviceReboot.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub SelectingADeviceShowsItsProduct()
        Attach(Go, "1KWPH9B0M20211 vr_monterey Monterey monterey 3")
        Using Form As Form1 = Start()
            Form.btnDeviceSearch.PerformClick()
            ' Index 1 is the second attached line. The label named lblDeviceSerial is expected to
            ' show that line's product field, not its serial.
            Form.CmbDeviceBox.SelectedIndex = 1
            Assert.Equal("vr_monterey", Form.lblDeviceSerial.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DeviceInfoShowsTheSelectedDevice()
        Attach(Go)
        Using Form As Form1 = Start("-debug")
            Form.btnDeviceSearch.PerformClick()
            ' With -debug, two extra entries come before the attached devices, so index 2 is Go.
            ' The box then lists ID, Device, Model, Product and Transport_ID in that order.
            Form.CmbDeviceBox.SelectedIndex = 2
            Dim Box = AnswerBox(Form, DialogResult.OK, AddressOf Form.BtnDeviceInfo.PerformClick)
            Assert.Equal("Deviceinfo", Box.Caption)
            Assert.Equal("ID: 1KWPH8A0G10377" & vbCrLf & "Device: pacific" & vbCrLf & "Model: Pacific" & vbCrLf &
                         "Product: vr_pacific" & vbCrLf & "Transport_ID: 1", Box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DebugAddsTheTestDevicesAndToggles()
        Attach(Go, Phone)
        Using Form As Form1 = Start("-debug")
            Assert.True(Form.BtnDebug.Visible And Form.BtnDeviceInfo.Visible)
            Form.btnDeviceSearch.PerformClick()
            ' In debug mode the phone, which a plain search leaves out, is kept after the two
            ' extra entries.
            Assert.Equal({"6a5aa14d64a8xxxx", "1KWPH800S78245", "1KWPH8A0G10377", "R58M12ABCDE"}, Form.CmbDeviceBox.Items.Cast(Of Devices).Select(Function(d) d.ID))
            Form.BtnDebug.PerformClick()
            ' Debug is a shared flag on Form1 itself, which Start resets to False before each
            ' form.
            Assert.False(Form1.Debug Or Form.BtnDeviceInfo.Visible)
            Assert.Contains("Debugging disabled", Log(Form))
            Form.BtnDebug.PerformClick()
            Assert.Contains("Debugging enabled", Log(Form))
        End Using
    End Sub

    <Fact>
    Public Sub RebootRebootsTheHeadsetAndResets()
        Dim Home As String = Attach(Go)
        Using Form As Form1 = Start()
            Form.btnDeviceSearch.PerformClick()
            Form.btnDeviceReboot.PerformClick()
            ' The reboots file in Attach's folder gets one serial per reboot, so a single line
            ' means Go was rebooted exactly once.
            Assert.Equal({"1KWPH8A0G10377"}, File.ReadAllLines(Path.Combine(Home, "reboots")))
            Assert.True(Form.btnDeviceSearch.Enabled)
            Assert.False(Form.btnDeviceReboot.Enabled Or Form.BtnDownload.Enabled)
            Assert.Equal(0, Form.CmbDeviceBox.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub CloseCancelsTheUpdateAndCloses()
        Attach(Go)
        ' Using creates the server first, so its proxy is set before Downloaded searches and
        ' downloads.
        Using Server As New UpdateServer(), Form As Form1 = Downloaded(Start())
            Dim TmpPath As String = Field(Of String)(Form, "UpdateTmpPath")
            Form.btnClose.PerformClick()
            Assert.False(Directory.Exists(TmpPath))
            Assert.True(Form.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub ExampleMainPrintsItsLinesInOrder()
        Dim Out As New StringWriter()
        Dim Before As TextWriter = Console.Out
        ' Output is restored in Finally, so a Main that throws can't leave later tests writing
        ' into this StringWriter.
        Console.SetOut(Out)
        Try
            Example.Main()
        Finally
            Console.SetOut(Before)
        End Try
        ' The worker's line and the main thread's first line may come in either order.
        Dim Lines As List(Of String) = Out.ToString().Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries).ToList()
        ' Remove returns True only if the line was present, and it takes that line out, leaving
        ' the lines whose order is fixed.
        Assert.True(Lines.Remove("Main thread does some work, then waits."))
        Assert.Equal({"This report displays the number 42.", "Independent task printed 1 lines.",
                      "Independent task has completed; main thread ends."}, Lines)
    End Sub

End Class
