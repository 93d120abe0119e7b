Option Strict Off
Option Explicit On
Module IniFiles
    'File...: IniFile.bas
    'Purpose: Read and write from INI files
    Private mIniFile As String

    ''' <summary>
    ''' The ANSI entry point is used, so strings are marshaled as single-byte text.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer


    Public Function TestIniFile(ByRef FilePath As String) As Boolean
        '*****************************************************************
        'Name: TestIniFile
        'Input...: FilePath
        'Returns.: True / False
        'Assume..: None
        'Purpose.: Confirms the existence of the named INI file and remembers it.
        '*****************************************************************
        mIniFile = FilePath
        ' Dir returns an empty string when nothing matches, so only an existing file gives True.
        ' mIniFile is stored even when the file is missing, and later reads still use that path.
        If Len(Dir(FilePath, FileAttribute.Normal)) > 0 Then
            TestIniFile = True
        End If
    End Function


    Public Function ReadIniFile(ByVal strSection As String, ByVal strKey As String) As String
        '***********************************************************
        'Name: ReadIniFile
        'Input...: Section, Key
        'Returns.: Value
        'Assume..: None
        'Purpose.: Reads the value of the given section and key from
        '          the INI file. Requires the Windows API call
        '          GetPrivateProfileString.
        '***********************************************************
        Dim strValue As String
        Dim lngRC As Integer

        ' The API writes into this preallocated buffer. With nSize 255, longer values are cut so
        ' the text plus its terminator fits.
        strValue = Space$(255)
        lngRC = GetPrivateProfileString(strSection, strKey, "", strValue, 255, mIniFile)
        ' Zero covers both a missing key and an empty value; callers cannot tell them apart.
        If lngRC > 0 Then
            ' Text after the terminator is dropped. RTrim also removes trailing spaces that are
            ' part of the stored value.
            ReadIniFile = RTrim$(StripTerminator(strValue))
        Else
            ReadIniFile = ""
        End If

        strValue = ""
    End Function


    Private Function StripTerminator(ByVal strString As String) As String
        '*******************************************************************
        'Name: StripTerminator
        'Input...: String - includes trailing nulls
        'Returns.: String - no trailing nulls
        'Assume..:
        'Purpose.: Remove string terminator from the String
        '*******************************************************************
        Dim intZeroPos As Short

        ' InStr is 1-based and returns 0 when no null is found. Example: "abc" & Chr(0) & "  "
        ' gives 4, and Left keeps 3 chars, "abc".
        intZeroPos = InStr(strString, Chr(0))

        If intZeroPos > 0 Then
            StripTerminator = Left$(strString, intZeroPos - 1)
        Else
            StripTerminator = strString
        End If
    End Function


End Module
