' Reads string values from an INI file through the Windows kernel32 profile API. TestIniFile must
' run first, because it stores the path in mIniFile, which ReadIniFile then passes to
' GetPrivateProfileString. Values come back in a fixed 255-character buffer and are cut at the
' first null character.
Option Explicit
Imports System.Runtime.InteropServices

Module IniFiles

    ''' <summary>
    ''' Path stored by TestIniFile and used by every later ReadIniFile call.
    ''' </summary>
    Private mIniFile As String

    Private Declare Function GetPrivateProfileString Lib "kernel32" _
            Alias "GetPrivateProfileStringA" ( _
            ByVal lpApplicationName As String, _
            ByVal lpKeyName As String, _
            ByVal lpDefault As String, _
            ByVal lpReturnedString As String, _
            ByVal nSize As Integer, _
            ByVal lpFileName As String) As Integer


    Private Declare Function WritePrivateProfileString Lib "kernel32" _
            Alias "WritePrivateProfileStringA" ( _
            ByVal lpApplicationName As String, _
            ByVal lpKeyName As String, _
            ByVal lpString As String, _
            ByVal lpFileName As String) As Integer

    Function TestIniFile(ByRef FilePath As String) As Boolean
        mIniFile = FilePath
        ' Dir returns nothing for a path with no matching file, so any nonzero length means the
        ' file exists. The path is stored even when the file is missing.
        TestIniFile = Len(Dir(FilePath)) > 0

    End Function
    Function ReadIniFile(ByVal strSection As String, ByVal strKey As String) As String

        'Resize the variable to hold the data.
        Dim strTemp As String = Space(255)
        Dim strDefault As String = ""

        Dim lLength As Long
        ' The API writes at most 255 characters, including the terminating null, into the
        ' space-filled buffer. A missing key yields the default and a zero length.
        lLength = GetPrivateProfileString(strSection, strKey, strDefault, strTemp, 255, mIniFile)
        'Because the return value is the size of our returned string,
        'we can use it to strip the unwanted Null off the end of the data.

        If lLength > 0 Then
            ReadIniFile = RTrim(StripTerminator(strTemp))
        Else
            ReadIniFile = ""
        End If

        strTemp = ""
    End Function

    Private Function StripTerminator(ByVal strString As String) As String

        Dim intZeroPos As Short
        ' A Short holds positions up to 32767, which is ample for the 255-character buffer.
        intZeroPos = InStr(strString, Chr(0))
        If intZeroPos > 0 Then
            StripTerminator = Left(strString, intZeroPos - 1)
        Else
            StripTerminator = strString
        End If

    End Function
End Module
