''' <summary>
''' Carries one member's ID, names and two fingerprint templates from database to device enrolment.
''' </summary>
Public Class Members_Finger_Info

    Public MemberID As String = String.Empty
    Public MemberFirstName As String = String.Empty
    Public MemberLastName As String = String.Empty
    Public MemberFingerOne() As Byte = Nothing
    Public MemberFingerTwo() As Byte = Nothing

End Class
