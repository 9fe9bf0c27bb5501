' Stand-in for the Morpho MSO fingerprint sensor and its SDK (CHIPMORPHOMSO), which can't be had here.
' The sensor is a folder, named by conf.txt's mso_ident (beside the exe unless the path is absolute).
' An enrolled user is two files, <id>.1 and <id>.2, holding its two templates; a finger is placed by
' writing a template's bytes into a file named finger in that folder.
Imports System.IO
Imports System.Linq

Public Class User
    Public ID As String = ""
End Class

Public Class DeviceInfo
    Public DatabaseSize As Integer = 0
End Class

Public Class Ident
    Public Const Capacity As Integer = 3000
    Public LastError As String = ""
    Private folder As String = ""
    Private connected As Boolean = False

    Public Function Connect(ident As String) As Short
        folder = If(ident.Trim().Length = 0, "", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ident.Trim()))
        connected = folder.Length > 0 AndAlso Directory.Exists(folder)
        Return If(connected, 0S, -1S)
    End Function

    ''' <summary>Waits for a finger, takes it away and returns 0 with the ID of the user it belongs to.</summary>
    Public Function Match(ByRef user As User) As Integer
        Do Until folder.Length > 0 AndAlso File.Exists(Path.Combine(folder, "finger"))
            Threading.Thread.Sleep(100)
        Loop
        Dim finger As String = Path.Combine(folder, "finger")
        Dim template As Byte() = File.ReadAllBytes(finger)
        File.Delete(finger)
        If Not connected Then Return -1
        For Each id As String In EnrolledIDs()
            If template.SequenceEqual(File.ReadAllBytes(TemplateFile(id, 1))) OrElse
               template.SequenceEqual(File.ReadAllBytes(TemplateFile(id, 2))) Then
                user.ID = id
                Return 0
            End If
        Next
        Return -2
    End Function

    Public Function GetUsers(ByRef users() As User) As Integer
        If Not connected Then Return -1
        users = EnrolledIDs().Select(Function(id) New User With {.ID = id}).ToArray()
        Return 0
    End Function

    Public Function RemoveAllUsers() As Integer
        If Not connected Then Return -1
        For Each id As String In EnrolledIDs()
            File.Delete(TemplateFile(id, 1))
            File.Delete(TemplateFile(id, 2))
        Next
        Return 0
    End Function

    Public Function GetDeviceInfo(ByRef info As DeviceInfo) As Integer
        info.DatabaseSize = If(connected, Capacity, 0)
        Return If(connected, 0, -1)
    End Function

    Public Function adduserTemplate(id As String, firstName As String, lastName As String, template1() As Byte, template2() As Byte) As Integer
        If Not connected Then
            LastError = "Not connected"
            Return -1
        ElseIf EnrolledIDs().Length >= Capacity Then
            LastError = "Database full"
            Return -2
        ElseIf File.Exists(TemplateFile(id, 1)) Then
            LastError = "User already enrolled"
            Return -3
        End If
        File.WriteAllBytes(TemplateFile(id, 1), template1)
        File.WriteAllBytes(TemplateFile(id, 2), template2)
        Return 0
    End Function

    Private Function TemplateFile(id As String, number As Integer) As String
        Return Path.Combine(folder, id & "." & number)
    End Function

    Private Function EnrolledIDs() As String()
        Return Directory.GetFiles(folder, "*.1").Select(Function(f) Path.GetFileNameWithoutExtension(f)).ToArray()
    End Function
End Class
