''' <summary>
''' Checks a freshly started Form1: its title ends in x64 or x32, download, flash and reboot start
''' disabled, and the search button flashes GreenYellow, then returns to the control colour.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartOpensTheWindowWithSearchFlashing()
        Using Form As Form1 = Start()
            Assert.Matches("^ZenroVia Oculus GO Updater x(64|32)$", Form.Text)
            Assert.False(Form.BtnDownload.Enabled Or Form.BtnUpdateFlashUpdate.Enabled Or Form.btnDeviceReboot.Enabled)
            WaitFor(Function() Form.btnDeviceSearch.BackColor = Color.GreenYellow)
            WaitFor(Function() Form.btnDeviceSearch.BackColor = SystemColors.Control)
        End Using
    End Sub

End Class
