' Stands in for System.Data.OleDb (Jet provider), which Mono does not implement: the classes the parts use, on the SQLite file at the .mdb path.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Class OleDbConnection
        Friend Cn As SqliteConnection
        Private m_sConnect As String

        Public Sub New(ByVal connectionString As String)
            m_sConnect = connectionString
        End Sub

        ' Opens the file named by "Data Source=" in a Jet connection string.
        Public Sub Open()
            Dim sPath As String = Nothing
            For Each sPart As String In Split(m_sConnect, ";")
                Dim n As Integer = InStr(sPart, "=")
                If n > 0 AndAlso String.Equals(Trim(Left(sPart, n - 1)), "Data Source", StringComparison.OrdinalIgnoreCase) Then sPath = Trim(Mid(sPart, n + 1)).Trim(""""c)
            Next
            If String.IsNullOrEmpty(sPath) Then Throw New InvalidOperationException("The connection string names no Data Source: " & m_sConnect)
            ' Unlike OleDbConnection, which throws when Open is called on a connection that is
            ' already open, this stub opens a new SQLite connection and puts it in Cn without
            ' closing the one already there.
            Cn = Global.DAO.JetSql.Open(sPath)
        End Sub

        Public Sub Close()
            If Cn IsNot Nothing Then Cn.Close()
            Cn = Nothing
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(Cn Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property
    End Class

    Friend Class OleDbCommand
        Private m_sSql As String
        Private m_conn As OleDbConnection

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            m_sSql = cmdText
            m_conn = connection
        End Sub

        Public Function ExecuteNonQuery() As Integer
            ' The Jet SQL text goes through JetSql.Translate before SQLite runs it, whereas OleDb
            ' hands the command text to the provider unchanged.
            Using cmd As New SqliteCommand(Global.DAO.JetSql.Translate(m_sSql), m_conn.Cn)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function
    End Class

    Friend Class OleDbDataAdapter
        Friend Inner As SqliteDataAdapter
        Private m_conn As OleDbConnection

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            m_conn = selectConnection
            Inner = New SqliteDataAdapter(New SqliteCommand(Global.DAO.JetSql.Translate(selectCommandText)))
        End Sub

        Public Property MissingSchemaAction As MissingSchemaAction
            Get
                Return Inner.MissingSchemaAction
            End Get
            Set(ByVal value As MissingSchemaAction)
                Inner.MissingSchemaAction = value
            End Set
        End Property

        ' As with ADO.NET, a closed connection is opened for the call and closed again.
        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Return Run(Function() Inner.Fill(dataTable))
        End Function

        Public Function Update(ByVal dataTable As DataTable) As Integer
            Return Run(Function() Inner.Update(dataTable))
        End Function

        Private Function Run(ByVal f As Func(Of Integer)) As Integer
            Dim bOpened As Boolean = m_conn.State = ConnectionState.Closed
            If bOpened Then m_conn.Open()
            Try
                Inner.SelectCommand.Connection = m_conn.Cn
                Return f()
            Finally
                If bOpened Then m_conn.Close()
            End Try
        End Function
    End Class

    Friend Class OleDbCommandBuilder
        Private m_builder As SqliteCommandBuilder

        Public Sub New(ByVal adapter As OleDbDataAdapter)
            m_builder = New SqliteCommandBuilder(adapter.Inner)
        End Sub
    End Class

End Namespace
