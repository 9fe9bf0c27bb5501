''' <summary>
''' Both buttons stop matching first. Close ends the process at once, while update rewrites the
''' configuration file with its first_use line set to 1 and ends the process only if such a line was
''' found, leaving the program running with matching stopped otherwise.
''' </summary>
Public Class SettingsFrm
    Private Sub close_btn_Click(sender As Object, e As EventArgs) Handles close_btn.Click
        MainMDL.Stop_MSO()
        Process.GetCurrentProcess.Kill()
    End Sub

    Private Sub update_btn_Click(sender As Object, e As EventArgs) Handles update_btn.Click
        MainMDL.Stop_MSO()
        Dim myConf As New Configuration
        myConf = MainMDL.GetConf()
        Dim AllLines As New List(Of String)
        Dim filePath As String = String.Empty
        filePath = myConf.ConfigurationPath
        AllLines = myConf.ConfigurationFileContent
        Dim indexOfFirstUse As Integer = -1


        For Each L In AllLines
            ' Lines are "key;value", and the key is compared in lower case.
            If (L.Split(";")(0).ToLower = "first_use") Then
                indexOfFirstUse = AllLines.IndexOf(L)
            End If
        Next

        If indexOfFirstUse > -1 Then
            AllLines(indexOfFirstUse) = "first_use" & ";" & 1
            IO.File.Delete(filePath)
            Threading.Thread.Sleep(500)
            ' The file is deleted, recreated empty and then filled with every line.
            IO.File.Create(filePath).Dispose()
            IO.File.WriteAllLines(filePath, AllLines.ToArray)


            Process.GetCurrentProcess.Kill()
        End If
    End Sub
End Class
