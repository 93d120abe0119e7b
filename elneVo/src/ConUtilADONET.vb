''' <summary>
''' One database connection by connect string. Connect must run before any SQL; Disconnect closes it.
''' </summary>
Public Class ConUtilADONET
    Private m_pConnection As OleDb.OleDbConnection

    Public Property ConnectString() As String

    Public Sub Connect()
        m_pConnection = New OleDb.OleDbConnection(ConnectString)
        m_pConnection.Open()
    End Sub

    Public Sub Disconnect()
        If Not m_pConnection Is Nothing Then m_pConnection.Close()
        m_pConnection = Nothing
    End Sub

    Public Function IsConnected() As Boolean
        Return Not m_pConnection Is Nothing
    End Function

    ''' <summary>
    ''' Runs a statement and returns the number of rows it changed.
    ''' </summary>
    Public Function Execute(ByVal sql As String) As Integer
        Dim command As New OleDb.OleDbCommand(sql, m_pConnection)
        Return command.ExecuteNonQuery()
    End Function

    ''' <summary>
    ''' As Execute, for statements that may fail harmlessly, such as dropping a table that is not there.
    ''' </summary>
    Public Sub ExecuteIgnoreErrors(ByVal sql As String)
        Try
            Execute(sql)
        Catch ex As Exception
        End Try
    End Sub

    Public Function ExecuteSql(ByVal sql As String) As DataTable
        Dim theDataTable As New DataTable
        Dim adapter As New OleDb.OleDbDataAdapter(sql, m_pConnection)
        adapter.Fill(theDataTable)
        Return theDataTable
    End Function

    ''' <summary>
    ''' The query's rows with its column layout and key, to add rows to and pass to UpdateDatabase.
    ''' </summary>
    Public Function ClientCursor(ByVal sql As String) As DataTable
        Dim theDataTable As New DataTable
        Dim adapter As New OleDb.OleDbDataAdapter(sql, m_pConnection)
        adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
        adapter.Fill(theDataTable)
        Return theDataTable
    End Function

    ''' <summary>
    ''' Writes the rows added to dt back to the table of sSelectSql. Returns "" when done, else the
    ''' error with the action and its statement.
    ''' </summary>
    Public Function UpdateDatabase(ByVal dt As DataTable, ByVal sSelectSql As String, ByVal sActionSql As String, ByVal sAction As String) As String
        Try
            Dim adapter As New OleDb.OleDbDataAdapter(sSelectSql, m_pConnection)
            Dim cb As New OleDb.OleDbCommandBuilder(adapter)
            adapter.Update(dt)
            Return ""
        Catch ex As Exception
            Return sAction & " failed: " & ex.Message & " (" & sActionSql & ")"
        End Try
    End Function

    ''' <summary>
    ''' The rows as a two-dimensional array (column, row), as a recordset's GetRows gives; -1 takes
    ''' all rows from the first.
    ''' </summary>
    Public Function GetRows(ByVal dt As DataTable, ByVal lRows As Integer, ByVal lStart As Integer) As Object
        Dim iFirst As Integer = System.Math.Max(lStart, 0)
        Dim iCount As Integer = dt.Rows.Count - iFirst
        If lRows >= 0 AndAlso lRows < iCount Then iCount = lRows
        Dim arr(dt.Columns.Count - 1, iCount - 1) As Object
        For r As Integer = 0 To iCount - 1
            For c As Integer = 0 To dt.Columns.Count - 1
                arr(c, r) = dt.Rows(iFirst + r).Item(c)
            Next
        Next
        Return arr
    End Function
End Class
