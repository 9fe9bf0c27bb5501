Imports System.Windows.Forms

''' <summary>The class window as MainFrm opens it, for class 7 (Yoga), with members' class files.</summary>
Public Class ClassTests
    ''' <summary>
    ''' Each test gets a fresh conf, loaded dictionaries, a connected sensor, and class files for
    ''' members 42, 45 and 46 only.
    ''' </summary>
    Public Sub New()
        Kiosk.Reset()
        Kiosk.LoadData()
        MainMDL.ConnectMSO()
        ' The file name is the part before the first semicolon, and the content starts at index 3,
        ' which only works for two-digit IDs: 45;9;7 gives a 45.txt holding 9;7.
        For Each file In {"42;7", "45;9;7", "46;9"}
            IO.File.WriteAllText(Path.Combine(Kiosk.Settings, "members", file.Split(";"c)(0) & ".txt"), file.Substring(3) & vbLf)
        Next
    End Sub

    Private Function OpenClass(classID As String) As MembersFrm
        Dim frm As New MembersFrm With {.ClassID = classID}
        frm.Show()
        Return frm
    End Function

    Private Function Listed(frm As MembersFrm) As String()
        ' Entries read as id:name, as the expected lists show.
        Return frm.members_access_lstbox.Items.Cast(Of String).ToArray()
    End Function

    <Fact>
    Public Sub MemberScan_ShowsEachResult_AndLogsEachMemberOnce()
        Dim frm As MembersFrm = OpenClass("7")
        Try
            ' Each entry holds an ID, the expected text and the expected colour. 46 has a class
            ' file without 7 and 47 has none, so both are payment issues; 43 is stopped, 44 is
            ' denied access, 99 is unknown and -1 is an undetected finger.
            For Each scan In {"42;Welcome!;Green", "45;Welcome!;Green", "46;Payment Issue;Orange", "47;Payment Issue;Orange", "43;Member is not active;Yellow",
                              "44;Member access denied;Blue", "99;Member not found in system!;Red", "-1;Finger Not Detected !;Purple", "42;Welcome!;Green"}
                Dim expected As String() = scan.Split(";"c)
                frm.MembersDetected(expected(0))
                Assert.Equal({expected(1), expected(2)}, {frm.validity_info.Text, frm.isvalid_lbl.BackColor.Name})
            Next
            ' Each known member is listed once, in first-scan order; 99 and -1 are not listed, and
            ' the second scan of 42 adds nothing.
            Assert.Equal({"42:Ana Lopez", "45:Dana Saleh", "46:Sami Nasser", "47:Rami Aziz", "43:Omar Khalil", "44:Lina Aziz"}, Listed(frm))
            ' An empty class file leaves the result as it was.
            IO.File.WriteAllText(Path.Combine(Kiosk.Settings, "members", "47.txt"), "")
            frm.MembersDetected("47")
            Assert.Equal("6", frm.count_class_lbl.Text)
            ' The class log must hold one line per listed member, in the same order.
            Assert.Equal({"42", "45", "46", "47", "43", "44"}, Kiosk.Log("Class_Logs.txt").Select(Function(l) l.Split(";"c)(0)))
            ' tmp.txt writes the member as id : name, with spaces around the colon.
            Assert.Contains("42 : Ana Lopez", Kiosk.Log("tmp.txt"))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ManualCheckIn_FiltersTheNamesByWhatIsTyped_AndConfirmChecksIn()
        Dim frm As MembersFrm = OpenClass("7")
        Try
            ' Called with no arguments, Fire passes the form and EventArgs.Empty, as a click
            ' would.
            Kiosk.Fire(frm, "manual_lbl_Click")
            Assert.True(frm.manual_panel.Visible)
            ' Typed on the keyboard: "na " matches Lina Aziz and Dana Saleh, "na s" Dana alone.
            frm.Activate()
            frm.name_txt.Focus()
            ' xdotool sends real key presses to the focused field, 150 ms apart.
            Process.Start("xdotool", "type --delay 150 ""na s""").WaitForExit(10000)
            ' The typing comes from another process, so the test pumps messages for up to five
            ' seconds until the text arrives.
            Assert.True(Kiosk.WaitFor(Function() frm.name_txt.Text = "na s", 5))
            Assert.Equal({"Dana Saleh"}, frm.members_cmbx.DataSource)
            Kiosk.Fire(frm, "Confirm_btn_Click")
            Assert.True(frm.auto_panel.Visible)
            ' Confirm must go back to the scan panel and check the chosen member in, with the same
            ' result as a scan of 45.
            Assert.Equal({"Welcome!", "45:Dana Saleh"}, {frm.validity_info.Text, Listed(frm).Single()})
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ListTap_ShowsThatMemberAgain()
        Dim frm As MembersFrm = OpenClass("7")
        Try
            frm.MembersDetected("42")
            frm.MembersDetected("46")
            frm.members_access_lstbox.SelectedIndex = 0
            Kiosk.Fire(frm, "members_access_lstbox_Click")
            ' Index 0 is member 42, the first one scanned, even though 46 was shown last.
            Assert.Equal({"42", "Ana Lopez"}, {frm.member_id.Text, frm.member_fullname.Text})
        Finally
            frm.Close()
        End Try
    End Sub

    ''' <summary>Answers the "Close Class ?" prompt once it is shown.</summary>
    Private Sub Answer(yes As Boolean)
        ' The answer is scheduled before Fire because the prompt appears while Fire is still
        ' running; this Windows Forms timer ticks on the UI thread while the prompt is shown.
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   For Each prompt In Application.OpenForms.OfType(Of PromptInstructor)().ToList()
                                       ' The timer is stopped first, so a later tick can't click a
                                       ' second time.
                                       timer.Stop()
                                       Dim button As Button = If(yes, prompt.yes_btn, prompt.cancel_btn)
                                       button.PerformClick()
                                   Next
                               End Sub
        timer.Start()
    End Sub

    <Fact>
    Public Sub CloseClass_ClosesOnYes_StaysOnNo_AndClosesByItselfAfterTheTimeout()
        Dim frm As MembersFrm = OpenClass("7")
        Answer(False)
        Kiosk.Fire(frm, "close_class_Click")
        Assert.True(frm.Visible)
        Answer(True)
        Kiosk.Fire(frm, "close_class_Click")
        Assert.True(frm.IsDisposed And Not frm.ForceClosed)

        frm = OpenClass("9")
        ' The timer is read by reflection from the private _CloseTimer field;
        ' class_timeout_in_minutes;90 from Reset gives 90*60*1000 = 5,400,000 ms.
        Dim timeout As Timer = frm.GetType().GetField("_CloseTimer", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm)
        Assert.Equal(90 * 60 * 1000, timeout.Interval)
        ' Firing the tick handler directly must close the form and set ForceClosed.
        Kiosk.Fire(frm, "CloseTimer_Tick")
        Assert.True(frm.IsDisposed And frm.ForceClosed)
    End Sub

    <Fact>
    Public Sub SecondClass_TakesEveryScan()
        ' A class window is opened and closed first, so the window under test is the second one.
        OpenClass("9").Close()
        Dim frm As MembersFrm = OpenClass("7")
        Dim ui As Integer = Threading.Thread.CurrentThread.ManagedThreadId
        Dim offThread As Boolean = False
        ' Records whether the result text ever changes off the UI thread.
        AddHandler frm.validity_info.TextChanged, Sub() offThread = offThread Or Threading.Thread.CurrentThread.ManagedThreadId <> ui
        Try
            For Each id In {"42", "45", "46", "47"}
                ' Each ID is set on MainMDL.Member_ID, and the form must list it within three
                ' seconds while messages are pumped.
                MainMDL.Member_ID = id
                Assert.True(Kiosk.WaitFor(Function() Listed(frm).Any(Function(item) item.StartsWith(id & ":")), 3))
            Next
            Assert.False(offThread)
        Finally
            frm.Close()
        End Try
    End Sub
End Class
