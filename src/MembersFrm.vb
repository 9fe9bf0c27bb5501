' Runs attendance for one class: member IDs read from a shared field or picked by name are checked
' against the member list and a per-member class file, then shown with a colour-coded status and
' added to a list of distinct attendees. After Load finds the class, a background thread polls
' MainMDL.Member_ID and hands each ID to MembersDetected on the UI thread. Both paths go through
' MembersDetected, which logs attendance through FinishEnrollStage before DisplayMemberInfo lists
' the member. A timer set from the configured timeout force-closes the form, and an instructor
' prompt guards manual closing.
Imports System.IO
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports System.Threading

Public Class MembersFrm
    ''' <summary>
    ''' Set by the caller before the form loads; it is the key into MainMDL.ClassesDict and the
    ''' value searched for in each member's class file.
    ''' </summary>
    Public ClassID As String = ""
    ''' <summary>
    ''' True only when the timeout closed the form, so the caller can tell it apart from a close
    ''' confirmed by the instructor.
    ''' </summary>
    Public ForceClosed As Boolean = False
    Private osk As String = "C:\Windows\System32\osk.exe"
    ''' <summary>
    ''' Full names of all members, refreshed by LoadCMBX, used as the source for name filtering
    ''' while typing.
    ''' </summary>
    Private membersNameList As New List(Of String)
    Private WithEvents MSO_Manager As MSO_Manager
    Private WithEvents CloseTimer As New System.Windows.Forms.Timer()
    ''' <summary>
    ''' Created with the form but started only at the end of Load, so nothing is polled if the class
    ''' lookup fails.
    ''' </summary>
    Private MainThread As New System.Threading.Thread(AddressOf HandleEvents)

    <System.Runtime.InteropServices.DllImport("kernel32", SetLastError:=True)>
    Public Shared Function Wow64DisableWow64FsRedirection(ByRef oldvalue As Long) As Boolean
    End Function

    ''' <summary>
    ''' Polls about three times a second for an ID written by other code and passes it to
    ''' MembersDetected through Invoke, which blocks until the UI thread has handled it.
    ''' </summary>
    Private Function HandleEvents()
        Do While 1 = 1
            Application.DoEvents()
            If MainMDL.Member_ID.Trim.Length > 0 Then
                Application.DoEvents()
                ' Take the ID and clear the shared field in one step before handling it on the UI
                ' thread, so each scan is processed once and the next scan can be written meanwhile.
                Dim tmpID As String = Interlocked.Exchange(MainMDL.Member_ID, "")
                Me.Invoke(Sub() MembersDetected(tmpID, ""))
            End If
            Thread.Sleep(350)
        Loop
    End Function

    Private Sub MembersFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim _configuration As New Configuration
        _configuration = MainMDL.GetConf()
        membersDirectory = _configuration.IsMemberValidAPIResultPath

        Dim classObj As New Classes
        CloseTimer.Stop()

        classObj = Nothing
        ' An unknown ClassID leaves classObj Nothing, and the form stays open without a timer or
        ' polling thread.
        MainMDL.ClassesDict.TryGetValue(ClassID, classObj)

        If classObj Is Nothing Then
            Exit Sub
        End If
        auto_panel.Visible = True
        manual_panel.Visible = False
        ' Gives, for example, name "Yoga", from "09:00" and to "10:00": "Yoga", a line break, then
        ' " 09:00- 10:00- "; an empty time adds nothing.
        members_info_lbl.Text = classObj.ClassName + vbCrLf + " "
        members_info_lbl.Text &= IIf(classObj.ClassFromTime.Length = 0, "", classObj.ClassFromTime + "- ")
        members_info_lbl.Text &= IIf(classObj.ClassToTime.Length = 0, "", classObj.ClassToTime + "- ")

        LoadCMBX()

        ' Minutes become milliseconds, for example 45 gives 2,700,000; 0 makes Interval throw, and
        ' more than 35791 minutes overflows Int32.
        CloseTimer.Interval = (CInt(_configuration.ClassTimeoutInMinutes) * 60 * 1000)
        CloseTimer.Start()
        MainThread.Start()

    End Sub

    Private membersDirectory As String = ""

    ''' <summary>
    ''' Binds the combo to ID/full-name pairs, showing names and holding IDs; Dictionary.Add throws
    ''' if two members share a MemberID.
    ''' </summary>
    Private Sub LoadCMBX()
        members_cmbx.DataSource = Nothing

        Dim membersDict As New Dictionary(Of String, String)

        For Each member In MainMDL.MembersDict.Values
            membersDict.Add(member.MemberID, member.MemberFName + " " + member.MemberLName)
        Next

        members_cmbx.DisplayMember = "Value"
        members_cmbx.ValueMember = "Key"
        members_cmbx.DataSource = New BindingSource(membersDict, Nothing)

        membersNameList = membersDict.Values.ToList()

    End Sub

    ''' <summary>
    ''' A forced close skips the prompt; otherwise the form closes only if the instructor confirms
    ''' in the modal PromptInstructor dialog.
    ''' </summary>
    Private Sub CloseClass(ByVal forceClose As Boolean)
        If forceClose Then
            ForceClosed = True
            Me.Close()
        Else
            Dim promptFrm As New PromptInstructor
            promptFrm.ShowDialog()
            If promptFrm.CloseClass Then
                Me.Close()
            Else
                Exit Sub
            End If
        End If
    End Sub

    Private Sub close_class_Click(sender As Object, e As EventArgs) Handles close_class.Click
        CloseClass(False)
    End Sub

    ''' <summary>
    ''' Maps the issue type to a colour and message; None matches no branch and leaves the previous
    ''' status shown. The picture is replaced even when the image is Nothing.
    ''' </summary>
    Private Sub DisplayMemberInfo(ByVal memberID As String, ByVal memberFullName As String, ByVal memberIssue As Enumerates.MemberIssueType, ByVal memberImage As Drawing.Image)
        member_id.Text = memberID
        member_fullname.Text = memberFullName
        member_picture.Image = memberImage
        If memberIssue = Enumerates.MemberIssueType.OK Then
            isvalid_lbl.BackColor = Color.Green
            isvalid_lbl.Text = ""
            validity_info.Text = "Welcome!"
        ElseIf memberIssue = Enumerates.MemberIssueType.INVALID Then
            isvalid_lbl.BackColor = Color.Red
            validity_info.Text = "Member not found in system!"
        ElseIf memberIssue = Enumerates.MemberIssueType.PAYMENT_ISSUE Then
            isvalid_lbl.BackColor = Color.Orange
            validity_info.Text = "Payment Issue"
        ElseIf memberIssue = Enumerates.MemberIssueType.FINGER_NOT_DETECTED Then
            isvalid_lbl.BackColor = Color.Purple
            validity_info.Text = "Finger Not Detected !"
        ElseIf memberIssue = Enumerates.MemberIssueType.INACTIVE Then
            isvalid_lbl.BackColor = Color.Yellow
            validity_info.Text = "Member is not active"
        ElseIf memberIssue = Enumerates.MemberIssueType.ACCESS_DENIED Then
            isvalid_lbl.BackColor = Color.Blue
            validity_info.Text = "Member access denied"
        End If
        ' The short sleeps, refreshes and DoEvents make the new status paint at once, since this
        ' runs on the UI thread inside scan handling.
        Threading.Thread.Sleep(50)
        isvalid_lbl.Refresh()
        Threading.Thread.Sleep(50)
        validity_info.Refresh()
        Threading.Thread.Sleep(50)
        Application.DoEvents()
        Threading.Thread.Sleep(50)

        ' ID "0" marks an unknown member or a missed finger, so it is shown but never listed or
        ' counted.
        If memberID.Trim = "0" Then
        Else
            ' Items are "id:first last", so a member is listed once however often it is scanned.
            ' The count is therefore the number of distinct members.
            If Not members_access_lstbox.Items.Contains(memberID + ":" + memberFullName) Then
                members_access_lstbox.Items.Add(memberID + ":" + memberFullName)
            End If
        End If

        ' Selects the newest item; with an empty list this sets -1, which clears the selection.
        members_access_lstbox.SelectedIndex = members_access_lstbox.Items.Count - 1
        members_access_lstbox.Refresh()

        count_class_lbl.Text = members_access_lstbox.Items.Count
        count_class_lbl.Refresh()

    End Sub

    ''' <summary>
    ''' Must run before DisplayMemberInfo adds the member to the list: only the first scan of a
    ''' member logs attendance, and repeated scans find the list entry and log nothing.
    ''' </summary>
    Private Sub FinishEnrollStage(ByVal id As String, ByVal firstname As String, ByVal lastname As String)
        If Not members_access_lstbox.Items.Contains(id + ":" + firstname + " " + lastname) Then
            MainMDL.WriteMembersLogs(id, Now.ToString("yyyy-MM-dd HH:mm:ss"), Enumerates.LogType.ATTENDANCE)
        End If
    End Sub

    Private Function ByteImageToImage(ByVal byteImage As Byte()) As Drawing.Image
        If byteImage Is Nothing Then
            Return Nothing
        End If
        ' The MemoryStream is not disposed, because an image read from a stream needs it open for
        ' the image's lifetime.
        Return Drawing.Image.FromStream(New MemoryStream(byteImage))
    End Function

    ''' <summary>
    ''' Appends "id : first last" to Trace\tmp.txt under the startup folder; the Trace folder must
    ''' already exist or the file calls throw.
    ''' </summary>
    Private Sub WriteToTmpFile(ByVal memberID As String, ByVal memberfname As String, ByVal memberlname As String)
        Dim filePath As String = Application.StartupPath + "\Trace\tmp.txt"
        If Not File.Exists(filePath) Then
            File.Create(filePath).Dispose()
        End If
        Using sw = New StreamWriter(filePath, append:=True)
            sw.WriteLine(memberID + " : " + memberfname + " " + memberlname)
        End Using
    End Sub

    ''' <summary>
    ''' Decides the issue for one ID and shows it. "-1" means no finger was read; with the MSO
    ''' device disconnected, "-1" or an empty ID only shows an error and stops.
    ''' </summary>
    Public Sub MembersDetected(ByVal _memberID As String, Optional ByVal memberName As String = "")
        If Not MainMDL.IsMSOConnected() Then
            If _memberID = "-1" Or (_memberID.Length = 0) Then
                members_info_lbl.Text = "Error in detecting finger"
                Exit Sub
            End If
        End If

        Application.DoEvents()
        Dim issueType As Enumerates.MemberIssueType = Enumerates.MemberIssueType.None
        Dim fname As String = ""
        Dim lname As String = ""
        Dim id As String = ""
        Application.DoEvents()
        Dim memberObj As New Members
        memberObj = Nothing
        Application.DoEvents()
        Me.Refresh()
        ' A miss leaves memberObj Nothing; an empty ID from a connected device falls through to
        ' INVALID here.
        MainMDL.MembersDict.TryGetValue(_memberID, memberObj)
        If _memberID = "-1" Then
            issueType = Enumerates.MemberIssueType.FINGER_NOT_DETECTED
            id = "0"
            fname = ""
            lname = ""
        Else
            If memberObj Is Nothing Then
                id = "0"
                fname = ""
                lname = ""
                issueType = Enumerates.MemberIssueType.INVALID
            Else
                fname = memberObj.MemberFName
                lname = memberObj.MemberLName
                id = memberObj.MemberID

                ' This status-based issue stays only if no later branch sets one; the class file
                ' result replaces it.
                If memberObj.MemberStatus = Enumerates.MEMBER_STATUS.INACTIVE Then
                    issueType = Enumerates.MemberIssueType.INACTIVE
                ElseIf memberObj.MemberStatus = Enumerates.MEMBER_STATUS.ACCESS_DENIED Then
                    issueType = Enumerates.MemberIssueType.ACCESS_DENIED
                End If

                ' The file <memberID>.txt holds ';'-separated class IDs on its first line, or a
                ' single class ID.
                If File.Exists(membersDirectory + _memberID + ".txt") Then
                    Dim lines As New List(Of String)
                    lines = File.ReadAllLines((membersDirectory + _memberID + ".txt")).ToList()
                    ' An empty file or blank first line skips logging, and the status-based issue
                    ' stands, or None for an active member.
                    If lines.Count > 0 AndAlso lines.First().Trim.Length > 0 Then
                        Dim classes = lines.First().Split(";")
                        If classes.Contains(ClassID) Then
                            WriteToTmpFile(id, fname, lname)
                            issueType = Enumerates.MemberIssueType.OK
                            FinishEnrollStage(id, fname, lname)
                        Else
                            WriteToTmpFile(id, fname, lname)
                            issueType = Enumerates.MemberIssueType.PAYMENT_ISSUE
                            FinishEnrollStage(id, fname, lname)
                        End If
                    End If
                Else
                    ' With no class file, a named member is logged, but an active one is shown as
                    ' a payment issue because no paid class can be found.
                    If fname.Trim.Length > 0 Then
                        WriteToTmpFile(id, fname, lname)
                        If memberObj.MemberStatus = Enumerates.MEMBER_STATUS.ACCESS_DENIED Then
                            issueType = Enumerates.MemberIssueType.ACCESS_DENIED
                        ElseIf memberObj.MemberStatus = Enumerates.MEMBER_STATUS.INACTIVE Then
                            issueType = Enumerates.MemberIssueType.INACTIVE
                        ElseIf memberObj.MemberStatus = Enumerates.MEMBER_STATUS.ACTIVE Then
                            issueType = Enumerates.MemberIssueType.PAYMENT_ISSUE
                        End If
                        FinishEnrollStage(id, fname, lname)
                    Else
                        ' The names are blanked but id keeps the member's ID, so DisplayMemberInfo
                        ' still lists and counts the entry.
                        fname = ""
                        lname = ""
                        issueType = Enumerates.MemberIssueType.INVALID
                    End If
                End If
            End If
        End If
        Application.DoEvents()
        Threading.Thread.Sleep(250)
        Application.DoEvents()
        ' The picture is cleared for scans; the stored image is shown only when a list entry is
        ' clicked.
        DisplayMemberInfo(id, fname + " " + lname, issueType, Nothing)

    End Sub

    Private Sub name_txt_Click(sender As Object, e As EventArgs) Handles name_txt.Click

        ' Takes the last path segment up to its first dot, giving "osk" as the process name.
        Dim osktmp As String = osk.Split("\")(osk.Split("\").Count - 1).Split(".")(0)
        Dim p() As Process = Process.GetProcessesByName(osktmp)
        Dim value As Long

        ' Turns off WOW64 file-system redirection so that, from a 32-bit process, System32
        ' resolves to the native folder holding the on-screen keyboard.
        Wow64DisableWow64FsRedirection(value)
        Process.Start(osk)

    End Sub

    ''' <summary>
    ''' Case-insensitive substring filter: key "an" keeps "Anna Lee" and "Dan Ray"; an empty key
    ''' keeps every name. Any exception makes it return Nothing.
    ''' </summary>
    Private Function GetCommon(ByVal searchList As List(Of String), ByVal searchKey As String)
        Try

            Dim results = New List(Of String)
            For Each item In searchList
                If item.ToLower.Contains(searchKey.ToLower) Then
                    results.Add(item)
                End If
            Next
            Return results

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Ends every running process whose name contains "osk", closing the on-screen keyboard.
    ''' </summary>
    Private Sub KillProcess(ByVal path As String)
        For Each proc As Process In System.Diagnostics.Process.GetProcesses()
            If proc.ProcessName.Contains("osk") Then
                proc.Kill()
            End If
        Next
    End Sub

    Private Sub auto_lbl_Click(sender As Object, e As EventArgs) Handles auto_lbl.Click
        manual_panel.Visible = False
        auto_panel.Visible = True
    End Sub

    Private Sub Confirm_btn_Click(sender As Object, e As EventArgs) Handles Confirm_btn.Click
        ' The chosen name is kept before the loop, because LoadCMBX changes the combo's text.
        Dim chosenName As String = members_cmbx.Text
        ' Every member whose full name matches, ignoring case, is handled, so two members with the
        ' same name are both detected and the panel and combo reset once for each.
        For Each row In MainMDL.MembersDict.Values
            Dim fullname = row.MemberFName + " " + row.MemberLName
            If fullname.ToLower = chosenName.ToLower Then
                MembersDetected(row.MemberID, members_cmbx.Text)
                manual_panel.Visible = False
                auto_panel.Visible = True
                name_txt.Text = ""
                LoadCMBX()
                KillProcess(osk)
            End If
        Next
    End Sub

    Private Sub MembersFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Ends the polling thread so it stops calling into a closed form.
        MainThread.Abort()
    End Sub

    Private Sub members_access_lstbox_Click(sender As Object, e As EventArgs) Handles members_access_lstbox.Click
        If members_access_lstbox.Items.Count = 0 Then
            Exit Sub
        End If
        ' The ID is the text before the first ':' of the "id:first last" entry.
        Dim memberID As String = members_access_lstbox.Items(members_access_lstbox.SelectedIndex).ToString.Split(":")(0)
        Dim memberObj As Members = Nothing
        MainMDL.MembersDict.TryGetValue(memberID, memberObj)

        If Not memberObj Is Nothing Then
            ' MemberIsValid is passed straight in as the issue type, so the status shown comes
            ' from the stored member, not from the earlier scan.
            DisplayMemberInfo(memberObj.MemberID, memberObj.MemberFName + " " + memberObj.MemberLName, memberObj.MemberIsValid, ByteImageToImage(memberObj.MemberImage))
        End If


    End Sub

    Private Sub manual_lbl_Click(sender As Object, e As EventArgs) Handles manual_lbl.Click
        auto_panel.Visible = False
        manual_panel.Visible = True
    End Sub

    Private Sub name_txt_KeyUp(sender As Object, e As KeyEventArgs) Handles name_txt.KeyUp
        ' Enter closes the on-screen keyboard; the list is still filtered for this key.
        If e.KeyCode = Keys.Enter Then
            KillProcess(osk)
        End If

        ' KeyUp fires after the key is added to Text, so the filter uses the text as typed.
        Dim autoSuggestionList As List(Of String) = GetCommon(membersNameList, name_txt.Text)
        ' The filtered strings replace the ID/name binding, so the combo text is a full name,
        ' which Confirm_btn_Click matches against the members.
        members_cmbx.DataSource = autoSuggestionList
        members_cmbx.Refresh()
    End Sub

    Private Sub CloseTimer_Tick(sender As Object, e As EventArgs) Handles CloseTimer.Tick
        ' Forced close skips the instructor prompt and sets ForceClosed; the timer is stopped so
        ' it cannot tick again.
        CloseClass(True)
        CloseTimer.Stop()
    End Sub

    Private Sub MSO_Manager_UserDetected(memberID As String) Handles MSO_Manager.UserDetected
        MsgBox(memberID)
    End Sub

    Private Sub auto_panel_Paint(sender As Object, e As PaintEventArgs) Handles auto_panel.Paint

    End Sub

    Private Sub members_info_lbl_Click(sender As Object, e As EventArgs) Handles members_info_lbl.Click

    End Sub
End Class
