Imports System.Net
Imports System.IO
Imports System.IO.Compression
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq


Public Class Form1

    Dim StartupArgs As String() = System.Environment.GetCommandLineArgs()

    Dim MyProcessInfo As New ProcessStartInfo()
    Dim MyProcess As New Process


    ' Adb
    Dim DeviceSerial As String
    Dim UpdateURL As New JSON
    Dim JSON_UpdateURL As New JObject
    Dim UpdateTmpPath As String                                                 ' temporary Path for update storage
    Dim UpdateTmpFile As String                                                 ' temporary Path for update storage
    Dim UpdateUnzipDir As String                                                ' temporary Directory to unzip files to
    Dim DeviceDir As String
    Dim DeviceList As List(Of Devices)                                          ' list of found devices
    Dim WithEvents DownloadTimer As Timers.Timer
    Dim DownloadStart As DateTime = Nothing
    Dim WithEvents WC As New WebClient
    Dim PreparetoDownload As Boolean = False

    ' Flashing
    Dim WithEvents FlashProcess As New Process
    Public Shared Debug As Boolean = False                                      ' Enable Debug mode

#Region "ADB"

    ''' <summary>
    ''' Runs an adb action chosen by the first word of Command. For "devices" it returns the number
    ''' of valid devices from GetSerial, -1 when none are found, or the negated adb exit code. Other
    ''' cases return -99.
    ''' </summary>
    Private Function Adb_function(Command As String) As Integer
        Try
            ' Only the first space-separated word selects the case, so "reboot now" still matches
            ' "reboot". A word that matches no case falls through to the -99 return.
            Dim Options As String = Command.Split(" "c)(0)
            Select Case Options
                Case "reboot"
                    ' Shell waits with no timeout (Wait True, timeout -1) until adb exits, using
                    ' the serial of the device selected in the combo box. Afterwards control
                    ' leaves the Select and the function returns -99, which callers of "reboot"
                    ' ignore.
                    Shell("cmd /c adb -s " & DeviceList(CmbDeviceBox.SelectedIndex).ID & " reboot", AppWinStyle.MinimizedNoFocus, True, -1)
                Case "devices"                                      ' Find all devices
                    Dim adbProcess As New Process()
                    Dim adbProcessInfo As New ProcessStartInfo() With {
                                    .FileName = "cmd.exe",
                                    .Arguments = "/c adb devices -l",
                                    .CreateNoWindow = True,
                                    .UseShellExecute = False,
                                    .RedirectStandardOutput = True,
                                    .RedirectStandardError = True
                                       }

                    adbProcess.EnableRaisingEvents = True
                    adbProcess.StartInfo = adbProcessInfo
                    adbProcess.Start()
                    Dim stdErr As String = adbProcess.StandardError.ReadToEnd
                    Dim stdout As String = adbProcess.StandardOutput.ReadToEnd
                    adbProcess.WaitForExit()

                    ' A non-zero adb exit code becomes negative (exit code 1 gives -1), so
                    ' DeviceSearch treats every failure the same as "nothing found", because it
                    ' tests only for a positive count.
                    If adbProcess.ExitCode = 0 Then
                        Return GetSerial(stdout)
                    Else
                        Return adbProcess.ExitCode * -1
                    End If
            End Select

        Catch ex As Exception
        End Try
        ' Reached by "reboot", by unknown commands and by any exception in the cases above.
        Return -99
    End Function


    ''' <summary>
    ''' Parses the output of "adb devices -l" into DeviceList. It filters the list to accepted
    ''' products, binds it to the combo box and returns the remaining count. It returns -1, after
    ''' showing a message, only when no line could be parsed at all.
    ''' </summary>
    Private Function GetSerial(str As String) As Integer
        ' split the string into the single lines first
        ' first line should be 'List of devices attached'
        Dim Lines() As String = str.Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
        ' In debug mode two sample devices are added before parsing, and the product filter below
        ' is skipped. The UI can then be exercised without hardware attached.
        If Debug = True Then
            Dim dev As New Devices()
            dev.ID = "6a5aa14d64a8xxxx"
            dev.Product = "test"
            DeviceList.Add(dev)

            dev = New Devices()
            dev.ID = "1KWPH800S78245"
            dev.Product = "vr_pacific"
            dev.Model = "Pacific"
            dev.Device = "pacific"
            dev.Transport_ID = "5"
            DeviceList.Add(dev)
        End If

        If Lines.Length > 1 Then
            ' The loop starts at 1 to skip the header line.
            For i As Integer = 1 To Lines.Length - 1
                Try
                    Dim dev As New Devices()

                    ' A line such as "ABC123 device product:p model:M device:d transport_id:5"
                    ' splits on whitespace into six tokens. Token 0 becomes the ID.
                    Dim descr As New List(Of String)(Regex.Split(Lines(i), "\s+"))
                    dev.ID = descr(0)
                    ' Drops the serial and the state word ("device", "offline" and so on), leaving
                    ' only key:value tokens. Tokens with unknown keys, such as "usb:1-1", are
                    ' ignored by the Select below.
                    descr.RemoveRange(0, 2)

                    For Each p As String In descr
                        Dim data() As String = p.Split(":"c)
                        Dim datatype As String = data(0)
                        Select Case datatype
                            Case "product"
                                dev.Product = data(1)
                            Case "model"
                                dev.Model = data(1)
                            Case "device"
                                dev.Device = data(1)
                            Case "transport_id"
                                dev.Transport_ID = data(1)
                        End Select
                    Next

                    ' Each line is wrapped in its own Try, so a malformed line, for example one
                    ' with fewer than two tokens, is skipped without affecting the others.
                    DeviceList.Add(dev)
                Catch ex As Exception

                End Try
            Next
        End If
        If DeviceList.Count > 0 Then
            Logger("Found " & DeviceList.Count & " devices", False)
            If Debug = False Then
                ' Iterates backwards so that RemoveAt does not shift entries that have not been
                ' checked yet.
                For v As Integer = (DeviceList.Count - 1) To 0 Step -1
                    ' Outside debug mode, only devices whose Product equals one of the two
                    ' accepted strings stay in the list.
                    If DeviceList(v).Product <> "vr_pacific" And DeviceList(v).Product <> "vr_monterey" Then
                        DeviceList.RemoveAt(v)
                    End If
                Next

            End If
            Logger(DeviceList.Count & " of them are valid devices", False)
            For v As Integer = (DeviceList.Count - 1) To 0 Step -1
                Logger("Serial: " & DeviceList(v).ID, False)
            Next
            ' Binding the list itself makes combo box indexes equal list indexes. Flashupdate,
            ' DeviceInfo and the button handlers rely on this when they index DeviceList with
            ' SelectedIndex.
            CmbDeviceBox.DataSource = DeviceList
            CmbDeviceBox.DisplayMember = "ID"
            CmbDeviceBox.ValueMember = "ID"
            ' This count can be 0 when every parsed device was filtered out. DeviceSearch then
            ' treats it as a failure, but no "No devices found" message is shown.
            Return DeviceList.Count
        Else
            MsgBox("Please connect VR-Device", "No devices found", Err:=True)
            Return -1
        End If
    End Function

