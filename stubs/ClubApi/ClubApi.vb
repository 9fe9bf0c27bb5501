' Stand-in for the club's web API, which can't be had here. Start: mono ClubApi.exe <port> <data folder>
' It listens on 127.0.0.1:<port>. HEAD and GET answer 200. A POST names a route by the query's r, else
' by the path, and its last part is the name (club/GetClasses gives GetClasses): it answers with the
' data folder's file of that name, 404 without one. A POST to InsertActivities appends its fields as
' one line to activities.txt in the data folder and answers 1.
Imports System.IO
Imports System.Net

Module ClubApi
    Private ReadOnly ActivityFields As String() = {"class_def_id", "class_open", "class_close", "class_notes", "members"}

    Sub Main(args As String())
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("Club API stand-in on 127.0.0.1:" & args(0) & ", data in " & Path.GetFullPath(args(1)))
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Try
                Dim reply As String = ""
                If context.Request.HttpMethod = "POST" Then
                    Dim route As String = If(context.Request.QueryString("r"), context.Request.Url.AbsolutePath)
                    Dim name As String = route.TrimEnd("/"c).Split("/"c).Last()
                    Dim body As String = New StreamReader(context.Request.InputStream).ReadToEnd()
                    If name = "InsertActivities" Then
                        Dim fields = FormFields(body)
                        File.AppendAllText(Path.Combine(args(1), "activities.txt"),
                            String.Join(vbTab, ActivityFields.Select(Function(f) f & "=" & If(fields.ContainsKey(f), fields(f), ""))) & vbLf)
                        reply = "1"
                    ElseIf File.Exists(Path.Combine(args(1), name)) Then
                        reply = File.ReadAllText(Path.Combine(args(1), name))
                    Else
                        context.Response.StatusCode = 404
                    End If
                End If
                Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(reply)
                context.Response.ContentLength64 = bytes.Length
                context.Response.OutputStream.Write(bytes, 0, bytes.Length)
                context.Response.Close()
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
        Loop
    End Sub

    ''' <summary>Decodes a form body (a=1&amp;b=x+y) into its fields.</summary>
    Private Function FormFields(body As String) As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        For Each pair In body.Split("&"c).Where(Function(p) p.Length > 0)
            Dim parts = pair.Split({"="c}, 2)
            fields(Uri.UnescapeDataString(parts(0).Replace("+", " "))) = Uri.UnescapeDataString(If(parts.Length > 1, parts(1), "").Replace("+", " "))
        Next
        Return fields
    End Function
End Module
