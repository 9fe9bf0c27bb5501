''' <summary>
''' Checks the main window and its configuration: offline loading of the cached classes and members,
''' instructor scans through the sensor folder, start-up without a sensor, conf.txt parsing,
''' enrolling, the debug button and the clock. Most tests begin with Kiosk.Reset, and those that
''' show MainFrm end with Kiosk.Stop, which aborts the form's polling thread before closing it. The
''' exit and window-close tests instead start LanraZo.exe as a separate mono process and drive it
''' with xdotool, so they need an X display, xdotool and matchbox-window-manager.
''' </summary>
Public Class MainFrmTests
    <Fact>
    Public Sub Start_Offline_LoadsTheCachedClassesAndMembers()
        Kiosk.Reset()
        Dim classes As String = Path.Combine(Kiosk.Settings, "api_class.txt")
        ' Replacing the only [ in the file puts a class 5 with a new instructor ahead of the
        ' cached classes.
        File.WriteAllText(classes, File.ReadAllText(classes).Replace("[", "[{""class_def_id"":""5"",""class_def_name"":""Box"",""instructor_id"":""1000006"",""instructor_name"":""Karim""},"))
        Assert.True(Kiosk.LoadData())
        ' A second load over dictionaries that are already filled must also succeed.
        Assert.True(Kiosk.LoadData())
        Assert.Equal("Karim", MainMDL.InstructorsDict("1000006").FirstName)
        Dim rana As Instructors = MainMDL.InstructorsDict("1000004")
        Assert.Equal({"Rana", "Haddad"}, {rana.FirstName, rana.LastName})
        ' The classes are kept under their instructor in file order.
        Assert.Equal({"7", "8", "9"}, rana.ClassesList.Select(Function(c) c.ClassID))
        Assert.Equal("Spin", MainMDL.ClassesDict("9").ClassName)
        ' The statuses Active, Stopped and Access Denied map to ACTIVE, INACTIVE and
        ' ACCESS_DENIED.
        Assert.Equal({"ACTIVE", "INACTIVE", "ACCESS_DENIED"}, {"42", "43", "44"}.Select(Function(id) MainMDL.MembersDict(id).MemberStatus.ToString))
    End Sub

    <Fact>
    Public Sub InstructorScan_ShowsTheInstructorsClassesOrFingerNotDetected()
        Kiosk.Reset()
        Kiosk.Enrol("1000004")
        Dim frm As MainFrm = Kiosk.Start()
        Dim texts As New List(Of String)
        Dim ui As Integer = Threading.Thread.CurrentThread.ManagedThreadId
        ' A text set off the UI thread is marked; the clock's scrolling of the text is left out.
        AddHandler frm.info_lbl.TextChanged, Sub() texts.Add(If(Threading.Thread.CurrentThread.ManagedThreadId = ui, "", "off the UI thread: ") & frm.info_lbl.Text)
        ' After an unknown finger the prompts must come in this order, ending back at the scan
        ' prompt.
        Dim expected As String() = {"Finger Not Detected !!! ", "Instructor Not Found", "Kindly Scan your finger...  "}
        Try
            Kiosk.Place("nobody")
            Assert.True(Kiosk.WaitFor(Function() texts.Any(Function(t) t.EndsWith(expected(2)))))
            ' Only the expected texts and the off-thread marks pass the filter, so a text set off
            ' the UI thread, or a wrong order, fails the test.
            Assert.Equal(expected, texts.Where(Function(t) expected.Contains(t) OrElse t.StartsWith("off")))
            Assert.False(frm.instructor_panel.Visible)

            ' The instructor's second template must match as well.
            Kiosk.Place("1000004-2")
            Assert.True(Kiosk.WaitFor(Function() frm.instructor_panel.Visible))
            Assert.Equal("Welcome Rana Haddad ", frm.info_lbl.Text)
            ' Only the first class of each name is listed.
            Assert.Equal({"7: Yoga", "9: Spin"}, frm.classes_list.DataSource)
        Finally
            ' Stop aborts the polling thread, which would otherwise keep running after the form
            ' closes.
            Kiosk.Stop(frm)
        End Try
    End Sub

    <Theory>
    <InlineData("", "Configuration File Missing")>
    <InlineData("no-such-sensor", "Error: Kindly check connection to MSO  ")>
    Public Sub Start_SaysWhenTheSensorIsNotThere(ident As String, message As String)
        Kiosk.Reset("mso_ident;" & ident, "first_use;1")
        Dim frm As MainFrm = Kiosk.Start()
        Kiosk.Stop(frm)
        Assert.Equal(message, frm.info_lbl.Text)
        ' In both cases the update label must end in MAX LIMIT REACHED.
        Assert.EndsWith("MAX LIMIT REACHED", frm.update_label.Text)
    End Sub

    <Fact>
    Public Sub GetConf_ReadsEveryKey()
        ' Every key gets a value that differs from Reset's defaults; mso_ident keeps Reset's
        ' sensor folder.
        Kiosk.Reset("exit_count;3", "update_interval;2000", "is_debug;2", "access_database;db\tm.db", "first_use;1",
                    "class_timeout_in_minutes;45", "get_classes_api;http://c", "get_members_api;http://m",
                    "members_validity_api;http://v", "server_link;http://s", "access_server;srv", "access_username;u",
                    "access_password;p", "access_table_name;t")
        Dim conf As Configuration = MainMDL.GetConf()
        Assert.Equal({Kiosk.Sensor, "db\tm.db", "45", "http://c", "http://m", "http://v", "http://s", "srv", "u", "p", "t"},
                     {conf.MSO_IDENT, conf.AccessDB, conf.ClassTimeoutInMinutes, conf.ClassesAPI, conf.MembersAPI,
                      conf.IsMemberValidAPI, conf.ApiServer, conf.AccessServer, conf.AccessLogin, conf.AccessPassword, conf.AccessTable})
        Assert.Equal({3, 2000}, {conf.EXIT_COUNT, conf.UPDATE_INTERVAL})
        ' is_debug;2 must count as on, not only 1.
        Assert.True(conf.isDebug And conf.FirstUse)
        Kiosk.Reset("is_debug;0")
        ' With is_debug;0 and Reset's default first_use;0, both flags must be off.
        Assert.False(MainMDL.GetConf().isDebug Or MainMDL.GetConf().FirstUse)
    End Sub

    <Fact>
    Public Sub SetMSOUser_EnrolsOneMembersTwoTemplates()
        Kiosk.Reset()
        ' The sensor folder exists after Reset, so this connection must succeed.
        Assert.True(New MSO_Manager().ConnectMSO())
        MainMDL.ConnectMSO()
        MainMDL.SetMSOUser(New Members_Finger_Info With {.MemberID = "42", .MemberFingerOne = {1, 2}, .MemberFingerTwo = {3, 4}})
        ' x7 is not numeric, so it must be logged as Error-99 and not enrolled.
        MainMDL.SetMSOUser(New Members_Finger_Info With {.MemberID = "x7", .MemberFingerOne = {5}, .MemberFingerTwo = {6}})
        Assert.Equal({"42"}, MainMDL.GetUsersFromMso())
        ' The second template is stored byte for byte as 42.2.
        Assert.Equal({3, 4}, File.ReadAllBytes(Path.Combine(Kiosk.Sensor, "42.2")))
        Assert.Equal({"OK:42", "Error-99:"}, Kiosk.Log("Log_" & Now.ToString("dd_MM_yyyy") & ".dat"))
    End Sub
    <Fact>
    Public Sub DebugButton_ShowsTheTestInstructor_AndCancelGoesBackToTheScanPrompt()
        Kiosk.Reset("is_debug;1")
        Dim frm As MainFrm = Kiosk.Start()
        Try
            Assert.True(frm.debug_btn.Visible)
            frm.debug_btn.PerformClick()
            Assert.Equal("Welcome Rana Haddad ", frm.info_lbl.Text)
            frm.cancel_btn.PerformClick()
            Assert.Equal("Kindly Scan your finger...  ", frm.info_lbl.Text)
            Assert.False(frm.instructor_panel.Visible)
        Finally
            Kiosk.Stop(frm)
        End Try
    End Sub

    <Fact>
    Public Sub ClockTick_ShowsTheTimeAndScrollsThePrompt()
        Dim frm As New MainFrm
        frm.info_lbl.Text = "Kindly Scan"
        Kiosk.Fire(frm, "textMarquee_Tick")
        ' Each tick moves the first character to the end: Kindly Scan becomes indly ScanK.
        Assert.Equal("indly ScanK", frm.info_lbl.Text)
        ' The clock must show the current time to within five seconds.
        Assert.InRange(DateTime.ParseExact(frm.dt_lbl.Text, "dd/MM/yyyy HH:mm:ss", Nothing), Now.AddSeconds(-5), Now)
    End Sub

    ''' <summary>Taps the kiosk's window with xdotool, x pixels right of its clock's corner.</summary>
    Private Sub Tap(x As Integer, taps As Integer)
        For i = 1 To taps
            ' The window is found by a title that starts with a dd/MM/ date, then clicked x pixels
            ' right and 20 down; 700 ms pass between taps.
            Process.Start("xdotool", "search --sync --onlyvisible --name ^[0-9]{2}/[0-9]{2}/ mousemove --window %1 " & x & " 20 click 1").WaitForExit(10000)
            Threading.Thread.Sleep(700)
        Next
    End Sub

    <Theory>
    <InlineData(660, "first_use;0")>
    <InlineData(20, "first_use;1")>
    Public Sub ExitCountTaps_OnTheCornerEndTheProgram_OnTheClockAlsoMarkFirstUse(x As Integer, firstUse As String)
        ' With exit_count at 3, three taps end the program; the ten-minute update interval keeps
        ' updates out of the test.
        Kiosk.Reset("exit_count;3", "update_interval;600000")
        Dim program As Process = Process.Start(New ProcessStartInfo("mono", "LanraZo.exe") With {.UseShellExecute = False, .WorkingDirectory = Kiosk.Root})
        Try
            ' Two taps, one short of exit_count, must leave the program running.
            Tap(x, 2)
            Assert.False(program.HasExited)
            Tap(x, 1)
            ' The third tap must end the program within five seconds.
            Assert.True(program.WaitForExit(5000))
            Assert.Contains(firstUse, File.ReadAllLines(Path.Combine(Kiosk.Settings, "conf.txt")))
        Finally
            If Not program.HasExited Then program.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub ClosingTheWindow_EndsTheProgram()
        Kiosk.Reset()
        ' A window manager closes the kiosk's window on Alt+F4, as a user would.
        Dim manager As Process = Process.Start("matchbox-window-manager", "-use_titlebar no")
        Dim program As Process = Process.Start(New ProcessStartInfo("mono", "LanraZo.exe") With {.UseShellExecute = False, .WorkingDirectory = Kiosk.Root})
        Try
            ' Waits up to 20 seconds for the window titled with the date to be visible, then gives
            ' it a second more before the key press.
            Process.Start("xdotool", "search --sync --onlyvisible --name ^[0-9]{2}/[0-9]{2}/").WaitForExit(20000)
            Threading.Thread.Sleep(1000)
            Process.Start("xdotool", "key alt+F4").WaitForExit(10000)
            ' Closing the window must end the whole process within five seconds.
            Assert.True(program.WaitForExit(5000))
        Finally
            If Not program.HasExited Then program.Kill()
            manager.Kill()
        End Try
    End Sub
End Class
