Imports System.Reflection
Imports System.Windows.Forms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Lays out the kiosk's files beside the test runner, which is Application.StartupPath, with a
''' sensor stand-in folder, cached classes (instructor 1000004 teaches 7 Yoga, 8 Yoga and 9 Spin)
''' and cached members (43 stopped, 44 access denied, 42 and 45 to 47 active).
''' </summary>
Module Kiosk
    Public ReadOnly Root As String = Application.StartupPath
    Public ReadOnly Sensor As String = Path.Combine(Root, "MSO")
    Public ReadOnly Settings As String = Path.Combine(Root, "AppSettings")

    Public Sub Reset(ParamArray conf() As String)
        For Each folder In {Settings, Sensor, Path.Combine(Root, "Trace")}
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
            Directory.CreateDirectory(folder)
        Next
        Directory.CreateDirectory(Path.Combine(Settings, "members"))
        Dim lines As New List(Of String) From {"mso_ident;" & Sensor, "exit_count;5", "update_interval;10000",
            "is_debug;0", "first_use;0", "class_timeout_in_minutes;90", "server_link;http://127.0.0.1:9/"}
        For Each line In conf
            lines.RemoveAll(Function(l) l.Split(";"c)(0) = line.Split(";"c)(0))
            lines.Add(line)
        Next
        File.WriteAllLines(Path.Combine(Settings, "conf.txt"), lines)
        Dim classes = From c In {"7;Yoga", "8;Yoga", "9;Spin"} Select String.Format(
            "{{""class_def_id"":""{0}"",""class_def_name"":""{1}"",""instructor_id"":""1000004"",""instructor_name"":""Rana Haddad""}}", c.Split(";"c))
        File.WriteAllText(Path.Combine(Settings, "api_class.txt"), "{""class_definition"":[" & String.Join(",", classes) & "]}")
        Dim members = From m In {"42;Ana;Lopez;Active", "43;Omar;Khalil;Stopped", "44;Lina;Aziz;Access Denied",
                                 "45;Dana;Saleh;Active", "46;Sami;Nasser;Active", "47;Rami;Aziz;Active"} Select String.Format(
            "{{""member_id"":""{0}"",""first_name"":""{1}"",""family_name"":""{2}"",""member_status"":""{3}""}}", m.Split(";"c))
        File.WriteAllText(Path.Combine(Settings, "api_members.txt"), "{""Members"":[" & String.Join(",", members) & "]}")
        File.WriteAllText(Path.Combine(Settings, "api_members_validity.txt"), "")
        MainMDL.InstructorsDict.Clear()
        MainMDL.ClassesDict.Clear()
        MainMDL.MembersDict.Clear()
        MainMDL.Instructor_ID = ""
        MainMDL.Member_ID = ""
        MainMDL.InstructorFormActivated = False
    End Sub

    ''' <summary>Loads the data as the start does, which downloads it first when server_link answers.</summary>
    Public Function LoadData() As Boolean
        Return MainMDL.GetLatestData(Enumerates.INFO_TITLE.MEMBERS, True, MainMDL.GetConf(), "")
    End Function

    ''' <summary>Enrols id in the sensor stand-in with the templates "id-1" and "id-2".</summary>
    Public Sub Enrol(id As String)
        File.WriteAllText(Path.Combine(Sensor, id & ".1"), id & "-1")
        File.WriteAllText(Path.Combine(Sensor, id & ".2"), id & "-2")
    End Sub

    Public Sub Place(template As String)
        File.WriteAllText(Path.Combine(Sensor, "finger"), template)
    End Sub

    ''' <summary>Waits for condition while the forms handle their messages, as the program's loop does.</summary>
    Public Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 10) As Boolean
        Dim until As DateTime = Now.AddSeconds(seconds)
        Do Until condition() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        Loop
        Return condition()
    End Function

    ''' <summary>The lines of a file in Trace, none when it is missing.</summary>
    Public Function Log(name As String) As String()
        Dim file_path As String = Path.Combine(Root, "Trace", name)
        Return If(File.Exists(file_path), File.ReadAllLines(file_path), {})
    End Function

    ''' <summary>Shows the main window as the start does; its Load starts the sensor thread.</summary>
    Public Function Start() As MainFrm
        Dim frm As New MainFrm
        frm.Show()
        Return frm
    End Function

    ''' <summary>Ends the endless polling thread of a form, then closes it.</summary>
    Public Sub [Stop](frm As Form)
        CType(frm.GetType().GetField("MainThread", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), Threading.Thread).Abort()
        frm.Close()
    End Sub

    ''' <summary>Calls a form's private method; with no arguments, an event handler as its Handles clause does.</summary>
    Public Sub Fire(frm As Form, method As String, ParamArray args() As Object)
        frm.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, If(args.Length = 0, {frm, EventArgs.Empty}, args))
    End Sub
End Module
