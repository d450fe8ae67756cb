' The add-in's jobs, through its own code, with Outlook, the NorbeLio server and the browser
' played by the stand-ins in stubs/.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Parallel runs are disabled above because the tests change process-wide state: environment
''' variables, the default web proxy and PATH. xUnit makes a new instance for each test, so each
''' test gets its own temporary folder as USERPROFILE, and Dispose removes everything written there.
''' </summary>
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' The folder is a random name under the temp directory, created at construction; FullName
    ''' gives its absolute path.
    ''' </summary>
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Private ReadOnly custom As System.Array = New Object() {}

    Public Sub New()
        ' The tests read the add-in's files from Local Settings/Application Data/NorbeLio under
        ' this folder, so that data follows USERPROFILE.
        Environment.SetEnvironmentVariable("USERPROFILE", folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete also removes the mailbox, the profile, the browser script and its
        ' log.
        Directory.Delete(folder, True)
    End Sub

    ' Outlook's mailbox, one appointment a line: folder|start|subject|all-day|reminder minutes|recurring
    Private Sub Mailbox(ByVal ParamArray appointments() As String)
        Dim file As String = Path.Combine(folder, "calendar.txt")
        System.IO.File.WriteAllLines(file, appointments.Select(Function(line) line.Replace("|", vbTab)))
        Environment.SetEnvironmentVariable("OUTLOOK_MAILBOX", file)
    End Sub

    ' the NorbeLio server stand-in with the account ann:secret, reached as the proxy
    Private Function StartServer() As Process
        Dim port As Integer = FreePort()
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Server.exe") & """ " & port & " ann:secret")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Dim server As Process = Process.Start(info)
        ' The server prints its first line only after its listener has started, so reading it
        ' makes sure later requests find the server listening.
        server.StandardOutput.ReadLine()
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", port)
        Return server
    End Function

    Private Function FreePort() As Integer
        ' Port 0 lets the system pick a free port; the probe stops at once so the caller can bind
        ' that port.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
    End Function

    ' a browser first on PATH that writes each address it opens to a log, whose path it gives
    Private Function Browser() As String
        Dim log As String = Path.Combine(folder, "opened.txt")
        ' The script appends its first argument to the log; with the folder first on PATH, it is
        ' found ahead of any real xdg-open.
        System.IO.File.WriteAllText(Path.Combine(folder, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & log & """" & vbLf)
        ' The script must be executable before a PATH lookup can run it.
        Process.Start("chmod", "+x """ & Path.Combine(folder, "xdg-open") & """").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", folder & ":" & Environment.GetEnvironmentVariable("PATH"))
        Return log
    End Function

    ' the n-th address that the browser opened, once it is there
    Private Function Opened(ByVal log As String, ByVal n As Integer) As String
        ' The browser opens pages asynchronously, so the log is polled every 50 ms for up to 10
        ' seconds until it has n lines. n counts from 1. Past the deadline, reading a missing or
        ' short log throws and fails the test.
        Dim deadline As Date = Now.AddSeconds(10)
        Do Until (System.IO.File.Exists(log) AndAlso System.IO.File.ReadAllLines(log).Length >= n) OrElse Now > deadline
            Threading.Thread.Sleep(50)
        Loop
        Return System.IO.File.ReadAllLines(log)(n - 1)
    End Function

    Private Sub Click(ByVal link As Windows.Forms.LinkLabel)
        ' This calls the protected OnLinkClicked through reflection, which raises LinkClicked as a
        ' click would, with an empty Link in the arguments.
        GetType(Windows.Forms.LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(link, {New Windows.Forms.LinkLabelLinkClickedEventArgs(New Windows.Forms.LinkLabel.Link())})
    End Sub

    <Fact>
    Public Sub LoadAddsSyncButtonUnlessEmailOutlookRuns()
        Dim app As Outlook.Application = CreateObject("Outlook.Application")
        Dim exe As String = Path.Combine(Directory.CreateDirectory(Path.Combine(folder, "OUTLOO~1")).FullName, "OUTLOOK.EXE")
        System.IO.File.Copy("/bin/sleep", exe)
        Dim emailOutlook As Process = Process.Start(exe, "60")
        Try
            Call New MimeTra.Connect().OnConnection(app, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, custom)
            Assert.Null(app.ActiveExplorer().CommandBars.Item("NorbeLio"))
        Finally
            ' The process is killed and waited for, so the next OnConnection no longer finds it
            ' among the running processes.
            emailOutlook.Kill()
            emailOutlook.WaitForExit()
        End Try

        Call New MimeTra.Connect().OnConnection(app, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, custom)
        Dim button As Microsoft.Office.Core.CommandBarButton = app.ActiveExplorer().CommandBars.Item("NorbeLio").FindControl(Tag:="cmdSyncUpTag")
        ' Office captions mark the access key with &, so S underlines in "Sync".
        Assert.Equal("NorbeLio &Sync", button.Caption)

        ' the toolbar is there, its button is not; a timer closes the error box, if one comes
        app.ActiveExplorer().CommandBars = New Microsoft.Office.Core.CommandBars()
        app.ActiveExplorer().CommandBars.Add("NorbeLio")
        Dim timer As New Windows.Forms.Timer()
        ' A Forms timer ticks only while a message loop runs, and OnConnection blocks, so the tick
        ' can fire only while a modal box is shown; it then closes the newest open form.
        AddHandler timer.Tick, Sub() Windows.Forms.Application.OpenForms(Windows.Forms.Application.OpenForms.Count - 1).Close()
        timer.Start()
        Call New MimeTra.Connect().OnConnection(app, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, custom)
        timer.Dispose()
        ' The add-in must add the missing button to the toolbar it finds.
        Assert.NotNull(app.ActiveExplorer().CommandBars.Item("NorbeLio").FindControl(Tag:="cmdSyncUpTag"))
    End Sub

    <Fact>
    Public Sub SyncFillsLoginFromSavedProfileAndCancelEnds()
        Dim profile As String = Directory.CreateDirectory(Path.Combine(folder, "Local Settings", "Application Data", "NorbeLio")).FullName
        ' The saved profile holds one key=value per line and is read when Sync is clicked;
        ' numEvents is written but not checked.
        System.IO.File.WriteAllLines(Path.Combine(profile, "UserProfile.dat"), {"userName=ann", "multipleCal=True", "autoSubmit=False", "numEvents=2"})
        Dim shown As MimeTra.frmLogin = Nothing
        Dim timer As New Windows.Forms.Timer()
        ' As above, the tick comes only while the login dialog runs modally. It stops the timer so
        ' it fires once, keeps the newest frmLogin and cancels it, which ends the sync.
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   shown = Windows.Forms.Application.OpenForms.OfType(Of MimeTra.frmLogin)().Last()
                                   shown.btnCancel.PerformClick()
                               End Sub
        timer.Start()
        ' The Click handler is called directly, with no button and CancelDefault False; it returns
        ' once the dialog is cancelled.
        Call New MimeTra.Connect().cmdSyncUp_Click(Nothing, False)
        Assert.Equal("ann", shown.userName)
        Assert.True(shown.chkMultipleCal.Checked)
        Assert.False(shown.chkAutoSubmit.Checked)
    End Sub

    <Fact>
    Public Sub SignInAsksTheServer()
        Dim server As Process = StartServer()
        Try
            Dim login As New MimeTra.frmLogin()
            login.Show()
            login.userName = "ann"
            ' With a name but no password, no server answer is recorded and the dialog stays
            ' unsigned.
            login.btnSync.PerformClick()
            Assert.False(login.isAuthenticated)
            Assert.Null(login.authResponse)

            login.userPassword = "wrong"
            login.btnSync.PerformClick()
            Assert.False(login.isAuthenticated)
            Assert.Equal("badauth", login.authResponse)

            login.userPassword = "secret"
            login.btnSync.PerformClick()
            Assert.True(login.isAuthenticated)
            Assert.Equal("signup", login.authResponse)

            ' no server: the dialog stays, not signed in
            Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", FreePort())
            ' The proxy now points at a port that nothing listens on, so the request cannot
            ' connect; the click must leave DialogResult at None rather than close the dialog.
            login.btnSync.PerformClick()
            Assert.False(login.isAuthenticated)
            Assert.Equal(Windows.Forms.DialogResult.None, login.DialogResult)

            ' a server that answers with a fault
            Dim port As Integer = FreePort()
            Dim faulty As New Net.HttpListener()
            faulty.Prefixes.Add("http://*:" & port & "/")
            faulty.Start()
            faulty.BeginGetContext(Sub(result)
                                       Dim response As Net.HttpListenerResponse = faulty.EndGetContext(result).Response
                                       Dim fault() As Byte = Text.Encoding.UTF8.GetBytes("<Envelope><Body><Fault><faultcode>Server</faultcode></Fault></Body></Envelope>")
                                       response.StatusCode = 500
                                       response.OutputStream.Write(fault, 0, fault.Length)
                                       response.Close()
                                   End Sub, Nothing)
            Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", port)
            login.btnSync.PerformClick()
            ' The listener can stop once the click returns, because the send reads the answer
            ' synchronously.
            faulty.Stop()
            Assert.False(login.isAuthenticated)
            login.Close()
        Finally
            server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub CollectWritesFutureAppointmentsOfCalendar()
        ' Only future appointments in Calendar count: Past is over and Review is in Work, so 2
        ' remain.
        Mailbox("Calendar|2031-06-01 08:05|Flight|False|120|True", "Calendar|2020-01-01 10:00|Past|False||False",
                "Work|2031-05-05 10:00|Review|False|30|False", "Calendar|2031-05-06 00:00|Holiday|True||False")
        Dim addIn As New MimeTra.Connect()
        Dim count As Integer
        ' False means no folder pick, so the default calendar is used; count comes back ByRef with
        ' the number of events written.
        addIn.SOAPSerialize("ann", "AUTH1", False, count)
        Assert.Equal(2, count)
        Using file As FileStream = System.IO.File.OpenRead(Path.Combine(folder, "Local Settings", "Application Data", "NorbeLio", MimeTra.APPT_SOAP_FILE_NAME))
            Dim events() As MimeTra.Connect.OutlookEvent = New Runtime.Serialization.Formatters.Soap.SoapFormatter().Deserialize(file)
            ' The events are sorted by start, so Holiday (6 May) comes before Flight (1 June). The
            ' all-day Holiday goes out at 9:00 with pre_notify 0, while Flight keeps 8:05, its 120
            ' minutes and its recurring flag. Day and month carry no leading zero.
            Assert.Equal({"6/5/2031 9:00 0 False Holiday", "1/6/2031 8:05 120 True Flight"},
                         events.Select(Function(e) e.day & "/" & e.month & "/" & e.year & " " & e.time & " " & e.pre_notify & " " & e.recurring & " " & e.desc))
        End Using

        Mailbox("Calendar|2020-01-01 10:00|Past|False||False")
        addIn.SOAPSerialize("ann", "AUTH1", False, count)
        ' A mailbox holding only a past appointment gives a count of 0.
        Assert.Equal(0, count)
    End Sub

    <Fact>
    Public Sub CollectFromPickedCalendarStopsOnCancel()
        Mailbox("Calendar|2031-06-01 08:05|Flight|False|120|True", "Work|2031-05-05 10:00|Review|False|30|False")
        ' This is the folder the tick selects in the pick dialog; Nothing makes the tick press
        ' Cancel instead.
        Dim pick As String = "Work"
        Dim timer As New Windows.Forms.Timer()
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Dim dialog As Windows.Forms.Form = Windows.Forms.Application.OpenForms(Windows.Forms.Application.OpenForms.Count - 1)
                                   If pick Is Nothing Then
                                       dialog.CancelButton.PerformClick()
                                   Else
                                       dialog.Controls.OfType(Of Windows.Forms.ListBox)().Single().SelectedItem = pick
                                       dialog.AcceptButton.PerformClick()
                                   End If
                               End Sub
        Dim addIn As New MimeTra.Connect()
        Dim count As Integer
        timer.Start()
        addIn.SOAPSerialize("ann", "AUTH1", True, count)
        ' True makes the add-in ask for a folder. From Work only Review is collected, so count is
        ' 1 and the file holds Review.
        Assert.Equal(1, count)
        Assert.Contains("Review", System.IO.File.ReadAllText(Path.Combine(folder, "Local Settings", "Application Data", "NorbeLio", MimeTra.APPT_SOAP_FILE_NAME)))

        pick = Nothing
        timer.Start()
        addIn.SOAPSerialize("ann", "AUTH1", True, count)
        ' A cancelled pick sets count to -1, which tells it apart from an empty calendar's 0.
        Assert.Equal(-1, count)
    End Sub

    <Fact>
    Public Sub SendPostsEventsToServer()
        Mailbox("Calendar|2031-05-04 14:30|Team meeting|False|15|True", "Calendar|2031-05-06 00:00|Holiday|True||False")
        Dim server As Process = StartServer()
        Try
            Dim addIn As New MimeTra.Connect()
            Dim count As Integer
            addIn.SOAPSerialize("ann", "AUTH1", False, count)
            ' PostSOAPMsg sends the file that SOAPSerialize just wrote.
            Assert.True(addIn.PostSOAPMsg("AUTH1", True))
            Assert.Equal("event for AUTH1, autosubmit True: 2031-5-4 14:30, notify 15, recurring true, Team meeting", server.StandardOutput.ReadLine())
            Assert.Equal("event for AUTH1, autosubmit True: 2031-5-6 9:00, notify 0, recurring false, Holiday", server.StandardOutput.ReadLine())
            Assert.False(addIn.PostSOAPMsg("", True))
        Finally
            server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub HelpShowsVersionAndOpensHelpPage()
        Dim log As String = Browser()
        Dim help As New MimeTra.frmHelp()
        help.Show()
        Assert.EndsWith("Version 1.2.1", help.lblPluginVersion.Text)
        Assert.Contains("Warning: This program is protected by copyright law", help.txtCopyRight.Text)
        Click(help.lnkHelp)
        ' Clicking the help link closes the form, and closing a form opened with Show disposes it.
        Assert.True(help.IsDisposed)
        Assert.Equal(MimeTra.FR_HELP, Opened(log, 1))
    End Sub

    <Fact>
    Public Sub RegisterAndEventPagesOpenInBrowser()
        Dim log As String = Browser()
        Dim login As New MimeTra.frmLogin()
        login.Show()
        Click(login.lnkRegister)
        login.Close()
        Assert.Equal(MimeTra.FR_REGISTER, Opened(log, 1))
        Dim addIn As New MimeTra.Connect()
        addIn.StartBrowserLoadEvents("AUTH1")
        ' The event pages go to OUTLOOK_LOAD_SERVER with action import or submit and the auth code
        ' in the query. Each opening adds one log line, so the second and third lines are checked.
        Assert.Equal(MimeTra.OUTLOOK_LOAD_SERVER & "?action=import&auth_code=AUTH1", Opened(log, 2))
        addIn.StartBrowserAutoSubmitEvents("AUTH1")
        Assert.Equal(MimeTra.OUTLOOK_LOAD_SERVER & "?action=submit&auth_code=AUTH1", Opened(log, 3))
    End Sub

End Class
