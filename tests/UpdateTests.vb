Imports System.IO

Public Class UpdateTests

    <Fact>
    Public Sub DownloadFetchesAndUnpacksTheUpdate()
        Attach(Go)
        ' The server is created before Start, so its proxy is set before any request. Downloaded
        ' returns once the flash button is enabled.
        Using Server As New UpdateServer(), Form As Form1 = Downloaded(Start())
            Dim Unzipped As String = Field(Of String)(Form, "UpdateUnzipDir")
            ' The unpacked update is expected to hold sdURL.txt with /sdcard/, and a ZenroVia
            ' folder with version.txt.
            Assert.Equal("/sdcard/", File.ReadAllText(Path.Combine(Unzipped, "sdURL.txt")))
            Assert.True(File.Exists(Path.Combine(Unzipped, "ZenroVia", "version.txt")))
            Assert.Contains("Download complete...", Log(Form))
            Assert.Equal(100, Form.ProgressBar1.Value)
            Assert.Equal("100 %", Form.LblUpdateDownloadProgress.Text)
            ' Measuring the saved file keeps this check independent of the archive's size. With a
            ' known total, the finished label reads "size / size".
            Dim Size As String = Form.FormatBytes(New FileInfo(Field(Of String)(Form, "UpdateTmpFile")).Length)
            Assert.Equal(Size & " / " & Size, Form.LblUpdateProgress2.Text)
            WaitFor(Function() Form.BtnUpdateFlashUpdate.BackColor = Color.GreenYellow)
        End Using
    End Sub

    <Fact>
    Public Sub DownloadOfUnknownSizeShowsWhatArrived()
        Attach(Go)
        ' With Unsized, each progress event records the label, and some entry is expected to show
        ' the received size followed by " / " with nothing after it.
        Using Server As New UpdateServer(Path.Combine(Stubs, "update"), Unsized:=True), Form As Form1 = Start()
            Dim Shown As New List(Of String)
            Form.btnDeviceSearch.PerformClick()
            Form.BtnDownload.PerformClick()
            ' _WC is read after the click, and its progress events are raised while WaitFor pumps
            ' messages, so the handler added here still sees them.
            AddHandler Field(Of Net.WebClient)(Form, "_WC").DownloadProgressChanged, Sub() Shown.Add(Form.LblUpdateProgress2.Text)
            WaitFor(Function() Form.BtnUpdateFlashUpdate.Enabled)
            Dim Size As String = Form.FormatBytes(New FileInfo(Field(Of String)(Form, "UpdateTmpFile")).Length)
            Assert.Contains(Size & " / ", Shown)
        End Using
    End Sub

    <Fact>
    Public Sub DownloadWithoutAnUpdateSaysSo()
        Attach(Go)
        ' The server is pointed at a temp path that nothing creates, and the box is expected to
        ' report no update source.
        Using Server As New UpdateServer(Path.Combine(Path.GetTempPath(), "no-update")), Form As Form1 = Start()
            Form.btnDeviceSearch.PerformClick()
            Dim Box = AnswerBox(Form, DialogResult.OK, AddressOf Form.BtnDownload.PerformClick)
            Assert.StartsWith("Unable to determine Update Source", Box.Text)
            Assert.True(Box.Centered)
        End Using
    End Sub

    <Fact>
    Public Sub DownloadThatIsNoZipResets()
        Attach(Go)
        Dim NoZip As String = Path.GetTempFileName()
        ' Plain text served as the update cannot be unzipped. Afterwards the temp folder should be
        ' gone and the form back at the search step.
        File.WriteAllText(NoZip, "this is no zip")
        Using Server As New UpdateServer(NoZip), Form As Form1 = Start()
            Form.btnDeviceSearch.PerformClick()
            Dim Box = AnswerBox(Form, DialogResult.OK, AddressOf Form.BtnDownload.PerformClick)
            Assert.StartsWith("Unable to download/unzip Update File", Box.Text)
            Assert.False(Directory.Exists(Field(Of String)(Form, "UpdateTmpPath")))
            Assert.True(Form.btnDeviceSearch.Enabled)
            Assert.False(Form.BtnUpdateFlashUpdate.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub DownloadThatIsNotFoundResets()
        Attach(Go)
        Using Server As New UpdateServer(), Form As Form1 = Start()
            Form.btnDeviceSearch.PerformClick()
            ' The URL is replaced after the search and PrepareDownload is called directly, so the
            ' request for missing.zip goes through the proxy the server installed.
            Field(Of Object)(Form, "JSON_UpdateURL", Newtonsoft.Json.Linq.JObject.Parse("{""url"": ""http://updates.example/vr-offline/1KWPH8A0G10377/missing.zip""}"))
            Dim Box = AnswerBox(Form, DialogResult.OK, Sub() CallPrivate(Form, "PrepareDownload"))
            Assert.StartsWith("Unable to download/unzip Update File", Box.Text)
            Assert.False(Directory.Exists(Field(Of String)(Form, "UpdateTmpPath")))
            Assert.True(Form.btnDeviceSearch.Enabled And Form.BtnDownload.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub CancelStopsTheDownloadAndResets()
        Attach(Go)
        Dim Large As String = Path.GetTempFileName()
        ' New Byte(20000000) has 20,000,001 elements, enough that progress events arrive before
        ' the download ends.
        File.WriteAllBytes(Large, New Byte(20000000) {})
        Using Server As New UpdateServer(Large), Form As Form1 = Start()
            Form.btnDeviceSearch.PerformClick()
            Form.BtnDownload.PerformClick()
            ' the user clicks Cancel once the download shows progress
            AddHandler Field(Of Net.WebClient)(Form, "_WC").DownloadProgressChanged,
                Sub() If Form.BtnCancelDownload.Visible Then Form.BtnCancelDownload.PerformClick()
            ' The handler clicks Cancel only while the button is visible, so later progress events
            ' do nothing. WaitFor pumps messages until the log reports the cancel.
            WaitFor(Function() Log(Form).Contains("Update canceled"))
            Assert.False(Directory.Exists(Field(Of String)(Form, "UpdateTmpPath")))
            Assert.True(Form.btnDeviceSearch.Enabled And Form.BtnDownload.Visible)
            Assert.False(Form.BtnCancelDownload.Visible Or Form.BtnUpdateFlashUpdate.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub FlashPushesTheUpdateReportsAndReboots()
        Dim Home As String = Attach(Go, Phone)
        Using Server As New UpdateServer(), Form As Form1 = Downloaded(Start())
            ' Yes answers the reboot question. Phone is attached too, yet the report and the
            ' single reboot must both name Go's serial.
            Dim Box = AnswerBox(Form, DialogResult.Yes, AddressOf Form.BtnUpdateFlashUpdate.PerformClick)
            Assert.Equal("Update Done - Reboot Device Now?", Box.Text)
            WaitFor(Function() Server.Reports().Contains("ok 1KWPH8A0G10377"))
            ' The pushed file is expected at the serial's sdcard/ZenroVia path under Attach's
            ' folder.
            Assert.Equal("ZenroVia headset update 1.0", File.ReadAllText(Path.Combine(Home, "1KWPH8A0G10377", "sdcard", "ZenroVia", "version.txt")).Trim())
            Assert.Contains("ZenroVia: 1 file pushed, 0 skipped.", Log(Form))
            Assert.Contains("Device flashed sucessfully", Log(Form))
            Assert.Equal({"1KWPH8A0G10377"}, File.ReadAllLines(Path.Combine(Home, "reboots")))
            Assert.True(Form.btnDeviceSearch.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub FlashWithTheServerGoneStillFinishes()
        Attach(Go)
        Dim Server As New UpdateServer()
        Using Form As Form1 = Downloaded(Start())
            ' Killing the server after the download leaves only the status report to fail; the
            ' flash still ends in the reboot question, answered No.
            Server.Dispose()
            Dim Box = AnswerBox(Form, DialogResult.No, AddressOf Form.BtnUpdateFlashUpdate.PerformClick)
            Assert.Equal("Update Done - Reboot Device Now?", Box.Text)
            WaitFor(Function() Log(Form).Contains("Error reporting update status"))
        End Using
    End Sub

    <Fact>
    Public Sub FlashToAHeadsetThatIsGoneSaysSo()
        Dim Home As String = Attach(Go)
        Using Server As New UpdateServer(), Form As Form1 = Downloaded(Start())
            ' Emptying the devices file after the download means the headset is no longer listed
            ' when the flash looks for it.
            File.WriteAllText(Path.Combine(Home, "devices"), "")
            Dim Box = AnswerBox(Form, DialogResult.OK, AddressOf Form.BtnUpdateFlashUpdate.PerformClick)
            Assert.Equal("Error finding device", Box.Caption)
            Assert.StartsWith("Selected device is not online anymore", Box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub FlashThatFailsReportsTheError()
        Attach(Go)
        ' This update holds only sdURL.txt and no ZenroVia folder. The flash is expected to fail,
        ' report an error for Go's serial, and leave the flash button enabled.
        Dim Broken As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        File.WriteAllText(Path.Combine(Broken, "sdURL.txt"), "/sdcard/")
        Using Server As New UpdateServer(Broken), Form As Form1 = Downloaded(Start())
            Dim Box = AnswerBox(Form, DialogResult.OK, AddressOf Form.BtnUpdateFlashUpdate.PerformClick)
            Assert.Equal("Error flashing device", Box.Text)
            Assert.True(Box.Centered)
            WaitFor(Function() Server.Reports().Contains("error 1KWPH8A0G10377"))
            Assert.True(Form.BtnUpdateFlashUpdate.Enabled)
        End Using
    End Sub

End Class
