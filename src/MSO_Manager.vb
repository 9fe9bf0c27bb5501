''' <summary>
''' Drives a fingerprint device through one shared CHIPMORPHOMSO.Ident object: a background thread
''' calls Match in a loop and raises UserDetected with the matched ID or "-1". ConnectMSO connects
''' using the configured MSO_IDENT code and records the result in MSOConnected, which GetMSOUsers
''' then reads. GetAllUsersFromDatabase reads members from an Access database and enrols each one on
''' the device through SetMSOUser, checking device capacity once the list grows past 500. The
''' matching thread and the enrolment and listing calls all use the same mso object.
''' </summary>
Public Class MSO_Manager

    Private mso = New CHIPMORPHOMSO.Ident
    Private msoUser As CHIPMORPHOMSO.User
    Private msoDeviceInfo As CHIPMORPHOMSO.DeviceInfo
    ''' <summary>
    ''' Created once with the instance; a Thread can only be started once, so Start_MSO starts it
    ''' only while it is Unstarted, and later calls do nothing.
    ''' </summary>
    Public matchThread As Threading.Thread = New Threading.Thread(AddressOf Start_Match)
    Event UserDetected(ByVal memberID As String)
    Public MSOConnected As Boolean = False
    ''' <summary>
    ''' Checked before each Match call, so setting it False ends the loop only after the current
    ''' Match returns.
    ''' </summary>
    Public KeepMatching As Boolean = True

    Public Function Start_MSO() As Threading.Thread
        If matchThread.ThreadState = Threading.ThreadState.Unstarted Then
            ' A background thread, so it does not keep the process alive once the main form closes.
            matchThread.IsBackground = True
            matchThread.Start()
        End If
    End Function
    Public Sub Stop_MSO()
        ' Abort can interrupt the loop even inside mso.Match, and the aborted thread cannot be
        ' started again by Start_MSO.
        matchThread.Abort()
    End Sub
    Private Sub Start_Match()
        Dim success_Match As Integer = 0
        Dim user_match As New CHIPMORPHOMSO.User
        ' Runs until KeepMatching is False. Each pass raises UserDetected on this worker thread, so
        ' handlers that touch the UI must marshal to it.
        While KeepMatching
            ' The same User object is reused on every pass; a return of 0 means the device matched
            ' a finger and filled its ID.
            success_Match = mso.Match(user_match)
            If success_Match = 0 Then
                RaiseEvent UserDetected(user_match.ID)
            Else
                ' Every nonzero result is reported as "-1", so handlers get one event per attempt,
                ' matched or not.
                RaiseEvent UserDetected("-1")
            End If
        End While
    End Sub

    Public Function ConnectMSO() As Boolean
        Try
            Dim myConf As New Configuration
            myConf = MainMDL.GetConf()
            Dim mso_ident_code As String = myConf.MSO_IDENT.Trim()
            ' A status of 0 counts as connected, and any other code leaves MSOConnected False;
            ' exceptions are logged and also give False.
            Dim ShortError As Short = mso.Connect(mso_ident_code)
            If ShortError = 0 Then
                MSOConnected = True
            Else
                MSOConnected = False
            End If

        Catch ex As Exception
            MainMDL.WriteError(ex.ToString())
            MSOConnected = False
            Return False
        End Try
        Return MSOConnected

    End Function

    Public Function GetMSOUsers() As List(Of String)
        ' Reconnects on every call and ignores the returned value, reading MSOConnected instead.
        ConnectMSO()
        Dim myMSOUsers As New List(Of String)
        If MSOConnected Then

            Dim users() As CHIPMORPHOMSO.User
            ' The return code is not checked; only whether GetUsers left the array as Nothing.
            Dim success_GetUsers As Integer = mso.GetUsers(users)

            If users IsNot Nothing Then
                For Each user In users
                    If user IsNot Nothing Then
                        ' Device IDs can carry null characters, so "12" followed by two nulls and
                        ' a space becomes "12".
                        myMSOUsers.Add(user.ID.Replace(vbNullChar, "").Trim())
                    End If
                Next
            Else
                Return myMSOUsers
            End If
        End If

        Return myMSOUsers
    End Function
    Public Function GetMaxDatabaseSize() As Integer
        ' GetAllUsersFromDatabase can call this twice per row once its list passes 500, adding at
        ' least 200 ms per row.
        Threading.Thread.Sleep(100)
        Dim myDeviceInfo As New CHIPMORPHOMSO.DeviceInfo()
        Dim success_GetDeviceInfo As Integer = mso.GetDeviceInfo(myDeviceInfo)
        ' The status code is ignored, so this returns whatever DatabaseSize holds after the call.
        Return myDeviceInfo.DatabaseSize
    End Function
    Public Sub RemoveAllUserFromMso()
        mso.RemoveAllUsers()
    End Sub

    ''' <summary>
    ''' Enrols one member's two templates in the MSO and logs "OK:id" or the error.
    ''' </summary>
    Public Sub SetMSOUser(memberInfo As Members_Finger_Info)
        Dim results As Integer
        Dim memberID As String = memberInfo.MemberID
        Dim finger1 As Byte() = memberInfo.MemberFingerOne
        Dim finger2 As Byte() = memberInfo.MemberFingerTwo
        ' -99 marks a member not sent to the device because its ID is not numeric. It is still
        ' logged as an error, and GetAllUsersFromDatabase still adds its row to the list.
        results = -99
        ' Only a numeric ID with both templates present is sent, and the ID fills all three
        ' identity arguments.
        If IsNumeric(memberID) AndAlso (finger1 IsNot Nothing And finger2 IsNot Nothing) Then
            results = mso.adduserTemplate(memberID, memberID, memberID, finger1, finger2)
        End If

        ' Enrolment runs on the calling thread, so pending window messages are processed here
        ' between members.
        Application.DoEvents()

        If results = 0 Then
            MainMDL.WriteLogs("OK:" & memberID)


        Else
            ' A skipped member is logged as "Error-99:" followed by the device's LastError text.
            MainMDL.WriteLogs("Error" & results.ToString & ":" & mso.LastError)
        End If
    End Sub

    Public Function GetAllUsersFromDatabase() As List(Of Members_Finger_Info)

        Dim connectionString As String
        Dim usersList As New List(Of Members_Finger_Info)
        connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & MainMDL.GetConf().AccessDB
        Dim Conn As New Data.OleDb.OleDbConnection(connectionString)
        Conn.Open()

        Dim strSQL As String
        ' The inner join keeps only employees that have an EmployeeDetails row.
        strSQL = "SELECT Emptab.Number, Emptab.name, employeedetails.fingerpk1, employeedetails.fingerpk2"
        strSQL &= " FROM EMPTab"
        strSQL &= " INNER JOIN EmployeeDetails"
        strSQL &= " ON EMPTab.serial = employeedetails.emptab;"

        ' Create the Command object.
        Dim Command As New Data.OleDb.OleDbCommand(strSQL, Conn)

        ' Create the DataReader object and read the results.
        Dim DR As Data.OleDb.OleDbDataReader = Command.ExecuteReader

        While (DR.Read())
            Dim memberInfo As New Members_Finger_Info
            ' Each row waits 100 ms, so 1,000 rows take at least 100 seconds.
            Threading.Thread.Sleep(100)
            Application.DoEvents()

            Dim memberID = DR("Number").ToString
            ' Split with no arguments breaks on whitespace: "Ann Marie Lee" gives first name "Ann"
            ' and last name "Marie Lee", and an empty name gives two empty strings.
            Dim memName As List(Of String) = DR("name").ToString.Split().ToList
            Dim first_name = memName(0)
            memName.RemoveAt(0)
            Dim last_name = String.Join(" ", memName)
            ' A row missing either template is neither enrolled nor added to the list.
            If Not IsDBNull(DR("fingerpk1")) And Not IsDBNull(DR("fingerpk2")) Then
                Dim finger1 As Byte() = Nothing
                Dim finger2 As Byte() = Nothing
                finger1 = DR("fingerpk1")
                finger2 = DR("fingerpk2")
                memberInfo.MemberFingerOne = finger1
                memberInfo.MemberFingerTwo = finger2
                memberInfo.MemberID = memberID
                memberInfo.MemberFirstName = first_name
                memberInfo.MemberLastName = last_name
                SetMSOUser(memberInfo)

                ' Added whether or not enrolment succeeded.
                usersList.Add(memberInfo)
                If usersList.Count > 500 Then
                    ' With a device size of 1,000, this stops after the 1,000th listed row; Exit
                    ' Function then returns Nothing, not the rows read so far.
                    If usersList.Count >= GetMaxDatabaseSize() Then
                        MainMDL.WriteLogs("ErrorMAX reached= " & GetMaxDatabaseSize())
                        DR.Close()
                        Conn.Close()
                        Exit Function
                    End If

                End If

            End If
        End While
        ' Close the connection.
        DR.Close()
        Conn.Close()

        Return usersList
    End Function

End Class