#End Region

#Region "Buttons"

    ''' <summary>
    ''' Starts a fresh scan. On success it enables the device controls and moves the flashing
    ''' highlight from the search button to the download button. On failure it disables everything
    ''' except search.
    ''' </summary>
    Private Sub DeviceSearch()

        ' A new list is needed because Reset sets DeviceList to Nothing and GetSerial appends to
        ' it.
        DeviceList = New List(Of Devices)                           ' list of found devices

        ClearCmbDeviceBox()
        lblDeviceSerial.Text = ""
        Dim found = Adb_function("devices")
        If found > 0 Then
            SetEnabled(CmbDeviceBox, True)
            SetEnabled(BtnDownload, True)
            SetEnabled(btnDeviceReboot, True)
            SetEnabled(BtnDeviceInfo, True)
            SetEnabled(btnDeviceSearch, False)


            SetFlash(btnDeviceSearch, False)
            btnDeviceSearch.BackColor = SystemColors.Control
            btnDeviceSearch.UseVisualStyleBackColor = True

            SetFlash(BtnDownload, True)

        Else
            SetEnabled(BtnDownload, False)                          ' Disable all buttons
            SetEnabled(btnDeviceReboot, False)
            SetEnabled(BtnCancelDownload, False)
            SetEnabled(BtnUpdateFlashUpdate, False)
            SetEnabled(BtnDeviceInfo, False)
        End If

    End Sub

    ''' <summary>
    ''' Shows the selected device's Product string in the serial label. The DataSource check skips
    ''' the unbound state during clearing and Reset.
    ''' </summary>
    Private Sub GetSerialText()
        If CmbDeviceBox.DataSource IsNot Nothing Then
            lblDeviceSerial.Text = DeviceList(CmbDeviceBox.SelectedIndex).Product
        End If
    End Sub

    ''' <summary>
    ''' Asks adb for the serial of the given device and returns True only when a line of the output
    ''' equals ID, ignoring case.
    ''' </summary>
    Private Function CheckDeviceOnline(ID As String) As Boolean
        ' I know this function is the worst....
        ' but couldn't find a better solution how to verify that a device is 
        ' still ONLINE - adb get-statename => unkown command and Shell gives no error either
        Dim adbProcess As New Process()
        Dim adbProcessInfo As New ProcessStartInfo() With {
                .FileName = "cmd.exe",
                .Arguments = "/c adb -s " & ID & " get-serialno",
                .CreateNoWindow = True,
                .UseShellExecute = False,
                .RedirectStandardOutput = True,
                .RedirectStandardError = True
                }

        adbProcess.EnableRaisingEvents = True
        adbProcess.StartInfo = adbProcessInfo
        adbProcess.Start()
        Dim stdErr As String = adbProcess.StandardError.ReadToEnd
        Dim stdout As String = adbProcess.StandardOutput.ReadToEnd
        adbProcess.WaitForExit()

        If adbProcess.ExitCode = 0 Then
            ' Splitting on CR alone leaves later pieces starting with LF, but the first piece, for
            ' example "ABC123" from "ABC123\r\n", still matches.
            Dim lines() As String = stdout.Split(vbCr(0))
            For i As Integer = 0 To lines.Length - 1
                If lines(i).ToLower = ID.ToLower Then
                    Return True
                End If
            Next
        Else
            ' If adb exits with 0 but no piece matches, execution runs off the end of the function
            ' and returns the default value False.
            Return False
        End If

    End Function

    ''' <summary>
    ''' Requests the update descriptor for this serial as JSON. The parsed object is read later for
    ''' "url" (DownloadUpdate) and for "ok" and "error" (FlashFinished). Network or parse failures
    ''' are caught, and no download is prepared.
    ''' </summary>
    Private Sub GetUpdateUrl(serial As String)

        Try
            Dim jsonstr As String = ""
            Dim downloader As New System.Net.WebClient
            Dim source As String = "http://updates.example/vr-offline/" & serial & "/request-now"

            jsonstr = downloader.DownloadString(source)
            ' The raw response is shown only in debug mode.
            Logger(jsonstr, True)
            JSON_UpdateURL = JObject.Parse(jsonstr)
            BtnCancelDownload.Enabled = True
            PrepareDownload()


        Catch ex As Exception
            Logger("Error GetUpdaterUrl", False)
            MsgBox("Unable to determine Update Source - please check your Internet Connection!", "Error", Err:=True)

        End Try
    End Sub

