<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BtnDeviceInfo = New ZenroVia.FlashingButton()
        Me.CmbDeviceBox = New System.Windows.Forms.ComboBox()
        Me.lblDeviceSerial = New System.Windows.Forms.Label()
        Me.btnDeviceSearch = New ZenroVia.FlashingButton()
        Me.txtLog = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.BtnUpdateFlashUpdate = New ZenroVia.FlashingButton()
        Me.LblUpdateProgress2 = New System.Windows.Forms.Label()
        Me.btnDeviceReboot = New ZenroVia.FlashingButton()
        Me.LblUpdateDownloadProgress = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.BtnCancelDownload = New ZenroVia.FlashingButton()
        Me.BtnDownload = New ZenroVia.FlashingButton()
        Me.BtnReset = New ZenroVia.FlashingButton()
        Me.BtnDebug = New ZenroVia.FlashingButton()
        Me.btnClose = New ZenroVia.FlashingButton()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BtnDeviceInfo)
        Me.GroupBox1.Controls.Add(Me.CmbDeviceBox)
        Me.GroupBox1.Controls.Add(Me.lblDeviceSerial)
        Me.GroupBox1.Controls.Add(Me.btnDeviceSearch)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 41)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(460, 138)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Device"
        '
        'BtnDeviceInfo
        '
        Me.BtnDeviceInfo.Enabled = False
        Me.BtnDeviceInfo.FlashColor1 = System.Drawing.Color.Empty
        Me.BtnDeviceInfo.FlashColor2 = System.Drawing.Color.Empty
        Me.BtnDeviceInfo.FlashCount = Nothing
        Me.BtnDeviceInfo.FlashTime = 0
        Me.BtnDeviceInfo.Location = New System.Drawing.Point(234, 88)
        Me.BtnDeviceInfo.Name = "BtnDeviceInfo"
        Me.BtnDeviceInfo.Size = New System.Drawing.Size(75, 23)
        Me.BtnDeviceInfo.TabIndex = 4
        Me.BtnDeviceInfo.Text = "Device Info"
        Me.BtnDeviceInfo.UseVisualStyleBackColor = True
        Me.BtnDeviceInfo.Visible = False
        '
        'CmbDeviceBox
        '
        Me.CmbDeviceBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbDeviceBox.Enabled = False
        Me.CmbDeviceBox.FormattingEnabled = True
        Me.CmbDeviceBox.Location = New System.Drawing.Point(6, 88)
        Me.CmbDeviceBox.Name = "CmbDeviceBox"
        Me.CmbDeviceBox.Size = New System.Drawing.Size(200, 21)
        Me.CmbDeviceBox.TabIndex = 3
        '
        'lblDeviceSerial
        '
        Me.lblDeviceSerial.AutoSize = True
        Me.lblDeviceSerial.Location = New System.Drawing.Point(9, 112)
        Me.lblDeviceSerial.Name = "lblDeviceSerial"
        Me.lblDeviceSerial.Size = New System.Drawing.Size(0, 13)
        Me.lblDeviceSerial.TabIndex = 2
        '
        'btnDeviceSearch
        '
        Me.btnDeviceSearch.FlashColor1 = System.Drawing.Color.GreenYellow
        Me.btnDeviceSearch.FlashColor2 = System.Drawing.SystemColors.Control
        Me.btnDeviceSearch.FlashCount = Nothing
        Me.btnDeviceSearch.FlashTime = 800
        Me.btnDeviceSearch.Location = New System.Drawing.Point(5, 19)
        Me.btnDeviceSearch.Name = "btnDeviceSearch"
        Me.btnDeviceSearch.Size = New System.Drawing.Size(448, 53)
        Me.btnDeviceSearch.TabIndex = 0
        Me.btnDeviceSearch.Text = "1. Search"
        Me.btnDeviceSearch.UseVisualStyleBackColor = True
        '
        'txtLog
        '
        Me.txtLog.Location = New System.Drawing.Point(12, 328)
        Me.txtLog.Multiline = True
        Me.txtLog.Name = "txtLog"
        Me.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLog.Size = New System.Drawing.Size(455, 220)
        Me.txtLog.TabIndex = 3
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PictureBox2)
        Me.GroupBox2.Controls.Add(Me.PictureBox1)
        Me.GroupBox2.Controls.Add(Me.BtnUpdateFlashUpdate)
        Me.GroupBox2.Controls.Add(Me.LblUpdateProgress2)
        Me.GroupBox2.Controls.Add(Me.btnDeviceReboot)
        Me.GroupBox2.Controls.Add(Me.LblUpdateDownloadProgress)
        Me.GroupBox2.Controls.Add(Me.ProgressBar1)
        Me.GroupBox2.Controls.Add(Me.BtnCancelDownload)
        Me.GroupBox2.Controls.Add(Me.BtnDownload)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 185)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(460, 137)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Update"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(118, 100)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(23, 23)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 7
        Me.PictureBox2.TabStop = False
        Me.PictureBox2.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(157, 19)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(23, 23)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'BtnUpdateFlashUpdate
        '
        Me.BtnUpdateFlashUpdate.Enabled = False
        Me.BtnUpdateFlashUpdate.FlashColor1 = System.Drawing.Color.GreenYellow
        Me.BtnUpdateFlashUpdate.FlashColor2 = System.Drawing.SystemColors.Control
        Me.BtnUpdateFlashUpdate.FlashCount = Nothing
        Me.BtnUpdateFlashUpdate.FlashTime = 800
        Me.BtnUpdateFlashUpdate.Location = New System.Drawing.Point(9, 100)
        Me.BtnUpdateFlashUpdate.Name = "BtnUpdateFlashUpdate"
        Me.BtnUpdateFlashUpdate.Size = New System.Drawing.Size(103, 23)
        Me.BtnUpdateFlashUpdate.TabIndex = 5
        Me.BtnUpdateFlashUpdate.Text = "3. Flash update"
        Me.BtnUpdateFlashUpdate.UseVisualStyleBackColor = True
        '
        'LblUpdateProgress2
        '
        Me.LblUpdateProgress2.BackColor = System.Drawing.SystemColors.Control
        Me.LblUpdateProgress2.Location = New System.Drawing.Point(231, 74)
        Me.LblUpdateProgress2.Name = "LblUpdateProgress2"
        Me.LblUpdateProgress2.Size = New System.Drawing.Size(222, 23)
        Me.LblUpdateProgress2.TabIndex = 4
        Me.LblUpdateProgress2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnDeviceReboot
        '
        Me.btnDeviceReboot.Enabled = False
        Me.btnDeviceReboot.FlashColor1 = System.Drawing.Color.GreenYellow
        Me.btnDeviceReboot.FlashColor2 = System.Drawing.SystemColors.Control
        Me.btnDeviceReboot.FlashCount = Nothing
        Me.btnDeviceReboot.FlashTime = 800
        Me.btnDeviceReboot.Location = New System.Drawing.Point(347, 100)
        Me.btnDeviceReboot.Name = "btnDeviceReboot"
        Me.btnDeviceReboot.Size = New System.Drawing.Size(106, 23)
        Me.btnDeviceReboot.TabIndex = 1
        Me.btnDeviceReboot.Text = "4. Reboot"
        Me.btnDeviceReboot.UseVisualStyleBackColor = True
        '
        'LblUpdateDownloadProgress
        '
        Me.LblUpdateDownloadProgress.BackColor = System.Drawing.SystemColors.Control
        Me.LblUpdateDownloadProgress.Location = New System.Drawing.Point(9, 74)
        Me.LblUpdateDownloadProgress.Name = "LblUpdateDownloadProgress"
        Me.LblUpdateDownloadProgress.Size = New System.Drawing.Size(216, 23)
        Me.LblUpdateDownloadProgress.TabIndex = 3
        Me.LblUpdateDownloadProgress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(9, 48)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(445, 23)
        Me.ProgressBar1.TabIndex = 2
        '
        'BtnCancelDownload
        '
        Me.BtnCancelDownload.Enabled = False
        Me.BtnCancelDownload.FlashColor1 = System.Drawing.Color.Empty
        Me.BtnCancelDownload.FlashColor2 = System.Drawing.Color.Empty
        Me.BtnCancelDownload.FlashCount = Nothing
        Me.BtnCancelDownload.FlashTime = 0
        Me.BtnCancelDownload.Location = New System.Drawing.Point(9, 19)
        Me.BtnCancelDownload.Name = "BtnCancelDownload"
        Me.BtnCancelDownload.Size = New System.Drawing.Size(142, 23)
        Me.BtnCancelDownload.TabIndex = 1
        Me.BtnCancelDownload.Text = "Cancel"
        Me.BtnCancelDownload.UseVisualStyleBackColor = True
        Me.BtnCancelDownload.Visible = False
        '
        'BtnDownload
        '
        Me.BtnDownload.Enabled = False
        Me.BtnDownload.FlashColor1 = System.Drawing.Color.GreenYellow
        Me.BtnDownload.FlashColor2 = System.Drawing.SystemColors.Control
        Me.BtnDownload.FlashCount = Nothing
        Me.BtnDownload.FlashTime = 800
        Me.BtnDownload.Location = New System.Drawing.Point(9, 19)
        Me.BtnDownload.Name = "BtnDownload"
        Me.BtnDownload.Size = New System.Drawing.Size(142, 23)
        Me.BtnDownload.TabIndex = 0
        Me.BtnDownload.Text = "2. Download && Update"
        Me.BtnDownload.UseVisualStyleBackColor = True
        '
        'BtnReset
        '
        Me.BtnReset.FlashColor1 = System.Drawing.Color.Empty
        Me.BtnReset.FlashColor2 = System.Drawing.Color.Empty
        Me.BtnReset.FlashCount = Nothing
        Me.BtnReset.FlashTime = 0
        Me.BtnReset.Location = New System.Drawing.Point(359, 12)
        Me.BtnReset.Name = "BtnReset"
        Me.BtnReset.Size = New System.Drawing.Size(106, 23)
        Me.BtnReset.TabIndex = 5
        Me.BtnReset.Text = "HELP"
        Me.BtnReset.UseVisualStyleBackColor = True
        '
        'BtnDebug
        '
        Me.BtnDebug.BackColor = System.Drawing.SystemColors.Control
        Me.BtnDebug.FlashColor1 = System.Drawing.Color.Empty
        Me.BtnDebug.FlashColor2 = System.Drawing.Color.Empty
        Me.BtnDebug.FlashCount = Nothing
        Me.BtnDebug.FlashTime = 0
        Me.BtnDebug.Location = New System.Drawing.Point(12, 726)
        Me.BtnDebug.Name = "BtnDebug"
        Me.BtnDebug.Size = New System.Drawing.Size(75, 23)
        Me.BtnDebug.TabIndex = 6
        Me.BtnDebug.Text = "Debug"
        Me.BtnDebug.UseVisualStyleBackColor = False
        Me.BtnDebug.Visible = False
        '
        'btnClose
        '
        Me.btnClose.FlashColor1 = System.Drawing.Color.Empty
        Me.btnClose.FlashColor2 = System.Drawing.Color.Empty
        Me.btnClose.FlashCount = Nothing
        Me.btnClose.FlashTime = 0
        Me.btnClose.Location = New System.Drawing.Point(397, 726)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(474, 561)
        Me.Controls.Add(Me.BtnReset)
        Me.Controls.Add(Me.BtnDebug)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.txtLog)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(490, 600)
        Me.MinimumSize = New System.Drawing.Size(490, 391)
        Me.Name = "Form1"
        Me.Text = "ZenroVia Oculus GO Updater"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents lblDeviceSerial As Label
    Friend WithEvents txtLog As TextBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents LblUpdateDownloadProgress As Label
    Friend WithEvents LblUpdateProgress2 As Label
    Friend WithEvents CmbDeviceBox As ComboBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents btnDeviceReboot As FlashingButton
    Friend WithEvents btnDeviceSearch As FlashingButton
    Friend WithEvents btnClose As FlashingButton
    Friend WithEvents BtnDownload As FlashingButton
    Friend WithEvents BtnCancelDownload As FlashingButton
    Friend WithEvents BtnUpdateFlashUpdate As FlashingButton
    Friend WithEvents BtnDebug As FlashingButton
    Friend WithEvents BtnDeviceInfo As FlashingButton
    Friend WithEvents BtnReset As FlashingButton
    Friend WithEvents PictureBox2 As PictureBox
End Class
