Public Class Members
    Public MemberID As Integer = 0
    Public MemberFName As String = String.Empty
    Public MemberLName As String = String.Empty
    Public MemberIsValid As Boolean = False
    Public MemberStatus As Enumerates.MEMBER_STATUS = Enumerates.MEMBER_STATUS.NONE
    Public MemberImage As Byte() = Nothing
    ''' <summary>
    ''' Unlike the other fields this starts as Nothing; assign a list first.
    ''' </summary>
    Public AllowedClasses As List(Of Classes)
End Class
