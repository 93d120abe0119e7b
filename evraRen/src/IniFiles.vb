Imports Microsoft.VisualBasic.Compatibility
Module IniFiles
	'DESCRIPTION:   Declares for subroutine WritePrivateProfileString
	
	'Declare the necessary constant and functions
	Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
	Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
	
	' Holds the path of the .ini file
	Private mIniFile As String
	
	Public Function TestIniFile(ByRef FilePath As String) As Boolean
		'Purpose -- check to see if file exists
		'FilePath = specify the full path to file to test
		Dim sTemp As String
		
		' Stored even when the file is missing. ReadIniFile uses this path, so this must be called
		' first.
		mIniFile = FilePath
		
		sTemp = Dir(FilePath)
		
		If Len(sTemp) > 0 Then
			TestIniFile = True
		Else
			TestIniFile = False
		End If
		
	End Function
	
	Public Function ReadIniFile(ByVal strSection As String, ByVal strKey As String) As String
		''PURPOSE -- returns an entry from the ini file
		''strSection = specify the section with the key
		''strKey = key to find
		Dim strBuffer As String, lngSuccess As Integer
		Dim strDefault As String
		
		' Values longer than 254 characters are cut off; the API keeps one slot for the
		' terminating null.
		strBuffer = Space(255)
		strDefault = ""
		lngSuccess = GetPrivateProfileString(strSection, strKey, strDefault, strBuffer, 255, mIniFile)
		
		' Zero covers both a missing key and an empty value; both return "".
		If lngSuccess > 0 Then
			ReadIniFile = RTrim(StripTerminator(strBuffer))
		Else
			ReadIniFile = ""
		End If
		
		strBuffer = ""
		
	End Function
	
	
	'DESCRIPTION:   Strips any 'terminators' from the string.
	Private Function StripTerminator(ByVal strString As String) As String
		
		Dim intZeroPos As Short
		' The API writes a null after the value into the space-padded buffer; for example "abc" &
		' Chr(0) & padding gives "abc".
		intZeroPos = InStr(strString, Chr(0))
		If intZeroPos > 0 Then
			StripTerminator = Left(strString, intZeroPos - 1)
		Else
			StripTerminator = strString
		End If
		
	End Function
	
	
End Module
