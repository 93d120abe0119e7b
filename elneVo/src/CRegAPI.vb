Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' Wraps the ANSI registry API. Root must be set before any call; as an enum field it starts at 0,
''' which is none of the listed roots.
''' </summary>
Friend Class CRegAPI
	'CLASS MODULE
	'
	'Purpose:  To access Windows Registry API easily through a VB way, WITHOUT
	'          using commands like RegOpenKeyEx, RegQueryValue, RegCloseKey,
	'          RegSetValue, RegCreateKeyEx, RegDeleteKey, etc.
	'
	
	Enum RegistryRoots
		''' <summary>
		''' These are the predefined registry handle values, passed directly as hKey to the API
		''' calls.
		''' </summary>
		Hkey_Classes_Root = &H80000000
		Hkey_Current_User = &H80000001
		Hkey_Local_Machine = &H80000002
		Hkey_Users = &H80000003
		Hkey_Performance_Data = &H80000004
		Hkey_Current_Config = &H80000005
		Hkey_Dyn_Data = &H80000006
	End Enum
	
	Private Const REG_SZ As Integer = 1 'String registry key data type
	Private Const REG_DWORD As Integer = 4 'Double word registry key data type
	
	'Sucessful read/write registry operation:
	Private Const ERROR_NONE As Short = 0
	'Users path is not valid:
	Private Const ERROR_BADDB As Short = 1
	'The specified Registry key is not valid Registry key
	Private Const ERROR_BADKEY As Short = 2
	'The requested Registry key could not be opened:
	Private Const ERROR_CANTOPEN As Short = 3
	'The requested Registry key could not be read:
	Private Const ERROR_CANTREAD As Short = 4
	'The requested Registry key could not be opened:
	Private Const ERROR_CANTWRITE As Short = 5
	'Not enough memory at disposal for the operation:
	Private Const ERROR_OUTOFMEMORY As Short = 6
	'One of the input parameters is not correct:
	Private Const ERROR_INVALID_PARAMETER As Short = 7
	'Windows95 only:
	Private Const ERROR_ACCESS_DENIED As Short = 8
	Private Const ERROR_INVALID_PARAMETERS As Short = 87
	Private Const ERROR_NO_MORE_ITEMS As Short = 259
	
	
	'Full Access Flag (&H3F)
	Private Const KEY_ALL_ACCESS As Integer = &H3F
	'Read Access Flag
	Private Const KEY_READ As Integer = &H20019
	
	'Open/Create Options: (REG_OPTION_VOLATILE)
	Private Const REG_OPTION_NON_VOLATILE As Short = 0
	
	''' <summary>
	''' Joined to appname with no separator in MakeKey, so a prefix naming a parent key must end
	''' with a backslash.
	''' </summary>
	Public KeyPrefix As String
	'Declaration of the root key for this class:
	Public Root As RegistryRoots
	
	'Used to store although dummy for some functions
	Private Structure FILETIME
		Dim dwLowDateTime As Integer
		Dim dwHighDateTime As Integer
	End Structure
	
	'Registry API High-Level Functions:
	Private Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer
	Private Declare Function RegCreateKeyEx Lib "advapi32.dll" Alias "RegCreateKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByVal lpSecurityAttributes As Integer, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer
	Private Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
	Private Declare Function RegQueryInfoKey Lib "advapi32.dll" Alias "RegQueryInfoKeyA" (ByVal hKey As Integer, ByVal lpClass As String, ByRef lpcbClass As Integer, ByRef lpReserved As Integer, ByRef lpcSubKeys As Integer, ByRef lpcbMaxSubKeyLen As Integer, ByRef lpcbMaxClassLen As Integer, ByRef lpcValues As Integer, ByRef lpcbMaxValueNameLen As Integer, ByRef lpcbMaxValueLen As Integer, ByRef lpcbSecurityDescriptor As Integer, ByRef lpftLastWriteTime As FILETIME) As Integer
	Private Declare Function RegQueryValueExString Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer
	''' <summary>
	''' Same entry point as the String version, but the data is received into an Integer, for
	''' REG_DWORD values.
	''' </summary>
	Private Declare Function RegQueryValueExLong Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As Integer, ByRef lpcbData As Integer) As Integer
	''' <summary>
	''' lpData is passed as 0 so the call returns only the type and the byte size of the value.
	''' </summary>
	Private Declare Function RegQueryValueExNULL Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As Integer, ByRef lpcbData As Integer) As Integer
	Private Declare Function RegSetValueExString Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByVal lpValue As String, ByVal cbData As Integer) As Integer
	Private Declare Function RegSetValueExLong Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByRef lpValue As Integer, ByVal cbData As Integer) As Integer
	Private Declare Function RegEnumKeyEx Lib "advapi32.dll" Alias "RegEnumKeyExA" (ByVal hKey As Integer, ByVal dwIndex As Integer, ByVal lpName As String, ByRef lpcbName As Integer, ByRef lpReserved As Integer, ByVal lpClass As String, ByRef lpcbClass As Integer, ByRef lpftLastWriteTime As FILETIME) As Integer
	Private Declare Function RegEnumValueNull Lib "advapi32.dll" Alias "RegEnumValueA" (ByVal hKey As Integer, ByVal dwIndex As Integer, ByVal lpValueName As String, ByRef lpcbValueName As Integer, ByRef lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As Byte, ByRef lpcbData As Integer) As Integer
	Private Declare Function RegEnumValueString Lib "advapi32.dll" Alias "RegEnumValueA" (ByVal hKey As Integer, ByVal dwIndex As Integer, ByVal lpValueName As String, ByRef lpcbValueName As Integer, ByRef lpReserved As Integer, ByRef lpType As Integer, ByVal lpValue As String, ByRef lpcbData As Integer) As Integer
	Private Declare Function RegEnumValueLong Lib "advapi32.dll" Alias "RegEnumValueA" (ByVal hKey As Integer, ByVal dwIndex As Integer, ByVal lpValueName As String, ByRef lpcbValueName As Integer, ByRef lpReserved As Integer, ByRef lpType As Integer, ByRef lpValue As Integer, ByRef lpcbData As Integer) As Integer
	Private Declare Function RegDeleteKey Lib "advapi32.dll" Alias "RegDeleteKeyA" (ByVal hKey As Integer, ByVal lpSubKey As String) As Integer
	Private Declare Function RegDeleteValue Lib "advapi32.dll" Alias "RegDeleteValueA" (ByVal hKey As Integer, ByVal lpValueName As String) As Integer
	
	
	Private Sub Class_Initialize_Renamed()
		'Set here de default values for the class properties:
	End Sub
	
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	
	'High-Level Functions:
	'
	'// GetSetting_Renamed()
	'// This function only returns values (strings, numbers,
	'// Boolean constants, etc.) values under certain Registry Key
	'// except the 'Key-(default)' value
	'//
	'// ANY ValueSetting which is not assigned to any key within the
	'// Registry, or that it couldn't be retrieved, is considered a
	'// NULL value (EMPTY)
	'//
	'// Registry Key Example:
	'//
	'// - Control Panel (Key)
	'//   + Color (string value setting)
	'//   - Desktop (SubKey)
	'//    + Bitmap (Number value setting)
	'//    + BitmapFile (String value setting)
	'//  - Network (SubKey)
	'//   - Servers (SubKey)
	'//    + Default Server (String value setting)
	'//    + Users
	'//    + Permissions
	
	'Reads any value under certain Registry Key, the EMPTY RegistryKey path accesses to HKEY_CURRENT_USER branch within
	'the Registry:
	
	Public Function GetSetting_Renamed(ByRef appname As String, ByRef Section As String, ByRef key As String, Optional ByRef default_Renamed As Object = Nothing) As Object
		Dim RtnVal As Object
		
		' A missing value or a failed open leaves the result as Nothing, which compares equal to
		' "" here, so the default is returned.
		RtnVal = QueryValue(MakeKey(appname, Section), key)
		
		If RtnVal Is Nothing OrElse RtnVal.Equals("") Then
			RtnVal = default_Renamed
		End If
		
		GetSetting_Renamed = RtnVal
		
	End Function
	
	' // SaveSetting_Renamed
	' // Writes/replaces or creates a string or number registry
	' // key setting.
	Public Sub SaveSetting_Renamed(ByRef appname As String, ByRef Section As String, ByRef key As String, ByRef setting As Object)
		Dim lType As Integer
		
		' Anything IsNumeric accepts, including numeric strings, is stored as REG_DWORD through
		' CInt. So "007" reads back as 7 and "2.5" as 2.
		If IsNumeric(setting) Then lType = REG_DWORD Else lType = REG_SZ
		
		'-- Save the value setting to the SubKey path:
		SetKeyValue(MakeKey(appname, Section), key, setting, lType)
		
	End Sub
	
	' DeleteSetting_Renamed
	' Deletes the specified registry value setting
	' or the whole Key itself.
	' If ValueName is not specified, the given subkey (SubKey) is removed.
	'
	' Does not raise an error if the registry key does not exist.
	
	Public Sub DeleteSetting_Renamed(ByRef appname As String, ByRef Section As String, Optional ByRef key As String = "")
		Dim lResult As Integer
		Dim lKey As Integer
		
		' With no value name, the subkey Section under appname is deleted instead. API results are
		' ignored, so missing keys raise nothing.
		If Len(key) = 0 Then
			lResult = RegOpenKeyEx(Root, MakeKey(appname, ""), 0, KEY_ALL_ACCESS, lKey)
			RegDeleteKey(lKey, Section)
		Else
			lResult = RegOpenKeyEx(Root, MakeKey(appname, Section), 0, KEY_ALL_ACCESS, lKey)
			RegDeleteValue(lKey, key)
		End If
		RegCloseKey(lKey)
		
	End Sub
	
	' QueryValue
	'   Returns the requested key based upon sKeyName.  If the
	'   value is not available then an null object is returned.
	'   Query_Value differs from GetSetting_Renamed() in that you do not
	'   need to know if the value returned is a string, number,
	'   binary, etc. and what sizes these values are.  This function
	'   poles the result from the registry through QueryValueEx().
	'
	'   Before calling Query_Value() the class (CRegAPI.Root) has to be
	'   initialized with a root value setting like Hkey_Current_User,
	'   Hkey_Local_Machine, etc.
	Public Function QueryValue(ByRef sKeyName As String, ByRef sValueName As String) As Object
		Dim lResult As Integer
		Dim lKeyValue As Integer
		Dim vResult As Object
		
		' If the open fails, lKeyValue stays 0 and the query below fails, so Nothing is returned.
		lResult = RegOpenKeyEx(Root, sKeyName, 0, KEY_READ, lKeyValue)
		
		' Get the key's content.
		lResult = QueryValueEx(lKeyValue, sValueName, vResult)
		
		' Close the key
		RegCloseKey(lKeyValue)
		
		QueryValue = vResult
	End Function
	
	' // GetAllSettings_Renamed
	' //
	' // Reads all key value settings from under a certain Registry Key Branch.
	' // This function only reads values settings, not the same 'Key-(Default)' value.
	' //
	' // Returns the requested registry value in a bidimensional array
	' // (1 - x) arrays, (x,1) will be the key name and (x, 2) will be the
	' // the value for that key (auto defined)
	Public Function GetAllSettings_Renamed(ByRef appname As String, Optional ByRef Section As String = "") As Object
		Dim lRetVal As Integer
		Dim lhKey As Integer
		Dim lResult As Integer
		
		'Open the Registry key,
		'( calls into OpenKey() procedure
		lhKey = OpenKey(appname, Section)
		
		'//
		'// NOW READ VALUES FOR THE SPECIFIED REGISTRY Key:
		'// Using RegEnumValue(), read all of the values for this Key.
		'//
		Dim cValues, dWHighDateTime As Integer
		Dim cbMaxValueName, cbMaxValueData As Integer
		Dim lTime As FILETIME
		Dim vaResults(,) As Object 'Results array
		Dim cbName As String
		Dim lType As Integer
		Dim cbData As Integer
		Dim vData As String
		Dim cbValueName As Integer
		Dim sValueName As String
		Dim lValueData As Integer
		Dim cbMaxSubKeyLen, cSubKeys, dWLowDateTime As Integer
		Dim cbMaxClassLen, lpReserved As Integer
		Dim dwIndex As Integer
		
		cbName = CStr(0)
		dWLowDateTime = 0
		dWHighDateTime = 0
		
		'First time we call it, call with lenght = 0 so
		'that we can get the number and sizes of the values
		lRetVal = RegQueryInfoKey(lhKey, cbName, dWLowDateTime, lpReserved, cSubKeys, cbMaxSubKeyLen, cbMaxClassLen, cValues, cbMaxValueName, cbMaxValueData, dWHighDateTime, lTime)
		
		' An empty key leaves the array unallocated, so the function result is Nothing rather than
		' an empty array.
		If cValues = 0 Then
			'No value settings found.
		Else
			' Rows are 0 to n-1 and columns 0 to 2. Column 0 is unused, column 1 holds the name
			' and column 2 the data. For example, 3 values give a 3x3 array.
			ReDim vaResults(cValues - 1, 2)
		End If
		
		If cValues <> 0 Then
			'Starting from BEGIN...to END
			dwIndex = 0
			' Ends on the first non-zero return, which is normally ERROR_NO_MORE_ITEMS after the
			' last index.
			Do
				'Get the length of the name (value name)...
				cbValueName = cbMaxValueName + 1
				
				cbData = cbMaxValueData
				lType = 0
				
				sValueName = Space(cbMaxValueName + 1)
				Dim bData(cbMaxValueData) As Byte
				' This first pass reads the name and type; cbData comes back as the data size used
				' to size the string buffer.
				lRetVal = RegEnumValueNull(lhKey, dwIndex, sValueName, cbValueName, 0, lType, bData(0), cbData)
				
				If lRetVal <> ERROR_NONE Then Exit Do
				
				'Now look at the value datType and display it acordingly
				'( on the dwType )
				vaResults(dwIndex, 1) = Left(sValueName, cbValueName)
				
				'(cbData now => contains the actual length of the
				'data field. If this is 0 then no information was stored
				'in the key value)
				Select Case lType
					'vData will be the data
					Case REG_SZ
						' Create a buffer
						
						vData = Space(cbData)
						cbValueName = cbMaxValueName + 1
						
						' The same index is read again, now with a string buffer of the reported
						' size.
						lRetVal = RegEnumValueString(lhKey, dwIndex, sValueName, cbValueName, 0, lType, vData, cbData)
						
						If lRetVal = ERROR_NONE Then
							' cbData counts the terminating null, so "abc" gives cbData 4 and Left
							' keeps 3 characters.
							vaResults(dwIndex, 2) = Left(vData, cbData - 1)
						Else
							vaResults(dwIndex, 2) = vbNullString
						End If
						
						
					Case REG_DWORD
						cbValueName = cbMaxValueName + 1
						cbData = cbMaxValueData
						
						lRetVal = RegEnumValueLong(lhKey, dwIndex, sValueName, cbValueName, 0, lType, lValueData, cbData)
						
						If lRetVal = ERROR_NONE Then
							' Types other than REG_SZ and REG_DWORD leave column 2 as Nothing.
							vaResults(dwIndex, 2) = lValueData
						End If
					Case Else
						
				End Select
				dwIndex = dwIndex + 1
			Loop
			
			' Only reached when at least one value exists; otherwise the function returns Nothing.
			GetAllSettings_Renamed = VB6.CopyArray(vaResults)
		End If
		RegCloseKey(lhKey)
	End Function
	
	' // GetAllKeys function:
	' //
	' // Returns the keys as an bidimensional string array, similar to
	' // the GetAll Key settings function. Now the arrays will store
	' // the main branch settings but ignoring the nested subkey values,
	' // only arranging the results in the paired array sections, as usual
	' //
	' //   Control Panel <---------------
	' //     +colors                      |
	' //     +desktop                     |
	' //     -network                     | As you'll only
	' //      -servers                    | read the Control
	' //       +ms network  <------------ | Panel keys, the result
	' //       +dialup      <------------ | will be: colors,
	' //     +security <------------------ | desktop, network, and
	' //                                                 security for ONLY
	' //                                                 the first 4 lbecause
	' //                                                 ms network and dialup
	' //                                                 can not be accessed
	' //                                                 (nested three levels).
	Public Function GetAllKeys(ByRef appname As String, Optional ByRef Section As String = "") As Object
		Dim RtnVal As Integer
		Dim lresult As Integer
		Dim lKeyValue As Integer
		Dim sKeyName As String
		Dim lszKeyName As Integer
		Dim lSubKeys As Integer
		Dim lcbClass As Integer
		Dim sClassName As String = vbNullString
		Dim hRtnKeys(,) As Object
		Dim cValues, cbMaxValueName, cbMaxValueData As Integer
		Dim cbMaxSubKeyLen As Integer
		Dim dTime As FILETIME
		Dim dwIndex As Integer
		
		' As in GetAllSettings_Renamed, a failed open gives handle 0, the subkey count stays 0 and
		' Nothing is returned.
		lKeyValue = OpenKey(appname, Section)
		
		' Find out how many subkeys there are and the size of the
		' longest subkey name.
		
		RtnVal = RegQueryInfoKey(lKeyValue, CStr(0), 0, 0, lSubKeys, cbMaxSubKeyLen, lcbClass, cValues, cbMaxValueName, cbMaxValueData, 0, dTime)
		
		If lSubKeys = 0 Then
			'// No subkeys found (values are directly under the Main Branch).
		Else
			' Same layout as GetAllSettings_Renamed: column 1 receives the subkey name and columns
			' 0 and 2 stay empty.
			ReDim hRtnKeys(lSubKeys - 1, 2)
		End If
		
		If lSubKeys <> 0 Then
			For dwIndex = 0 To lSubKeys - 1
				sKeyName = Space(cbMaxSubKeyLen + 1)
				lszKeyName = cbMaxSubKeyLen + 1
				
				' Only direct subkeys are enumerated; deeper levels are not visited.
				RtnVal = RegEnumKeyEx(lKeyValue, dwIndex, sKeyName, lszKeyName, 0, sClassName, Len(sClassName), dTime)
				
				hRtnKeys(dwIndex, 1) = Left(sKeyName, lszKeyName)
			Next 
			
			GetAllKeys = VB6.CopyArray(hRtnKeys)
		End If
		RegCloseKey(lKeyValue)
		
	End Function
	
	' // SetKeyValue function:
	' // Sets/replaces a registry key and typed value setting
	' // Creates the Key if it does not exist.
	' //
	
	Public Sub SetKeyValue(ByRef sKeyName As String, ByRef sValueName As String, ByRef vValueSetting As Object, ByRef lValueType As Integer)
		Dim lKeyValue As Integer
		Dim lResult As Integer
		
		' Open the specified key or create it if it doesn't exist.
		lResult = RegCreateKeyEx(Root, sKeyName, 0, vbNullString, 0, KEY_ALL_ACCESS, 0, lKeyValue, lResult)
		
		' Set the key's value.
		lResult = SetValueEx(lKeyValue, sValueName, lValueType, vValueSetting)
		
		' Close the key
		RegCloseKey(lKeyValue)
	End Sub
	
	' // CreateKey():
	' // Attempt to create the specified key in the Windows registry.
	Public Sub CreateKey(ByRef sKeyName As String)
		Dim lResult As Integer
		Dim lKeyValue As Integer
		
		' Attempt to open or create the specified key:
		lResult = RegCreateKeyEx(Root, sKeyName, 0, vbNullString, 0, KEY_ALL_ACCESS, 0, lKeyValue, lResult)
		
		' Close the key
		RegCloseKey(lKeyValue)
		
	End Sub
	
	'OpenKey (Not within the VB 'registry' Class)
	Private Function OpenKey(ByRef appname As String, ByRef Section As String) As Integer
		Dim lresult As Integer
		Dim sSubKey As String
		Dim lKeyValue As Integer
		
		sSubKey = MakeKey(appname, Section)
		
		If Len(sSubKey) = 0 Then
			OpenKey = Root
		Else
			lresult = RegOpenKeyEx(Root, sSubKey, 0, KEY_READ, lKeyValue)
			If lresult = ERROR_NONE Then
				OpenKey = lKeyValue
			End If
		End If
		
	End Function
	
	''' <summary>
	''' KeyPrefix "P\", appname "A", Section "S" gives "P\A\S"; with Section empty it gives "P\A".
	''' </summary>
	Private Function MakeKey(ByRef appname As String, ByRef Section As String) As String
		If Len(Section) = 0 And Len(KeyPrefix) = 0 Then
			MakeKey = appname
		ElseIf Len(Section) = 0 Then 
			MakeKey = KeyPrefix & appname
		ElseIf Len(KeyPrefix) = 0 Then 
			MakeKey = appname & "\" & Section
		Else
			MakeKey = KeyPrefix & appname & "\" & Section
		End If
	End Function
	
	
	
	
	' // SetValueEx() function
	' //
	' // Based on the type of Value setting to be stored on the Registry
	' // this function will insert the settings into the corresponding
	' // Registry Key.
	' // Currently JUST STRING AND LONG types are used.
	Public Function SetValueEx(ByVal hKey As Integer, ByRef sValueName As String, ByRef lType As Integer, ByRef vValue As Object) As Integer
		Dim lresult As Integer
		Dim lValue As Integer
		
		Select Case lType
			Case REG_SZ
				Dim sValue As String
				' The terminating null must be included in the byte count, so "abc" is written as
				' 4 bytes.
				sValue = vValue & Chr(0)
				lresult = RegSetValueExString(hKey, sValueName, 0, lType, sValue, Len(sValue))
				
			Case REG_DWORD
				' CInt rounds fractions to even and throws OverflowException outside the Int32
				' range.
				lValue = CInt(vValue)
				' A REG_DWORD is always 4 bytes.
				lresult = RegSetValueExLong(hKey, sValueName, 0, lType, lValue, 4)
				
		End Select
		
		' Types other than REG_SZ and REG_DWORD write nothing and return 0.
		SetValueEx = lresult
	End Function
	
	
	' // QueryValueEx is based on the type of stored value setting:
	' // if the type is REG_SZ (String), Creates/replaces a NULL buffer
	' // and allows the uninitialized string variable (sValue) to be read as
	' // a common Visual Basic string. If the format was REG_DWORD (long) type,
	' // lValue is assigned the integer value
	Public Function QueryValueEx(ByVal lhKey As Integer, ByVal szValueName As String, ByRef vValue As Object) As Integer
		Dim cch As Integer
		Dim lresult As Integer
		Dim lType As Integer
		Dim lValue As Integer
		Dim sValue As String
		
		On Error GoTo QueryValueExError
		' // Determine the size and type of data to be read:
		lresult = RegQueryValueExNULL(lhKey, szValueName, 0, lType, 0, cch)
		' Any non-zero result jumps to the handler. The function then returns that code and leaves
		' vValue unchanged.
		If lresult Then
			Error 5
		End If
		
		' Which return datType?
		Select Case lType
			Case REG_SZ
				' // Create a buffer
				sValue = New String(Chr(0), cch)
				
				lresult = RegQueryValueExString(lhKey, szValueName, 0, lType, sValue, cch)
				
				If lresult = ERROR_NONE Then
					vValue = Left(sValue, cch - 1)
				Else
					vValue = vbNullString
				End If
				
			Case REG_DWORD
				lresult = RegQueryValueExLong(lhKey, szValueName, 0, lType, lValue, cch)
				
				If lresult = ERROR_NONE Then
					vValue = lValue
				End If
				
			Case Else
				
				'
				' // REG_BINARY: binary data in any form
				' // REG_EXPAND_SZ: (Null-terminated) string that contains environment
				' // variable references "%..%"
				' // REG_LINK: A Unicode symbolic link
				' // REG_MULTI_SZ: Array of null-terminated strings, terminated by two
				' // consecutive NULL chars
				'
				
				lresult = - 1
				' // Windows NT: REG_DWORD_BIG_ENDIAN: 32-bit number in big-endian format
		End Select
		
QueryValueExExit: 
		QueryValueEx = lresult
		' // return error
		Exit Function
QueryValueExError: 
		' Resume clears the error and returns whichever code lresult last held.
		Resume QueryValueExExit
		
	End Function
End Class
