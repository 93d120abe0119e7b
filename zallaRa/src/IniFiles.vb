' Reads string values from an INI file through the Win32 GetPrivateProfileString call. TestIniFile
' records the file path in module state and reports whether the file exists, and ReadIniFile reads
' from that recorded path, so TestIniFile must run before any read.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Module IniFiles
	Private Declare Function GetPrivateProfileString Lib"kernel32" Alias "GetPrivateProfileStringA"(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

	Private mIniFile As String
    ''' <summary>
    ''' The path is stored even when the file is missing, so later reads go to that path and return
    ''' empty strings.
    ''' </summary>
    Public Function TestIniFile(ByRef FilePath As String) As Boolean
        mIniFile = FilePath
        TestIniFile = (VB.Len(Dir(FilePath)) > 0)
    End Function

    Public Function ReadIniFile(ByVal strSection As String, ByVal strKey As String) As String
        Dim strTemp As String
        Dim lngChars As Integer
        Dim sDefault As String

        ' The API writes into this 255-space buffer, so longer values come back cut short.
        strTemp = VB.Space(255)
        sDefault = ""
        ' A missing section or key yields the empty default and a count of 0.
        lngChars = GetPrivateProfileString(strSection, strKey, sDefault, strTemp, 255, mIniFile)
        If lngChars > 0 Then
            ' Cuts at the first null, then RTrim removes the leftover padding; for example "abc",
            ' a null and then spaces becomes "abc".
            ReadIniFile = VB.RTrim(StripTerminator(strTemp))
        Else
            ReadIniFile = ""
        End If
        strTemp = ""
    End Function
    Private Function StripTerminator(ByVal strString As String) As String
        Dim intZeroPos As Short
        intZeroPos = InStr(strString, Chr(0))
        If intZeroPos > 0 Then
            StripTerminator = Left(strString, intZeroPos - 1)
        Else
            StripTerminator = strString
        End If
    End Function

End Module
