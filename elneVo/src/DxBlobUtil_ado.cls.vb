''' <summary>
''' Moves file contents into and out of one binary column of a database row through ADO.NET. Setting
''' ServerConnectString opens the connection all methods share, and BlobTable and BlobField name the
''' table and column that every query selects, so all three must be set before Store or Retrieve.
''' Store reads the whole file into a byte array, fetches the rows matching the caller's WHERE text,
''' puts the bytes into the first row and writes it back through an adapter and command builder.
''' Retrieve and RetrieveClob run the same SELECT and write the first row's bytes to a file after
''' deleting any old copy.
''' </summary>
Public Class DxBlobUtil_ado
        Dim m_strBlobField As String
        Dim m_strBlobTable As String
        Dim m_StatusField As String
        Dim m_ServerConnectString As String
        ''' <summary>
        ''' Connection shared by every method; it is open as soon as ServerConnectString has been
        ''' set.
        ''' </summary>
        Dim m_adoConnection As Oledb.OleDbConnection

        ''' <summary>
        ''' Setting the string closes any previous connection and opens a new one at once, so a bad
        ''' string raises here rather than in Store or Retrieve.
        ''' </summary>
        Public WriteOnly Property ServerConnectString() As String
            Set(ByVal value As String)
                m_ServerConnectString = value
                If Not m_adoConnection Is Nothing Then m_adoConnection.Close()
                m_adoConnection = New Oledb.OleDbConnection(m_ServerConnectString)
                m_adoConnection.Open()
            End Set
        End Property

        Public WriteOnly Property StatusField() As String
            Set(ByVal value As String)
                m_StatusField = value
            End Set
        End Property

        Public WriteOnly Property BlobField() As String
            Set(ByVal value As String)
                m_strBlobField = value
            End Set
        End Property

        Public WriteOnly Property BlobTable() As String
            Set(ByVal value As String)
                m_strBlobTable = value
            End Set
        End Property


        ''' <summary>
        ''' Returns False after logging when the file is missing, the connection is unset or not
        ''' open, or no row matches; returns True once the update has been sent.
        ''' </summary>
        Public Function Store(ByRef FileName As String, ByRef WhereClause As String) As Boolean

            Dim iFileLen As Integer
            Dim bytFileData() As Byte

            Dim tblSelect As New DataTable
            Store = False
            If Dir(FileName) = "" Then
                My.Application.Log.WriteEntry("Unable to find " & FileName, TraceEventType.Error)
                Exit Function
            End If

            If m_adoConnection Is Nothing Then
                My.Application.Log.WriteEntry("Database Connection String not set", TraceEventType.Error)
                Exit Function
            End If
            If Not m_adoConnection.State = ConnectionState.Open Then
                My.Application.Log.WriteEntry("Database  Closed ", TraceEventType.Error)
                Exit Function
            End If

            'Determine the size of the file
            iFileLen = FileLen(FileName)
            'Size byte array to size of file
            ReDim bytFileData(iFileLen - 1)

            ' The array above is sized to iFileLen - 1 because VB bounds are inclusive: a 10-byte
            ' file gives indices 0 to 9, exactly 10 bytes, which FileGet fills from the start of
            ' the file.
            Dim inFile As Short
            inFile = FreeFile()
            'Open the file to be read into the database
            FileOpen(inFile, FileName, OpenMode.Binary, OpenAccess.Read)
            FileGet(inFile, bytFileData)
            'Close the file
            FileClose(inFile)

            'Get the blob, oops  should have used clob 
            Dim sSql As String
            ' The SELECT names only the blob column, so row(0) below is that column; WhereClause
            ' is inserted as given and should pick one row, since only the first row is used.
            sSql = "Select " & m_strBlobField & " from " & m_strBlobTable & " WHERE " & WhereClause


            Dim adaSelect As New OleDb.OleDbDataAdapter(sSql, m_adoConnection)

            ' AddWithKey loads the key information the command builder needs to write an UPDATE
            ' for the changed row.
            adaSelect.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adaSelect.Fill(tblSelect)


            If tblSelect.Rows.Count = 0 Then
                My.Application.Log.WriteEntry("Record " & WhereClause & " not found", TraceEventType.Error)
                tblSelect = Nothing
                Exit Function
            End If

            ' The builder attaches to adaSelect and supplies the UPDATE command that Update uses
            ' below.
            Dim cb As New OleDb.OleDbCommandBuilder(adaSelect)
            Dim row As DataRow = tblSelect.Rows(0)

            'wont be editing the key or the status throgh this interface 
            row.BeginEdit()

            row(0) = bytFileData
            row.EndEdit()
            ' Sends back only the changed first row.
            adaSelect.Update(tblSelect)

            tblSelect = Nothing


            bytFileData = Nothing

            Store = True

        End Function

        ''' <summary>
        ''' Writes the blob of the first matching row to FileName; returns False with no file
        ''' written when no row matches or the value is null or empty.
        ''' </summary>
        Public Function Retrieve(ByRef FileName As String, ByRef WhereClause As String) As Boolean

            Dim lOut As Short
            Dim bytFileData() As Byte
            Dim tblConfig As New DataTable
            ' Delete output file if it exists and handle any error 

            On Error Resume Next

            ' Any existing file is deleted first because Binary-mode FileOpen does not truncate,
            ' so a longer old file would keep its trailing bytes after the new data; Resume Next
            ' lets a failed delete pass, and GoTo 0 restores normal error raising.
            If Dir(FileName) <> "" Then
                Kill(FileName)
                'Kill will create an error if there is no file name
            End If
            On Error GoTo 0

            Dim strSql As String

            strSql = "Select " & m_strBlobField & " from " & m_strBlobTable & " WHERE " & WhereClause

            Dim adaSelect As New OleDb.OleDbDataAdapter(strSql, m_adoConnection)
            adaSelect.Fill(tblConfig)

            If tblConfig.Rows.Count = 0 Then
                My.Application.Log.WriteEntry("Record " & WhereClause & " not found", TraceEventType.Error)
                tblConfig = Nothing
                Exit Function
            Else
                Dim row As DataRow = tblConfig.Rows(0)
                Dim lengthb() As Byte
                Dim LengthArraybBytes As Integer

                ' A DBNull value becomes an empty array so the zero-length check below handles
                ' null and empty alike; a non-null value must be a Byte array or the assignment
                ' fails.
                If IsDBNull(row(0)) Then
                    lengthb = New Byte() {}
                Else
                    lengthb = row(0)
                End If
                LengthArraybBytes = lengthb.Length

                If LengthArraybBytes = 0 Then
                    MsgBox("XLOB is zero length for " & WhereClause, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "esriDistDBM - DxBlobUtil")
                    Retrieve = False
                    tblConfig = Nothing
                    Exit Function

                End If

                ReDim bytFileData(LengthArraybBytes)
                bytFileData = lengthb

                ' FreeFile returns a file number not already in use, so this does not clash with
                ' other open files.
                lOut = FreeFile()

                ' Open the file, copy content to byte array
                FileOpen(lOut, FileName, OpenMode.Binary, OpenAccess.Write)
                FilePut(lOut, bytFileData)
                FileClose(lOut)

                bytFileData = Nothing
                Retrieve = True
                tblConfig = Nothing

            End If


        End Function

        ''' <summary>
        ''' Same steps as Retrieve; the only difference is that a missing row is reported through
        ''' Write2Log instead of the application log.
        ''' </summary>
        Public Function RetrieveClob(ByRef FileName As String, ByRef WhereClause As String) As Boolean

            ' Delete output file if it exists and handle any error 

            On Error Resume Next

            If Dir(FileName) <> "" Then
                Kill(FileName)
                'Kill will create an error if there is no file name
            End If
            On Error GoTo 0

            Dim bytFileData() As Byte
            Dim strSql As String

            strSql = "Select " & m_strBlobField & " from " & m_strBlobTable & " WHERE " & WhereClause


            Dim tblConfig As New DataTable
            Dim adaSelect As New OleDb.OleDbDataAdapter(strSql, m_adoConnection)
            adaSelect.Fill(tblConfig)

            If tblConfig.Rows.Count = 0 Then
                Write2Log("Record " & WhereClause & " not found")
                tblConfig = Nothing
                Exit Function
            Else
                Dim row As DataRow = tblConfig.Rows(0)
                Dim lengthb() As Byte
                Dim LengthArraybBytes As Integer

                If IsDBNull(row(0)) Then
                    lengthb = New Byte() {}
                Else
                    lengthb = row(0)
                End If
                LengthArraybBytes = lengthb.Length

                If LengthArraybBytes = 0 Then
                    MsgBox("XLOB is zero length for " & WhereClause, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "esriDistDBM - DxBlobUtil")
                    RetrieveClob = False
                    tblConfig = Nothing
                    Exit Function

                End If

                'agh size the array with local variable
                'size to actual size of array
                ReDim bytFileData(LengthArraybBytes)
                bytFileData = lengthb

                Dim lOut As Short
                lOut = FreeFile()

                ' Open the file, copy content to byte array
                FileOpen(lOut, FileName, OpenMode.Binary, OpenAccess.Write)
                FilePut(lOut, bytFileData)
                FileClose(lOut)

                bytFileData = Nothing

                RetrieveClob = True
                tblConfig = Nothing
            End If


        End Function

        Private Sub Class_Initialize_Renamed()
        End Sub
        Public Sub New()
            MyBase.New()
            Class_Initialize_Renamed()
        End Sub

        ''' <summary>
        ''' Closes and releases the shared connection opened by ServerConnectString.
        ''' </summary>
        Private Sub Class_Terminate_Renamed()
            ' Objects generated using the With New method must be destroyed by setting
            ' the object variable to Nothing.



            m_adoConnection.Close()
            m_adoConnection = Nothing
        End Sub

    End Class
