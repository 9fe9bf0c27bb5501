Imports System.Net

''' <summary>Runs against the club API stand-in, started on a free port with its data in api/.</summary>
Public Class ApiTests
    Implements IDisposable
    ''' <summary>
    ''' The constructor deletes and recreates this folder, so every test starts with no route files
    ''' and no activities.txt.
    ''' </summary>
    Private ReadOnly data As String = Path.Combine(Kiosk.Root, "api")
    Private ReadOnly api As Process

    Public Sub New()
        If Directory.Exists(data) Then Directory.Delete(data, True)
        Directory.CreateDirectory(data)
        ' Port 0 lets the system pick a free loopback port; the listener is stopped right after
        ' reading it so ClubApi.exe can bind the same port.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim link As String = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/"
        probe.Stop()
        ' The arguments are the port and the data folder, quoted so a path with spaces stays one
        ' argument; ClubApi.exe is looked for in Root, the working directory.
        api = Process.Start(New ProcessStartInfo("mono", String.Format("ClubApi.exe {0} ""{1}""", New Uri(link).Port, data)) With {.UseShellExecute = False, .WorkingDirectory = Kiosk.Root})
        ' Both route forms are used: the r query for classes, validity and activities, and a plain
        ' path for members. The server takes the last part of either, so each route maps to a data
        ' file such as GetClasses.
        Kiosk.Reset("server_link;" & link, "get_classes_api;" & link & "index.php?r=club/GetClasses", "get_members_api;" & link & "club/GetMembers",
                    "members_validity_api;" & link & "index.php?r=club/GetMembersValidity", "insert_activities_api;" & link & "index.php?r=club/InsertActivities")
        ' Tests run only once the server answers, and WaitFor gives it its default ten seconds.
        Assert.True(Kiosk.WaitFor(Function() MainMDL.CheckConnection(link)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server loops forever, so it has to be killed after each test.
        api.Kill()
    End Sub

    <Fact>
    Public Sub Start_DownloadsAndCachesClassesMembersAndValidity()
        Dim classes As String = "{""class_definition"":[{""class_def_id"":""10"",""class_def_name"":""Pilates"",""instructor_id"":""1000005"",""instructor_name"":""Sami Nasser""}]}"
        Dim members As String = "{""Members"":[{""member_id"":""50"",""first_name"":""Dana"",""family_name"":""Saleh"",""member_status"":""Active""}]}"
        Dim validity As String = "{""members_validity"":[{""member_id"":""42"",""class_def_id"":""7""},{""member_id"":""42"",""class_def_id"":""9""},{""member_id"":""50"",""class_def_id"":""10""}]}"
        File.WriteAllText(Path.Combine(data, "GetClasses"), classes)
        File.WriteAllText(Path.Combine(data, "GetMembers"), members)
        File.WriteAllText(Path.Combine(data, "GetMembersValidity"), validity)
        Assert.True(Kiosk.LoadData())
        ' The downloaded replies must be cached unchanged; TrimEnd drops only a trailing newline.
        Assert.Equal({classes, members, validity}, {"api_class.txt", "api_members.txt", "api_members_validity.txt"}.Select(
                     Function(f) File.ReadAllText(Path.Combine(Kiosk.Settings, f)).TrimEnd()))
        ' The validity rows are grouped by member: member 42 with classes 7 and 9 must give a
        ' 42.txt holding 7;9.
        Assert.Equal({"7;9", "10"}, {"42", "50"}.Select(Function(id) File.ReadAllText(Path.Combine(Kiosk.Settings, "members", id & ".txt")).TrimEnd()))
        Assert.Equal("Sami", MainMDL.InstructorsDict("1000005").FirstName)
        Assert.Equal("Dana", MainMDL.MembersDict("50").MemberFName)
    End Sub

    <Fact>
    Public Sub ClassEnd_PostsTheAttendanceWithOpenAndCloseTimes_AndKeepsTheLogUnlessTheReplyIs1()
        Dim classLog As String = Path.Combine(Kiosk.Root, "Trace", "Class_Logs.txt")
        MainMDL.WriteMembersLogs("42", "2026-12-15 10:05:00", Enumerates.LogType.ATTENDANCE)
        Kiosk.Fire(New MainFrm, "SendCloseClassInformation", "7", "2026-12-15 10:00:00", "2026-12-15 11:00:00")
        ' The server writes the fields tab-separated in its own fixed order; attendance_type 0
        ' comes from the ATTENDANCE entry, and class_notes is empty.
        Assert.Equal("class_def_id=7" & vbTab & "class_open=2026-12-15 10:00:00" & vbTab & "class_close=2026-12-15 11:00:00" & vbTab & "class_notes=" & vbTab &
                     "members=[{""member_id"":""42"",""attended"":""2026-12-15 10:05:00"",""attendance_type"":""0""}]" & vbLf,
                     File.ReadAllText(Path.Combine(data, "activities.txt")))
        ' When the reply is 1, the class log must be gone.
        Assert.False(File.Exists(classLog))

        File.WriteAllText(Path.Combine(data, "Refused"), "Error 1: token refused")
        ' The test relies on the later insert_activities_api line taking over, so the reply
        ' becomes the Refused file's text instead of 1.
        File.AppendAllText(Path.Combine(Kiosk.Settings, "conf.txt"), "insert_activities_api;" & MainMDL.GetConf().ApiServer & "club/Refused" & vbLf)
        MainMDL.WriteMembersLogs("43", "2026-12-15 12:05:00", Enumerates.LogType.ATTENDANCE)
        MainMDL.EndClass(8, "2026-12-15 12:00:00", "2026-12-15 13:00:00")
        ' With that reply the entry for member 43 stays in the class log.
        Assert.Equal("43;2026-12-15 12:05:00;0;", File.ReadAllText(classLog).TrimEnd())
    End Sub
    <Fact>
    Public Sub SendRequest_SendsTheBodyAndReturnsTheReply()
        Dim body As Byte() = Text.Encoding.UTF8.GetBytes("class_def_id=5&class_notes=a+note")
        Assert.Equal("1", MainMDL.SendRequest(New Uri(MainMDL.GetConf().InsertActivitiesAPI), body, "application/x-www-form-urlencoded", "POST"))
        ' Fields missing from the body are written empty, and a+note arrives decoded as a note;
        ' StartsWith skips the members field that follows.
        Assert.StartsWith("class_def_id=5" & vbTab & "class_open=" & vbTab & "class_close=" & vbTab & "class_notes=a note", File.ReadAllText(Path.Combine(data, "activities.txt")))
    End Sub
End Class
