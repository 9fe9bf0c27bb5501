' Loads instructors, classes and members from cached API result files into three shared
' dictionaries, and refreshes those files from the web service when a connection check passes on
' first use. Settings come from the semicolon-separated AppSettings\conf.txt through GetConf,
' which nearly every routine calls, so that file must exist first. Attendance lines appended by
' WriteMembersLogs are later posted as JSON by EndClass and deleted only on a "1" reply.
' Fingerprint device work is delegated to the private mso_manager, whose detection event copies
' the cleaned ID into Instructor_ID or Member_ID depending on InstructorFormActivated.
Imports System.IO
Imports System.IO.Ports
Imports System.Data.OleDb
Imports CHIPMORPHOMSO
Module MainMDL
    ''' <summary>
    ''' Keyed by the instructor_id text from the class definitions; GetLatestData only adds to it,
    ''' so entries from earlier loads stay and later loads only append classes to them.
    ''' </summary>
    Public InstructorsDict As New Dictionary(Of String, Instructors)
    ''' <summary>
    ''' Keyed by the member_id text; a member already present keeps the values from the load that
    ''' first added it.
    ''' </summary>
    Public MembersDict As New Dictionary(Of String, Members)
    ''' <summary>
    ''' Keyed by class_def_id; the first definition seen for an id is the one kept.
    ''' </summary>
    Public ClassesDict As New Dictionary(Of String, Classes)

    Private Event UserDetected(memberID As String)

    Public MembersFormActivated As Boolean = False
    ''' <summary>
    ''' WithEvents is what binds mso_manager_UserDetected at the end of the module to this instance
    ''' through its Handles clause.
    ''' </summary>
    Private WithEvents mso_manager As New MSO_Manager


    ''' <summary>
    ''' Read by the detection handler to decide whether a scanned ID is stored as Instructor_ID or
    ''' as Member_ID.
    ''' </summary>
    Public InstructorFormActivated As Boolean = False

    Public Event InstructedDetect(instructorID As Object)
    Public Event memberDetected(memberID As Object)

    ''' <summary>
    ''' Empty until the first detection; each detection overwrites one of these two fields, so a
    ''' reader sees only the latest ID.
    ''' </summary>
    Public Instructor_ID As String = ""
    Public Member_ID As String = ""


    ''' <summary>
    ''' No return type is declared, so callers receive an Object holding whatever MSOConnected
    ''' returns.
    ''' </summary>
    Public Function IsMSOConnected()
        Return mso_manager.MSOConnected
    End Function

    Public Sub RemoveAllUsers()
        mso_manager.RemoveAllUserFromMso()
    End Sub
    ''' <summary>
    ''' Sends the byte body with the given verb and content type, then reads the whole response body
    ''' as text; network and HTTP errors are not caught here and reach the caller.
    ''' </summary>
    Public Function SendRequest(uri As Uri, jsonDataBytes As Byte(), contentType As String, method As String) As String


        ' Initialize a WebRequest for the current URL.
        Dim webReq As Net.WebRequest = Net.WebRequest.Create(uri)

        'Populate the Request propreties
        webReq.ContentLength = jsonDataBytes.Length
        webReq.ContentType = contentType
        webReq.Method = method

        ' Send the data.
        Using requestStream As IO.Stream = webReq.GetRequestStream
            ' ContentLength was already set to the full array length, so the entire array is
            ' written before the request stream is closed.
            requestStream.Write(jsonDataBytes, 0, jsonDataBytes.Length)
            requestStream.Close()

            ' Get the response.
            Using responseStream As IO.Stream = webReq.GetResponse().GetResponseStream()
                ' Get the response stream.
                Using reader As New IO.StreamReader(responseStream)
                    ' The Return value is computed before the enclosing Using blocks dispose the
                    ' reader and streams.
                    Return reader.ReadToEnd()
                End Using
            End Using
        End Using

    End Function


    ''' <summary>
    ''' Reads a value under the "LanraZo"/"Configurations" section with GetSetting. When the stored
    ''' value is missing or empty, ValIfEmpty is saved first and then read back, so the first
    ''' GetRegistry("x", "A") stores and returns "A", while a later GetRegistry("x", "B") still
    ''' returns "A".
    ''' </summary>
    Public Function GetRegistry(Key As String, Optional ValIfEmpty As String = "") As String

        Dim AppName As String = "LanraZo"
        Dim SubKey As String = "Configurations"
        Dim Tempstr As String

        ' grab the value from the registry or or set it
        ' to the default value if it's null
        If GetSetting(AppName, SubKey, Key, "") = "" Then
            SaveSetting(AppName, SubKey, Key, ValIfEmpty)
        End If
        Tempstr = GetSetting(AppName, SubKey, Key)

        ' return the value to the caller
        Return Tempstr
    End Function

    ''' <summary>
    ''' Saves the value and returns what GetSetting reads back, which is the stored text.
    ''' </summary>
    Public Function SetRegistry(Key As String, Optional Value As String = "") As String

        Dim AppName As String = "LanraZo"
        Dim SubKey As String = "Configurations"
        Dim Tempstr As String

        ' save the value in the registry
        SaveSetting(AppName, SubKey, Key, Value)
        Tempstr = GetSetting(AppName, SubKey, Key)

        ' return the value to the caller
        Return Tempstr
    End Function

    ''' <summary>
    ''' Appends "memberId;dateAttended;attendanceType;" to Trace\Class_Logs.txt, the file EndClass
    ''' reads. Every exception is swallowed, so if the Trace folder is missing the line is lost
    ''' without notice. A value that itself contains a semicolon shifts the fields EndClass reads.
    ''' </summary>
    Public Sub WriteMembersLogs(memberId As String, dateAttended As String, attendanceType As String)
        Try

            If Not File.Exists(Application.StartupPath + "\Trace\Class_Logs.txt") Then
                File.Create(Application.StartupPath + "\Trace\Class_Logs.txt").Dispose()
            End If
            Dim filepath As String = Application.StartupPath + "\Trace\Class_Logs.txt"

            Using writer As New System.IO.StreamWriter(filepath, True)

                ' For "15", "D", "T" this writes "15;D;T;", which splits into "15", "D", "T" and a
                ' trailing empty field that EndClass ignores.
                writer.WriteLine(memberId + ";" + dateAttended + ";" + attendanceType + ";")

            End Using

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Posts one finished class to InsertActivitiesAPI as a form with the token, class id, open and
    ''' close times, empty notes and a JSON "members" array built from Class_Logs.txt. The classID
    ''' integer is converted to text when added to the collection.
    ''' </summary>
    Public Sub EndClass(classID As Integer, openDate As String, closeDate As String)

        ' Deleting a missing tmp.txt raises nothing, but a missing Trace folder throws here,
        ' outside any Try, so the exception reaches the caller.
        File.Delete(Application.StartupPath + "\Trace\tmp.txt")
        Dim _config As New Configuration
        ' GetConf reads conf.txt and throws if it is absent; this is also outside the Try.
        _config = GetConf()


        Dim _server As String = ""
        Dim Client As New System.Net.WebClient()
        Dim method As String = "POST"
        Dim PostData As New System.Collections.Specialized.NameValueCollection
        PostData.Add("token", "YOUR_API_TOKEN")
        PostData.Add("class_def_id", classID)
        PostData.Add("class_open", openDate)
        PostData.Add("class_close", closeDate)
        PostData.Add("class_notes", "")

        Dim memberLogs As New List(Of String)
        Dim file_path As String = Application.StartupPath + "\Trace\Class_Logs.txt"
        ' With no attendance log the routine returns before any request, so nothing about the
        ' class is sent.
        If Not File.Exists(file_path) Then
            Exit Sub
        Else
            memberLogs = File.ReadAllLines(file_path).ToList
        End If
        Dim jMember As String
        Dim outputResult As Dictionary(Of String, String)
        Dim membersList As New List(Of Dictionary(Of String, String))
        ' Each line needs at least three semicolon-separated fields; a blank or shorter line
        ' throws IndexOutOfRangeException outside the Try and stops the post.
        For Each line As String In memberLogs
            outputResult = New Dictionary(Of String, String)

            outputResult.Add("member_id", line.Split(";")(0))
            outputResult.Add("attended", line.Split(";")(1))
            outputResult.Add("attendance_type", line.Split(";")(2))
            membersList.Add(outputResult)

        Next
        ' A list of dictionaries serializes as an array of objects, so the line "15;D;T;" becomes
        ' [{"member_id":"15","attended":"D","attendance_type":"T"}].
        jMember = Newtonsoft.Json.JsonConvert.SerializeObject(membersList)

        PostData.Add("members", jMember)

        _server = _config.InsertActivitiesAPI

        Try

            Dim strReturnString As String = ""
            ' Any exception from the upload, such as a network failure or an HTTP error status, is
            ' caught silently and leaves the log in place, the same as a reply other than "1".
            Dim result = Client.UploadValues(_server, method, PostData)
            strReturnString = System.Text.Encoding.UTF8.GetString(result)
            ' The log is deleted only when the reply is "1". Otherwise it is kept, so those lines
            ' are sent again with the next class.
            If strReturnString.Trim() = "1" Then
                File.Delete(file_path)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Gets the member-to-class validity text from IsMemberValidAPI when connected, otherwise from
    ''' the cache file, and then rebuilds AppSettings\members so that each member has one file
    ''' listing its class_def_id values joined by ";". The passed client is disposed after its
    ''' single upload.
    ''' </summary>
    Public Sub GetMemberValidity(_isconnected As Boolean, client As Net.WebClient, method As String, parameters As Specialized.NameValueCollection)
        Dim _cachefile_path As String = Application.StartupPath + "\AppSettings\api_members_validity.txt"
        Dim _conf As New Configuration
        Dim _api_link As String = ""
        _conf = GetConf()

        Dim resultString As String = ""
        Dim result As Byte()
        Dim strReturnString As String = ""
        ' When offline, the empty string set here makes the comparison below fall back to the
        ' cached text.
        If _isconnected Then
            _api_link = _conf.IsMemberValidAPI

            result = client.UploadValues(_api_link, method, parameters)
            client.Dispose()
            strReturnString = System.Text.Encoding.UTF8.GetString(result)
        Else
            'Continue from last retrieved
            strReturnString = ""
        End If

        ' The cache file must already exist; ReadAllText throws otherwise, and nothing in this
        ' routine catches it.
        Dim CacheFileString As String = File.ReadAllText(_cachefile_path)


        ' A reply that differs from the cache and is longer than 10 characters after trimming
        ' replaces the cache. A differing shorter reply, including the offline empty string, uses
        ' the cache instead. An identical reply is used as it is.
        If CacheFileString <> strReturnString Then
            If strReturnString.Trim.Length > 10 Then

                resultString = strReturnString
                File.Delete(_cachefile_path)
                File.Create(_cachefile_path).Dispose()

                ' WriteLine adds a line break, so the cache text ends with CRLF; a later identical
                ' reply without it compares unequal and takes the rewrite path again.
                Using writer As New System.IO.StreamWriter(_cachefile_path, True)
                    writer.WriteLine(resultString)
                End Using
            Else
                resultString = CacheFileString
            End If

        Else
            resultString = strReturnString
        End If


        Dim membersList As New List(Of String)
        Dim membersValidList As New List(Of String)
        ' This is a plain comma split, not a JSON parse. An item containing "member_id" sets the
        ' current member, and each later item containing "class_def_id" pairs with it, so a
        ' member_id must come before its class ids in the text. A value containing a comma or
        ' colon is cut at that character.
        membersList = resultString.Split(",").ToList
        Dim member_id As String = ""
        Dim class_def_id As String = ""

        For Each item As String In membersList
            If item.Contains("member_id") Then
                Dim index As Integer = item.IndexOf("member_id")
                Dim vMember_ID As String

                ' IndexOf is zero-based and Mid is one-based, so the slice starts one character
                ' before the key. For {"member_id":"7" the index is 2, the slice starts at the
                ' quote, the removals leave member_id:7, and the field after ":" is "7".
                vMember_ID = Mid(item, index, item.Length)
                vMember_ID = vMember_ID.Replace("""", "")
                vMember_ID = vMember_ID.Replace(vbCrLf, "")
                vMember_ID = vMember_ID.Replace("}", "")
                vMember_ID = vMember_ID.Replace("]", "")
                vMember_ID = vMember_ID.Replace("[", "")
                member_id = vMember_ID.Split(":")(1).Trim
            ElseIf item.Contains("class_def_id") Then
                Dim index As Integer = item.IndexOf("class_def_id")
                Dim class_def As String

                class_def = Mid(item, index, item.Length)
                class_def = class_def.Replace("""", "")
                class_def = class_def.Replace(vbCrLf, "")
                class_def = class_def.Replace("}", "")
                class_def = class_def.Replace("]", "")
                class_def = class_def.Replace("[", "")
                class_def_id = class_def.Split(":")(1).Trim

                membersValidList.Add(member_id + "," + class_def_id)
            End If
        Next

        ' Every existing member file is deleted first, so a member absent from this result ends up
        ' with no file. The folder must exist, or GetFiles throws.
        Dim allFiles() As String = Directory.GetFiles(Application.StartupPath + "\AppSettings\members")
        For Each _file As String In allFiles

            File.Delete(_file)

        Next
        ' The sentinel pair forces the last real member's group to be written. Pairs (7,A) (7,B)
        ' (9,C) write 7.txt as "A;B" when 9 arrives and 9.txt as "C" when "last" arrives.
        membersValidList.Add("last,last")

        Dim previousMemberId As String = ""
        Dim scheduleList As New List(Of String)
        For Each _item As String In membersValidList
            Dim memberId As String = _item.Split(",")(0)
            Dim classdef As String = _item.Split(",")(1)

            ' A file is written only when the member id changes from a non-empty previous id. If
            ' the same member appears again after another member, the existing file is deleted and
            ' holds only the later run.
            If previousMemberId.Trim.Length > 0 Then
                If previousMemberId <> memberId Or memberId = "last" Then
                    Dim _filePath As String = ""
                    _filePath = Application.StartupPath + "\AppSettings\members\" + previousMemberId + ".txt"

                    ' An id that resolves outside the members folder, such as one containing
                    ' "..\", gets no file, but its schedule list is still reset below.
                    If IsPathInFolder(_filePath, Application.StartupPath + "\AppSettings\members\") Then

                        If File.Exists(_filePath) Then
                            File.Delete(_filePath)
                        End If
                        File.Create(_filePath).Dispose()


                        Threading.Thread.Sleep(50)

                        Dim line As String = String.Join(";", scheduleList)
                        Using writer As New System.IO.StreamWriter(_filePath, True)
                            writer.WriteLine(line)
                        End Using
                    End If

                    scheduleList = New List(Of String)

                End If
            End If
            scheduleList.Add(classdef)

            previousMemberId = memberId

        Next

    End Sub

    ''' <summary>
    ''' Both paths are made absolute before comparing. The appended separator keeps a sibling such
    ''' as "members2" from matching the prefix "members", and the comparison ignores case.
    ''' </summary>
    Private Function IsPathInFolder(filePath As String, folderPath As String) As Boolean
        Dim fullFolder As String = Path.GetFullPath(folderPath)
        If Not fullFolder.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            fullFolder += Path.DirectorySeparatorChar
        End If
        Return Path.GetFullPath(filePath).StartsWith(fullFolder, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Sets the first_use line in conf.txt to "first_use;0". The key match ignores case and the
    ''' last matching line wins, but IndexOf returns the first line with identical text. The key is
    ''' rewritten in lowercase, which is the form GetConf matches. With no first_use line the file
    ''' is left unchanged and no line is added.
    ''' </summary>
    Public Sub SetFirstUseToFalse()
        Dim _conf As New Configuration
        _conf = GetConf()

        Dim _confFileContent As New List(Of String)
        Dim _confPath As String = String.Empty
        _confPath = _conf.ConfigurationPath
        _confFileContent = _conf.ConfigurationFileContent

        Dim startupPosition As Integer = -1
        For Each _confLine As String In _confFileContent
            If _confLine.Split(";")(0).ToLower = "first_use" Then
                startupPosition = _confFileContent.IndexOf(_confLine)
            End If
        Next

        If startupPosition > -1 Then
            _confFileContent(startupPosition) = "first_use;0"

            File.Delete(_confPath)
            Threading.Thread.Sleep(500)
            File.Create(_confPath).Dispose()

            'Write All config content in the config app file
            File.WriteAllLines(_confPath, _confFileContent.ToArray)
        End If
    End Sub

    ''' <summary>
    ''' Same steps as SetFirstUseToFalse, writing "first_use;1" instead.
    ''' </summary>
    Public Sub SetFirstUseToTrue()
        Dim _conf As New Configuration
        _conf = GetConf()

        Dim _confFileContent As New List(Of String)
        Dim _confPath As String = String.Empty
        _confPath = _conf.ConfigurationPath
        _confFileContent = _conf.ConfigurationFileContent

        Dim startupPosition As Integer = -1
        For Each _confLine As String In _confFileContent
            If _confLine.Split(";")(0).ToLower = "first_use" Then
                startupPosition = _confFileContent.IndexOf(_confLine)
            End If
        Next

        If startupPosition > -1 Then
            _confFileContent(startupPosition) = "first_use;1"

            File.Delete(_confPath)
            Threading.Thread.Sleep(500)
            File.Create(_confPath).Dispose()

            'Write All config content in the config app file
            File.WriteAllLines(_confPath, _confFileContent.ToArray)
        End If
    End Sub

    ''' <summary>
    ''' Sends a HEAD request with a 500 ms timeout and returns True only for status 200. Error
    ''' statuses throw a WebException inside the Try and give False. Create and the cast to
    ''' HttpWebRequest run before the Try, so a malformed or non-HTTP URL throws to the caller.
    ''' </summary>
    Public Function CheckConnection(_url As String)

        Dim WebRequest As Net.HttpWebRequest = Net.WebRequest.Create(_url)
        WebRequest.Timeout = 500
        WebRequest.Method = "HEAD"

        Try
            Using WebResponse As Net.HttpWebResponse = WebRequest.GetResponse()
                If (WebResponse.StatusCode = Net.HttpStatusCode.OK) Then
                    Return (True)
                Else
                    Return (False)
                End If
            End Using

        Catch ex As Exception
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' Downloads classes, members and member validity only when the server answers and firstUse is
    ''' True; in every case it then parses the cached class and member files into the shared
    ''' dictionaries. It returns True, boxed as Object, unless any step failed, in which case
    ''' errorMessage holds the exception text.
    ''' </summary>
    Public Function GetLatestData(info_Type As Enumerates.INFO_TITLE, firstUse As Boolean, _conf As Configuration, ByRef errorMessage As String)
        Dim apiResult As Object
        Dim isSuccess As Boolean = True
        Try
            Dim classesResult As String = String.Empty
            Dim membersResult As String = String.Empty
            Dim _isconnected As Boolean = False
            ' Reachability is tested against ApiServer, not against the class or member API URLs.
            _isconnected = CheckConnection(_conf.ApiServer)

            Dim infoTypes As New List(Of Enumerates.INFO_TITLE)
            infoTypes.Add(Enumerates.INFO_TITLE.CLASSES)
            infoTypes.Add(Enumerates.INFO_TITLE.MEMBERS)

            If _isconnected And firstUse Then
                Dim client As New System.Net.WebClient()
                Dim method As String = "POST"
                Dim parameters As New System.Collections.Specialized.NameValueCollection
                ' The same token and date parameters go to all three endpoints, including the
                ' member validity call.
                parameters.Add("token", "YOUR_API_TOKEN")
                parameters.Add("p_date", Now.ToString("yyyy-MM-dd"))

                Dim resultsDict As New Dictionary(Of Enumerates.INFO_TITLE, String)

                Try
                    Dim classesBytes As Byte() = client.UploadValues(_conf.ClassesAPI.Trim, method, parameters)
                    Dim membersBytes As Byte() = client.UploadValues(_conf.MembersAPI.Trim, method, parameters)
                    ' Because this call sits in the same Try as the two downloads, a failure here
                    ' skips saving the classes and members results that were already downloaded.
                    GetMemberValidity(_isconnected, client, method, parameters)
                    client.Dispose()
                    classesResult = System.Text.Encoding.UTF8.GetString(classesBytes)
                    membersResult = System.Text.Encoding.UTF8.GetString(membersBytes)
                    resultsDict.Add(Enumerates.INFO_TITLE.CLASSES, classesResult)
                    resultsDict.Add(Enumerates.INFO_TITLE.MEMBERS, membersResult)
                Catch ex As Exception
                    errorMessage = ex.ToString
                    isSuccess = False
                    ' On failure the routine still loads the previously saved files, so the
                    ' dictionaries fill from old data while the function returns False.
                    GoTo ReadResults
                End Try

                'Save the retrieved results in their files
                For Each info_Type In resultsDict.Keys
                    Dim result As String = ""
                    resultsDict.TryGetValue(info_Type, result)

                    If info_Type <> Enumerates.INFO_TITLE.MEMBERS Then
                        If File.Exists(_conf.ClassesAPIResultPath) Then
                            File.Delete(_conf.ClassesAPIResultPath)
                        End If
                        File.Create(_conf.ClassesAPIResultPath).Dispose()
                        Threading.Thread.Sleep(100)
                        Using writer As New System.IO.StreamWriter(_conf.ClassesAPIResultPath, True)
                            writer.WriteLine(result)
                        End Using
                    Else
                        If File.Exists(_conf.MembersAPIResultPath) Then
                            File.Delete(_conf.MembersAPIResultPath)
                        End If
                        File.Create(_conf.MembersAPIResultPath).Dispose()
                        Using writer As New System.IO.StreamWriter(_conf.MembersAPIResultPath, True)
                            writer.WriteLine(result)
                        End Using
                    End If
                Next
            End If

ReadResults:
            ' The list holds only CLASSES and then MEMBERS, so the INSTRUCTORS branches are not
            ' reached through it; instructors are built from the class definitions instead.
            For Each info_Type In infoTypes
                If info_Type = Enumerates.INFO_TITLE.CLASSES Or info_Type = Enumerates.INFO_TITLE.INSTRUCTORS Then
                    apiResult = File.ReadAllText(_conf.ClassesAPIResultPath)
                ElseIf info_Type = Enumerates.INFO_TITLE.MEMBERS Then
                    apiResult = File.ReadAllText(_conf.MembersAPIResultPath)
                End If

                If info_Type = Enumerates.INFO_TITLE.INSTRUCTORS Or info_Type = Enumerates.INFO_TITLE.CLASSES Then
                    ' The JSON must be an object with a class_definition array; a missing array
                    ' makes the For Each throw, and the outer Catch logs the exception through
                    ' WriteError.
                    Dim classesList As ClassDefinitionList = Newtonsoft.Json.JsonConvert.DeserializeObject(Of ClassDefinitionList)(apiResult)

                    For Each classDef As ClassDefinition In classesList.class_definition
                        Dim _class As New Classes
                        Dim instructorId As String = classDef.instructor_id
                        Dim _instructor As New Instructors
                        ' TryGetValue sets _instructor to Nothing when the key is absent, and the
                        ' Is Nothing test below relies on that.
                        InstructorsDict.TryGetValue(instructorId, _instructor)
                        Dim classList As New List(Of Classes)

                        If _instructor Is Nothing Then
                            Dim newInstructor As New Instructors
                            ' The first word is the first name and the second the last name. A
                            ' single word leaves no last name; words after the second are dropped.
                            newInstructor.FirstName = classDef.instructor_name.Split()(0)
                            newInstructor.LastName = classDef.instructor_name.Split().ElementAtOrDefault(1)
                            newInstructor.InstructID = instructorId
                            _class.ClassID = classDef.class_def_id
                            _class.ClassName = classDef.class_def_name
                            _class.ClassActivityName = classDef.activity_name
                            classList.Add(_class)
                            ' The new instructor's list and ClassesDict can hold the same Classes
                            ' object, so changing one changes what the other shows.
                            newInstructor.ClassesList = classList
                            InstructorsDict.Add(instructorId, newInstructor)
                        Else
                            Dim instructorClasses As New List(Of Classes)
                            instructorClasses = _instructor.ClassesList
                            _class.ClassID = classDef.class_def_id
                            _class.ClassName = classDef.class_def_name
                            _class.ClassActivityName = classDef.activity_name
                            ' A class already listed by an earlier load is not added again.
                            If Not instructorClasses.Exists(Function(c) c.ClassID = _class.ClassID) Then
                                instructorClasses.Add(_class)
                            End If
                            _instructor.ClassesList = instructorClasses
                        End If

                        Dim existingClass As New Classes
                        ' Only an absent id is added, so a later definition with the same id but
                        ' different names does not replace the stored one.
                        ClassesDict.TryGetValue(classDef.class_def_id, existingClass)
                        If existingClass Is Nothing Then
                            ClassesDict.Add(classDef.class_def_id, _class)
                        End If
                    Next
                ElseIf info_Type = Enumerates.INFO_TITLE.MEMBERS Then
                    Dim membersList As New MemberDefinitionList
                    membersList = Newtonsoft.Json.JsonConvert.DeserializeObject(Of MemberDefinitionList)(apiResult)

                    ' CInt below throws on a non-numeric member_id, which ends the rest of the
                    ' load through the outer Catch.
                    For Each memberDef As MemberDefinition In membersList.Members
                        Dim _member As New Members
                        MembersDict.TryGetValue(memberDef.member_id, _member)
                        If _member Is Nothing Then
                            Dim newMember As New Members
                            With memberDef
                                newMember.MemberID = CInt(.member_id)
                                newMember.MemberFName = .first_name
                                newMember.MemberLName = .family_name
                                ' Every member starts as not valid; nothing in this routine sets
                                ' the flag to True.
                                newMember.MemberIsValid = False
                                ' Only "active", "access denied" and "stopped" are mapped,
                                ' compared after trimming and lowercasing; any other status leaves
                                ' MemberStatus at its default, and a missing status throws.
                                If .member_status.Trim.ToLower = "active" Then
                                    newMember.MemberStatus = Enumerates.MEMBER_STATUS.ACTIVE
                                ElseIf .member_status.Trim.ToLower = "access denied" Then
                                    newMember.MemberStatus = Enumerates.MEMBER_STATUS.ACCESS_DENIED
                                ElseIf .member_status.Trim.ToLower = "stopped" Then
                                    newMember.MemberStatus = Enumerates.MEMBER_STATUS.INACTIVE
                                End If
                                MembersDict.Add(.member_id, newMember)
                            End With
                        End If
                    Next
                End If
            Next

        Catch ex As Exception
            errorMessage = ex.ToString
            WriteError(ex.ToString)
            isSuccess = False
        End Try

        Return isSuccess
    End Function

    ''' <summary>
    ''' The property names match lowercase JSON keys so that Newtonsoft binds them by name.
    ''' </summary>
    Public Class Instructor
        Public Property ya_instructor As String
        Public Property name As String
        Public Property address As String
        Public Property mobile As String
        Public Property description As String
        Public Property is_active As String

    End Class
    ''' <summary>
    ''' Matches a top-level JSON object of the form {"class_definition":[...]}.
    ''' </summary>
    Private Class ClassDefinitionList
        Public Property class_definition As List(Of ClassDefinition)

    End Class
    ''' <summary>
    ''' Of these properties, GetLatestData reads only member_id, first_name, family_name and
    ''' member_status.
    ''' </summary>
    Public Class MemberDefinition
        Public Property member_id As String
        Public Property family_no As String
        Public Property share_id As String
        Public Property guest_id As String
        Public Property card_id As String
        Public Property card_barcode As String
        Public Property card_no As String
        Public Property name_on_card As String
        Public Property profile_pic As String
        Public Property picture_date As String
        Public Property cat_name As String
        Public Property title_name As String
        Public Property card_name As String
        Public Property first_name As String
        Public Property family_name As String
        Public Property middle_name As String
        Public Property mother_name As String
        Public Property maiden_name As String
        Public Property official_name As String
        Public Property the_gender As String
        Public Property dob As String
        Public Property nationality As String
        Public Property marital_status As String
        Public Property religion As String
        Public Property profession As String
        Public Property position_name As String
        Public Property business_name As String
        Public Property business_type As String
        Public Property bus_address As String
        Public Property bus_phone As String
        Public Property home_address As String
        Public Property mobile As String
        Public Property sms As String
        Public Property sms_company As String
        Public Property email As String
        Public Property validity_date As String
        Public Property card_year As String
        Public Property member_status As String
        Public Property relation_owner As String
        Public Property owner_id As String
        Public Property ownership_date As String

    End Class
    ''' <summary>
    ''' Everything except class_description is copied into Classes and Instructors by GetLatestData.
    ''' </summary>
    Private Class ClassDefinition
        Public Property class_def_id As String
        Public Property class_def_name As String
        Public Property instructor_id As String
        Public Property instructor_name As String
        Public Property activity_name As String
        Public Property class_description As String


    End Class

    ''' <summary>
    ''' Newtonsoft matches property names case-insensitively by default, so both "Members" and
    ''' "members" bind to this list.
    ''' </summary>
    Private Class MemberDefinitionList
        Public Property Members As List(Of MemberDefinition)

    End Class
    ''' <summary>
    ''' Appends to Trace\Error_ plus the date as dd_MM_yyyy, giving one file per calendar day. A
    ''' write failure shows a message box instead of being swallowed.
    ''' </summary>
    Public Sub WriteError(message As String)
        Try


            Dim filepath As String = Application.StartupPath + "\Trace\Error_" + Now.ToString("dd_MM_yyyy") + ".dat"
            Using writer As New System.IO.StreamWriter(filepath, True)


                writer.WriteLine(message)
            End Using
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same daily-file scheme as WriteError, under the Log_ prefix.
    ''' </summary>
    Public Sub WriteLogs(message As String)
        Try


            Dim filepath As String = Application.StartupPath + "\Trace\Log_" + Now.ToString("dd_MM_yyyy") + ".dat"
            Using writer As New System.IO.StreamWriter(filepath, True)

                writer.WriteLine(message)

            End Using
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads conf.txt on every call and returns a new Configuration with fixed cache paths plus
    ''' values from "key;value" lines. Keys match exactly and case-sensitively, unknown keys are
    ''' ignored, and a repeated key keeps its last value. A recognized key with no ";" throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function GetConf() As Configuration
        Dim config As New Configuration

        Dim confPath As String = Application.StartupPath + "\AppSettings\conf.txt"
        Dim apiClass As String = Application.StartupPath + "\AppSettings\api_class.txt"
        Dim apiMember As String = Application.StartupPath + "\AppSettings\api_members.txt"
        Dim membersValidity As String = Application.StartupPath + "\AppSettings\members\"


        Dim confFileContent As New List(Of String)
        confFileContent = File.ReadAllLines(confPath).ToList


        config.ConfigurationPath = confPath
        config.ConfigurationFileContent = confFileContent
        config.ClassesAPIResultPath = apiClass
        config.MembersAPIResultPath = apiMember
        config.IsMemberValidAPIResultPath = membersValidity

        For Each conf As String In confFileContent
            If conf.Split(";")(0) = "mso_ident" Then
                config.MSO_IDENT = conf.Split(";")(1).Trim
            ElseIf conf.Split(";")(0) = "exit_count" Then
                config.EXIT_COUNT = conf.Split(";")(1).Trim
            ElseIf conf.Split(";")(0) = "update_interval" Then
                config.UPDATE_INTERVAL = conf.Split(";")(1).Trim
            ElseIf conf.Split(";")(0) = "is_debug" Then
                ' The text is compared to the number 0, so "0" gives False, any other number gives
                ' True, and non-numeric text throws InvalidCastException.
                If conf.Split(";")(1).Trim() = 0 Then
                    config.isDebug = False
                Else
                    config.isDebug = True
                End If
            ElseIf conf.Split(";")(0) = "access_server" Then
                config.AccessServer = conf.Split(";")(1).Trim
            ElseIf conf.Split(";")(0) = "access_username" Then
                config.AccessLogin = conf.Split(";")(1).Trim
            ElseIf conf.Split(";")(0) = "access_password" Then
                config.AccessPassword = conf.Split(";")(1).Trim
            ElseIf conf.Split(";")(0) = "access_table_name" Then
                config.AccessTable = conf.Split(";")(1).Trim
            ElseIf conf.Split(";")(0) = "access_database" Then
                config.AccessDB = conf.Split(";")(1).Trim
            ElseIf conf.Split(";")(0) = "first_use" Then
                config.FirstUse = conf.Split(";")(1).Trim
            ElseIf conf.Split(";")(0) = "class_timeout_in_minutes" Then
                config.ClassTimeoutInMinutes = conf.Split(";")(1).Trim
            ElseIf conf.Split(";")(0) = "get_classes_api" Then
                config.ClassesAPI = conf.Split(";")(1).Trim
            ElseIf conf.Split(";")(0) = "get_members_api" Then
                config.MembersAPI = conf.Split(";")(1).Trim
            ElseIf conf.Split(";")(0) = "members_validity_api" Then
                config.IsMemberValidAPI = conf.Split(";")(1).Trim
            ElseIf conf.Split(";")(0) = "insert_activities_api" Then
                config.InsertActivitiesAPI = conf.Split(";")(1).Trim
            ElseIf conf.Split(";")(0) = "server_link" Then
                config.ApiServer = conf.Split(";")(1).Trim
            End If

        Next



        Return config
    End Function

    ''' <summary>
    ''' These wrappers expose the private mso_manager; several declare no return type, so callers
    ''' receive Object.
    ''' </summary>
    Public Function GetUsersFromMso()
        Return mso_manager.GetMSOUsers
    End Function

    Public Sub ConnectMSO()
        mso_manager.ConnectMSO()
    End Sub
    Public Function GetUsersFromDatabaseAndAddToMSO()
        Return mso_manager.GetAllUsersFromDatabase()
    End Function

    Public Function GetDatabaseMaxCount()
        Return mso_manager.GetMaxDatabaseSize()
    End Function
    Public Sub SetMSOUser(member As Members_Finger_Info)
        mso_manager.SetMSOUser(member)
    End Sub
    Public Sub Start_MSO()
        mso_manager.Start_MSO()
    End Sub
    Public Sub Stop_MSO()
        mso_manager.Stop_MSO()
    End Sub


    ''' <summary>
    ''' Reads employees and their two fingerprint templates from the Access database named by
    ''' access_database through the Jet 4.0 OLE DB provider, which runs only in 32-bit processes.
    ''' Rows missing either template are skipped. The first word of the name becomes the first name
    ''' and the rest the last name, so "Ann Lee Smith" gives "Ann" and "Lee Smith", and a single
    ''' word leaves an empty last name.
    ''' </summary>
    Public Function GetEmployeesfromCHIP() As List(Of Members_Finger_Info)

        Dim vList As New List(Of Members_Finger_Info)
        Dim _conf As Configuration
        _conf = GetConf()


        Dim con As String
        con = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _conf.AccessDB
        Dim oCon As OleDbConnection
        oCon = New OleDbConnection
        oCon.ConnectionString = con
        oCon.Open()

        Dim sSelect As String
        sSelect = "SELECT Emptab.Number, Emptab.name, employeedetails.fingerpk1, employeedetails.fingerpk2"
        sSelect = sSelect + " FROM EMPTab"
        sSelect = sSelect + " INNER JOIN EmployeeDetails"
        ' The join links each employee's serial to the emptab column of EmployeeDetails, so
        ' employees with no details row are left out.
        sSelect = sSelect + " ON EMPTab.serial = employeedetails.emptab;"

        Dim oComm As OleDbCommand
        oComm = New OleDbCommand(sSelect, oCon)

        Dim oDR As OleDbDataReader
        oDR = oComm.ExecuteReader()


        While oDR.Read()
            Dim _Member As New Members_Finger_Info
            Dim vMemberID As String = oDR("Number").ToString
            Dim vMemberNames As List(Of String)
            vMemberNames = oDR("name").ToString.Split().ToList
            Dim vMemberFName As String = vMemberNames(0)
            vMemberNames.RemoveAt(0)
            Dim vMemberLName As String = String.Join(" ", vMemberNames)
            If Not IsDBNull(oDR("fingerpk1")) And Not IsDBNull(oDR("fingerpk2")) Then
                ' The casts to Byte() require binary columns.
                Dim oImage1 As Byte() = oDR("fingerpk1")
                Dim oImage2 As Byte() = oDR("fingerpk2")


                _Member.MemberID = vMemberID
                _Member.MemberFirstName = vMemberFName
                _Member.MemberLastName = vMemberLName
                _Member.MemberFingerOne = oImage1
                _Member.MemberFingerTwo = oImage2
                vList.Add(_Member)
            End If


        End While

        oDR.Close()
        oCon.Close()
        Return (vList)
    End Function

    ''' <summary>
    ''' Runs when mso_manager raises UserDetected. It waits 350 ms on the raising thread, removes
    ''' NUL characters and trims, so "1234" followed by padding NULs becomes "1234", then stores the
    ''' ID in whichever field InstructorFormActivated selects.
    ''' </summary>
    Private Sub mso_manager_UserDetected(ByVal memberID As String) Handles mso_manager.UserDetected
        Threading.Thread.Sleep(350)
        Dim vMemberID As String = memberID.Replace(Chr(0), "").Trim

        If InstructorFormActivated Then
            Instructor_ID = vMemberID
            Application.DoEvents()
        Else
            Member_ID = vMemberID
            Application.DoEvents()
        End If

        Application.DoEvents()

    End Sub


End Module
