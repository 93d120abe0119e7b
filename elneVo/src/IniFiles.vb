''' <summary>
''' Reads string values from a Windows-style .ini file through the kernel32 profile API. TestIniFile
''' must be called first: it stores the path in the shared mIniFile field, which every ReadIniFile
''' call passes on, and reports whether the file exists. ReadIniFile hands the API a 255-character
''' buffer of spaces, then StripTerminator cuts at the first null and RTrim drops leftover padding.
''' </summary>
Module IniFiles
    ''' <summary>
    ''' Set only by TestIniFile and read by every ReadIniFile call.
    ''' </summary>
    Private mIniFile As String

    Private Declare Function GetPrivateProfileString Lib "kernel32" _
                        Alias "GetPrivateProfileStringA" _
                        (ByVal lpApplicationName As String, _
                        ByVal lpKeyName As String, _
                        ByVal lpDefault As String, _
                        ByVal lpReturnedString As String, _
                        ByVal nSize As Integer, _
                        ByVal lpFileName As String) As Integer

    Private Declare Function WritePrivateProfileString Lib "kernel32" _
                        Alias "WritePrivateProfileStringA" _
                        (ByVal lpApplicationName As String, _
                        ByVal lpKeyName As String, _
                        ByVal lpString As String, _
                        ByVal lpFileName As String) As Integer
    Public Function TestIniFile(ByRef FilePath As String) As Boolean
        'sets the path for the .ini files and returns true if it exists
        mIniFile = FilePath
        ' Dir returns an empty string when nothing matches, so zero length means the file is
        ' missing; the path is stored even then.
        TestIniFile = Len(Dir(FilePath)) > 0
    End Function
    Public Function ReadIniFile(ByVal strSection As String, _
                                ByVal strKey As String) As String
        Dim strString As String
        Dim lngCharsCopiedToBuffer As Integer

        'This function is highly dependent on global variables
        'This returns a string representing the key value

        strString = Space(255)

        lngCharsCopiedToBuffer = GetPrivateProfileString(strSection,
                                                        strKey, "", strString,
                                                        255, mIniFile)
        ' Because the default passed is empty, a missing section or key gives a count of zero and
        ' an empty result.
        If lngCharsCopiedToBuffer > 0 Then
            ReadIniFile = RTrim(StripTerminator(strString))
        Else
            ReadIniFile = ""
        End If

        strString = ""
    End Function
    Private Function StripTerminator(ByVal strString As String) As String
        ' Remove everything after the null
        ' char and return what's left
        Dim intZeroPos As Short
        intZeroPos = InStr(strString, vbNullChar)
        If intZeroPos > 0 Then
            ' For "abc" followed by a null at position 4, Left keeps 3 characters.
            StripTerminator = Left(strString, intZeroPos - 1)
        Else
            StripTerminator = strString
        End If
    End Function
End Module
