' Wraps reads, writes and deletes of Windows registry values behind a return-code interface. Each
' method opens the given subkey under a caller-supplied root key and closes it through Using.
' Write and delete failures become an Err.Number return, with the error text kept for
' LastRegError. Read failures fall back to a default value.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Public Class RegistryObject

#Region "public variables"

    Public Enum RegReturnCodes
        '/* Codes returned by registry calls */
        ERROR_SUCCESS = 0
    End Enum

#End Region


#Region "Private Variables"
    Private m_strLastError As String
#End Region


#Region "Public properties"

    ''' <summary>
    ''' Stays Nothing until a write or delete fails, then holds the text of the latest failure.
    ''' </summary>
    Public ReadOnly Property LastRegError() As String
        Get
            LastRegError = m_strLastError
        End Get
    End Property

#End Region
#Region "Private methods"
    Private Sub SetLastError(Optional ByVal Reset_Renamed As Boolean = False)
        If Reset_Renamed Then
            m_strLastError = "No error"
        ElseIf InStr(Err.Description, "name is not in use") <> 0 Then
            m_strLastError = "Sub key or named value not found"
        Else
            m_strLastError = Err.Description
        End If

    End Sub
#End Region

#Region "Public methods"
    Public Function RegRead(ByVal hKey As RegistryKey, ByVal SubKey As String, ByVal ValueName As String, Optional ByVal defaultValue As Object = Nothing, Optional ByRef ReturnedValueType As Object = Nothing) As Object
        Try
            ' OpenSubKey returns Nothing for a missing key. The call on subkey1 then throws, and
            ' the Catch returns defaultValue, or Nothing when no default was given.
            Using subkey1 As RegistryKey = hKey.OpenSubKey(SubKey, False)

                ' The ByRef ReturnedValueType receives the stored RegistryValueKind, such as
                ' String or DWord.
                ReturnedValueType = subkey1.GetValueKind(ValueName)

                RegRead = subkey1.GetValue(ValueName)
            End Using

        Catch ex As Exception
            If IsNothing(defaultValue) Then
                RegRead = Nothing
            Else
                RegRead = defaultValue
            End If

        End Try

    End Function

    Public Function RegWrite(ByVal hKey As RegistryKey, ByVal SubKey As String, Optional ByVal ValueName As Object = Nothing, Optional ByVal Value As Object = Nothing, Optional ByVal ValueType As RegistryValueKind = RegistryValueKind.String) As RegReturnCodes
        Try
            Using subkey1 As RegistryKey = hKey.OpenSubKey(SubKey, True)
                subkey1.SetValue(ValueName, Value, ValueType)
            End Using
            Return RegReturnCodes.ERROR_SUCCESS

        Catch ex As Exception
            SetLastError()
            ' VB fills the Err object inside Catch, so Err.Number carries the failure code, which
            ' is converted to RegReturnCodes on return.
            Return Err.Number
        End Try

    End Function

    Public Function RegDelete(ByVal hKey As RegistryKey, ByVal SubKey As String, Optional ByVal ValueName As Object = Nothing) As RegReturnCodes
        Try
            ' With no ValueName the whole subkey is removed, and DeleteSubKey throws if it still
            ' has child subkeys. Otherwise only the named value is deleted.
            If IsNothing(ValueName) Then
                hKey.DeleteSubKey(SubKey)
            Else
                Using subkey1 As RegistryKey = hKey.OpenSubKey(SubKey, True)
                    subkey1.DeleteValue(ValueName)
                End Using
            End If
            RegDelete = RegReturnCodes.ERROR_SUCCESS

        Catch ex As Exception
            SetLastError()
            Return Err.Number
        End Try

    End Function
#End Region

#Region "Destructor"
    Private Sub Class_Terminate_Renamed()
    End Sub
#End Region
End Class
