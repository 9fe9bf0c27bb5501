' On load the form sets its message and closes itself at once. GetMemberValidity checks the API
' server once, then for each member and class posts a token, member ID and class ID and stores the
' JSON reply in a file named after the member. When a request fails or the server is unreachable,
' it reads that member's saved file instead.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json

Public Class UpdatingFrm
    Private Class ClassValidReply
        Public Property return_val As String

    End Class

    Private Class ClassValidReplyList

        Public Property class_valid As List(Of ClassValidReply)

    End Class
    Private Sub UpdatingFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        message_lbl.Text = "Updating Members.... Please Wait"
        Me.Close()

    End Sub

    Private Sub GetMemberValidity()
        Dim myConf As New Configuration
        Dim ReplyJsonString As String = String.Empty
        Dim IsMemberValidAPIServer As String = ""
        myConf = MainMDL.GetConf()
        IsMemberValidAPIServer = myConf.IsMemberValidAPI
        ' Checked once before the loops; after one failed request it stays False for every
        ' remaining pair, so those pairs use saved files.
        Dim connectionState As Boolean = MainMDL.CheckConnection(myConf.ApiServer)

        For Each memb In MainMDL.MembersDict.Keys.ToList()
            For Each ClassDef As Integer In MainMDL.ClassesDict.Keys.ToList()
                Application.DoEvents()
                If connectionState Then

                    Dim myClient As New System.Net.WebClient()
                    Dim method As String = "POST"
                    Dim namevaluecoll As New Specialized.NameValueCollection
                    namevaluecoll.Add("token", "YOUR_API_TOKEN")
                    namevaluecoll.Add("member_id", memb)
                    ' ClassDef is an Integer and is converted to text when added.
                    namevaluecoll.Add("class_def_id", ClassDef)

                    Try
                        Dim response As Byte() = myClient.UploadValues(IsMemberValidAPIServer, method, namevaluecoll)
                        myClient.Dispose()
                        ReplyJsonString = System.Text.Encoding.UTF8.GetString(response)
                        ' The expected shape is an object whose class_valid array holds items with
                        ' a return_val field.
                        Dim result = JsonConvert.DeserializeObject(Of ClassValidReplyList)(ReplyJsonString)
                        ' An empty reply or one without class_valid is still written below.
                        If result IsNot Nothing AndAlso result.class_valid IsNot Nothing Then
                            For Each Var In result.class_valid
                                Var = Nothing
                                If Var IsNot Nothing Then
                                    MsgBox("ook")
                                End If
                            Next
                        End If


                        If Not System.IO.File.Exists(myConf.IsMemberValidAPIResultPath & memb & ".txt") Then
                            System.IO.File.Create(myConf.IsMemberValidAPIResultPath & memb & ".txt").Dispose()
                        Else
                            System.IO.File.Delete(myConf.IsMemberValidAPIResultPath & memb & ".txt")
                        End If
                        ' The member's file is replaced after each successful request, so after
                        ' the loops it holds the reply for the last class that succeeded.
                        System.IO.File.WriteAllText(myConf.IsMemberValidAPIResultPath & memb & ".txt", ReplyJsonString)
                    Catch ex As Exception
                        connectionState = False
                    End Try
                End If

                If Not connectionState Then
                    If System.IO.File.Exists(myConf.IsMemberValidAPIResultPath & memb & ".txt") Then
                        ' Offline, the last saved reply for this member is loaded instead.
                        ReplyJsonString = System.IO.File.ReadAllText(myConf.IsMemberValidAPIResultPath & memb & ".txt")
                    End If
                End If
            Next
        Next

    End Sub
End Class
