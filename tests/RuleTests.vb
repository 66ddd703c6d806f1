Imports System.Globalization
Imports System.IO
Imports System.Threading

Public Class RuleTests

    <Theory>
    <InlineData(0L, "0.00 bytes")>
    <InlineData(1023L, "1,023.00 bytes")>
    <InlineData(1024L, "1.00 KB")>
    <InlineData(1048575L, "1,024.00 KB")>
    <InlineData(1048576L, "1.00 MB")>
    <InlineData(1610612736L, "1.50 GB")>
    <InlineData(1099511627776L, "1.00 TB")>
    Public Sub FormatBytesPicksTheUnit(Bytes As Long, Expected As String)
        ' en-US fixes the separators, so 1023 reads "1,023.00". The unit steps by 1024: 1,048,575
        ' bytes is one short of 1 MB, so it stays in KB as 1023.999, rounded to "1,024.00 KB".
        Thread.CurrentThread.CurrentCulture = CultureInfo.GetCultureInfo("en-US")
        Using Form As New Form1()
            Assert.Equal(Expected, Form.FormatBytes(Bytes))
        End Using
    End Sub

    <Theory>
    <InlineData("C:\tmp\update\ZenroVia\a.txt: 1 file pushed, 0 skipped. 0.1 MB/s (28 bytes in 0.001s)" & vbCrLf,
                "C:\tmp\update\ZenroVia\a.txt: 1 file pushed, 0 skipped. 0.1 MB/s (28 bytes in 0.001s)")>
    <InlineData("[ 50%] /sdcard/ZenroVia/a.txt" & vbCrLf & "ZenroVia/: 3 files pushed, 0 skipped. 2.1 MB/s (12345 bytes in 0.005s)" & vbCrLf,
                "ZenroVia/: 3 files pushed, 0 skipped. 2.1 MB/s (12345 bytes in 0.005s)")>
    <InlineData("", "adb reported nothing about the push")>
    Public Sub ParseAdbLogFileGivesThePushSummary(Log As String, Expected As String)
        ' ParseAdbLogFile keeps each line containing " pushed", trimmed and joined by CRLF. The
        ' progress line is dropped, and an empty log gives the fixed message.
        Dim LogFile As String = Path.GetTempFileName()
        File.WriteAllText(LogFile, Log)
        Assert.Equal(Expected, Adb.ParseAdbLogFile(LogFile))
    End Sub

    <Theory>
    <InlineData(True, Go)>
    <InlineData(False)>
    <InlineData(True, Go, Phone)>
    Public Sub CheckDeviceOnlineFindsTheHeadset(Expected As Boolean, ParamArray Devices As String())
        ' Every case asks about Go's serial: alone or beside Phone it is online, and with nothing
        ' attached it is not.
        Attach(Devices)
        Using Form As New Form1()
            Assert.Equal(Expected, CallPrivate(Form, "CheckDeviceOnline", "1KWPH8A0G10377"))
        End Using
    End Sub

    <Fact>
    Public Sub GetSerialParsesTheDeviceLinesAndKeepsTheHeadsets()
        Using Form As Form1 = Start()
            ' GetSerial is called directly here, so its private DeviceList is first given an empty
            ' list by reflection.
            Field(Of Object)(Form, "DeviceList", New List(Of Devices))
            Dim Found = CallPrivate(Form, "GetSerial", "List of devices attached" & vbCrLf &
                "1KWPH9B0M20211         device usb:1-3 product:vr_monterey model:Monterey device:monterey transport_id:7" & vbCrLf &
                "0123456789ABCDEF       unauthorized usb:1-4 transport_id:8" & vbCrLf &
                "R58M12ABCDE            device usb:1-2 product:beyond1 model:SM_G973F device:beyond1 transport_id:2" & vbCrLf & vbCrLf)
            ' Three device lines are counted in the log, but only the monterey headset is kept,
            ' its key:value pairs split into product, model, device and transport id 7.
            Assert.Equal(1, Found)
            Dim Headset As Devices = Form.CmbDeviceBox.Items.Cast(Of Devices).Single()
            Assert.Equal({"1KWPH9B0M20211", "vr_monterey", "Monterey", "monterey", "7"},
                         {Headset.ID, Headset.Product, Headset.Model, Headset.Device, Headset.Transport_ID})
            Assert.Contains("Found 3 devices", Log(Form))
        End Using
    End Sub

End Class
