Imports Microsoft.Win32
''' <summary>
''' Wraps Microsoft.Win32 registry calls with On Error handling. Reads return a default on failure.
''' Writes and deletes return Err.Number and record the message in LastRegError.
''' </summary>
Public Class RegistryObject

    Enum RegReturnCodes
        ERROR_SUCCESS = 0
    End Enum

    ' Private members
    Private m_strLastError As String


    ' Public Properties

    Public ReadOnly Property LastRegError() As String
        Get
            LastRegError = m_strLastError
        End Get
    End Property

    ''' <summary>
    ''' With Reset false this reads the current Err object, so it must be called inside an error
    ''' handler before Err is cleared.
    ''' </summary>
    Private Sub SetLastError(Optional ByVal Reset_Renamed As Boolean = False)
        If Reset_Renamed Then
            m_strLastError = "No error"
        Else
            '' check for known registry error status codes
            If InStr(Err.Description, "name is not in use") Then
                m_strLastError = "Sub key or named value not found"
            Else
                m_strLastError = Err.Description
            End If

        End If
    End Sub

    ' Test if a value exists and return it, or a default value, or Nothing.
    Public Function RegRead(ByVal hKey As RegistryKey, ByVal SubKey As String, ByVal ValueName As String, Optional ByVal defaultValue As Object = Nothing, Optional ByRef ReturnedValueType As RegistryValueKind = RegistryValueKind.Unknown) As Object
        ' A missing subkey leaves oSubKey as Nothing, and a missing value makes GetValueKind
        ' raise. Both return the default without updating LastRegError.
        On Error GoTo RegReadErr
        Dim oSubKey As RegistryKey
        Dim rtn As Object
       
        ' Open the sub-key
        oSubKey = hKey.OpenSubKey(SubKey, False)
        ' Get the value. This errors if the key does not exist.
        ReturnedValueType = oSubKey.GetValueKind(ValueName)
        rtn = oSubKey.GetValue(ValueName)
        oSubKey.Close()
        Return rtn

RegReadErr:
        If oSubKey IsNot Nothing Then oSubKey.Close()
        'The key does not exist
        If IsNothing(defaultValue) Then
            Return Nothing
        Else
            Return defaultValue
        End If
    End Function

    ' Save a value, creating it if it does not exist.
    Public Function RegWrite(ByVal hKey As RegistryKey, ByVal SubKey As String, Optional ByVal ValueName As Object = Nothing, Optional ByVal Value As Object = Nothing, Optional ByVal ValueType As RegistryValueKind = RegistryValueKind.String) As RegReturnCodes
        ' SetValue creates the value if it is absent, but OpenSubKey does not create the subkey. A
        ' missing subkey makes SetValue fail into the handler.
        On Error GoTo RegWriteErr
        Dim oSubKey As RegistryKey
    
        ' Open the sub-key
        oSubKey = hKey.OpenSubKey(SubKey, True)

        oSubKey.SetValue(ValueName, Value, ValueType)
        oSubKey.Close()

        Return RegReturnCodes.ERROR_SUCCESS

RegWriteErr:
        SetLastError(False)
        If oSubKey IsNot Nothing Then oSubKey.Close()
        ' Any nonzero result means failure. Read LastRegError for the message.
        Return Err.Number
    End Function

    ' Delete a Key or a value, same as RegDeleteKey and RegDeleteValue in winreg.h
    Public Function RegDelete(ByVal hKey As RegistryKey, ByVal SubKey As String, Optional ByVal ValueName As Object = Nothing) As RegReturnCodes
        On Error GoTo RegDeleteErr

        ' With no ValueName the whole subkey is deleted. DeleteSubKey raises if that subkey still
        ' has child keys.
        If IsNothing(ValueName) Then
            hKey.DeleteSubKey(SubKey)
        Else
            Dim oSubKey As RegistryKey
            ' Open the sub-key
            oSubKey = hKey.OpenSubKey(SubKey, True)
            oSubKey.DeleteValue(ValueName)
        End If

        Return RegReturnCodes.ERROR_SUCCESS

        ' Error traps
RegDeleteErr:
        SetLastError(False)

        Return Err.Number

    End Function


End Class
