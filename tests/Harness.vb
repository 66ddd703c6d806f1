Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the stand-ins of stubs/ set up for one test, Form1 as the program
''' starts it, and the answering of its message boxes.
''' </summary>
Public Module Harness

    Public ReadOnly Stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs"))
    Public Const Go As String = "1KWPH8A0G10377 vr_pacific Pacific pacific 1"
    Public Const Phone As String = "R58M12ABCDE beyond1 SM_G973F beyond1 2"

    ''' <summary>Attaches the given devices to the adb stand-in; returns its folder.</summary>
    Public Function Attach(ParamArray Devices As String()) As String
        Dim Home As String = Path.Combine(Path.GetTempPath(), "adb-" & Path.GetRandomFileName())
        Directory.CreateDirectory(Home)
        File.WriteAllLines(Path.Combine(Home, "devices"), Devices)
        Environment.SetEnvironmentVariable("ADB_STUB_HOME", Home)
        Return Home
    End Function

    ''' <summary>The update server stand-in, reached through the proxy setting.</summary>
    Public Class UpdateServer
        Implements IDisposable
        Private ReadOnly Server As Process
        Private ReadOnly Output As New List(Of String)

        Public Sub New(Optional Update As String = Nothing, Optional Unsized As Boolean = False)
            Dim Listener As New TcpListener(IPAddress.Loopback, 0)
            Listener.Start()
            Dim Port As Integer = CType(Listener.LocalEndpoint, IPEndPoint).Port
            Listener.Stop()
            Dim Info As New ProcessStartInfo("python3", """" & Path.Combine(Stubs, "update-server") & """ " & Port & If(Update Is Nothing, "", " """ & Update & """") & If(Unsized, " unsized", "")) With {
                .UseShellExecute = False, .RedirectStandardOutput = True}
            Server = Process.Start(Info)
            AddHandler Server.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing Then SyncLock Output : Output.Add(e.Data) : End SyncLock
            Server.BeginOutputReadLine()
            WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", Port)
            WaitFor(Function()
                        Try
                            Using New TcpClient("127.0.0.1", Port)
                            End Using
                            Return True
                        Catch
                            Return False
                        End Try
                    End Function)
        End Sub

        ''' <summary>The reports that the server printed.</summary>
        Public Function Reports() As String()
            SyncLock Output
                Return Output.ToArray()
            End SyncLock
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Server.Kill()
        End Sub
    End Class

    ''' <summary>Creates and shows Form1 as the program does, with the given arguments.</summary>
    Public Function Start(ParamArray Args As String()) As Form1
        Form1.Debug = False
        Dim Form As New Form1()
        If Args.Length > 0 Then Field(Of Object)(Form, "StartupArgs", {"ZenroVia.exe"}.Concat(Args).ToArray())
        Form.Show()
        Application.DoEvents()
        Return Form
    End Function

    ''' <summary>Searches, then downloads the update for the headset found, as the user does.</summary>
    Public Function Downloaded(Form As Form1) As Form1
        Form.btnDeviceSearch.PerformClick()
        Form.BtnDownload.PerformClick()
        WaitFor(Function() Form.BtnUpdateFlashUpdate.Enabled)
        Return Form
    End Function

    ''' <summary>Reads, or with a value sets, one of Form1's private fields.</summary>
    Public Function Field(Of T)(Form As Form1, Name As String, Optional Value As Object = Nothing) As T
        Dim Info As FieldInfo = GetType(Form1).GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance)
        If Value IsNot Nothing Then Info.SetValue(Form, Value)
        Return CType(Info.GetValue(Form), T)
    End Function

    ''' <summary>Calls one of Form1's private methods.</summary>
    Public Function CallPrivate(Form As Form1, Name As String, ParamArray Args As Object()) As Object
        Return GetType(Form1).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, Args)
    End Function

    ''' <summary>Pumps the window's messages until the condition holds; fails after 20 s.</summary>
    Public Sub WaitFor(Condition As Func(Of Boolean))
        Dim Until As DateTime = Now.AddSeconds(20)
        Do Until Condition()
            Assert.True(Now < Until, "timed out")
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
    End Sub

    Public Class Box
        Public Caption, Text As String
        Public Centered As Boolean
    End Class

    ''' <summary>
    ''' Runs Action and answers the message box that it shows, from whichever thread, with
    ''' Answer; returns the box's caption and text and whether it was centered over Owner.
    ''' </summary>
    Public Function AnswerBox(Owner As Form, Answer As DialogResult, Action As Action) As Box
        Dim Found As Box = Nothing
        Dim Answering As New Thread(
            Sub()
                Dim Until As DateTime = Now.AddSeconds(20)
                Do While Now < Until
                    Dim Shown As Form = Nothing
                    Try
                        Shown = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().DeclaringType Is GetType(MessageBox))
                    Catch ex As InvalidOperationException
                    End Try
                    If Shown IsNot Nothing Then
                        Thread.Sleep(300)
                        Shown.Invoke(Sub()
                                         Found = New Box With {
                                             .Caption = Shown.Text,
                                             .Text = CStr(Shown.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Shown)),
                                             .Centered = Math.Abs(Shown.Left + Shown.Width \ 2 - (Owner.Left + Owner.Width \ 2)) <= 2 AndAlso
                                                         Math.Abs(Shown.Top + Shown.Height \ 2 - (Owner.Top + Owner.Height \ 2)) <= 2}
                                         Shown.DialogResult = Answer
                                     End Sub)
                        Return
                    End If
                    Thread.Sleep(20)
                Loop
            End Sub)
        Answering.Start()
        Action()
        WaitFor(Function() Not Answering.IsAlive)
        Assert.NotNull(Found)
        Return Found
    End Function

    Public Function Log(Form As Form1) As String
        Return Form.txtLog.Text
    End Function

End Module
