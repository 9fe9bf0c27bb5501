Imports Mono.Data.Sqlite

''' <summary>Reads the access database, an SQLite file through the OleDb stand-in, that each test makes.</summary>
Public Class FirstUseTests
    ''' <summary>
    ''' The file keeps an mdb name but is written as SQLite, which the OleDb classes open through
    ''' Mono.Data.Sqlite.
    ''' </summary>
    Private ReadOnly database As String = Path.Combine(Kiosk.Root, "tm.mdb")

    Public Sub New()
        Kiosk.Reset("access_database;" & database, "first_use;1")
        ' File.Delete does nothing when the file is missing, so the first test needs no check.
        File.Delete(database)
        Using db As New SqliteConnection("Data Source=" & database)
            db.Open()
            ' EmployeeDetails.emptab holds the EMPTab serial, which ties each row's templates to
            ' its employee.
            Call New SqliteCommand("CREATE TABLE EMPTab (serial INTEGER, Number TEXT, name TEXT); CREATE TABLE EmployeeDetails (emptab INTEGER, fingerpk1 BLOB, fingerpk2 BLOB)", db).ExecuteNonQuery()
            For Each row In {"1;1000004;Rana Haddad", "2;A17;Sami Nasser", "3;42;Ana Maria Lopez", "4;43;Omar"}
                Dim fields As String() = row.Split(";"c)
                Dim insert As New SqliteCommand("INSERT INTO EMPTab VALUES (@serial, @number, @name); INSERT INTO EmployeeDetails VALUES (@serial, @one, @two)", db)
                insert.Parameters.AddWithValue("@serial", fields(0))
                insert.Parameters.AddWithValue("@number", fields(1))
                insert.Parameters.AddWithValue("@name", fields(2))
                ' The templates are the ASCII text number-1 and number-2, so they can be compared
                ' as text with the files in the sensor folder.
                insert.Parameters.AddWithValue("@one", Text.Encoding.ASCII.GetBytes(fields(1) & "-1"))
                ' Omar has one template only.
                insert.Parameters.AddWithValue("@two", If(fields(1) = "43", CObj(DBNull.Value), Text.Encoding.ASCII.GetBytes(fields(1) & "-2")))
                insert.ExecuteNonQuery()
            Next
        End Using
    End Sub

    <Fact>
    Public Sub FirstUse_EmptiesTheSensorAndEnrolsTheEmployeesWithTwoTemplatesAndNumericNumbers()
        ' A user 7 enrolled beforehand shows that first use empties the sensor before it enrols
        ' anyone.
        Kiosk.Enrol("7")
        Dim frm As MainFrm = Kiosk.Start()
        Kiosk.Stop(frm)
        ' A17 is not a number and 43 lacks a second template, so only 1000004 and 42 end up
        ' enrolled.
        Assert.Equal({"1000004", "42"}, CType(MainMDL.GetUsersFromMso(), List(Of String)).OrderBy(Function(id) id))
        Assert.Equal("42-2", File.ReadAllText(Path.Combine(Kiosk.Sensor, "42.2")))
        ' The log file is named after today's date in dd_MM_yyyy form. A17 is logged as Error-99,
        ' while 43 gets no line because it is left out before enrolling.
        Assert.Equal({"OK:1000004", "Error-99:", "OK:42"}, Kiosk.Log("Log_" & Now.ToString("dd_MM_yyyy") & ".dat"))
        Assert.Contains("first_use;0", File.ReadAllLines(Path.Combine(Kiosk.Settings, "conf.txt")))
    End Sub

    <Fact>
    Public Sub GetEmployeesfromCHIP_SplitsTheNamesAndLeavesOutRowsMissingATemplate()
        Dim employees As List(Of Members_Finger_Info) = MainMDL.GetEmployeesfromCHIP()
        ' A name's first word becomes the first name and the rest the last name, so a three-word
        ' name keeps two words as its last name; 43 is absent because of its null template.
        Assert.Equal({"1000004 Rana Haddad", "A17 Sami Nasser", "42 Ana Maria Lopez"}, employees.Select(Function(e) e.MemberID & " " & e.MemberFirstName & " " & e.MemberLastName))
        Assert.Equal("A17-2", Text.Encoding.ASCII.GetString(employees(1).MemberFingerTwo))
    End Sub
End Class