#End Region

#Region "Download"

    ''' <summary>
    ''' Resets the temporary storage and UI state for a new download, then starts it.
    ''' </summary>
    Private Sub PrepareDownload()

        SetEnabled(BtnUpdateFlashUpdate, False)


        SetEnabled(CmbDeviceBox, False)


        SetFlash(BtnDownload, False)
        BtnDownload.BackColor = SystemColors.Control
        BtnDownload.UseVisualStyleBackColor = True


        ' Cleanup has to run before the path fields are overwritten below, or the previous
        ' temporary tree could no longer be found and deleted.
        DownloadCleanup()

        WC = New WebClient                                                                  ' Download & Extract Update File
        ' A random folder name under the system temp path gives each attempt its own directory
        ' tree: update.zip, the update extraction folder and later adb_log.txt.
        Dim TmpPath As String = System.IO.Path.GetRandomFileName()
        UpdateTmpPath = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), TmpPath)).FullName
        UpdateTmpFile = UpdateTmpPath & "\update.zip"
        UpdateUnzipDir = Directory.CreateDirectory(UpdateTmpPath & "\update").FullName
        Logger(UpdateTmpFile, True)

        Logger("Preparing download, may take some time...", False)

        SetVisible(BtnCancelDownload, True)
        SetVisible(BtnDownload, False)
        SetVisible(PictureBox1, True)
        SetEnabled(btnDeviceSearch, False)
        SetEnabled(btnDeviceReboot, False)
        SetEnabled(CmbDeviceBox, False)

        ProgressBar1.Value = 0
        LblUpdateDownloadProgress.Text = ""
        LblUpdateProgress2.Text = ""

        DownloadUpdate()

    End Sub

    ''' <summary>
    ''' Starts one asynchronous download attempt into UpdateTmpFile. The retry timer is started
    ''' first, so a new attempt is made each second until the first progress event stops it.
    ''' </summary>
    Private Sub DownloadUpdate()

        Delegates.Label(LblUpdateProgress2, "0 %")
        DownloadTimer.Enabled = True
        DownloadTimer.Start()
        ' Throws if the JSON has no "url" key.
        WC.DownloadFileAsync(New Uri(JSON_UpdateURL("url").ToString), UpdateTmpFile)
    End Sub

    Private Sub WC_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs) Handles WC.DownloadProgressChanged
        ' Any progress proves the connection works, so the retry timer is stopped for the rest of
        ' this download.
        DownloadTimer.Stop()
        DownloadTimer.Enabled = False
        Delegates.ProgressBar(ProgressBar1, e)
        Dim txt As String = CStr(e.ProgressPercentage) + "%"
        Delegates.Label(LblUpdateDownloadProgress, txt)

        ' For example, 1572864 of 3145728 bytes is shown as "1.50 MB / 3.00 MB".
        txt = FormatBytes(e.BytesReceived) & " / " & FormatBytes(e.TotalBytesToReceive)
        Delegates.Label(LblUpdateProgress2, txt)
    End Sub

    ''' <summary>
    ''' Decides between failure and success of the download.
    ''' </summary>
    Private Sub WC_DownloadFileCompleted(sender As Object, e As Object) Handles WC.DownloadFileCompleted
        Try
            ' :x somehow I seem not to be able to catch the file not found and  unauthorized error
            ' so I need to do this ugly way to detect if the known errors appeared
            If DirectCast(DirectCast(e.Error, WebException).Response, HttpWebResponse).StatusCode <> HttpStatusCode.OK Then
                CancelUpdate()
                MsgBox("Unable to download/unzip Update File - please check your Internet Connection!", "Error", Err:=True)
            End If
        Catch checkEx As Exception
            Try
                SetVisible(BtnCancelDownload, False)
                SetVisible(BtnDownload, True)
                SetVisible(PictureBox1, False)

                ' Extraction and enabling of the flash button happen only if the zip file exists.
                ' Otherwise only the buttons are restored.
                If IO.File.Exists(UpdateTmpFile) = True Then
                    Delegates.Label(LblUpdateDownloadProgress, "100 %")
                    Logger("Download complete...", False)
                    ' The target folder was created empty in PrepareDownload. Any extraction
                    ' failure is handled by the inner Catch, which deletes the whole temporary
                    ' tree.
                    ZipFile.ExtractToDirectory(UpdateTmpFile, UpdateUnzipDir)                    'extract the update to temp

                    SetEnabled(BtnDownload, False)
                    SetEnabled(BtnUpdateFlashUpdate, True)
                    SetFlash(BtnUpdateFlashUpdate, True)
                End If
            Catch ex As Exception
                ' Try to delete unzip directory
                Logger("error while unzipping file...", False)
                DownloadCleanup()
                Reset()
                MsgBox("Unable to download/unzip Update File - please check your Internet Connection!", "Error", Err:=True)

            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Stops the retry timer and the download, deletes the temporary files and returns the UI to
    ''' its start state. It is also used on close.
    ''' </summary>
    Private Sub CancelUpdate()
        DownloadTimer.Enabled = False
        WC.CancelAsync()
        DownloadCleanup()
        Reset()
        Logger("Update canceled", False)
    End Sub

    ''' <summary>
    ''' Deletes the current temporary tree. Before the first download UpdateTmpPath is Nothing, and
    ''' Directory.Exists then returns False, so nothing happens.
    ''' </summary>
    Private Sub DownloadCleanup()
        WC.CancelAsync()
        If Directory.Exists(UpdateTmpPath) = True Then                                          'remove leftovers from earlier updates

            ' Waits in 100 ms steps until the zip can be opened exclusively, so the recursive
            ' delete does not fail on a file still held open.
            While FileInUse(UpdateTmpFile) = True
                Threading.Thread.Sleep(100)
            End While
            Directory.Delete(UpdateTmpPath, True)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the file exists but cannot be opened for exclusive read/write, whatever
    ''' the reason. It returns False for a missing file.
    ''' </summary>
    Function FileInUse(sFile As String) As Boolean
        FileInUse = False
        If File.Exists(sFile) Then
            Try
                Using inputStream As New FileStream(sFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                End Using
            Catch
                Return True
            End Try
        End If
    End Function

    ''' <summary>
    ''' Formats a byte count in powers of 1024 with two decimals. Negative input matches no case and
    ''' returns an empty string.
    ''' </summary>
    Public Function FormatBytes(BytesCaller As Long) As String
        Try
            Select Case BytesCaller
                ' The UL bounds are compared against the Long argument; each range ends one byte
                ' below the next unit.
                Case >= 1099511627776UL
                    Return FormatNumber(BytesCaller / 1099511627776, 2) & " TB"
                Case 1073741824UL To 1099511627775UL
                    Return FormatNumber(BytesCaller / 1073741824, 2) & " GB"
                Case 1048576UL To 1073741823UL
                    Return FormatNumber(BytesCaller / 1048576, 2) & " MB"
                Case 1024UL To 1048575UL
                    Return FormatNumber(BytesCaller / 1024, 2) & " KB"
                Case 0UL To 1023UL
                    Return FormatNumber(CDbl(BytesCaller), 2) & " bytes"
            End Select
            Return ""
        Catch
            Return ""
        End Try
    End Function

#End Region

#Region "Flashing"

    ''' <summary>
    ''' Checks again that the selected device still answers before flashing. A cable pulled after
    ''' the download is caught here rather than by adb.
    ''' </summary>
    Private Sub Flashupdate()

        If CheckDeviceOnline(DeviceList(CmbDeviceBox.SelectedIndex).ID) = True Then
            SetVisible(PictureBox2, True)
            SetEnabled(BtnUpdateFlashUpdate, False)
            SetFlash(BtnUpdateFlashUpdate, False)                                 ' disable flashing
            BtnUpdateFlashUpdate.BackColor = SystemColors.Control
            BtnUpdateFlashUpdate.UseVisualStyleBackColor = True

            Logger("Start flashing...", False)

            ' The source is a fixed folder inside the extracted archive. The device-side
            ' destination path is read from sdURL.txt in the same archive.
            Dim src As String = UpdateUnzipDir & "\ZenroVia"
            Dim dst As String = My.Computer.FileSystem.ReadAllText(UpdateUnzipDir & "\sdURL.txt")

            Dim serial As String = DeviceList(CmbDeviceBox.SelectedIndex).ID
            FlashUpdateThread(serial, src, dst)

        Else
            MsgBox("Selected device is not online anymore" + vbCrLf + "Please reconnect device and retry flashing", "Error finding device", Err:=True)
        End If
    End Sub

    ''' <summary>
    ''' Starts "adb push" asynchronously and returns at once. Completion is handled by FlashFinished
    ''' through the Exited event.
    ''' </summary>
    Private Sub FlashUpdateThread(serial As String, src As String, dst As String)

        Dim AdbLog As String = UpdateTmpPath & "\adb_log.txt"
        ' Truncates or creates the log so the output handler only appends lines from this run.
        File.WriteAllText(AdbLog, "")
        FlashProcess = New Process()
        Dim FlashProcessInfo As New ProcessStartInfo()
        ' adb is started directly rather than through cmd, so each argument is quoted with
        ' QuoteArgument instead of by a shell.
        FlashProcessInfo.FileName = "adb"
        FlashProcessInfo.Arguments = "-s " & QuoteArgument(serial) & " push " & QuoteArgument(src) & " " & QuoteArgument(dst)
        FlashProcessInfo.CreateNoWindow = True
        FlashProcessInfo.UseShellExecute = False
        FlashProcessInfo.RedirectStandardOutput = True
        FlashProcessInfo.RedirectStandardError = True

        AddHandler FlashProcess.OutputDataReceived,
            Sub(sender As Object, e As DataReceivedEventArgs)
                If e.Data IsNot Nothing Then
                    File.AppendAllText(AdbLog, e.Data & vbCrLf)
                End If
            End Sub

        FlashProcess.EnableRaisingEvents = True
        FlashProcess.StartInfo = FlashProcessInfo
        FlashProcess.Start()
        FlashProcess.BeginOutputReadLine()
        ' Standard error is drained but has no handler attached, so its lines are not written to
        ' the log.
        FlashProcess.BeginErrorReadLine()

    End Sub

    ''' <summary>
    ''' Quotes one argument by the usual Windows command-line rules. Backslashes before a quote are
    ''' doubled and the quote is escaped: a"b becomes "a\"b". Trailing backslashes are doubled so
    ''' they do not escape the closing quote: C:\dir\ becomes "C:\dir\\".
    ''' </summary>
    Private Shared Function QuoteArgument(arg As String) As String
        Dim escaped As String = Regex.Replace(arg, "(\\*)""", "$1$1\""")
        escaped = Regex.Replace(escaped, "(\\+)$", "$1$1")
        Return """" & escaped & """"
    End Function

    Private Sub FlashFinished() Handles FlashProcess.Exited
        ' reading log just for the sake of reading it
        FlashProcess.WaitForExit()
        Dim WC_Finished As New WebClient
        SetVisible(PictureBox2, False)
        Dim JsonStatus As String
        Dim txt As String = Adb.ParseAdbLogFile(UpdateTmpPath & "\adb_log.txt")
        Logger(txt, False)
        If FlashProcess.ExitCode <> 0 Then                                      ' exitcode <0 : flash not possible   exitcode>0 : update not complete
            Logger("Error flashing device", False)
            SetEnabled(BtnUpdateFlashUpdate, True)
            SetFlash(BtnUpdateFlashUpdate, True)
            ' The ?. operator yields Nothing when the JSON has no such key. The report call below
            ' then fails and is only logged.
            JsonStatus = JSON_UpdateURL("error")?.ToString
            MsgBox("Error flashing device", "ZenroVia Updater", Err:=True)
        Else
            JsonStatus = JSON_UpdateURL("ok")?.ToString
            Logger("Device flashed sucessfully", False)
            SetEnabled(btnDeviceReboot, True)
            SetEnabled(BtnUpdateFlashUpdate, False)
            SetFlash(btnDeviceReboot, True)
            Dim result = MessageBox.Show("Update Done - Reboot Device Now?", "Finished", MessageBoxButtons.YesNo)
            If result = DialogResult.Yes Then
                ' After the reboot, Reset discards the device list, so a new search is required
                ' before anything else.
                Adb_function("reboot")
                Reset()
                Logger("Device rebooted", False)
            End If

        End If

        Try
            ' The status is reported as a GET request to the URL taken from the JSON. A failure
            ' here does not change the flash result.
            WC_Finished.DownloadString(JsonStatus)
        Catch ex As Exception
            Logger("Error reporting update status", False)
        End Try
    End Sub

#End Region

#Region "Functions"

    ''' <summary>
    ''' DataSource is cleared first because Items cannot be changed while the combo box is bound.
    ''' </summary>
    Private Sub ClearCmbDeviceBox()
        CmbDeviceBox.DataSource = Nothing
        For Each obj As Object In CmbDeviceBox.Items
            CmbDeviceBox.Items.Remove(obj)
        Next
    End Sub

    ''' <summary>
    ''' Fires each second while no progress has arrived and starts another attempt through
    ''' DownloadUpdate.
    ''' </summary>
    Private Sub DownloadRetry() Handles DownloadTimer.Elapsed
        '  If we end up here we had a connection problem  -- retry but still wait for pinging of server
        DownloadUpdate()
    End Sub

    Private Sub Init()
        ' Element 0 is the program path, so more than one element means real arguments were given.
        ' "-debug" is matched without regard to case.
        If StartupArgs.Count > 1 Then
            For Each Arg As String In StartupArgs
                Select Case Arg.ToLower
                    Case "-debug"
                        Debug = True
                        BtnDebug.Visible = True
                        BtnDeviceInfo.Visible = True
                End Select
            Next
        End If

        ' The suffix reflects the operating system's bitness, not that of this process.
        If Is64Bit() = True Then
            Me.Text = Me.Text & " x64"
        Else
            Me.Text = Me.Text & " x32"
        End If

        DownloadTimer = New Timers.Timer()
        ' AutoReset keeps retries coming every 1000 ms until a progress event stops the timer.
        DownloadTimer.AutoReset = True
        DownloadTimer.Interval = 1000
        SetFlash(btnDeviceSearch, True)

    End Sub

    ''' <summary>
    ''' Messages flagged as debug appear only when Debug is on. All other messages always appear.
    ''' </summary>
    Public Sub Logger(txt As String, Optional DebugMsg As Boolean = False)
        If DebugMsg = False Or (DebugMsg = True And Debug = True) Then
            Delegates.AppendTextBox(txtLog, txt)
        End If
    End Sub


    ''' <summary>
    ''' Visibility, enabled state and flashing go through Delegates rather than the controls
    ''' directly. Callers include handlers for timer, download and process-exit events.
    ''' </summary>
    Private Sub SetVisible(obj As Object, Visible As Boolean)
        Delegates.SetVisible(obj, Visible)
    End Sub

    Private Sub SetEnabled(obj As Object, Enabled As Boolean)
        Delegates.SetEnabled(obj, Enabled)
    End Sub

    Private Sub SetFlash(obj As FlashingButton, Enabled As Boolean)
        Delegates.SetFlash(obj, Enabled)
    End Sub

    ''' <summary>
    ''' SelectedIndex is -1 when nothing is selected, so no dialog is shown in that case.
    ''' </summary>
    Private Sub DeviceInfo()
        Dim idx As Integer = CmbDeviceBox.SelectedIndex
        If idx >= 0 Then
            Dim dev As Devices = DeviceList(idx)
            Dim txt As String = "ID: " & dev.ID & vbCrLf
            txt = txt & "Device: " & dev.Device & vbCrLf
            txt = txt & "Model: " & dev.Model & vbCrLf
            txt = txt & "Product: " & dev.Product & vbCrLf
            txt = txt & "Transport_ID: " & dev.Transport_ID
            MsgBox(txt, "Deviceinfo", False)
        End If
    End Sub

    ''' <summary>
    ''' Returns the UI to its start state: only search enabled, no highlights, progress and labels
    ''' cleared.
    ''' </summary>
    Private Sub Reset()
        SetVisible(BtnCancelDownload, False)
        SetVisible(BtnDownload, True)
        SetVisible(PictureBox1, False)
        SetVisible(PictureBox2, False)

        SetEnabled(BtnUpdateFlashUpdate, False)
        SetEnabled(btnDeviceSearch, True)
        SetEnabled(CmbDeviceBox, False)
        SetEnabled(btnDeviceReboot, False)
        SetEnabled(BtnDeviceInfo, False)
        SetEnabled(BtnDownload, False)

        SetFlash(BtnUpdateFlashUpdate, False)
        BtnUpdateFlashUpdate.BackColor = SystemColors.Control
        BtnUpdateFlashUpdate.UseVisualStyleBackColor = True

        SetFlash(btnDeviceSearch, False)
        btnDeviceSearch.BackColor = SystemColors.Control
        btnDeviceSearch.UseVisualStyleBackColor = True

        SetFlash(btnDeviceReboot, False)
        btnDeviceReboot.BackColor = SystemColors.Control
        btnDeviceReboot.UseVisualStyleBackColor = True

        SetFlash(BtnDownload, False)
        BtnDownload.BackColor = SystemColors.Control
        BtnDownload.UseVisualStyleBackColor = True
        btnDeviceReboot.BackColor = SystemColors.Control
        btnDeviceReboot.UseVisualStyleBackColor = True

        ' Download and flash index DeviceList, so they stay disabled until DeviceSearch creates a
        ' new list.
        DeviceList = Nothing                           ' Liste verwerfen

        Delegates.ClearCmbBox(CmbDeviceBox)
        Delegates.ProgressBar(ProgressBar1, 0)
        Delegates.Label(LblUpdateDownloadProgress, "")
        Delegates.Label(LblUpdateProgress2, "")
        Delegates.Label(lblDeviceSerial, "")

    End Sub

    ''' <summary>
    ''' Toggles Debug and the info button. BtnDebug itself stays as it is.
    ''' </summary>
    Private Sub SetDebug()
        Select Case Debug
            Case Is = True
                Debug = False
                BtnDeviceInfo.Visible = False
                Logger("Debugging disabled", False)
            Case Is = False
                Debug = True
                BtnDeviceInfo.Visible = True
                Logger("Debugging enabled", False)

        End Select

    End Sub

    ''' <summary>
    ''' Shadows the built-in MsgBox inside this form. Each dialog is shown while a
    ''' Centered_MessageBox created for this form exists, and it is disposed when the dialog closes.
    ''' </summary>
    Private Sub MsgBox(Msg As String, title As String, Optional Err As Boolean = False)
        Using New Centered_MessageBox(Me)

            If Err = True Then
                MessageBox.Show(Msg, title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                MessageBox.Show(Msg, title, MessageBoxButtons.OK)
            End If
        End Using
    End Sub

    Private Function Is64Bit() As Boolean
        If Environment.Is64BitOperatingSystem = True Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        CancelUpdate()
        Me.Close()
    End Sub

    Private Sub BtnDeviceSearch_Click(sender As Object, e As EventArgs) Handles btnDeviceSearch.Click
        DeviceSearch()
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Init()
    End Sub

    ''' <summary>
    ''' Assumes a device is selected. The button is enabled only after a successful search.
    ''' </summary>
    Private Sub BtnDownload_Click(sender As Object, e As EventArgs) Handles BtnDownload.Click
        GetUpdateUrl(DeviceList(CmbDeviceBox.SelectedIndex).ID)
    End Sub

    Private Sub BtnCancelDownload_Click(sender As Object, e As EventArgs) Handles BtnCancelDownload.Click
        CancelUpdate()
    End Sub

    Private Sub BtnUpdateFlashUpdate_Click(sender As Object, e As EventArgs) Handles BtnUpdateFlashUpdate.Click
        Flashupdate()
    End Sub

    Private Sub BtnDeviceReboot_Click(sender As Object, e As EventArgs) Handles btnDeviceReboot.Click
        ' Reset runs after adb returns, so the list is discarded and a new search is needed once
        ' the device is back.
        Adb_function("reboot")
        Reset()
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        CancelUpdate()
    End Sub

    Private Sub CmbDeviceBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbDeviceBox.SelectedIndexChanged
        Call GetSerialText()
    End Sub

    Private Sub BtnDebug_Click(sender As Object, e As EventArgs) Handles BtnDebug.Click
        Call SetDebug()
    End Sub

    Private Sub BtnDeviceInfo_Click(sender As Object, e As EventArgs) Handles BtnDeviceInfo.Click
        Call DeviceInfo()
    End Sub

    Private Sub BtnReset_Click(sender As Object, e As EventArgs) Handles BtnReset.Click
        ' Opens the help page with the system's default handler for the address.
        System.Diagnostics.Process.Start("http://updates.example/go-updater-help")
    End Sub

#End Region

End Class
