' Wraps a Win32 animation common control created directly through user32 calls. Create builds a
' Static child window inside the given parent and an animation control that fills it, then opens
' the clip. pPlay and pStop send playback messages, and Destroy stops playback and frees both
' windows. The two window handles live in instance fields, so Create must run before any other
' member.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class SysAnimate32
    Private Const ANIMATE_CLASS = "SysAnimate32" & vbNullChar
    Private Const WM_USER = &H400
    Private Const ACS_CENTER = &H1
    Private Const ACS_TRANSPARENT = &H2
    Private Const ACS_AUTOPLAY = &H4
    Private Const WS_EX_TRANSPARENT = &H20
    Private Const WS_CHILD = &H40000000

    Private Declare Function DestroyWindow Lib "user32" ( _
                                                        ByVal hwnd As Integer) As Integer

    ''' <summary>
    ''' The A-suffixed entry points take ANSI strings, which matches how a Declare statement
    ''' marshals String arguments by default.
    ''' </summary>
    Private Declare Function CreateWindowEx Lib "user32" Alias "CreateWindowExA" ( _
                                                                                ByVal dwExStyle As Integer, _
                                                                                ByVal lpClassName As String, _
                                                                                ByVal lpWindowName As String, _
                                                                                ByVal dwStyle As Integer, _
                                                                                ByVal x As Integer, _
                                                                                ByVal y As Integer, _
                                                                                ByVal nWidth As Integer, _
                                                                                ByVal nHeight As Integer, _
                                                                                ByVal hWndParent As Integer, _
                                                                                ByVal hMenu As Integer, _
                                                                                ByVal hInstance As Integer, _
                                                                                ByRef lpParam As Integer) As Integer
    ''' <summary>
    ''' Three declarations of the same SendMessageA export differ only in how lParam is marshalled:
    ''' by reference, as an ANSI string, or as a plain integer.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" ( _
                                                                           ByVal hwnd As Integer, _
                                                                           ByVal wMsg As Integer, _
                                                                           ByVal wParam As Integer, _
                                                                           ByRef lParam As Integer) As Integer
    Private Declare Function SendMessageStr Lib "user32" Alias "SendMessageA" ( _
                                                                           ByVal hwnd As Integer, _
                                                                           ByVal wMsg As Integer, _
                                                                           ByVal wParam As Integer, _
                                                                           ByVal lParam As String) As Integer
    Private Declare Function SendMessageInt Lib "user32" Alias "SendMessageA" ( _
                                                                           ByVal hwnd As Integer, _
                                                                           ByVal wMsg As Integer, _
                                                                           ByVal wParam As Integer, _
                                                                           ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' Animation control messages are numbered upward from WM_USER in the order open, play, stop.
    ''' </summary>
    Private Const ACM_OPEN As Decimal = WM_USER + 100
    Private Const ACM_PLAY As Decimal = WM_USER + 101
    Private Const ACM_STOP As Decimal = WM_USER + 102
    ''' <summary>
    ''' Filled by Create: StaticHwnd is the host window and AnimateHwnd is the control inside it.
    ''' </summary>
    Dim StaticHwnd As Integer
    Dim AnimateHwnd As Integer

    Public Sub Create(ByVal hwnd As Integer, ByVal Id As Object, ByVal Left_Renamed As Integer, ByVal Top As Integer, ByVal width As Integer, ByVal height As Integer)
        ' The Static window sits at the given position in the parent, while the animation control
        ' sits at 0,0 inside it with the same size, so the clip fills the host window.
        StaticHwnd = CreateWindowEx(WS_EX_TRANSPARENT, "Static", Nothing, &H10000000 Or WS_CHILD Or ACS_TRANSPARENT Or ACS_CENTER, Left_Renamed, Top, width, height, hwnd, 0, VB6.GetHInstance.ToInt32, 0)
        AnimateHwnd = CreateWindowEx(WS_EX_TRANSPARENT, ANIMATE_CLASS, Nothing, &H10000000 Or WS_CHILD Or ACS_TRANSPARENT Or ACS_CENTER, 0, 0, width, height, StaticHwnd, 0, VB6.GetHInstance.ToInt32, 0)
        ' A numeric Id is sent as a resource identifier; anything else is sent as a file path
        ' string with an explicit null terminator appended.
        If IsNumeric(Id) Then
            SendMessageInt(AnimateHwnd, ACM_OPEN, 0, CInt(Id))
        Else
            SendMessageStr(AnimateHwnd, ACM_OPEN, 0, CStr(Id) & vbNullChar)
        End If
    End Sub

    Public Sub pPlay()
        ' wParam -1 asks the control to repeat indefinitely, and lParam packs start frame 0 into
        ' the low word and 0xFFFF, meaning the final frame, into the high word.
        SendMessageInt(AnimateHwnd, ACM_PLAY, -1, &HFFFF0000)
    End Sub

    Public Sub pStop()
        SendMessage(AnimateHwnd, ACM_STOP, 0, 0)
    End Sub

    Public Sub Destroy()
        ' Playback stops first, and the animation control is destroyed before its Static parent,
        ' so each handle is still live when it is freed; destroying the parent alone would also
        ' take the child with it.
        pStop()
        DestroyWindow(AnimateHwnd)
        DestroyWindow(StaticHwnd)
    End Sub
End Class
