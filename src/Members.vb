' Plain data types with no behaviour: a member record that carries its permitted classes, a
' configuration record of settings and endpoint strings, a class-session record, and enumerations
' for member status, issue kinds, call results and information categories. Other code fills and
' reads their public fields directly.
Imports System.IO, Newtonsoft.Json, System.Drawing, System.Net

Public Class Members
    Public MemberID As Integer = 0
    Public MemberFName As String = String.Empty
    Public MemberLName As String = String.Empty
    Public MemberIsValid As Boolean = False
    ''' <summary>
    ''' Set to NONE explicitly; without the initializer the field would hold ACTIVE, the enum's
    ''' first and zero value.
    ''' </summary>
    Public MemberStatus As Enumerates.MEMBER_STATUS = Enumerates.MEMBER_STATUS.NONE
    Public MemberImage As Byte() = Nothing
    ''' <summary>
    ''' Has no initializer, so it stays Nothing until assigned, and code that loops over it must
    ''' create or check it first.
    ''' </summary>
    Public AllowedClasses As List(Of Classes)
End Class

Public Class Configuration
    Public MSO_IDENT As String = String.Empty
    Public EXIT_COUNT As Integer = 0
    Public UPDATE_INTERVAL As Integer = 0
    Public isDebug As Boolean = False
    Public AccessServer As String = ""
    Public AccessPassword As String = ""
    Public AccessLogin As String = ""
    Public AccessTable As String = ""
    ''' <summary>
    ''' Held as text rather than a number, so any arithmetic needs a parse that can fail on empty or
    ''' non-numeric input.
    ''' </summary>
    Public ClassTimeoutInMinutes As String = ""
    Public AccessDB As String = ""
    Public FirstUse As Boolean = False
    Public ConfigurationPath As String = String.Empty
    Public ConfigurationFileContent As New List(Of String)
    Public ClassesAPI As String = String.Empty
    Public MembersAPI As String = String.Empty
    Public IsMemberValidAPI As String = String.Empty
    Public InsertActivitiesAPI As String = String.Empty
    Public ClassesAPIResultPath As String = String.Empty
    Public MembersAPIResultPath As String = String.Empty
    Public IsMemberValidAPIResultPath As String = String.Empty
    Public ApiServer As String = String.Empty
End Class

Public Class Classes

    Public ClassID As String = String.Empty
    Public ClassName As String = String.Empty
    ''' <summary>
    ''' Times are kept as strings with no format enforced here, so comparing them as times requires
    ''' parsing first.
    ''' </summary>
    Public ClassFromTime As String = String.Empty
    Public ClassToTime As String = String.Empty
    Public ClassRoom As String = String.Empty
    Public ClassActivityName As String = String.Empty

End Class

Public Class Enumerates
    ''' <summary>
    ''' Member order fixes the underlying values, with OK as 0, so reordering changes any stored or
    ''' compared numbers.
    ''' </summary>
    Enum MemberIssueType
        OK
        PAYMENT_ISSUE
        INVALID
        FINGER_NOT_DETECTED
        None
        INACTIVE
        ACCESS_DENIED
    End Enum
    Enum MEMBER_STATUS
        ACTIVE
        INACTIVE
        ACCESS_DENIED
        NONE
    End Enum
    Enum FunctionResponse
        OK
        ERROR_HAPPENED
    End Enum

    Enum LogType
        ATTENDANCE
    End Enum

    Enum INFO_TITLE
        MEMBERS
        CLASSES
        INSTRUCTORS
        MEMBERS_VALIDITY
    End Enum

End Class
