''' <summary>
''' Plain data holder whose ID and name strings start empty, while ClassesList stays Nothing until
''' assigned.
''' </summary>
Public Class Instructors
    Public InstructID As String = String.Empty
    Public FirstName As String = String.Empty
    Public LastName As String = String.Empty
    Public ClassesList As List(Of Classes)
End Class
