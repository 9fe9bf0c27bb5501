' Runs the main kiosk screen of a fingerprint attendance program that talks to an MSO device. On
' load it refreshes data, connects to the MSO and, on first use, clears the device and reloads
' members from the database, showing progress on an update panel. A background thread then polls
' the shared Instructor_ID and marshals each scan to the UI thread. There, InstructorDetected
' looks up the instructor and lists their classes. Opening a class shows MembersFrm modally and
' then reports the class's open and close times. Hidden click counters on two labels can end the
' process.
Imports System.Threading

Public Class MainFrm
    Inherits Form

    'Timers
    Dim exit_count As Integer = 0
    Dim mso_ident As String = ""
    ''' <summary>
    ''' Each tick sets _currentCount back to zero, so the exit clicks must all land within one
    ''' UPDATE_INTERVAL.
    ''' </summary>
    Private WithEvents resetTimer As New System.Windows.Forms.Timer
    Private WithEvents textMarquee As New System.Windows.Forms.Timer
    Dim conf As New Configuration
    ''' <summary>
    ''' Counts clicks on exit_lbl since the last resetTimer tick.
    ''' </summary>
    Private _currentCount As Integer = 0
    Private WithEvents MemberValidityTimer As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Background loop started at the end of form load; it polls Instructor_ID and hands each scan
    ''' to the UI thread.
    ''' </summary>
    Dim MainThread As Thread = New Thread(Sub() HandleEvents())
    Dim latest_time_updated As DateTime = Nothing


    ''' <summary>
    ''' Counts clicks on dt_lbl. Nothing ever resets it, so the clicks may be spread over the whole
    ''' session.
    ''' </summary>
    Dim _enableMSOUsersCount As Integer = 0

    ''' <summary>
    ''' Loops forever on MainThread and never returns. Me.Invoke waits until InstructorDetected
    ''' finishes on the UI thread, so its one-second sleeps also pause polling.
    ''' </summary>
    Function HandleEvents()


        While True

            Dim StoredDate As DateTime = Nothing
            ' LastUpdated is written with Now in MainFrm_Load before this thread starts.
            StoredDate = GetRegistry("LastUpdated", Now)

            If DateDiff(DateInterval.Day, Now, StoredDate) > 1 Then
                Process.GetCurrentProcess.Kill()
            End If


            Application.DoEvents()

            If Instructor_ID.Trim.Length > 0 Then
                ' The ID is taken and cleared in one step, so one scan is processed only once
                ' even while InstructorDetected sleeps, and a scan written meanwhile is kept.
                Dim tmp_instructor_id As String = Interlocked.Exchange(Instructor_ID, "")
                Me.Invoke(Sub() InstructorDetected(tmp_instructor_id))
            End If

            ' Instructor_ID is checked about four times a second.
            Thread.Sleep(250)

        End While

    End Function

    'Methods
    Private Sub PopulateInstructors()
    End Sub

    ''' <summary>
    ''' The process ends only when the count equals exit_count exactly. For example, with EXIT_COUNT
    ''' 5, the fifth click within one reset interval ends it.
    ''' </summary>
    Private Sub exit_lbl_Click(sender As Object, e As EventArgs) Handles exit_lbl.Click
        _currentCount += 1
        If _currentCount = exit_count Then
            Process.GetCurrentProcess.Kill()
        End If
    End Sub

    ''' <summary>
    ''' A blank ident returns -10 before the device is queried. Otherwise it returns 0 when
    ''' connected and -99 when not. MainFrm_Load turns these codes into messages.
    ''' </summary>
    Private Function CheckIfConnected(ident As String) As Integer

        If ident.Trim.Length = 0 Then
            Return -10
        End If

        If IsMSOConnected() Then
            Return 0
        End If

        Return -99

    End Function

    ''' <summary>
    ''' The Integer id is turned back into a string key. A missing key or any exception yields
    ''' Nothing, which callers treat as "Instructor Not Found".
    ''' </summary>
    Private Function GetInstructor(id As Integer) As Instructors

        Try
            Dim ins As Instructors = Nothing
            InstructorsDict.TryGetValue(CStr(id), ins)
            Return ins
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Refresh repaints at once because the load steps block the UI thread between messages.
    ''' </summary>
    Private Sub SetUpdateLabel(textLabel As String, _enum As Enumerates.FunctionResponse)
        If _enum = Enumerates.FunctionResponse.ERROR_HAPPENED Then
            update_label.BackColor = Color.Red
        Else
            update_label.BackColor = Color.Silver
        End If
        update_label.Text = "Updating Please Wait ! " & vbCrLf & textLabel
        update_label.Refresh()
    End Sub

    ''' <summary>
    ''' Fills the form with the update panel and hides the normal controls. EndFirstUseDisplay
    ''' reverses each change.
    ''' </summary>
    Private Sub FirstUseDisplay()
        update_panel.Visible = True
        update_panel.BringToFront()
        update_panel.Dock = DockStyle.Fill
        classes_list.Visible = False
        info_lbl.Visible = False
        cancel_btn.Visible = False
        open_class_btn.Visible = False
    End Sub

    Private Sub EndFirstUseDisplay()
        update_panel.Visible = False
        classes_list.Visible = True
        info_lbl.Visible = True
        cancel_btn.Visible = True
        open_class_btn.Visible = True
    End Sub

    'On Form Load
    Private Sub MainFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The device is started and LastUpdated stored before any data is fetched.
        Start_MSO()
        SetRegistry("LastUpdated", Now)
        Dim updateRes As Object
        Dim updateError As String = ""
        Dim configuration As New Configuration
        configuration = GetConf()

        Dim firstUse As Boolean = False
        firstUse = configuration.FirstUse
        firstUse = True

        If firstUse Then
            SetUpdateLabel("Starting", Enumerates.FunctionResponse.OK)
            FirstUseDisplay()
        End If

        updateRes = GetLatestData(Enumerates.INFO_TITLE.MEMBERS, firstUse, configuration, updateError)
        ' Configuration is read again after GetLatestData, so the first-use check and the later
        ' settings use the refreshed values.
        conf = GetConf()

        'Deals with cross thread controls 
        'https://stackoverflow.com/questions/27675781/invoke-on-axmsocommnode-crashes-when-run-outside-the-debugger
        Form.CheckForIllegalCrossThreadCalls = False

        ConnectMSO()
        If conf.FirstUse Then
            SetUpdateLabel("Removing All Members From MSO", Enumerates.FunctionResponse.OK)
            ' After removal, the pause gives the device time before its user list is read back.
            RemoveAllUsers()
            Thread.Sleep(1000)
            Dim msoUsers As List(Of String) = New List(Of String)
            msoUsers = GetUsersFromMso()

            ' If the device already holds the database's maximum count, no members are added, and
            ' only a notice is shown.
            If msoUsers.Count >= GetDatabaseMaxCount() Then
                SetUpdateLabel("Setting All Members to MSO" & vbCrLf & "MAX LIMIT REACHED", Enumerates.FunctionResponse.OK)
                Thread.Sleep(1000)
            Else
                Dim addedusers As List(Of Members_Finger_Info) = New List(Of Members_Finger_Info)
                SetUpdateLabel("Setting All Members to MSO" & vbCrLf & "From database" & vbCrLf & configuration.AccessDB, Enumerates.FunctionResponse.OK)
                addedusers = GetUsersFromDatabaseAndAddToMSO()
                SetUpdateLabel("Done", Enumerates.FunctionResponse.OK)
            End If

        End If

        PopulateInstructors()

        If conf Is Nothing Then
            info_lbl.Text = "Configuration File Missing"
        Else

            info_lbl.Text = "Kindly Scan your finger...  "
            ' Sets the click target shared by exit_lbl and dt_lbl.
            exit_count = conf.EXIT_COUNT

            Dim connectStatus As Integer = 0
            connectStatus = CheckIfConnected(conf.MSO_IDENT)

            ' The connection codes come from CheckIfConnected.
            If connectStatus = -10 Then
                info_lbl.Text = "Configuration File Missing"
            ElseIf connectStatus = -99 Then
                info_lbl.Text = "Error: Kindly check connection to MSO  "
            End If

            instructor_panel.Visible = False
            resetTimer.Start()
            textMarquee.Start()
            resetTimer.Interval = conf.UPDATE_INTERVAL
            textMarquee.Interval = 1000
            ' Shared flag that marks this form as the active one. open_class_btn_Click clears it
            ' while MembersFrm is open.
            InstructorFormActivated = True
            ' A background thread, so it does not keep the process alive once this form closes.
            MainThread.IsBackground = True
            MainThread.Start()
            ' The last progress message stays up for two seconds, then the normal screen returns
            ' and first use is switched off in the configuration.
            If firstUse Then
                Threading.Thread.Sleep(2000)
                EndFirstUseDisplay()
                SetFirstUseToFalse()
            End If
            debug_btn.Visible = configuration.isDebug
        End If

    End Sub

    'Tick Functions
    Private Sub resetTimer_Tick(sender As Object, e As EventArgs) Handles resetTimer.Tick
        _currentCount = 0
    End Sub

    Private Sub textMarquee_Tick(sender As Object, e As EventArgs) Handles textMarquee.Tick
        dt_lbl.Text = Now.ToString("dd/MM/yyyy HH:mm:ss")
        ' Moves the first character to the end on each tick, so the text scrolls. For example,
        ' "abc " becomes "bc a". The trailing spaces in messages separate one pass from the next.
        info_lbl.Text = info_lbl.Text.Substring(1) + info_lbl.Text.Substring(0, 1)
        Application.DoEvents()
    End Sub

    'Other Functions
    Public Sub InstructorDetected(instrucID As String)

        If Not IsMSOConnected() Then
            If instrucID = "-1" Then
                info_lbl.Text = "Error in detecting finger"
                Return
            End If
        End If

        If instructor_panel.Visible Then
            Return
        End If

        cancel_btn.Text = "Cancel"
        Dim ins As Instructors = New Instructors
        ins = GetInstructor(instrucID)

        ' For "-1", a message is shown for a second and then the lookup result still decides what
        ' follows.
        If instrucID = "-1" Then
            info_lbl.Text = "Finger Not Detected !!! "
            info_lbl.Refresh()
            Application.DoEvents()
            Thread.Sleep(1000)
        End If

        If ins Is Nothing Then
            info_lbl.Text = "Instructor Not Found"
            info_lbl.Refresh()
            Application.DoEvents()
            Thread.Sleep(1000)
            info_lbl.Text = "Kindly Scan your finger...  "
        Else
            info_lbl.Text = "Welcome " & ins.FirstName & " " & ins.LastName & " "

            ' Only the first class with a given name is listed, even if it appears under several
            ' ClassIDs. For example, (7, Yoga), (9, Yoga) and (8, Spin) give "7: Yoga" and "8:
            ' Spin". Items use "ID: Name" so open_class_btn_Click can split off the ID.
            Dim classItems As List(Of String) = New List(Of String)
            Dim classesNames As New List(Of String)
            For Each clas In ins.ClassesList
                If classesNames.Count = 0 Then
                    classItems.Add(clas.ClassID & ": " & clas.ClassName)
                Else
                    If classesNames.IndexOf(clas.ClassName) = -1 Then
                        classItems.Add(clas.ClassID & ": " & clas.ClassName)
                    End If
                End If
                classesNames.Add(clas.ClassName)
            Next

            classes_list.DataSource = classItems
            classes_list.SelectedIndex = 0
            instructor_panel.Visible = True
        End If
    End Sub

    Private Sub test_btn_Click(sender As Object, e As EventArgs)
        GetUsersFromDatabaseAndAddToMSO()
    End Sub

    Private Sub cancel_btn_Click(sender As Object, e As EventArgs) Handles cancel_btn.Click
        info_lbl.Text = "Kindly Scan your finger...  "
        instructor_panel.Visible = False
    End Sub

    ''' <summary>
    ''' The open time is taken before the modal MembersFrm and the close time after it returns. The
    ''' activation flags are swapped around ShowDialog and then restored.
    ''' </summary>
    Private Sub open_class_btn_Click(sender As Object, e As EventArgs) Handles open_class_btn.Click

        Dim ClassOpenDate As String = ""
        Dim ClassCloseDate As String = ""

        ClassOpenDate = Now.ToString("yyyy-MM-dd HH:mm:ss")
        Dim ForceClosed As Boolean = False

        InstructorFormActivated = False
        MembersFormActivated = True

        Dim membersForm As MembersFrm = New MembersFrm
        ' The ClassID is the text before the first colon of the selected item.
        membersForm.ClassID = classes_list.Text.Split(":"c)(0)
        membersForm.ShowDialog()

        InstructorFormActivated = True
        MembersFormActivated = False

        ForceClosed = membersForm.ForceClosed
        ' Reuses the cancel handler to hide the panel and reset the prompt.
        cancel_btn.PerformClick()

        ClassCloseDate = Now.ToString("yyyy-MM-dd HH:mm:ss")
        SendCloseClassInformation(membersForm.ClassID, ClassOpenDate, ClassCloseDate)

    End Sub

    Private Sub SendCloseClassInformation(classID, ClassOpenDate, ClassCloseDate)
        EndClass(classID, ClassOpenDate, ClassCloseDate)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub MemberValidityTimer_Tick(sender As Object, e As EventArgs) Handles MemberValidityTimer.Tick

    End Sub

    Private Sub debug_btn_Click(sender As Object, e As EventArgs) Handles debug_btn.Click
        ' Simulates a scan with a fixed ID through the same path as a real scan.
        InstructorDetected("1000004")
    End Sub

    Private Sub dt_lbl_Click(sender As Object, e As EventArgs) Handles dt_lbl.Click

        _enableMSOUsersCount += 1

        If _enableMSOUsersCount = exit_count Then
            ' Sets first use back on, so the next start clears the device and reloads members,
            ' then ends the process.
            SetFirstUseToTrue()
            Process.GetCurrentProcess.Kill()
        End If

    End Sub

End Class
