''' <summary>
''' The current user's details that new plans and plan history record.
''' </summary>
Public Class DxUserInfo
    Public Property FullName() As String
    Public Property Section() As String
    Public Property Address() As String
    Public Property Email() As String
    Public Property FaxNumber() As String
    Public Property PhoneNumber() As String
End Class
