''' <summary>A check-in or check-out at the school, as DBHelper.GetCheckins reads it.</summary>
Class CheckIn
    Public Property Id As Integer
    Public Property CheckedIn As Person
    Public Property CheckedInBy As Person
    Public Property WorkAreaName As String
    ''' <summary>The day; the check-in moment is CheckInMinutes after it.</summary>
    Public Property CheckInDate As Date
    Public Property CheckInMinutes As Integer
    Public Property CheckInType As CheckInType
    Public Property CheckInSource As CheckInSource
End Class

Class Person
    Public Property FullName As String
    Public Property PhotoData As Byte()
End Class

Enum CheckInType
    CheckIn
    CheckOut
End Enum

''' <summary>Self: the person checked in on their own; Child: somebody else checked the child in.</summary>
Enum CheckInSource
    Self
    Child
End Enum
