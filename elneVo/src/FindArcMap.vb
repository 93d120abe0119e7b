''' <summary>
''' Builds the path to ArcMap.exe in the bin folder under InstallDir from the Desktop10.0 ESRI
''' registry key of the local machine; any failure, including a missing key, shows a message and
''' returns "ERROR".
''' </summary>
Module FindArcMap
    Public Function GetArcMapPath() As String
        Try
            Using arcMapKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\ESRI\Desktop10.0")
                Dim arcMapPath As String = CType(arcMapKey.GetValue("InstallDir"), String)
                Dim fullPath As String = System.IO.Path.Combine(arcMapPath, "bin")
                fullPath = System.IO.Path.Combine(fullPath, "ArcMap.exe")
                Return fullPath
            End Using
        Catch ex As Exception
            MsgBox("Error: Executable does not exist")
            Return "ERROR"
        End Try
    End Function
End Module
